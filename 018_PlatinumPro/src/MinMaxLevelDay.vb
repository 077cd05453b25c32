' Edits a per-day table of minimum and maximum level records, with an extra soft minimum column
' when the program's level control is SOFT. CopyData moves the fixed-layout records between the
' base class's conversion buffer and the min_max_level array. ConvertDataFromStructureToDataTable
' and UpdateStruct map records 1 onward to grid rows 0 onward. ValueValidation checks each edited
' cell against help_array, which holds the last accepted values, and reverts the cell or adjusts
' other cells of the row. The row count follows ARRAY_SIZE, which InitializeTable may raise, and
' LoadChart draws the grid as a chart whose mouse edits go back through the same validation.
Imports System.Windows.Forms
Imports DalnoMex
Imports ZalviNo

Public Class MinMaxLevelDay
    Inherits cPlatinumProTable


    ''' <summary>
    ''' Record count including record 0; raised to 31 in InitializeTable for memory version 16 and
    ''' above.
    ''' </summary>
    Private ARRAY_SIZE As Int16 = 11

    ''' <summary>
    ''' Records exchanged through CopyData; record 0 is copied but never shown, because grid row r
    ''' holds record r+1.
    ''' </summary>
    Private min_max_level(ARRAY_SIZE - 1) As MinMaxLevelDay_Struct

    ''' <summary>
    ''' Set-point control found by SetTheSetPointButton; it may be a ToolStrip item or a Button,
    ''' hence Object, and it is Nothing when neither is found.
    ''' </summary>
    Dim set_button As Object
    ''' <summary>
    ''' Grid table kept by LoadChart so the chart's MouseUp handler can write edited points back and
    ''' validate them.
    ''' </summary>
    Dim my_dt As DalnoMex.datagridTable


    ''' <summary>
    ''' Only stored here; every mode test in this class reads m_objProgramSetup.LevelControl, not
    ''' this property.
    ''' </summary>
    Dim _LevelControl As LevelControl       'מבקר מפלס-רך
    Public Property LevelControl() As LevelControl
        Get
            Return _LevelControl
        End Get
        Set(ByVal value As LevelControl)
            _LevelControl = value
        End Set
    End Property

    ''' <summary>
    ''' Upper bound for every level column and for the chart's Y axis; set to 30 in InitializeTable.
    ''' </summary>
    Dim MAX_LEVEL As Byte

    ''' <summary>
    ''' Sets command ID 31 for this table, turns on column headers and enables sending the table.
    ''' </summary>
    Public Sub New()
        m_intTableCommandID = 31
        Me._ShowColumnsHeader = True
        enable_send_to = True
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        ' Base initialization runs first, and m_intMemoryVersion is read right after it.
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        If m_intMemoryVersion >= 16 Then 'SW 2.01
            ARRAY_SIZE = 31
            ' ReDim without Preserve discards earlier records, so the array holds default records
            ' until CopyData fills it again.
            ReDim min_max_level(ARRAY_SIZE - 1)
        End If
        MAX_LEVEL = 30
        Me.m_strTableName = Language("Sys_Param_Soft_Level_Header")
        ' Time mode keeps the caption as set; Level appends a suffix, Flow replaces the caption
        ' and SOFT prefixes it.
        Select Case m_objProgramSetup.LevelControl
            Case LevelControl.Level
                Me.m_strTableCaption &= " " & Language("PP_WithCurve")
            Case LevelControl.Flow
                Me.m_strTableCaption = Language("MinMaxLevelByWeightCaption")

            Case LevelControl.SOFT
                Me.m_strTableCaption = Language("PP_Soft") & " " & Me.m_strTableCaption
        End Select
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Dim len_from As Integer
        Dim buf_index As Integer = 0
        Dim start_element As Integer = 1
        Dim cur_pos As Integer
        Dim total_data_size As Integer = m_intTotalTableDataSize    'בדיקה

        ' Byte size of one record; each loop pass consumes one record, so a total size of ten
        ' records fills records 0 to 9.
        len_from = Len(min_max_level(1))

        For cur_pos = 1 To total_data_size Step len_from    'עבור למקום הבא בזיכרון בטבלה

            ' The five fields are converted in this fixed order, which is the record layout in the
            ' buffer; the same calls serve both directions, chosen by data_direction, and
            ' start_element is passed along to each of them.
            Utilities.ElementConverterA(conv_buf, min_max_level(buf_index).Day, data_direction, start_element)
            Utilities.ElementConverterA(conv_buf, min_max_level(buf_index).cold_min, data_direction, start_element)
            Utilities.ElementConverterA(conv_buf, min_max_level(buf_index).min, data_direction, start_element)
            Utilities.ElementConverterA(conv_buf, min_max_level(buf_index).max, data_direction, start_element)
            Utilities.ElementConverterA(conv_buf, min_max_level(buf_index).dummy, data_direction, start_element)

            buf_index += 1      'עבור לרשומה הבאה
        Next
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        ' Looked up on every display, so the enable state set below applies to the current form's
        ' button.
        Me.SetTheSetPointButton(dg_display)        'מצא את כפתור הכנסת ערכים

        Dim col_num As Integer

        ' Time and Level show Day, min and max; SOFT inserts the soft minimum as column 1. Any
        ' other mode formats nothing and returns False.
        If (m_objProgramSetup.LevelControl = LevelControl.Time) Or (m_objProgramSetup.LevelControl = LevelControl.Level) Then

            dg_display.TheDataGrid.Columns(0).HeaderText = Language("PP_Day").ToString
            dg_display.TheDataGrid.Columns(1).HeaderText = Language("MinLevel").ToString
            dg_display.TheDataGrid.Columns(2).HeaderText = Language("MaxLevel").ToString

            dg_display.ColumnFormat(0) = "{0:0}"

            For col_num = 0 To m_intTableTotalColumns - 1
                dg_display.ColumnAlignment(col_num) = DataGridViewContentAlignment.MiddleCenter
            Next

            ' The set-point button is disabled in these modes and enabled for SOFT below.
            If set_button IsNot Nothing Then set_button.Enabled = False

            Return True
        ElseIf (m_objProgramSetup.LevelControl = LevelControl.SOFT) Then
            dg_display.TheDataGrid.Columns(0).HeaderText = Language("PP_Day").ToString
            dg_display.TheDataGrid.Columns(1).HeaderText = Language("MinSoft").ToString
            dg_display.TheDataGrid.Columns(2).HeaderText = Language("MinLevel").ToString
            dg_display.TheDataGrid.Columns(3).HeaderText = Language("MaxLevel").ToString

            dg_display.ColumnFormat(0) = "{0:0}"

            For col_num = 0 To m_intTableTotalColumns - 1
                dg_display.ColumnAlignment(col_num) = DataGridViewContentAlignment.MiddleCenter
            Next

            If set_button IsNot Nothing Then set_button.Enabled = True

            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Rows exclude record 0, so memory version 16 and above gives 30 rows and older versions give
    ''' 10. Modes other than Time, Level and SOFT leave the previous counts.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        If (m_objProgramSetup.LevelControl = LevelControl.Time) Or (m_objProgramSetup.LevelControl = LevelControl.Level) Then
            m_intTableTotalColumns = 3
            m_intTableTotalRows = ARRAY_SIZE - 1
        End If
        If (m_objProgramSetup.LevelControl = LevelControl.SOFT) Then
            m_intTableTotalColumns = 4
            m_intTableTotalRows = ARRAY_SIZE - 1
        End If
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)

        Dim m As Integer

        ' Grid row m-1 holds record m; in Time and Level modes cold_min is left out of the grid.
        If (m_objProgramSetup.LevelControl = LevelControl.Time) Or (m_objProgramSetup.LevelControl = LevelControl.Level) Then
            For m = 1 To m_intTableTotalRows
                dg_table.AddData(min_max_level(m).Day, m - 1, 0)
                dg_table.AddData(min_max_level(m).min, m - 1, 1)
                dg_table.AddData(min_max_level(m).max, m - 1, 2)
            Next
        ElseIf (m_objProgramSetup.LevelControl = LevelControl.SOFT) Then
            For m = 1 To m_intTableTotalRows
                dg_table.AddData(min_max_level(m).Day, m - 1, 0)
                dg_table.AddData(min_max_level(m).cold_min, m - 1, 1)
                dg_table.AddData(min_max_level(m).min, m - 1, 2)
                dg_table.AddData(min_max_level(m).max, m - 1, 3)

            Next
        End If

        ' help_array is the snapshot ValueValidation restores rejected cells from, so it is
        ' refreshed after the grid is filled.
        MyBase.UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Dim m As Integer

        ' Reverse of ConvertDataFromStructureToDataTable: grid row m-1 goes into record m, and
        ' dummy is always written as 0.
        If (m_objProgramSetup.LevelControl = LevelControl.Time) Or (m_objProgramSetup.LevelControl = LevelControl.Level) Then
            For m = 1 To m_intTableTotalRows
                min_max_level(m).Day = dg_table.Item(m - 1, 0)
                min_max_level(m).min = dg_table.Item(m - 1, 1)
                min_max_level(m).max = dg_table.Item(m - 1, 2)
                ' cold_min cannot be edited in these modes, so it is lowered to keep it no higher
                ' than min: cold_min 8 with a new min of 5 becomes 5.
                If min_max_level(m).min < min_max_level(m).cold_min Then min_max_level(m).cold_min = min_max_level(m).min
                min_max_level(m).dummy = 0
            Next
        ElseIf (m_objProgramSetup.LevelControl = LevelControl.SOFT) Then
            For m = 1 To m_intTableTotalRows
                min_max_level(m).Day = dg_table.Item(m - 1, 0)
                min_max_level(m).cold_min = dg_table.Item(m - 1, 1)
                min_max_level(m).min = dg_table.Item(m - 1, 2)
                min_max_level(m).max = dg_table.Item(m - 1, 3)
                min_max_level(m).dummy = 0
            Next
        End If
    End Sub

    ''' <summary>
    ''' Runs after a single cell edit. Rejected input is replaced by that cell's help_array value,
    ''' accepted input is copied into help_array, and some edits also change other cells of the same
    ''' row.
    ''' </summary>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Dim min_val As Object = 0
        Dim max_val As Object = 0

        Dim row_counter As Integer
        Dim cell_value As Object = dg_table(row_num, col_num)

        ' Empty, non-numeric or CheckMinus-rejected input is undone without a message.
        If cell_value.ToString = "" Then
            dg_table(row_num, col_num) = CType(help_array, Object(,))(row_num, col_num)
            Exit Sub
        End If
        If Not Utilities.CheckMinus(cell_value) Or Not IsNumeric(cell_value) Then
            dg_table(row_num, col_num) = CType(help_array, Object(,))(row_num, col_num)
            Exit Sub
        End If

        If (m_objProgramSetup.LevelControl = LevelControl.Time) Or (m_objProgramSetup.LevelControl = LevelControl.Level) Then
            Select Case col_num
                Case 0

                    ' Memory versions 1 to 21 allow days from 0; every other value, including 0
                    ' and below, takes the Case Else lower bound of -7.
                    Select Case MyBase.MemoryVersion
                        Case 1 To 21 'Triton <2.06  מספר ימים ביום
                            min_val = 0
                        Case Else       'Starting from 2.07, Triton boards supports zero day
                            min_val = -7
                    End Select

                    max_val = 999

                    If Utilities.CheckMinMaxValue(cell_value, min_val, max_val) Then        'בדיקת טווח המספר שהוכנס 
                        'הנחיה 105
                        If Val(dg_table(row_num, col_num)) = 0 Then
                            ' A day of 0 zeroes min and max of the row in both the grid and
                            ' help_array.
                            For row_counter = 1 To 2
                                dg_table(row_num, row_counter) = 0
                                CType(help_array, Object(,))(row_num, row_counter) = 0
                            Next
                            'הנחיה 104
                            CType(help_array, Object(,))(row_num, col_num) = dg_table(row_num, col_num)
                        Else
                            'הנחיה 102
                            If row_num = 0 Then
                                ' In the first row, changing a day from 0 to non-zero gives min
                                ' and max a starting value of 1.
                                If CType(help_array, Object(,))(row_num, col_num) = 0 Then
                                    For row_counter = 1 To 2
                                        dg_table(row_num, row_counter) = 1
                                        CType(help_array, Object(,))(row_num, row_counter) = 1
                                    Next
                                End If
                            Else
                                Dim index_num As Integer = row_num - 1
                                ' Searches upward for the nearest earlier row with a positive min.
                                ' When none of rows row_num-1 down to 1 has one, the loop leaves
                                ' row_counter at 0, so row 0 is checked next; for row_num 1 the
                                ' loop does not run and row_counter is 0 at once.
                                For row_counter = index_num To 1 Step -1
                                    If Val(dg_table(row_counter, 1)) > 0 Then Exit For
                                Next
                                'הנחיה 106
                                If Val(dg_table(row_counter, 1)) = 0 Then
                                    ' No earlier row has a positive min, so this row starts with
                                    ' min 1 and max 1.
                                    For row_counter = 1 To 2
                                        dg_table(row_num, row_counter) = 1
                                        CType(help_array, Object(,))(row_num, row_counter) = 1
                                    Next
                                Else
                                    'הנחיה 103
                                    If Val(dg_table(row_num, col_num)) <> CType(help_array, Object(,))(row_num, col_num) Then
                                        ' Example: row 3 gets day 5, row 2 has min 0, and row 1
                                        ' has min 4 and max 9. row_counter stops at 1 and, since
                                        ' the day differs from help_array, row 3 takes min 4 and
                                        ' max 9.
                                        For i As Integer = 1 To 2
                                            dg_table(row_num, i) = dg_table(row_counter, i)
                                            CType(help_array, Object(,))(row_num, i) = dg_table(row_counter, i)
                                        Next
                                    End If
                                End If
                            End If
                            ' Records the accepted day as the new revert value.
                            CType(help_array, Object(,))(row_num, col_num) = dg_table(row_num, col_num)
                        End If
                    Else
                        ' Out of range: the message shows the bounds and the cell goes back to its
                        ' last accepted value.
                        Utilities.ShowMinMaxMsg(Language("PB_Message5"), min_val, max_val)
                        dg_table(row_num, col_num) = CType(help_array, Object(,))(row_num, col_num)
                    End If
                    Exit Sub

                Case 1
                    ' Min range is 1 to MAX_LEVEL; a min above the current max drags max up to the
                    ' same value, so min never exceeds max in the row.
                    min_val = 1
                    max_val = MAX_LEVEL
                    If Utilities.CheckMinMaxValue(cell_value, min_val, max_val) Then        'בדיקת טווח המספר שהוכנס 
                        If Val(cell_value) > Val(dg_table(row_num, 2)) Then
                            dg_table(row_num, 2) = dg_table(row_num, col_num)
                            CType(help_array, Object(,))(row_num, 2) = dg_table(row_num, col_num)
                            CType(help_array, Object(,))(row_num, col_num) = dg_table(row_num, col_num)
                        Else
                            CType(help_array, Object(,))(row_num, col_num) = dg_table(row_num, col_num)
                        End If
                    Else
                        Utilities.ShowMinMaxMsg(Language("PB_Message5"), min_val, max_val)
                        dg_table(row_num, col_num) = CType(help_array, Object(,))(row_num, col_num)
                    End If
                    Exit Sub

                Case 2
                    ' The row's min is the lower bound for max; with min 6, a typed max of 4 is
                    ' rejected and reverted.
                    min_val = dg_table(row_num, col_num - 1)
                    max_val = MAX_LEVEL
                    If Utilities.CheckMinMaxValue(cell_value, min_val, max_val) Then        'בדיקת טווח המספר שהוכנס 
                        If cell_value < Val(dg_table(row_num, 1)) Then
                            dg_table(row_num, col_num) = dg_table(row_num, 1)
                            CType(help_array, Object(,))(row_num, col_num) = dg_table(row_num, col_num)
                        Else
                            CType(help_array, Object(,))(row_num, col_num) = dg_table(row_num, col_num)
                        End If
                    Else
                        Utilities.ShowMinMaxMsg(Language("PB_Message5"), min_val, max_val)
                        dg_table(row_num, col_num) = CType(help_array, Object(,))(row_num, col_num)
                    End If
                    Exit Sub


            End Select

        ElseIf (m_objProgramSetup.LevelControl = LevelControl.SOFT) Then
            Select Case col_num
                Case 0

                    Select Case MyBase.MemoryVersion
                        Case 1 To 21 'Triton <2.06  מספר ימים ביום
                            min_val = 0
                        Case Else       'Starting from 2.07, Triton boards supports zero day
                            min_val = -7
                    End Select

                    max_val = 999

                    If Utilities.CheckMinMaxValue(cell_value, min_val, max_val) Then        'בדיקת טווח המספר שהוכנס 
                        'הנחיה 105
                        If Val(dg_table(row_num, col_num)) = 0 Then
                            ' Same day rules as in Time and Level modes, but three level columns
                            ' are zeroed, seeded or copied.
                            For row_counter = 1 To 3
                                dg_table(row_num, row_counter) = 0
                                CType(help_array, Object(,))(row_num, row_counter) = 0
                            Next
                            'הנחיה 104
                            CType(help_array, Object(,))(row_num, col_num) = dg_table(row_num, col_num)
                        Else
                            'הנחיה 102
                            If row_num = 0 Then
                                If CType(help_array, Object(,))(row_num, col_num) = 0 Then
                                    For row_counter = 1 To 3
                                        dg_table(row_num, row_counter) = 1
                                        CType(help_array, Object(,))(row_num, row_counter) = 1
                                    Next
                                End If
                            Else
                                Dim index_num As Integer = row_num - 1
                                For row_counter = index_num To 1 Step -1
                                    If Val(dg_table(row_counter, 1)) > 0 Then Exit For
                                Next
                                'הנחיה 106
                                If Val(dg_table(row_counter, 1)) = 0 Then
                                    For row_counter = 1 To 3
                                        dg_table(row_num, row_counter) = 1
                                        CType(help_array, Object(,))(row_num, row_counter) = 1
                                    Next
                                Else
                                    'הנחיה 103
                                    If Val(dg_table(row_num, 1)) = 0 Then
                                        For i As Integer = 1 To 3
                                            dg_table(row_num, i) = dg_table(row_counter, i)
                                            CType(help_array, Object(,))(row_num, i) = dg_table(row_counter, i)
                                        Next
                                    End If
                                End If
                            End If
                            CType(help_array, Object(,))(row_num, col_num) = dg_table(row_num, col_num)
                        End If
                    Else
                        Utilities.ShowMinMaxMsg(Language("PB_Message5"), min_val, max_val)
                        dg_table(row_num, col_num) = CType(help_array, Object(,))(row_num, col_num)
                    End If
                    Exit Sub

                Case 1
                    ' The soft minimum is checked against 1..MAX_LEVEL and pushes min and max up
                    ' to itself, keeping cold_min <= min <= max; cold_min 12 with min 10 and max
                    ' 11 makes both 12.
                    min_val = 1
                    max_val = MAX_LEVEL
                    If Utilities.CheckMinMaxValue(cell_value, min_val, max_val) Then        'בדיקת טווח המספר שהוכנס 
                        CType(help_array, Object(,))(row_num, col_num) = dg_table(row_num, col_num)
                        If Val(cell_value) > Val(dg_table(row_num, 2)) Then
                            dg_table(row_num, 2) = dg_table(row_num, col_num)
                            CType(help_array, Object(,))(row_num, 2) = dg_table(row_num, col_num)
                        End If
                        If Val(cell_value) > Val(dg_table(row_num, 3)) Then
                            dg_table(row_num, 3) = dg_table(row_num, col_num)
                            CType(help_array, Object(,))(row_num, 3) = dg_table(row_num, col_num)
                        End If
                    Else
                        Utilities.ShowMinMaxMsg(Language("PB_Message5"), min_val, max_val)
                        dg_table(row_num, col_num) = CType(help_array, Object(,))(row_num, col_num)
                    End If
                    Exit Sub

                Case 2
                    ' Min must lie between the row's soft minimum and MAX_LEVEL; a min above max
                    ' raises max to it.
                    min_val = dg_table(row_num, col_num - 1)
                    max_val = MAX_LEVEL
                    If Utilities.CheckMinMaxValue(cell_value, min_val, max_val) Then        'בדיקת טווח המספר שהוכנס 
                        If cell_value > Val(dg_table(row_num, 3)) Then
                            dg_table(row_num, 3) = cell_value
                            CType(help_array, Object(,))(row_num, 3) = cell_value
                        End If
                        CType(help_array, Object(,))(row_num, col_num) = dg_table(row_num, col_num)
                    Else
                        Utilities.ShowMinMaxMsg(Language("PB_Message5"), min_val, max_val)
                        dg_table(row_num, col_num) = CType(help_array, Object(,))(row_num, col_num)
                    End If
                    Exit Sub

                Case 3
                    ' Max must lie between the row's min and MAX_LEVEL.
                    min_val = dg_table(row_num, col_num - 1)
                    max_val = MAX_LEVEL
                    If Utilities.CheckMinMaxValue(cell_value, min_val, max_val) Then        'בדיקת טווח המספר שהוכנס 
                        If cell_value < Val(dg_table(row_num, 2)) Then
                            dg_table(row_num, col_num) = dg_table(row_num, 2)
                            CType(help_array, Object(,))(row_num, col_num) = dg_table(row_num, col_num)
                        Else
                            CType(help_array, Object(,))(row_num, col_num) = dg_table(row_num, col_num)
                        End If
                    Else
                        Utilities.ShowMinMaxMsg(Language("PB_Message5"), min_val, max_val)
                        dg_table(row_num, col_num) = CType(help_array, Object(,))(row_num, col_num)
                    End If
                    Exit Sub
            End Select

        End If

        ' Reached only for a column outside the cases above or a mode other than Time, Level and
        ' SOFT; both bounds are still 0 here.
        If Not Utilities.CheckMinMaxValue(cell_value, min_val, max_val) Then        'בדיקת טווח המספר שהוכנס 
            Utilities.ShowMinMaxMsg(Language("PB_Message5"), min_val, max_val)
            dg_table(row_num, col_num) = CType(help_array, Object(,))(row_num, col_num)
        Else
            CType(help_array, Object(,))(row_num, col_num) = cell_value
        End If
    End Sub

    ''' <summary>
    ''' Builds a chart from a copy of the grid, hooks chart mouse edits to the grid and shows the
    ''' chart; returns True on every path shown.
    ''' </summary>
    Public Overrides Function LoadChart(ByRef dg_table As datagridTable, ByVal file_path As String, ByVal form_title As String) As Boolean
        m_objChart = Nothing

        Dim temp_tbl As New DataTable
        Dim row_counter As Integer = 0 'מס שורות קיימות
        temp_tbl = dg_table.GetDataTable.Copy

        ' Counts leading rows with a non-zero day and stops at the first 0, so rows after a 0-day
        ' row are not charted even if filled; days 3, 5, 0, 7 give 2 rows.
        For i As Integer = 0 To temp_tbl.Rows.Count - 1
            If temp_tbl.Rows(i).Item(0) <> 0 Then
                row_counter += 1
            Else
                Exit For
            End If
        Next

        m_objChart = New Chart(temp_tbl, form_title, row_counter, file_path, Me.TableCaption, table_index.MinMaxLevelDay, 0)

        m_objChart.Language = LangCollection
        m_objChart.AllowUpdateChart = True
        ' The Y axis tops out at the same limit ValueValidation enforces.
        m_objChart.MaxYAxis = MAX_LEVEL

        m_objChart.InitializeChart()

        Dim m As Integer

        For m = 0 To m_objChart.NumberOfSeries - 1
            m_objChart.SeriesFormat(m) = "0"
        Next


        ' The handler below edits this table, not the copy, so chart edits reach the grid.
        my_dt = dg_table

        AddHandler DirectCast(m_objChart.ActiveChart, System.Windows.Forms.Control).MouseUp, AddressOf Me.ChangeChartValues

        m_objChart.ShowChart()

        Return True
    End Function

    ''' <summary>
    ''' Series i maps to grid column i+1, since column 0 is the day, and point j maps to grid row j.
    ''' The first enabled point whose formatted Y value differs from its cell is written back and
    ''' validated, so one mouse release takes at most one cell.
    ''' </summary>
    Private Sub ChangeChartValues(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        Dim current_chart As Dundas.Charting.WinControl.Chart = CType(sender, Dundas.Charting.WinControl.Chart)
        Dim found_value As Boolean = False

        For i As Integer = 0 To current_chart.Series.Count - 1

            If current_chart.Series.Item(i).Enabled Then
                Dim series_data As Dundas.Charting.WinControl.DataPointCollection = current_chart.Series.Item(i).Points

                For j As Integer = 0 To series_data.Count - 1
                    Dim current_point As Dundas.Charting.WinControl.DataPoint = series_data.Item(j)
                    Dim the_y_val() As Double = current_point.YValues
                    If my_dt(j, i + 1) <> String.Format("{0:" & Me.m_objChart.SeriesFormat(i) & "}", the_y_val(0)) Then
                        my_dt(j, i + 1) = String.Format("{0:" & Me.m_objChart.SeriesFormat(i) & "}", the_y_val(0))
                        ' Validation may revert or clamp the value or change other cells of the
                        ' row, so from here on the grid, not the chart, holds the values.
                        ValueValidation(j, i + 1, my_dt)
                        found_value = True
                        Exit For
                    End If
                Next
            End If

            If found_value Then Exit For
        Next

        ' Every point is rebuilt from the grid with X j+1, which also undoes any drag that
        ' validation rejected; the chart is repainted only when a value changed.
        For i As Integer = 0 To current_chart.Series.Count - 1
            For j As Integer = 0 To current_chart.Series.Item(i).Points.Count - 1
                Dim temp_point As New Dundas.Charting.WinControl.DataPoint(j + 1, CType(my_dt(j, i + 1), Double))
                current_chart.Series.Item(i).Points.Item(j) = temp_point

                If found_value Then current_chart.Invalidate()
            Next
        Next

    End Sub

    ''' <summary>
    ''' Two screen layouts are tried: an item btnSet on ToolStrip1 two parents above the grid, then
    ''' a Button cmdSetPoint on the grid's parent. Any exception during a lookup, such as a missing
    ''' control or a failed cast, leaves set_button Nothing.
    ''' </summary>
    Private Sub SetTheSetPointButton(ByVal dg_display As DalnoMex.datagridDisplay)
        Try
            set_button = DirectCast(dg_display.TheDataGrid.Parent.Parent.Controls("ToolStrip1"), ToolStrip).Items("btnSet")
        Catch ex As Exception
            set_button = Nothing
        End Try
        If set_button Is Nothing Then
            Try
                set_button = DirectCast(dg_display.TheDataGrid.Parent.Controls("cmdSetPoint"), Button)
            Catch ex As Exception
                set_button = Nothing
            End Try
        End If

    End Sub

End Class
