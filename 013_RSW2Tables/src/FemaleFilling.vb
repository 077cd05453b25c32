' Holds a ten-line filling table exchanged with the PLC under command 74; each line carries eight
' hopper values, a start time, a feeder value and a status byte. CopyData moves the struct to or
' from the shared conversion buffer, ConvertDataFromStructureToDataTable fills the grid from the
' struct, and UpdateStruct reads edited cells back before sending. PrepareGridForDisplay reads the
' status bytes to decide which status cells are editable, so it reflects whatever CopyData last
' loaded. Only table version 1 is handled; for other versions these methods change neither the
' struct nor the grid.
Imports System.Windows.Forms
Imports DalnoMex
Imports SolnoLio

Public Class FemaleFilling
    Inherits cRSW2Table

    Private Const FILL_LINE As Integer = 10
    ''' <summary>
    ''' Used as the upper index of the hopper arrays, not as a count, so each line holds hoppers 0
    ''' to 7, which fill grid columns 4 to 11.
    ''' </summary>
    Private Const HOPPER_LINE As Integer = 7

    Private Class FillHopper_Struct
        Public Hopper() As Single
        Public StartTime As Short
        Public FeederOn As UShort

        Sub New()
            ' ReDim takes an upper bound, so this makes eight elements.
            ReDim Hopper(HOPPER_LINE)
        End Sub
    End Class

    Private Class FemaleFilling_Struct
        Public Line() As FillHopper_Struct
        Public Status() As Byte

        Sub New()
            ReDim Line(FILL_LINE - 1)
            For i As Integer = 0 To FILL_LINE - 1
                Line(i) = New FillHopper_Struct()
            Next
            ReDim Status(FILL_LINE - 1)
        End Sub
    End Class

    ''' <summary>
    ''' Created once in the constructor and refilled in place by CopyData and UpdateStruct.
    ''' </summary>
    Private m_structFemaleFilling As FemaleFilling_Struct
    Private m_dgt As datagridTable

    Public Sub New()
        m_intTableCommandID = 74
        ' Created before any other call so that CopyData and the grid methods can index Line and
        ' Status at once.
        m_structFemaleFilling = New FemaleFilling_Struct()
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
        ' Buffer data starts at position 1, and every call below shares this index, so the call
        ' order is the buffer layout: for each line eight Singles, then StartTime, then FeederOn.
        Dim index As Integer = 1

        For i As Integer = 0 To FILL_LINE - 1
            For j As Byte = 0 To HOPPER_LINE
                Utilities.ElementConverter(conv_buf, m_structFemaleFilling.Line(i).Hopper(j), data_direction, index, IsBigEndian)
            Next
            Utilities.ElementConverter(conv_buf, m_structFemaleFilling.Line(i).StartTime, data_direction, index, IsBigEndian)
            Utilities.ElementConverter(conv_buf, m_structFemaleFilling.Line(i).FeederOn, data_direction, index, IsBigEndian)
        Next

        ' The ten status bytes follow as one block after all lines, not inside each line.
        For i As Integer = 0 To FILL_LINE - 1
            Utilities.ElementConverter(conv_buf, m_structFemaleFilling.Status(i), data_direction, index, IsBigEndian)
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
            For i As Integer = 0 To 3
                .TheDataGrid.Columns(i).HeaderText = Language("RSW2_Filling_Col" & i).ToString
                .ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
            Next

            ' Hopper columns get numbered headers: i - 3 gives "-1-" for column 4 up to "-8-" for
            ' column 11.
            For i As Integer = 4 To m_intTableTotalColumns - 1
                .TheDataGrid.Columns(i).HeaderText = "-" & i - 3 & "-"
                .ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
            Next

            For i As Integer = 0 To m_intTableTotalRows - 1
                ' A status of 2 makes the status cell read-only plain text; any other value turns
                ' it into a combo offering only status 0 and status 1, so the user cannot choose 2
                ' from the list.
                Select Case m_structFemaleFilling.Status(i)
                    Case 2
                        .TheDataGrid.Rows(i).Cells(3).ReadOnly = True
                    Case Else
                        .TheDataGrid.Rows(i).Cells(3).ReadOnly = False
                        .CellPresentation(i, 3) = New DataGridViewComboBoxCell
                        .ComboCellList(i, 3) = Language("RSW2_Filling_Status0")
                        .ComboCellList(i, 3) = Language("RSW2_Filling_Status1")
                End Select

            Next
        End With

        Return True
    End Function

    'Sets the number of table's rows and columns of the table
    Public Overrides Sub SetRowsAndColsNum()
        ' FILL_LINE + 2 gives 12 columns, which equals the four fixed columns plus the eight
        ' hopper columns filled below.
        m_intTableTotalColumns = FILL_LINE + 2
        m_intTableTotalRows = FILL_LINE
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
            ' Column 0 shows the 1-based line number and is set read-only in DisplayDataGridVer1.
            dg_table.AddData(i + 1, i, 0)
            dg_table.AddData(Utilities.FromNumToTime(m_structFemaleFilling.Line(i).StartTime), i, 1)
            dg_table.AddData(m_structFemaleFilling.Line(i).FeederOn, i, 2)
            ' The status byte picks a language key, so status 2 shows the text for
            ' "RSW2_Filling_Status2".
            dg_table.AddData(Language("RSW2_Filling_Status" & m_structFemaleFilling.Status(i)), i, 3)
            ' Hoppers 0 to 7 go to columns 4 to 11 in order; UpdateStructVer1 reads them back from
            ' the same columns.
            dg_table.AddData(m_structFemaleFilling.Line(i).Hopper(0), i, 4)
            dg_table.AddData(m_structFemaleFilling.Line(i).Hopper(1), i, 5)
            dg_table.AddData(m_structFemaleFilling.Line(i).Hopper(2), i, 6)
            dg_table.AddData(m_structFemaleFilling.Line(i).Hopper(3), i, 7)
            dg_table.AddData(m_structFemaleFilling.Line(i).Hopper(4), i, 8)
            dg_table.AddData(m_structFemaleFilling.Line(i).Hopper(5), i, 9)
            dg_table.AddData(m_structFemaleFilling.Line(i).Hopper(6), i, 10)
            dg_table.AddData(m_structFemaleFilling.Line(i).Hopper(7), i, 11)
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
            ' The grid holds the start time as time text, so it is turned back into the number
            ' form used in the buffer.
            m_structFemaleFilling.Line(i).StartTime = Utilities.FromTimeToNum(dg_table(i, 1))
            m_structFemaleFilling.Line(i).FeederOn = dg_table(i, 2)
            ' Status is read from the display grid, where the combo edit happens, while every
            ' other field comes from the data table.
            m_structFemaleFilling.Status(i) = dg_display.Item(i, 3)
            m_structFemaleFilling.Line(i).Hopper(0) = dg_table(i, 4)
            m_structFemaleFilling.Line(i).Hopper(1) = dg_table(i, 5)
            m_structFemaleFilling.Line(i).Hopper(2) = dg_table(i, 6)
            m_structFemaleFilling.Line(i).Hopper(3) = dg_table(i, 7)
            m_structFemaleFilling.Line(i).Hopper(4) = dg_table(i, 8)
            m_structFemaleFilling.Line(i).Hopper(5) = dg_table(i, 9)
            m_structFemaleFilling.Line(i).Hopper(6) = dg_table(i, 10)
            m_structFemaleFilling.Line(i).Hopper(7) = dg_table(i, 11)
        Next
    End Sub

    'Used to check the section's data in the DataGridView before updating the struct
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        ' Versions other than 1 skip validation entirely.
        Select Case Table_Version
            Case 1
                ValueValidationVer1(row_num, col_num, dg_table)
        End Select
    End Sub
End Class
