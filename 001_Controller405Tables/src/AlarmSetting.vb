' Moves a block of alarm settings between a conversion buffer, a private field structure and an
' editable two-column grid of labelled rows. CopyData fills or empties the structure field by
' field in one fixed order, and also reads the alarm mode from the related Sys_Alarm_Setting
' object. That mode then decides, in SetRowsAndColsNum, ConvertDataFromStructureToDataTable and
' UpdateStruct, whether the extra advanced rows exist. Grid conversion writes each parameter as
' label, shown value, key and row number, and records header, combo and one-decimal rows in lists
' that PrepareGridForDisplay applies later. UpdateStruct finds each value again by its key and
' converts it back into the structure.
Imports Ralsator
Imports DalnoMex.Utilities
Imports DalnoMex

''' <summary>
''' The overrides below share three pieces of state: the alarm mode, the parameter structure, and
''' the row lists filled during grid conversion.
''' </summary>
Public Class AlarmSetting
    Inherits SolnoLio.cPlatinumTable
    ''' <summary>
    ''' Set in InitializeTable. It stays Nothing if no related object has the type name
    ''' Sys_Alarm_Setting, and then reading AlarmMode in CopyData throws, which CopyData's handler
    ''' reports.
    ''' </summary>
    Private m_objSysAlarmSetting As Ralsator.Sys_Alarm_Setting
    ''' <summary>
    ''' Working copy of the parameters. CopyData moves it against the buffer, the grid conversion
    ''' reads it, and UpdateStruct writes grid values back into it.
    ''' </summary>
    Private m_objAlarmSettingParameters As AlarmSetting_Struct
    Private header_rows() As Byte
    ''' <summary>
    ''' Grid row numbers to style as section headers, stored in the order the headers are written,
    ''' at positions taken from m_intRowIndexForHeader.
    ''' </summary>
    Private header_rows_list As New List(Of Integer)
    Private Structure combo_def
        Dim grid_row As Integer
        Dim nof_combo_rows As Integer
        Dim type, name As String
    End Structure
    ''' <summary>
    ''' Holds the combo descriptors added by define_grid_cell_combo; PrepareGridForDisplay casts
    ''' each one to DalnoMex.combo_def.
    ''' </summary>
    Private combo_rows As New List(Of Object)
    ''' <summary>
    ''' Row numbers, boxed as Object, whose value cell gets a one-decimal format; they are unboxed
    ''' with CInt when applied.
    ''' </summary>
    Private Decimal_rows As New List(Of Object)
    ''' <summary>
    ''' Alarm mode value that turns on the advanced rows. Any other value, including the default 0
    ''' before CopyData runs, gives the basic 17-row layout.
    ''' </summary>
    Const ADVANCED As Byte = 1

    ''' <summary>
    ''' Assigned only at the end of CopyData, so the row count and the grid layout depend on
    ''' CopyData having run first.
    ''' </summary>
    Private m_intAlarmMode As Byte
    Private m_intRowIndexForCombo As Integer = 0
    ''' <summary>
    ''' Insert positions for header_rows_list and Decimal_rows. Each is advanced by increase
    ''' whenever a row is recorded, so the entries stay in row order.
    ''' </summary>
    Private m_intRowIndexForHeader As Integer = 0
    Private m_intRowIndexForDecimal As Integer = 0

    ''' <summary>
    ''' Sets the base-table command id, hides the grid's column header and enables sending. The
    ''' parameter structure itself is only created in InitializeTable.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.m_intTableCommandID = 59
        Me._ShowColumnsHeader = False
        Me.enable_send_to = True
    End Sub

    ''' <summary>
    ''' Fields follow the buffer layout walked by CopyData: bytes first, then Short, then UShort,
    ''' then the per-silo Low_Feed values, then the remaining Single values.
    ''' </summary>
    Private Class AlarmSetting_Struct
        Public Alarm_Reminder As Byte
        Public Alarm_test_day As Byte
        Public Feed_OverFlow_Delay_min As Byte
        Public Feed_OverFlow_Relay As Byte
        Public OverFlow_Light As Byte
        Public OverFlow_Delay As Byte
        Public OverFlow_ExDelay As Byte
        Public Shortage_Light As Byte
        Public Shortage_Delay As Byte
        Public Dry_Alarm_Relay() As Byte
        Public Dummy As Byte
        Public Alarm_Delay As Short
        Public Alarm_Test_Begin As Short
        Public Alarm_Test_Sec As Short
        Public Dry_Alarm_Delay As Short
        Public Low_Feed_Begin As Short
        Public Low_Feed_End As Short
        Public Day1_Curve As Short
        Public Day2_Curve As Short
        Public Shortage_Begin As Short
        Public Shortage_End As Short
        Public Scales_AlarmFrom As Short
        Public Scales_AlarmTo As Short
        Public OverFlow_At1 As UShort
        Public OverFlow_At2 As UShort
        Public OverFlow_At_Night As UShort
        Public Auger_Empty_Cond_Delay As UShort
        Public Auger_Empty_Alarm As UShort
        Public Shortage As UShort
        Public Fogger_Overflow As UShort
        Public Low_Feed() As Single
        Public Circuit_Temp As Single
        Public Sens_Low_Alarm_Diff As Single
        Public Sens_High_Alarm_Diff As Single
        Public Sens_Low_Temp_Limit As Single
        Public Sens_high_Temp_Limit As Single
        Public Sub New()
            ' ReDim with upper bound 3 gives four elements, indices 0 to 3, for both arrays;
            ' CopyData and the grid address Dry_Alarm_Relay(0) to (3) directly.
            ReDim Dry_Alarm_Relay(3)
            ReDim Low_Feed(3)
        End Sub
    End Class

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        ' The base call comes first so that _RelatedObjects is set before the scan.
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        For i = 0 To CType(_RelatedObjects, List(Of Object)).Count - 1
            ' Matching is by runtime type name; if several related objects match, the last one
            ' wins.
            Select Case CType(_RelatedObjects, List(Of Object))(i).GetType.Name
                Case "Sys_Alarm_Setting"
                    m_objSysAlarmSetting = DirectCast(CType(_RelatedObjects, List(Of Object))(i), Ralsator.Sys_Alarm_Setting)
            End Select
        Next
        ' A fresh structure is created on every initialization, so values from an earlier copy are
        ' discarded.
        m_objAlarmSettingParameters = New AlarmSetting_Struct
    End Sub
    ''' <summary>
    ''' Each ElementConverterA call uses j as the running buffer position, starting at 1. The same
    ''' call list serves both data directions, so the order of calls is the buffer layout:
    ''' inserting, removing or reordering one line shifts every later field. On failure a message
    ''' box is shown, and the fields after the failing one are left as they were.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Dim j As Integer = 1
        Try
            ElementConverterA(conv_buf, m_objAlarmSettingParameters.Alarm_Reminder, data_direction, j)
            ElementConverterA(conv_buf, m_objAlarmSettingParameters.Alarm_test_day, data_direction, j)
            ElementConverterA(conv_buf, m_objAlarmSettingParameters.Feed_OverFlow_Delay_min, data_direction, j)
            ElementConverterA(conv_buf, m_objAlarmSettingParameters.Feed_OverFlow_Relay, data_direction, j)
            ElementConverterA(conv_buf, m_objAlarmSettingParameters.OverFlow_Light, data_direction, j)
            ElementConverterA(conv_buf, m_objAlarmSettingParameters.OverFlow_Delay, data_direction, j)
            ElementConverterA(conv_buf, m_objAlarmSettingParameters.OverFlow_ExDelay, data_direction, j)
            ElementConverterA(conv_buf, m_objAlarmSettingParameters.Shortage_Light, data_direction, j)
            ElementConverterA(conv_buf, m_objAlarmSettingParameters.Shortage_Delay, data_direction, j)
            ElementConverterA(conv_buf, m_objAlarmSettingParameters.Dry_Alarm_Relay(0), data_direction, j)
            ElementConverterA(conv_buf, m_objAlarmSettingParameters.Dry_Alarm_Relay(1), data_direction, j)
            ElementConverterA(conv_buf, m_objAlarmSettingParameters.Dry_Alarm_Relay(2), data_direction, j)
            ElementConverterA(conv_buf, m_objAlarmSettingParameters.Dry_Alarm_Relay(3), data_direction, j)
            ' Dummy is converted like any other byte, which keeps the Short fields that follow at
            ' their buffer positions.
            ElementConverterA(conv_buf, m_objAlarmSettingParameters.Dummy, data_direction, j)

            ElementConverterA(conv_buf, m_objAlarmSettingParameters.Alarm_Delay, data_direction, j)
            ElementConverterA(conv_buf, m_objAlarmSettingParameters.Alarm_Test_Begin, data_direction, j)
            ElementConverterA(conv_buf, m_objAlarmSettingParameters.Alarm_Test_Sec, data_direction, j)
            ElementConverterA(conv_buf, m_objAlarmSettingParameters.Dry_Alarm_Delay, data_direction, j)
            ElementConverterA(conv_buf, m_objAlarmSettingParameters.Low_Feed_Begin, data_direction, j)
            ElementConverterA(conv_buf, m_objAlarmSettingParameters.Low_Feed_End, data_direction, j)
            ElementConverterA(conv_buf, m_objAlarmSettingParameters.Day1_Curve, data_direction, j)
            ElementConverterA(conv_buf, m_objAlarmSettingParameters.Day2_Curve, data_direction, j)
            ElementConverterA(conv_buf, m_objAlarmSettingParameters.Shortage_Begin, data_direction, j)
            ElementConverterA(conv_buf, m_objAlarmSettingParameters.Shortage_End, data_direction, j)
            ElementConverterA(conv_buf, m_objAlarmSettingParameters.Scales_AlarmFrom, data_direction, j)
            ElementConverterA(conv_buf, m_objAlarmSettingParameters.Scales_AlarmTo, data_direction, j)

            ElementConverterA(conv_buf, m_objAlarmSettingParameters.OverFlow_At1, data_direction, j)
            ElementConverterA(conv_buf, m_objAlarmSettingParameters.OverFlow_At2, data_direction, j)
            ElementConverterA(conv_buf, m_objAlarmSettingParameters.OverFlow_At_Night, data_direction, j)
            ElementConverterA(conv_buf, m_objAlarmSettingParameters.Auger_Empty_Cond_Delay, data_direction, j)
            ElementConverterA(conv_buf, m_objAlarmSettingParameters.Auger_Empty_Alarm, data_direction, j)
            ElementConverterA(conv_buf, m_objAlarmSettingParameters.Shortage, data_direction, j)
            ElementConverterA(conv_buf, m_objAlarmSettingParameters.Fogger_Overflow, data_direction, j)

            Dim k As Integer
            ' Only m_intNumberOfSilos entries are converted, so the size of this part of the
            ' buffer depends on the silo count.
            For k = 0 To m_intNumberOfSilos - 1
                ElementConverterA(conv_buf, m_objAlarmSettingParameters.Low_Feed(k), data_direction, j)
            Next

            ElementConverterA(conv_buf, m_objAlarmSettingParameters.Circuit_Temp, data_direction, j)
            ElementConverterA(conv_buf, m_objAlarmSettingParameters.Sens_Low_Alarm_Diff, data_direction, j)
            ElementConverterA(conv_buf, m_objAlarmSettingParameters.Sens_High_Alarm_Diff, data_direction, j)
            ElementConverterA(conv_buf, m_objAlarmSettingParameters.Sens_Low_Temp_Limit, data_direction, j)
            ElementConverterA(conv_buf, m_objAlarmSettingParameters.Sens_high_Temp_Limit, data_direction, j)

            ' Because the mode is read here, after the buffer work, it is refreshed on every copy
            ' in either direction.
            m_intAlarmMode = m_objSysAlarmSetting.AlarmMode

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Alarm Settings::CopyDataVer9")
        End Try
    End Sub

    ''' <summary>
    ''' Applies the layout recorded by ConvertDataFromStructureToDataTable, so it has to run after
    ''' that conversion. Column 0 becomes read-only labels, combo rows get ComboBox cells, header
    ''' rows are styled, and decimal rows get a one-place format. It returns True in every case.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Dim combo_row As DalnoMex.combo_def
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        Dim i As Integer
        ' All combo cells are created in one pass before any of their lists is filled in the next.
        For i = 0 To combo_rows.Count - 1

            combo_row = DirectCast(combo_rows(i), DalnoMex.combo_def)
            dg_display.CellPresentation(combo_row.grid_row, 1) = New DataGridViewComboBoxCell
        Next

        For i = 0 To combo_rows.Count - 1

            combo_row = DirectCast(combo_rows(i), DalnoMex.combo_def)
            ' The bound is inclusive. For a descriptor named PP_Yes_No with nof_combo_rows 1, the
            ' entries come from keys PP_Yes_No0 and PP_Yes_No1. These are the same keys used to
            ' write the value text, so the current value matches an entry.
            For j = 0 To combo_row.nof_combo_rows
                ' WeekDays entries use the enum member name rather than the number: key WeekDays_
                ' plus the name of j cast to WeekDays. This matches the text written for
                ' Alarm_test_day.
                If combo_row.name = "WeekDays" Then
                    dg_display.ComboCellList(combo_row.grid_row, 1) = Language($"{combo_row.name}_{CType(j, WeekDays).ToString}")
                Else
                    dg_display.ComboCellList(combo_row.grid_row, 1) = Language($"{combo_row.name}{j}")

                End If

            Next
        Next

        For i = 0 To header_rows_list.Count - 1
            dg_display.SetRowAsHeader(header_rows_list(i), 0)
        Next

        For i = 0 To Decimal_rows.Count - 1
            ' Only the value column is formatted; for example, OverFlow_At1 stored as 125 is shown
            ' as 12.5.
            dg_display.CellFormat(CInt(Decimal_rows(i)), 1) = "{0:0.0}"
        Next
        Return True
    End Function


    ''' <summary>
    ''' The basic layout is 17 rows: 2 loose rows plus header groups of 5, 4, 3 and 3. Advanced mode
    ''' adds 30 rows plus one per silo: feed 3+N, water overflow 10, shortage 6, bird scale 3, aux 6
    ''' and circuit breaker 2. With 4 silos the total is 48 + 4 - 1 = 51. Of the 5 columns, 2 are
    ''' displayed: label and value.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        MyBase.m_intTableTotalColumns = 5
        MyBase.m_intNumberOFColumnsToDisplay = 2

        MyBase.m_intTableTotalRows = 17
        If Me.m_intAlarmMode = ADVANCED Then
            MyBase.m_intTableTotalRows = 48
            MyBase.m_intTableTotalRows += Me.m_intNumberOfSilos - 1
        End If
    End Sub
    ''' <summary>
    ''' Each parameter row holds the translated label in column 0, the display value in column 1,
    ''' the parameter key in column 2 and its own row number in column 3. UpdateStruct later finds
    ''' rows by that key and uses the stored row number to read combo values from the display grid.
    ''' Header rows get only a label and an empty value, so no key lookup can land on them. The rows
    ''' written here must add up to SetRowsAndColsNum's counts.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)

        Dim fi As Integer = 0

        ' Running row index. The increase call on it is what moves to the next row, so each block
        ' writes its other cells before that call.
        Dim row_num As Integer = 0
        Try

            With dg_table

                .Item(row_num, 0, -1) = Language("AlarmSettingParameters.Alarm_Delay")
                .Item(row_num, 1, -1) = String.Format(CInt(Me.m_objAlarmSettingParameters.Alarm_Delay), "0")
                .Item(row_num, 2, -1) = "AlarmSettingParameters.Alarm_Delay"
                .Item(row_num, 3, -1) = increase(row_num)

                .Item(row_num, 0, -1) = Language("AlarmSettingParameters.Alarm_Reminder")
                .Item(row_num, 1, -1) = String.Format(Me.m_objAlarmSettingParameters.Alarm_Reminder, "0")
                .Item(row_num, 2, -1) = "AlarmSettingParameters.Alarm_Reminder"
                .Item(row_num, 3, -1) = increase(row_num)

                ' A header row is recorded at its current number first, then labelled, and the row
                ' advances at its empty value cell.
                Me.header_rows_list.Insert(increase(Me.m_intRowIndexForHeader), row_num)
                .Item(row_num, 0, -1) = Language($"AlarmSetting_SensorHeader")
                .Item(increase(row_num), 1, -1) = ""

                .Item(row_num, 0, -1) = Language("AlarmSettingParameters.Sens_Low_Temp_Limit")
                Dim ls_temp As String = TempToView(Me.m_objAlarmSettingParameters.Sens_Low_Temp_Limit, False)
                ' When the stored limit is zero and the unit is Fahrenheit, the cell shows 32.0,
                ' the Fahrenheit value of 0 °C, in place of TempToView's text.
                If Me.m_objAlarmSettingParameters.Sens_Low_Temp_Limit = 0 And Me.temp_unit = TempUnits.fahrenheit Then
                    ls_temp = "32.0"
                End If
                .Item(row_num, 1, -1) = ls_temp
                .Item(row_num, 2, -1) = "AlarmSettingParameters.Sens_Low_Temp_Limit"
                ' The row is registered before row_num advances, so the list gets this row's
                ' number and not the next one.
                Me.Decimal_rows.Insert(increase(Me.m_intRowIndexForDecimal), row_num)
                .Item(row_num, 3, -1) = increase(row_num)

                .Item(row_num, 0, -1) = Language("AlarmSettingParameters.Sens_high_Temp_Limit")
                .Item(row_num, 1, -1) = TempToView(Me.m_objAlarmSettingParameters.Sens_high_Temp_Limit, False)
                .Item(row_num, 2, -1) = "AlarmSettingParameters.Sens_high_Temp_Limit"
                Me.Decimal_rows.Insert(increase(Me.m_intRowIndexForDecimal), row_num)
                .Item(row_num, 3, -1) = increase(row_num)


                .Item(row_num, 0, -1) = Language("AlarmSettingParameters.Sens_Low_Alarm_Diff")
                .Item(row_num, 1, -1) = DiffToView(Me.m_objAlarmSettingParameters.Sens_Low_Alarm_Diff)
                .Item(row_num, 2, -1) = "AlarmSettingParameters.Sens_Low_Alarm_Diff"
                Me.Decimal_rows.Insert(increase(Me.m_intRowIndexForDecimal), row_num)
                .Item(row_num, 3, -1) = increase(row_num)

                .Item(row_num, 0, -1) = Language("AlarmSettingParameters.Sens_High_Alarm_Diff")
                .Item(row_num, 1, -1) = DiffToView(Me.m_objAlarmSettingParameters.Sens_High_Alarm_Diff)
                .Item(row_num, 2, -1) = "AlarmSettingParameters.Sens_High_Alarm_Diff"
                Me.Decimal_rows.Insert(increase(Me.m_intRowIndexForDecimal), row_num)
                .Item(row_num, 3, -1) = increase(row_num)

                Me.header_rows_list.Insert(increase(Me.m_intRowIndexForHeader), row_num)
                .Item(row_num, 0, -1) = Language($"AlarmSetting_AlarmTestHeader")
                .Item(increase(row_num), 1, -1) = ""

                .Item(row_num, 0, -1) = Language("AlarmSettingParameters.Alarm_Test_Begin")
                ' Time values are shown through FromNumToTime and parsed back with FromTimeToNum
                ' in UpdateStruct.
                .Item(row_num, 1, -1) = FromNumToTime(Me.m_objAlarmSettingParameters.Alarm_Test_Begin)
                .Item(row_num, 2, -1) = "AlarmSettingParameters.Alarm_Test_Begin"
                .Item(row_num, 3, -1) = increase(row_num)

                .Item(row_num, 0, -1) = Language("AlarmSettingParameters.Alarm_test_day")
                ' The value text is the translated name of the WeekDays member that the stored
                ' byte casts to, which matches one of the combo entries built in
                ' PrepareGridForDisplay.
                .Item(row_num, 1, -1) = Language($"WeekDays_{CType(Me.m_objAlarmSettingParameters.Alarm_test_day, WeekDays).ToString}")
                .Item(row_num, 2, -1) = "AlarmSettingParameters.Alarm_test_day"
                ' Combo rows store their row number directly and then advance inside the
                ' define_grid_cell_combo call, so the descriptor is created for this row.
                .Item(row_num, 3, -1) = row_num
                define_grid_cell_combo(increase(row_num), 7, "WeekDays", combo_rows, Nothing, Nothing)

                .Item(row_num, 0, -1) = Language("AlarmSettingParameters.Alarm_Test_Sec")
                .Item(row_num, 1, -1) = Me.m_objAlarmSettingParameters.Alarm_Test_Sec
                .Item(row_num, 2, -1) = "AlarmSettingParameters.Alarm_Test_Sec"
                .Item(row_num, 3, -1) = increase(row_num)

                Me.header_rows_list.Insert(increase(Me.m_intRowIndexForHeader), row_num)
                .Item(row_num, 0, -1) = Language($"AlarmSetting_AugerOverTimeHeader")
                .Item(increase(row_num), 1, -1) = ""

                .Item(row_num, 0, -1) = Language("AlarmSettingParameters.Feed_OverFlow_Delay_min")
                .Item(row_num, 1, -1) = Me.m_objAlarmSettingParameters.Feed_OverFlow_Delay_min
                .Item(row_num, 2, -1) = "AlarmSettingParameters.Feed_OverFlow_Delay_min"
                .Item(row_num, 3, -1) = increase(row_num)


                .Item(row_num, 0, -1) = Language("AlarmSettingParameters.Feed_OverFlow_Relay")
                ' The value text key is the combo name followed by the stored byte; for example,
                ' value 0 gives AlarmSetting_FeederOffDuringOvertime_Combo0.
                .Item(row_num, 1, -1) = Language($"AlarmSetting_FeederOffDuringOvertime_Combo{Me.m_objAlarmSettingParameters.Feed_OverFlow_Relay}")
                .Item(row_num, 2, -1) = "AlarmSettingParameters.Feed_OverFlow_Relay"
                .Item(row_num, 3, -1) = row_num
                define_grid_cell_combo(increase(row_num), 2, $"AlarmSetting_FeederOffDuringOvertime_Combo", combo_rows, Nothing, Nothing)

                Me.header_rows_list.Insert(increase(Me.m_intRowIndexForHeader), row_num)
                .Item(row_num, 0, -1) = Language($"AlarmSetting_AugerEmptyAlarm")
                .Item(increase(row_num), 1, -1) = ""

                .Item(row_num, 0, -1) = Language("AlarmSettingParameters.Auger_Empty_Cond_Delay")
                .Item(row_num, 1, -1) = Me.m_objAlarmSettingParameters.Auger_Empty_Cond_Delay
                .Item(row_num, 2, -1) = "AlarmSettingParameters.Auger_Empty_Cond_Delay"
                .Item(row_num, 3, -1) = increase(row_num)

                .Item(row_num, 0, -1) = Language("AlarmSettingParameters.Auger_Empty_Alarm")
                .Item(row_num, 1, -1) = Me.m_objAlarmSettingParameters.Auger_Empty_Alarm
                .Item(row_num, 2, -1) = "AlarmSettingParameters.Auger_Empty_Alarm"
                .Item(row_num, 3, -1) = increase(row_num)
            End With


            ' Advanced rows continue from the row after the last basic one, using the same
            ' row-list counters.
            If Me.m_intAlarmMode = ADVANCED Then
                ConvertDataForAdvancedMode(dg_table, row_num)
            End If

            ' Runs only once every row, basic and advanced, has been written.
            UpdateHelpArray(dg_table)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "BirdInventory::UpdateDataGridVer1")
        End Try

    End Sub
    ''' <summary>
    ''' row_num is ByVal, so advancing it here leaves the caller's counter unchanged; nothing after
    ''' this call in the caller reads that counter.
    ''' </summary>
    Private Sub ConvertDataForAdvancedMode(ByRef dg_table As DalnoMex.datagridTable, ByVal row_num As Integer)
        With dg_table
            Me.header_rows_list.Insert(increase(Me.m_intRowIndexForHeader), row_num)
            .Item(row_num, 0, -1) = Language($"AlarmSetting_FeedHeader")
            .Item(increase(row_num), 1, -1) = ""

            .Item(row_num, 0, -1) = Language("AlarmSettingParameters.Low_Feed_Begin")
            .Item(row_num, 1, -1) = FromNumToTime(Me.m_objAlarmSettingParameters.Low_Feed_Begin)
            .Item(row_num, 2, -1) = "AlarmSettingParameters.Low_Feed_Begin"
            .Item(row_num, 3, -1) = increase(row_num)

            .Item(row_num, 0, -1) = Language("AlarmSettingParameters.Low_Feed_End")
            .Item(row_num, 1, -1) = FromNumToTime(Me.m_objAlarmSettingParameters.Low_Feed_End)
            .Item(row_num, 2, -1) = "AlarmSettingParameters.Low_Feed_End"
            .Item(row_num, 3, -1) = increase(row_num)

            ' One limit row per silo. The label's # is replaced by the 1-based silo number and the
            ' key gets the same suffix, so silo index 0 gives key
            ' AlarmSettingParameters.Low_FeedLimit1. UpdateStructAdvancedMode looks the rows up by
            ' the same rule.
            For i = 0 To Me.m_intNumberOfSilos - 1
                .Item(row_num, 0, -1) = Language("AlarmSettingParameters.Low_FeedLimit").ToString.Replace("#", (1 + i).ToString)
                .Item(row_num, 1, -1) = WeightToView(Me.m_objAlarmSettingParameters.Low_Feed(i), True)
                .Item(row_num, 2, -1) = $"AlarmSettingParameters.Low_FeedLimit{1 + i}"
                .Item(row_num, 3, -1) = increase(row_num)
            Next

            Me.header_rows_list.Insert(increase(Me.m_intRowIndexForHeader), row_num)
            .Item(row_num, 0, -1) = Language($"AlarmSetting_WaterOverFlowHeader")
            .Item(increase(row_num), 1, -1) = ""

            .Item(row_num, 0, -1) = Language("AlarmSettingParameters.OverFlow_Light")
            .Item(row_num, 1, -1) = Language($"PP_Yes_No{Me.m_objAlarmSettingParameters.OverFlow_Light}")
            .Item(row_num, 2, -1) = "AlarmSettingParameters.OverFlow_Light"
            .Item(row_num, 3, -1) = row_num
            ' Yes/No combo whose entries come from keys PP_Yes_No0 and PP_Yes_No1, matching the
            ' value text written just above.
            define_grid_cell_combo(increase(row_num), 1, "PP_Yes_No", combo_rows, Nothing, Nothing)

            .Item(row_num, 0, -1) = Language("AlarmSettingParameters.Day1_Curve")
            .Item(row_num, 1, -1) = Me.m_objAlarmSettingParameters.Day1_Curve
            .Item(row_num, 2, -1) = "AlarmSettingParameters.Day1_Curve"
            .Item(row_num, 3, -1) = increase(row_num)


            .Item(row_num, 0, -1) = Language("AlarmSettingParameters.OverFlow_At1")
            ' Stored in tenths: divided by 10 for display and multiplied by 10 again in
            ' UpdateStructAdvancedMode, so 125 round-trips as 12.5. The row also goes into
            ' Decimal_rows for the one-place format.
            .Item(row_num, 1, -1) = Me.m_objAlarmSettingParameters.OverFlow_At1 / 10
            .Item(row_num, 2, -1) = "AlarmSettingParameters.OverFlow_At1"
            Me.Decimal_rows.Insert(increase(Me.m_intRowIndexForDecimal), row_num)
            .Item(row_num, 3, -1) = increase(row_num)

            .Item(row_num, 0, -1) = Language("AlarmSettingParameters.Day2_Curve")
            .Item(row_num, 1, -1) = Me.m_objAlarmSettingParameters.Day2_Curve
            .Item(row_num, 2, -1) = "AlarmSettingParameters.Day2_Curve"
            .Item(row_num, 3, -1) = increase(row_num)

            .Item(row_num, 0, -1) = Language("AlarmSettingParameters.OverFlow_At2")
            .Item(row_num, 1, -1) = Me.m_objAlarmSettingParameters.OverFlow_At2 / 10
            .Item(row_num, 2, -1) = "AlarmSettingParameters.OverFlow_At2"
            Me.Decimal_rows.Insert(increase(Me.m_intRowIndexForDecimal), row_num)
            .Item(row_num, 3, -1) = increase(row_num)

            .Item(row_num, 0, -1) = Language("AlarmSettingParameters.OverFlow_At_Night")
            .Item(row_num, 1, -1) = Me.m_objAlarmSettingParameters.OverFlow_At_Night / 10
            .Item(row_num, 2, -1) = "AlarmSettingParameters.OverFlow_At_Night"
            Me.Decimal_rows.Insert(increase(Me.m_intRowIndexForDecimal), row_num)
            .Item(row_num, 3, -1) = increase(row_num)

            .Item(row_num, 0, -1) = Language("AlarmSettingParameters.OverFlow_Delay")
            .Item(row_num, 1, -1) = Me.m_objAlarmSettingParameters.OverFlow_Delay
            .Item(row_num, 2, -1) = "AlarmSettingParameters.OverFlow_Delay"
            .Item(row_num, 3, -1) = increase(row_num)

            .Item(row_num, 0, -1) = Language("AlarmSettingParameters.OverFlow_ExDelay")
            .Item(row_num, 1, -1) = Me.m_objAlarmSettingParameters.OverFlow_ExDelay
            .Item(row_num, 2, -1) = "AlarmSettingParameters.OverFlow_ExDelay"
            .Item(row_num, 3, -1) = increase(row_num)


            .Item(row_num, 0, -1) = Language("AlarmSettingParameters.Fogger_Overflow")
            ' Same tenths scaling and one-decimal format as the OverFlow_At values.
            .Item(row_num, 1, -1) = Me.m_objAlarmSettingParameters.Fogger_Overflow / 10
            .Item(row_num, 2, -1) = "AlarmSettingParameters.Fogger_Overflow"
            Me.Decimal_rows.Insert(increase(Me.m_intRowIndexForDecimal), row_num)
            .Item(row_num, 3, -1) = increase(row_num)

            Me.header_rows_list.Insert(increase(Me.m_intRowIndexForHeader), row_num)
            .Item(row_num, 0, -1) = Language($"AlarmSetting_WaterShortageHeader")
            .Item(increase(row_num), 1, -1) = ""

            .Item(row_num, 0, -1) = Language("AlarmSettingParameters.Shortage_Begin")
            .Item(row_num, 1, -1) = FromNumToTime(Me.m_objAlarmSettingParameters.Shortage_Begin)
            .Item(row_num, 2, -1) = "AlarmSettingParameters.Shortage_Begin"
            .Item(row_num, 3, -1) = increase(row_num)

            .Item(row_num, 0, -1) = Language("AlarmSettingParameters.Shortage_End")
            .Item(row_num, 1, -1) = FromNumToTime(Me.m_objAlarmSettingParameters.Shortage_End)
            .Item(row_num, 2, -1) = "AlarmSettingParameters.Shortage_End"
            .Item(row_num, 3, -1) = increase(row_num)

            .Item(row_num, 0, -1) = Language("AlarmSettingParameters.Shortage_Light")
            .Item(row_num, 1, -1) = Language($"PP_Yes_No{Me.m_objAlarmSettingParameters.Shortage_Light}")
            .Item(row_num, 2, -1) = "AlarmSettingParameters.Shortage_Light"
            .Item(row_num, 3, -1) = row_num
            define_grid_cell_combo(increase(row_num), 1, "PP_Yes_No", combo_rows, Nothing, Nothing)

            .Item(row_num, 0, -1) = Language("AlarmSettingParameters.Shortage")
            ' Tenths again; UpdateStructAdvancedMode converts the cell to Single before
            ' multiplying it back by 10.
            .Item(row_num, 1, -1) = Me.m_objAlarmSettingParameters.Shortage / 10
            .Item(row_num, 2, -1) = "AlarmSettingParameters.Shortage"
            Me.Decimal_rows.Insert(increase(Me.m_intRowIndexForDecimal), row_num)
            .Item(row_num, 3, -1) = increase(row_num)

            .Item(row_num, 0, -1) = Language("AlarmSettingParameters.Shortage_Delay")
            .Item(row_num, 1, -1) = Me.m_objAlarmSettingParameters.Shortage_Delay
            .Item(row_num, 2, -1) = "AlarmSettingParameters.Shortage_Delay"
            .Item(row_num, 3, -1) = increase(row_num)

            Me.header_rows_list.Insert(increase(Me.m_intRowIndexForHeader), row_num)
            .Item(row_num, 0, -1) = Language($"AlarmSetting_BirdScaleHeader")
            .Item(increase(row_num), 1, -1) = ""

            .Item(row_num, 0, -1) = Language("AlarmSettingParameters.Scales_AlarmFrom")
            .Item(row_num, 1, -1) = FromNumToTime(Me.m_objAlarmSettingParameters.Scales_AlarmFrom)
            .Item(row_num, 2, -1) = "AlarmSettingParameters.Scales_AlarmFrom"
            .Item(row_num, 3, -1) = increase(row_num)

            .Item(row_num, 0, -1) = Language("AlarmSettingParameters.Scales_AlarmTo")
            .Item(row_num, 1, -1) = FromNumToTime(Me.m_objAlarmSettingParameters.Scales_AlarmTo)
            .Item(row_num, 2, -1) = "AlarmSettingParameters.Scales_AlarmTo"
            .Item(row_num, 3, -1) = increase(row_num)


            Me.header_rows_list.Insert(increase(Me.m_intRowIndexForHeader), row_num)
            .Item(row_num, 0, -1) = Language($"AlarmSetting_AuxHeader")
            .Item(increase(row_num), 1, -1) = ""

            ' The four relay rows are written one by one, one per array element, each with its own
            ' key suffix _0 to _3.
            .Item(row_num, 0, -1) = Language("AlarmSettingParameters.Dry_Alarm_Relay_0")
            .Item(row_num, 1, -1) = Me.m_objAlarmSettingParameters.Dry_Alarm_Relay(0)
            .Item(row_num, 2, -1) = "AlarmSettingParameters.Dry_Alarm_Relay_0"
            .Item(row_num, 3, -1) = increase(row_num)
            .Item(row_num, 0, -1) = Language("AlarmSettingParameters.Dry_Alarm_Relay_1")
            .Item(row_num, 1, -1) = Me.m_objAlarmSettingParameters.Dry_Alarm_Relay(1)
            .Item(row_num, 2, -1) = "AlarmSettingParameters.Dry_Alarm_Relay_1"
            .Item(row_num, 3, -1) = increase(row_num)
            .Item(row_num, 0, -1) = Language("AlarmSettingParameters.Dry_Alarm_Relay_2")
            .Item(row_num, 1, -1) = Me.m_objAlarmSettingParameters.Dry_Alarm_Relay(2)
            .Item(row_num, 2, -1) = "AlarmSettingParameters.Dry_Alarm_Relay_2"
            .Item(row_num, 3, -1) = increase(row_num)
            .Item(row_num, 0, -1) = Language("AlarmSettingParameters.Dry_Alarm_Relay_3")
            .Item(row_num, 1, -1) = Me.m_objAlarmSettingParameters.Dry_Alarm_Relay(3)
            .Item(row_num, 2, -1) = "AlarmSettingParameters.Dry_Alarm_Relay_3"
            .Item(row_num, 3, -1) = increase(row_num)

            .Item(row_num, 0, -1) = Language("AlarmSettingParameters.Dry_Alarm_Delay")
            .Item(row_num, 1, -1) = Me.m_objAlarmSettingParameters.Dry_Alarm_Delay
            .Item(row_num, 2, -1) = "AlarmSettingParameters.Dry_Alarm_Delay"
            .Item(row_num, 3, -1) = increase(row_num)

            Me.header_rows_list.Insert(increase(Me.m_intRowIndexForHeader), row_num)
            .Item(row_num, 0, -1) = Language($"AlarmSetting_CircuitBreakerHeader")
            .Item(increase(row_num), 1, -1) = ""

            .Item(row_num, 0, -1) = Language("AlarmSettingParameters.Circuit_Temp")
            ' Shown through TempToView like the sensor limits and read back with TempToTransmit.
            .Item(row_num, 1, -1) = TempToView(Me.m_objAlarmSettingParameters.Circuit_Temp, False)
            .Item(row_num, 2, -1) = "AlarmSettingParameters.Circuit_Temp"
            Me.Decimal_rows.Insert(increase(Me.m_intRowIndexForDecimal), row_num)
            .Item(row_num, 3, -1) = increase(row_num)
        End With

    End Sub

    ''' <summary>
    ''' Tests a value against Utilities.SearchedValue. Strings compare case-insensitively, combo
    ''' descriptors compare by grid_row, and anything else uses late-bound equality. Dispatch is on
    ''' the runtime type name, so only those exact names reach the first two branches.
    ''' </summary>
    Private Function FindValueIndexInArray(ByVal s As Object) As Boolean
        Select Case s.GetType.Name
            Case "String"
                If s.ToLower = Utilities.SearchedValue.ToLower Then
                    Return True
                End If

            Case "combo_def"
                If CType(s, DalnoMex.combo_def).grid_row = Utilities.SearchedValue Then
                    Return True
                End If
            Case Else
                If s = Utilities.SearchedValue Then
                    Return True
                End If

        End Select
        Return False
    End Function
    ''' <summary>
    ''' Selects every row whose key matches param_name and takes the one at param_index, returning
    ''' its value cell and passing back its stored row number. With no match, indexing the empty
    ''' result throws, which UpdateStruct's handler turns into AbortTransmit.
    ''' </summary>
    Private Function GetValueFromGridByName(ByVal dg_table As datagridTable, ByVal param_name As String, Optional ByVal param_index As Integer = 0, Optional ByRef param_row_number As Integer = 0) As Object
        Dim rvalue As Object = Nothing
        Dim dr() As DataRow
        dr = dg_table.GetDataTable.Select("Column3='" & param_name & "'")
        rvalue = dr(param_index).Item(1)
        param_row_number = CInt(dr(param_index).Item(3))
        Return rvalue
    End Function
    ''' <summary>
    ''' Same lookup, returning only the row number kept in column 3; it is used to read combo
    ''' selections from the display grid.
    ''' </summary>
    Private Function GetRowNumFromGridByName(ByVal dg_table As datagridTable, ByVal param_name As String, Optional param_index As Integer = 0) As Object
        Dim rvalue As Object = Nothing
        Dim dr() As DataRow
        dr = dg_table.GetDataTable.Select("Column3='" & param_name & "'")
        rvalue = dr(param_index).Item(3)
        Return rvalue
    End Function
    ''' <summary>
    ''' Reverses the grid conversion. Plain rows are read from the data table by key and passed
    ''' through the transmit converters. Combo rows are read from dg_display at their stored row,
    ''' because the table's value column holds translated label text. Any failure shows a message
    ''' and sets AbortTransmit, and fields already assigned before the failure keep their new
    ''' values.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Try
            Me.m_objAlarmSettingParameters.Alarm_Delay = GetValueFromGridByName(dg_table, "AlarmSettingParameters.Alarm_Delay")
            Me.m_objAlarmSettingParameters.Alarm_Reminder = GetValueFromGridByName(dg_table, "AlarmSettingParameters.Alarm_Reminder")
            Me.m_objAlarmSettingParameters.Sens_Low_Temp_Limit = TempToTransmit(GetValueFromGridByName(dg_table, "AlarmSettingParameters.Sens_Low_Temp_Limit"))
            Me.m_objAlarmSettingParameters.Sens_high_Temp_Limit = TempToTransmit(GetValueFromGridByName(dg_table, "AlarmSettingParameters.Sens_high_Temp_Limit"))

            Me.m_objAlarmSettingParameters.Sens_Low_Alarm_Diff = DiffToTransmit(GetValueFromGridByName(dg_table, "AlarmSettingParameters.Sens_Low_Alarm_Diff"))
            Me.m_objAlarmSettingParameters.Sens_High_Alarm_Diff = DiffToTransmit(GetValueFromGridByName(dg_table, "AlarmSettingParameters.Sens_High_Alarm_Diff"))

            Me.m_objAlarmSettingParameters.Alarm_Test_Begin = FromTimeToNum(GetValueFromGridByName(dg_table, "AlarmSettingParameters.Alarm_Test_Begin"))
            Me.m_objAlarmSettingParameters.Alarm_test_day = dg_display.Item(GetRowNumFromGridByName(dg_table, "AlarmSettingParameters.Alarm_test_day"), 1)
            Me.m_objAlarmSettingParameters.Alarm_Test_Sec = GetValueFromGridByName(dg_table, "AlarmSettingParameters.Alarm_Test_Sec")
            Me.m_objAlarmSettingParameters.Feed_OverFlow_Delay_min = GetValueFromGridByName(dg_table, "AlarmSettingParameters.Feed_OverFlow_Delay_min")
            Me.m_objAlarmSettingParameters.Feed_OverFlow_Relay = dg_display.Item(GetRowNumFromGridByName(dg_table, "AlarmSettingParameters.Feed_OverFlow_Relay"), 1)

            Me.m_objAlarmSettingParameters.Auger_Empty_Cond_Delay = CShort(GetValueFromGridByName(dg_table, "AlarmSettingParameters.Auger_Empty_Cond_Delay"))
            Me.m_objAlarmSettingParameters.Auger_Empty_Alarm = CShort(GetValueFromGridByName(dg_table, "AlarmSettingParameters.Auger_Empty_Alarm"))


            ' Advanced fields are read back only in advanced mode, because their keys exist only
            ' when the advanced rows were built.
            If Me.m_intAlarmMode = ADVANCED Then
                UpdateStructAdvancedMode(dg_table, dg_display, AbortTransmit)


            End If


        Catch ex As Exception
            MessageBox.Show(ex.Message, "AlarmSetting::UpdateStructVer9")
            AbortTransmit = True
        End Try
    End Sub

    ''' <summary>
    ''' Exceptions raised here reach UpdateStruct's handler, which shows the message and sets
    ''' AbortTransmit.
    ''' </summary>
    Private Sub UpdateStructAdvancedMode(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Me.m_objAlarmSettingParameters.Low_Feed_Begin = FromTimeToNum(GetValueFromGridByName(dg_table, "AlarmSettingParameters.Low_Feed_Begin"))
        Me.m_objAlarmSettingParameters.Low_Feed_End = FromTimeToNum(GetValueFromGridByName(dg_table, "AlarmSettingParameters.Low_Feed_End"))

        ' The loop bound and key suffix must match those used in ConvertDataForAdvancedMode, or
        ' the lookup finds no row.
        For i = 0 To Me.m_intNumberOfSilos - 1
            Me.m_objAlarmSettingParameters.Low_Feed(i) = WeightToTransmit(GetValueFromGridByName(dg_table, $"AlarmSettingParameters.Low_FeedLimit{(1 + i).ToString}"))
        Next

        Me.m_objAlarmSettingParameters.OverFlow_Light = dg_display.Item(GetRowNumFromGridByName(dg_table, "AlarmSettingParameters.OverFlow_Light"), 1)
        Me.m_objAlarmSettingParameters.Day1_Curve = GetValueFromGridByName(dg_table, "AlarmSettingParameters.Day1_Curve")
        ' Scaled back from tenths; for example, 12.5 entered in the grid becomes 125.
        Me.m_objAlarmSettingParameters.OverFlow_At1 = CShort(GetValueFromGridByName(dg_table, "AlarmSettingParameters.OverFlow_At1") * 10)
        Me.m_objAlarmSettingParameters.Day2_Curve = GetValueFromGridByName(dg_table, "AlarmSettingParameters.Day2_Curve")
        Me.m_objAlarmSettingParameters.OverFlow_At2 = CShort(GetValueFromGridByName(dg_table, "AlarmSettingParameters.OverFlow_At2") * 10)
        Me.m_objAlarmSettingParameters.OverFlow_At_Night = CShort(GetValueFromGridByName(dg_table, "AlarmSettingParameters.OverFlow_At_Night") * 10)
        Me.m_objAlarmSettingParameters.OverFlow_Delay = GetValueFromGridByName(dg_table, "AlarmSettingParameters.OverFlow_Delay")
        Me.m_objAlarmSettingParameters.OverFlow_ExDelay = GetValueFromGridByName(dg_table, "AlarmSettingParameters.OverFlow_ExDelay")
        Me.m_objAlarmSettingParameters.Fogger_Overflow = CShort(GetValueFromGridByName(dg_table, "AlarmSettingParameters.Fogger_Overflow") * 10)

        Me.m_objAlarmSettingParameters.Shortage_Begin = FromTimeToNum(GetValueFromGridByName(dg_table, "AlarmSettingParameters.Shortage_Begin"))
        Me.m_objAlarmSettingParameters.Shortage_End = FromTimeToNum(GetValueFromGridByName(dg_table, "AlarmSettingParameters.Shortage_End"))
        Me.m_objAlarmSettingParameters.Shortage_Light = dg_display.Item(GetRowNumFromGridByName(dg_table, "AlarmSettingParameters.Shortage_Light"), 1)
        ' The cell is converted to Single before scaling, so an entry of 3.5 becomes 35.
        Me.m_objAlarmSettingParameters.Shortage = CUShort(CSng(GetValueFromGridByName(dg_table, "AlarmSettingParameters.Shortage")) * 10)
        Me.m_objAlarmSettingParameters.Shortage_Delay = GetValueFromGridByName(dg_table, "AlarmSettingParameters.Shortage_Delay")


        Me.m_objAlarmSettingParameters.Scales_AlarmFrom = FromTimeToNum(GetValueFromGridByName(dg_table, "AlarmSettingParameters.Scales_AlarmFrom"))
        Me.m_objAlarmSettingParameters.Scales_AlarmTo = FromTimeToNum(GetValueFromGridByName(dg_table, "AlarmSettingParameters.Scales_AlarmTo"))

        Me.m_objAlarmSettingParameters.Dry_Alarm_Relay(0) = GetValueFromGridByName(dg_table, "AlarmSettingParameters.Dry_Alarm_Relay_0")
        Me.m_objAlarmSettingParameters.Dry_Alarm_Relay(1) = GetValueFromGridByName(dg_table, "AlarmSettingParameters.Dry_Alarm_Relay_1")
        Me.m_objAlarmSettingParameters.Dry_Alarm_Relay(2) = GetValueFromGridByName(dg_table, "AlarmSettingParameters.Dry_Alarm_Relay_2")
        Me.m_objAlarmSettingParameters.Dry_Alarm_Relay(3) = GetValueFromGridByName(dg_table, "AlarmSettingParameters.Dry_Alarm_Relay_3")
        Me.m_objAlarmSettingParameters.Dry_Alarm_Delay = GetValueFromGridByName(dg_table, "AlarmSettingParameters.Dry_Alarm_Delay")
        ' Circuit_Temp goes through TempToTransmit, the counterpart of the TempToView call used
        ' when its row was written.
        Me.m_objAlarmSettingParameters.Circuit_Temp = TempToTransmit(GetValueFromGridByName(dg_table, "AlarmSettingParameters.Circuit_Temp"))

    End Sub
End Class
