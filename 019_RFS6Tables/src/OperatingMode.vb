' Holds one operating-mode byte for RFS table command 10 and moves it between the shared
' conversion buffer, a two-column grid and its display. CopyData moves the byte to or from
' conv_buf, ConvertDataFromStructureToDataTable turns it into a localized combo label, and
' UpdateStruct reads the edited cell back into the byte. Each step acts only when Table_Version is
' 1; other versions leave the byte and the grid untouched.
Imports SolnoLio
Imports DalnoMex
Imports ZalviNo

Public Class OperatingMode
    Inherits SolnoLio.cRFS6Table

    'variables declaraion
    ' Table 10
    Private Opr_Mode As Byte
    Private m_dgt As datagridTable

    Public Sub New()
        m_intTableCommandID = 10
        _ShowColumnsHeader = False
        enable_send_to = True

    End Sub

#Region "Copy Data"
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        ' 1- Based on expected table version copy the data from/to conv_buf : 

        If Table_Version = 1 Then CopyDataVer1(data_direction)


    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)

        ' Only one element is converted, so the element index stays at 1.
        Dim elem_num As Integer = 1

        ElementConverter(conv_buf, Opr_Mode, data_direction, elem_num, IsBigEndian)


    End Sub
#End Region

#Region "Prepare DataGrid"


    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        If Me.Table_Version = 1 Then
            Return DisplayDataGridVer1(dg_display)
        Else
            ' Versions other than 1 report success without formatting the grid.
            Return True
        End If
    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        Dim row As Integer

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        ' Sets col 1 as a combo

        dg_display.ColumnPresentation(1) = New System.Windows.Forms.DataGridViewComboBoxCell

        row = 0
        dg_display.Item(0, row) = Language.Item("RFS_OperMode")
        dg_display.ComboCellList(0, 1) = Language.Item("RFS_OperMode_Combo0")
        dg_display.ComboCellList(0, 1) = Language.Item("RFS_OperMode_Combo1")
        dg_display.ComboCellList(0, 1) = Language.Item("RFS_OperMode_Combo2")

        Return True

    End Function

    Public Overrides Sub SetRowsAndColsNum()

        ' One row: the parameter label in column 0 and its value in column 1.
        m_intTableTotalColumns = 2 ' Number of columns for Parameters, and for their values
        m_intTableTotalRows = 1

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)


        If Me.Table_Version = 1 Then
            UpdateDataGridVer1(dg_table)
        End If

    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)

        ' The label key is built from the byte: Opr_Mode = 2 gives "RFS_OperMode_Combo2", the
        ' third combo entry.
        dg_table.AddData(Language("RFS_OperMode_Combo" & Opr_Mode), 0, 1)

        ' Update data In data_help array (see RFS table Class a description of the concept)
        UpdateHelpArray(dg_table)

    End Sub


#End Region

#Region "Update Struct"

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        'Save Changes of parameters from the Parameter Datagrid to the Data struct

        If Table_Version = 1 Then UpdateStructVer1(dg_table, dg_display)

    End Sub

    Private Sub UpdateStructVer1(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)

        ' Stores the edited cell in the byte so that a later CopyData can carry it to conv_buf.
        Opr_Mode = dg_display.Item(0, 1)

    End Sub


#End Region

End Class
