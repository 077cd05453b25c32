' Moves on/off timer records between the byte buffer conv_buf and the timer_set array, and between
' that array and a three-column grid, for the table whose command ID is 35. CopyData copies the
' buffer in either direction. SetRowsAndColsNum, ConvertDataFromStructureToDataTable,
' ValueValidation and UpdateStruct then size, fill, check and write back the grid. help_array
' holds the last accepted value of each cell. Every public override acts only when Table_Version
' is 1.
Imports DalnoMex
Imports DalnoMex.Utilities

Public Class TimerSettings
    Inherits SolnoLio.cTable

    Private Const ARRAY_SIZE As Short = 5
    ''' <summary>
    ''' Five records. Grid rows 0 to 3 map to elements 1 to 4, so element 0 is only carried through
    ''' CopyData.
    ''' </summary>
    Private timer_set(ARRAY_SIZE - 1) As TimerSettings_Struct

    Public Sub New()
        MyBase.New()
        m_intTableCommandID = 35
        _ShowColumnsHeader = True
        enable_send_to = True
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        If Table_Version = 1 Then
            CopyDataVer1(data_direction)
        End If
    End Sub
    Private Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)
        Dim i As Integer
        Dim j As Integer
        Dim index As Integer
        Dim length As Integer

        index = 0

        length = m_intTotalTableDataSize

        ' The record stride is the structure's byte length. Within each record P_On sits at the
        ' start and Off two bytes later, so the second record's Off is at 1 + i + 2.
        i = Len(timer_set(0))

        ' The loop ends once j passes m_intTotalTableDataSize, so a size needing more than five
        ' records would run past timer_set.
        For j = 1 To length Step i
            Utilities.ElementConverter(conv_buf, timer_set(index).P_On, data_direction, j)
            Utilities.ElementConverter(conv_buf, timer_set(index).Off, data_direction, j + 2)
            index += 1
        Next j
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        ' Other versions fall through without a return and so yield False.
        If Table_Version = 1 Then
            Return DisplayDataGridVer1(dg_display)
        Else

        End If
    End Function
    Private Function DisplayDataGridVer1(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Dim i As Integer
        ' The grid shows Off before On, the reverse of the buffer layout. Both timer columns are
        ' labelled in seconds.
        dg_display.TheDataGrid.Columns(0).HeaderText = Language("PP_Timer")
        dg_display.TheDataGrid.Columns(1).HeaderText = Language("PP_OFF").ToString & " (" & Language("PP_Sec") & ")"
        dg_display.TheDataGrid.Columns(2).HeaderText = Language("PP_ONN").ToString & " (" & Language("PP_Sec") & ")"
        For i = 0 To m_intTableTotalColumns - 1
            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
        Next i
        ' Column 0 only shows the timer number, and UpdateStructVer1 never reads it back.
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        If Table_Version = 1 Then
            ' Four rows of three columns: timer number, Off and On.
            m_intTableTotalColumns = 3
            m_intTableTotalRows = 4
        End If
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        If Table_Version = 1 Then
            UpdateDataGridVer1(dg_table)
        End If
    End Sub
    Private Sub UpdateDataGridVer1(ByRef dg_table As DalnoMex.datagridTable)
        Dim index As Integer
        For index = 0 To m_intTableTotalRows - 1
            ' Column 0 gets the 1-based timer number rather than a stored field. Off and P_On come
            ' from element index + 1.
            dg_table.AddData(index + 1, index, 0)
            dg_table.AddData(timer_set(index + 1).Off, index, 1)
            dg_table.AddData(timer_set(index + 1).P_On, index, 2)
        Next index
        ' Seeds help_array with the displayed values, so validation has a fallback for every cell.
        Me.UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If Table_Version = 1 Then
            UpdateStructVer1(dg_table, dg_display)
        End If
    End Sub
    Private Sub UpdateStructVer1(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As DalnoMex.datagridDisplay)
        Dim index As Integer
        For index = 0 To m_intTableTotalRows - 1
            timer_set(index + 1).Off = dg_table(index, 1)
            timer_set(index + 1).P_On = dg_table(index, 2)
        Next index
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        If Table_Version = 1 Then
            ValueValidationVer1(row_num, col_num, dg_table)
        End If
    End Sub
    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Dim min, max, val As Object
        min = 0 : max = 0
        val = dg_table(row_num, col_num)
        ' Empty input reverts silently to the help_array value, and so does negative or
        ' non-numeric input below.
        If val.ToString = "" Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Return
        End If

        If CheckMinus(val) = False Or IsNumeric(val) = False Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Return
        End If
        ' Every column shares the range 0 to 999, including column 0, which is read-only in the
        ' grid.
        max = 999 : min = 0
        If CheckMinMaxValue(val, min, max) = False Then
            ShowMinMaxMsg(Language("PB_Message5"), min, max)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Return
        End If
        ' Accepted input replaces the fallback used for later edits of this cell.
        help_array(row_num, col_num) = val
    End Sub


End Class
