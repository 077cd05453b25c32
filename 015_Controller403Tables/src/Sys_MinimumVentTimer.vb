' Shows five curtain switches for minimum ventilation (command 115), which the controller packs as
' bits 0 to 4 of one Curtain value. ConvertDataFromStructureToDataTable splits the bits into the
' curtains scratch array and then into Yes/No rows. UpdateStruct rebuilds the value from the grid
' text, so the five rows set in SetRowsAndColsNum must match ARRAY_SIZE.
Imports System.Windows.Forms
Imports DalnoMex
Imports SolnoLio

Public Class Sys_MinimumVentTimer
    Inherits cTable

    Public m_structMinVent As Sys_MinVent_Struct
    Const ARRAY_SIZE As Byte = 5
    ''' <summary>
    ''' Scratch array shared by both conversion directions, holding one 0 or 1 per curtain.
    ''' </summary>
    Dim curtains(ARRAY_SIZE - 1) As Byte

    Public Sub New()
        m_intTableCommandID = 115
        Me._ShowColumnsHeader = False
        Me.m_strTableName = ""
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        Utilities.ElementConverterA(conv_buf, m_structMinVent.Curtain, data_direction, 1)

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        ' Setting columns style
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.ColumnPresentation(1) = New DataGridViewComboBoxCell

        For index = 0 To Me.m_intTableTotalRows - 1

            ' combobox list 
            dg_display.ComboCellList(index, 1) = Language.Item("PP_Yes_No0")
            dg_display.ComboCellList(index, 1) = Language.Item("PP_Yes_No1")

        Next index

        Return True

    End Function

    Public Overrides Sub SetRowsAndColsNum()

        Me.m_intTableTotalColumns = 2
        Me.m_intTableTotalRows = 5

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)


        Dim index As Integer
        For index = 0 To ARRAY_SIZE - 1

            'fill array with bits
            curtains(index) = CByte((Me.m_structMinVent.Curtain And CLng(2 ^ index)) / 2 ^ index)
        Next index

        For index = 0 To Me.m_intTableTotalRows - 1

            dg_table(index, 0) = Language.Item("PP_S_Set_Points" & (15 + index))
            dg_table(index, 1) = Language.Item("PP_Yes_No" & curtains(index))

        Next index

        UpdateHelpArray(dg_table)

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        Dim row_index As Integer

        ' curtain
        Me.m_structMinVent.Curtain = 0
        For row_index = 0 To ARRAY_SIZE - 1

            ' Any cell text other than the "PP_Yes_No0" label counts as 1.
            If dg_table(row_index, 1) = Language.Item("PP_Yes_No0") Then
                curtains(row_index) = 0
            Else
                curtains(row_index) = 1
            End If
        Next

        ' Each flag is scaled by its bit weight before summing. For flags 0, 1, 0, 1, 0 the result
        ' is 2 + 8 = 10.
        curtains(0) *= 1
        curtains(1) *= 2
        curtains(2) *= 4
        curtains(3) *= 8
        curtains(4) *= 16

        For row_index = 0 To ARRAY_SIZE - 1
            Me.m_structMinVent.Curtain += curtains(row_index)
        Next row_index

    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

    End Sub


End Class
