Imports System.Windows.Forms
Imports DalnoMex
Imports SolnoLio

''' <summary>
''' The longest time each of the two augers may run, in minutes (one UShort each, auger 1 first),
''' as the breeder system table's Max_auger_time holds it for the breeder. The command number is
''' not named anywhere else in the program: 14 is a free RSW2 number.
''' </summary>
Public Class ControlAugerTime
    Inherits cRSW2Table

    Private Const AUGER_LINE As Integer = 2
    Private Const MAX_AUGER_TIME As Integer = 999

    Private m_intMaxAugerTime(AUGER_LINE - 1) As UShort

    Public Sub New()
        m_intTableCommandID = 14
        _ShowColumnsHeader = False
        enable_send_to = True
    End Sub

    'Copies the data from the communication buffer to the table's structure
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Select Case Table_Version
            Case 1
                CopyDataVer1(data_direction)
        End Select
    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)
        Dim index As Integer = 1

        For i As Integer = 0 To AUGER_LINE - 1
            Utilities.ElementConverter(conv_buf, m_intMaxAugerTime(i), data_direction, index, IsBigEndian)
        Next
    End Sub

    'Prepares the table's data grid before it is displayed
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Select Case Table_Version
            Case 1
                Return DisplayDataGridVer1(dg_display)
            Case Else
                Return True
        End Select
    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As datagridDisplay) As Boolean
        With dg_display
            .TheDataGrid.Columns(0).ReadOnly = True
            .ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
            .ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
            For i As Integer = 0 To m_intTableTotalRows - 1
                .Item(i, 0) = Language("RSW2_AugerTime_Row" & i)
            Next
        End With

        Return True
    End Function

    'Sets the number of table's rows and columns of the table
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2
        m_intTableTotalRows = AUGER_LINE
    End Sub

    'Insert the values from the table structure to the table DataGridView
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Select Case Table_Version
            Case 1
                UpdateDataGridVer1(dg_table)
        End Select
    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)
        For i As Integer = 0 To m_intTableTotalRows - 1
            dg_table.AddData(m_intMaxAugerTime(i), i, 1)
        Next
        UpdateHelpArray(dg_table)
    End Sub

    'Update the table's structure according to the values in the DataGridView.
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Select Case Table_Version
            Case 1
                UpdateStructVer1(dg_table, dg_display)
        End Select
    End Sub

    Private Sub UpdateStructVer1(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        For i As Integer = 0 To m_intTableTotalRows - 1
            m_intMaxAugerTime(i) = dg_table(i, 1)
        Next
    End Sub

    'Used to check the section's data in the DataGridView before updating the struct
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Select Case Table_Version
            Case 1
                ValidateNumber(row_num, col_num, dg_table, help_array, 0, MAX_AUGER_TIME, Language("RSW2_Msg0"))
        End Select
    End Sub

End Class
