Imports System.Windows.Forms
Imports DalnoMex
Imports SolnoLio


''' <summary>
''' Ten male feeding windows, each a from time and a to time, exchanged with the controller under
''' command 77.
''' </summary>
Public Class ControlMaleFeeding
    Inherits cRSW2Table

    Public Structure MaleFeedingTime_Struct
        Dim FromTime As Short
        Dim ToTime As Short
    End Structure
    ''' <summary>
    ''' The elements are structures, so they exist as soon as the array is declared and need no New,
    ''' unlike the filling lines. FEED_LINE may be declared below because it is a constant.
    ''' </summary>
    Private m_structMaleFeeding(FEED_LINE - 1) As MaleFeedingTime_Struct
    Private m_dgt As datagridTable
    Private Const FEED_LINE As Integer = 10

    Public Sub New()
        m_intTableCommandID = 77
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

        ' The buffer holds ten pairs of Shorts, From before To on each line. The same order serves
        ' reading and writing, so changing it shifts every later value.
        For i As Integer = 0 To FEED_LINE - 1
            Utilities.ElementConverter(conv_buf, m_structMaleFeeding(i).FromTime, data_direction, index, IsBigEndian)
            Utilities.ElementConverter(conv_buf, m_structMaleFeeding(i).ToTime, data_direction, index, IsBigEndian)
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
            'Set column's title
            For i As Integer = 0 To m_intTableTotalColumns - 1
                ' Keys Col0 to Col2 are shared with the female feeding table, so both tables show
                ' the same titles.
                .TheDataGrid.Columns(i).HeaderText = Language("RSW2_Bre_Feeding_Col" & i).ToString
                .ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
            Next
        End With

        Return True
    End Function

    'Sets the number of table's rows and columns of the table
    Public Overrides Sub SetRowsAndColsNum()
        ' The three columns are row number, from time and to time.
        m_intTableTotalColumns = 3
        m_intTableTotalRows = FEED_LINE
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
            ' Column 0 holds the 1-based row number and is set read-only in the display.
            dg_table.AddData(i + 1, i, 0)
            dg_table.AddData(Utilities.FromNumToTime(m_structMaleFeeding(i).FromTime), i, 1)
            dg_table.AddData(Utilities.FromNumToTime(m_structMaleFeeding(i).ToTime), i, 2)
        Next
        UpdateHelpArray(dg_table)
    End Sub

    'Update the table's structure according to the values in the DataGridView.
    'This is done to prepare the data to be sent to the PLC
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Select Case Table_Version
            Case 1
                UpdateStructVer1(dg_table, dg_display)
        End Select
    End Sub

    Private Sub UpdateStructVer1(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        For i As Integer = 0 To m_intTableTotalRows - 1
            ' Only the two time columns are read back; the row number never reaches the structure.
            m_structMaleFeeding(i).FromTime = Utilities.FromTimeToNum(dg_table(i, 1))
            m_structMaleFeeding(i).ToTime = Utilities.FromTimeToNum(dg_table(i, 2))
        Next
    End Sub

    'Used to check the section's data in the DataGridView before updating the struct
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Select Case Table_Version
            Case 1
                ValueValidationVer1(row_num, col_num, dg_table)
        End Select
    End Sub

End Class
