' Shows and edits an alarm-settings record as a two-column grid of labelled rows. InitializeTable
' finds the Sys_Alarm_Setting object among the related objects and creates an empty parameter
' record. CopyData moves that record to or from conv_buf field by field and takes the alarm mode
' from Sys_Alarm_Setting. SetRowsAndColsNum and ConvertDataFromStructureToDataTable use that mode
' to size and fill the table, recording header, combo and one-decimal rows that
' PrepareGridForDisplay later applies to the display grid. UpdateStruct reads edited values back
' by each row's key name, undoing the unit and time conversions before storing them in the record.
Imports Ralsator
Imports Ralsator.cFoodConvert
Imports Ralsator.Enums
Imports DalnoMex
Imports SolnoLio
Imports System.Windows.Forms

''' <summary>
''' Holds one alarm-settings record; when the mode equals ADVANCED, feed, auxiliary and
''' circuit-breaker sections follow the basic rows.
''' </summary>
Public Class AlarmSetting
    Inherits cPlatinumTable

#Region "class variables"
    ''' <summary>
    ''' Related object picked out by InitializeTable; CopyData reads AlarmMode from it after the
    ''' buffer fields.
    ''' </summary>
    Private m_objSysAlarmSetting As Sys_Alarm_Setting
    ''' <summary>
    ''' Record mirrored to and from conv_buf; the grid is built from it, and UpdateStruct writes
    ''' edits back into it.
    ''' </summary>
    Private m_objAlarmSettingParameters As AlarmSetting_Struct
    Private header_rows() As Byte
    ''' <summary>
    ''' Grid row numbers of section headers, filled during conversion and marked as headers in
    ''' PrepareGridForDisplay.
    ''' </summary>
    Private header_rows_list As New List(Of Integer)
    ''' <summary>
    ''' DalnoMex.combo_def entries added by define_grid_cell_combo during conversion; each one turns
    ''' column 1 of its row into a drop-down list.
    ''' </summary>
    Private combo_rows As New List(Of Object)
    ''' <summary>
    ''' Row numbers whose value cell is formatted with one decimal place: the temperatures and
    ''' differences.
    ''' </summary>
    Private Decimal_rows As New List(Of Object)

    ''' <summary>
    ''' AlarmMode value that adds the advanced rows in SetRowsAndColsNum, in the conversion and in
    ''' UpdateStruct.
    ''' </summary>
    Private Const ADVANCED As Byte = 1

#End Region

#Region "class Properties"


#End Region

#Region "Class Structs"

    ''' <summary>
    ''' Field order matches the order in which CopyData walks conv_buf, so adding or moving a field
    ''' must be done in both places. Dry_Alarm_Relay and Low_Feed each have indices 0 to 3.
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
        Public Dry_Alarm_Relay(3) As Byte
        Public Dummy As Byte
        Public Alarm_Delay As Int16
        Public Alarm_Test_Begin As Int16
        Public Alarm_Test_Sec As Int16
        Public Dry_Alarm_Delay As Int16
        Public Low_Feed_Begin As Int16
        Public Low_Feed_End As Int16
        Public Day1_Curve As Int16
        Public Day2_Curve As Int16
        Public Shortage_Begin As Int16
        Public Shortage_End As Int16
        Public Scales_AlarmFrom As Int16
        Public Scales_AlarmTo As Int16
        Public OverFlow_At1 As UInt16
        Public OverFlow_At2 As UInt16
        Public OverFlow_At_Night As UInt16
        Public Auger_Empty_Cond_Delay As UInt16
        Public Auger_Empty_Alarm As UInt16
        Public Shortage As UInt16
        Public Fogger_Overflow As UInt16
        Public Low_Feed(3) As Single
        Public Circuit_Temp As Single
        Public Sens_Low_Alarm_Diff As Single
        Public Sens_High_Alarm_Diff As Single
        Public Sens_Low_Temp_Limit As Single
        Public Sens_high_Temp_Limit As Single
    End Class

    Private Structure combo_def
        Dim grid_row As Integer
        Dim nof_combo_rows As Integer
        Dim type As String
        Dim name As String
    End Structure

#End Region

    ''' <summary>
    ''' Set only in CopyData, so row counting, conversion and UpdateStruct all see the mode of the
    ''' last successful copy; it is 0 until then.
    ''' </summary>
    Private m_intAlarmMode As Byte
    ''' <summary>
    ''' Running insert positions for the three row lists. Each is advanced after every insert, so it
    ''' stays equal to its list's length and new row numbers are appended in grid order.
    ''' </summary>
    Private m_intRowIndexForCombo As Integer = 0
    Private m_intRowIndexForHeader As Integer = 0
    Private m_intRowIndexForDecimal As Integer = 0

#Region "class functions"

    ''' <summary>
    ''' Presets base-table values before InitializeTable runs: the command ID, hidden column headers
    ''' and send_to enabled.
    ''' </summary>
    Public Sub New()
        m_intTableCommandID = 59
        _ShowColumnsHeader = False
        enable_send_to = True
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        Dim i As Int32
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' Related objects are matched by runtime type name. If several match, the last one wins;
        ' if none does, m_objSysAlarmSetting stays Nothing.
        For i = 0 To DirectCast(_RelatedObjects, List(Of Object)).Count - 1
            Select Case DirectCast(_RelatedObjects, List(Of Object))(i).[GetType]().Name
                Case "Sys_Alarm_Setting"
                    m_objSysAlarmSetting = DirectCast(DirectCast(_RelatedObjects, List(Of Object))(i), Sys_Alarm_Setting)
            End Select
        Next
        ' Each initialization starts from a new record with every field zero, so values from an
        ' earlier copy are dropped.
        m_objAlarmSettingParameters = New AlarmSetting_Struct()
    End Sub

    Public Overrides Sub CopyData(data_direction As DataDirection)
        ' Every call below shares this one pos, which starts at 1, so a field's place in conv_buf
        ' depends on all the calls before it.
        Dim pos As Integer = 1

        ' Older table versions copy nothing: the record and the alarm mode keep their previous
        ' values.
        If (Table_Version >= 9) Then
            Try
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Alarm_Reminder, data_direction, pos)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Alarm_test_day, data_direction, pos)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Feed_OverFlow_Delay_min, data_direction, pos)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Feed_OverFlow_Relay, data_direction, pos)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.OverFlow_Light, data_direction, pos)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.OverFlow_Delay, data_direction, pos)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.OverFlow_ExDelay, data_direction, pos)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Shortage_Light, data_direction, pos)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Shortage_Delay, data_direction, pos)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Dry_Alarm_Relay(0), data_direction, pos)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Dry_Alarm_Relay(1), data_direction, pos)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Dry_Alarm_Relay(2), data_direction, pos)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Dry_Alarm_Relay(3), data_direction, pos)
                ' Dummy keeps its slot in the sequence; removing this call would shift every field
                ' that follows.
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Dummy, data_direction, pos)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Alarm_Delay, data_direction, pos)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Alarm_Test_Begin, data_direction, pos)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Alarm_Test_Sec, data_direction, pos)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Dry_Alarm_Delay, data_direction, pos)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Low_Feed_Begin, data_direction, pos)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Low_Feed_End, data_direction, pos)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Day1_Curve, data_direction, pos)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Day2_Curve, data_direction, pos)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Shortage_Begin, data_direction, pos)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Shortage_End, data_direction, pos)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Scales_AlarmFrom, data_direction, pos)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Scales_AlarmTo, data_direction, pos)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.OverFlow_At1, data_direction, pos)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.OverFlow_At2, data_direction, pos)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.OverFlow_At_Night, data_direction, pos)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Auger_Empty_Cond_Delay, data_direction, pos)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Auger_Empty_Alarm, data_direction, pos)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Shortage, data_direction, pos)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Fogger_Overflow, data_direction, pos)
                ' Only the first m_intNumberOfSilos feed limits are transferred, so the place of
                ' Circuit_Temp and later fields depends on the silo count. With 2 silos,
                ' Low_Feed(2) and Low_Feed(3) are left untouched.
                For i As Int32 = 0 To m_intNumberOfSilos - 1
                    Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Low_Feed(i), data_direction, pos)
                Next
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Circuit_Temp, data_direction, pos)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Sens_Low_Alarm_Diff, data_direction, pos)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Sens_High_Alarm_Diff, data_direction, pos)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Sens_Low_Temp_Limit, data_direction, pos)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Sens_high_Temp_Limit, data_direction, pos)
                ' The mode is taken only after every field has been copied; an exception earlier
                ' leaves the previous mode in place, and the message box is the only report.
                m_intAlarmMode = m_objSysAlarmSetting.AlarmMode
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Alarm Settings::CopyDataVer9")
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Applies the lists filled by ConvertDataFromStructureToDataTable, so it has to run after it;
    ''' before that the lists are empty, and only the alignment and the read-only column are set.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        '-----define combo's
        Dim l As Integer
        Dim row As DalnoMex.combo_def
        ' Column 1 of each registered row becomes a combo cell before any item list is filled.
        For l = 0 To combo_rows.Count - 1
            row = CType(combo_rows(l), DalnoMex.combo_def)
            dg_display.CellPresentation(row.grid_row, 1) = New DataGridViewComboBoxCell
        Next

        For l = 0 To combo_rows.Count - 1
            row = CType(combo_rows(l), DalnoMex.combo_def)
            Dim j As Int32 = 0
            ' The loop is inclusive: a combo_def with nof_combo_rows n gets items 0 through n,
            ' which is n+1 entries.
            For i As Integer = 0 To row.nof_combo_rows
                ' Weekday items use the WeekDays member name as the key suffix, matching the text
                ' the conversion writes for Alarm_test_day. Other combos use the number, matching,
                ' for example, the Feed_OverFlow_Relay text.
                If (row.name = "WeekDays") Then
                    dg_display.ComboCellList(row.grid_row, 1) = Language(row.name & "_" & CType(i, WeekDays).ToString())
                Else
                    dg_display.ComboCellList(row.grid_row, 1) = Language(row.name & CStr(i))
                End If
            Next

        Next
        For l = 0 To header_rows_list.Count - 1
            dg_display.SetRowAsHeader(header_rows_list(l), 0)
        Next
        For l = 0 To Decimal_rows.Count - 1
            ' With the format {0:0.0}, a value of 20 shows as 20.0.
            dg_display.CellFormat(CInt(Decimal_rows(l)), 1) = "{0:0.0}"
        Next
        Return True
    End Function

#Region "Create table data "

    ''' <summary>
    ''' The counts equal the rows the conversion writes. Basic mode has 13 value rows and 4 headers,
    ''' which makes 17. Advanced mode adds 3 headers, Low_Feed_Begin/End, 4 relays, Dry_Alarm_Delay,
    ''' Circuit_Temp and one row per silo, so 28 plus the silo count: 32 rows with 4 silos. The mode
    ''' comes from CopyData, so CopyData must run first.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        ' Columns 0 to 3 are written here (label, value, key name, row number); only the first two
        ' are displayed.
        m_intTableTotalColumns = 5
        m_intNumberOFColumnsToDisplay = 2
        m_intTableTotalRows = 17

        If m_intAlarmMode = ADVANCED Then
            m_intTableTotalRows = 29
            m_intTableTotalRows += m_intNumberOfSilos - 1
        End If
    End Sub

    ''' <summary>
    ''' Each data row gets the translated label in column 0, the value in column 1, a fixed key in
    ''' column 2 that UpdateStruct searches for, and its own row number in column 3.
    ''' Utilities.increase(row_num) supplies that number and moves row_num on to the next row.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim ColIndex As Integer = 0
        Dim row_num As Integer = 0

        Try


            With dg_table
                .Item(row_num, 0, -1) = Language("AlarmSettingParameters.Alarm_Delay")
                ' The number's text is passed as the format string, so the cell simply receives
                ' that number as text.
                .Item(row_num, 1, -1) = String.Format(CStr(m_objAlarmSettingParameters.Alarm_Delay), "0")
                .Item(row_num, 2, -1) = "AlarmSettingParameters.Alarm_Delay"
                .Item(row_num, 3, -1) = Utilities.increase(row_num)

                .Item(row_num, 0, -1) = Language("AlarmSettingParameters.Alarm_Reminder")
                .Item(row_num, 1, -1) = String.Format(m_objAlarmSettingParameters.Alarm_Reminder, "0")
                .Item(row_num, 2, -1) = "AlarmSettingParameters.Alarm_Reminder"
                .Item(row_num, 3, -1) = Utilities.increase(row_num)

                ' Header rows get only a label and an empty value, with no key written, so the
                ' lookups in UpdateStruct never match them.
                header_rows_list.Insert(Utilities.increase(m_intRowIndexForHeader), row_num)
                .Item(row_num, 0, -1) = Language("AlarmSetting_SensorHeader")
                .Item(Utilities.increase(row_num), 1, -1) = ""

                .Item(row_num, 0, -1) = Language("AlarmSettingParameters.Sens_Low_Temp_Limit")
                Dim t_temp As String = TempToView(m_objAlarmSettingParameters.Sens_Low_Temp_Limit, False)
                ' A stored 0 shown in Fahrenheit is written as the literal 32.0 (0 °C in
                ' Fahrenheit) in place of TempToView's result.
                If (m_objAlarmSettingParameters.Sens_Low_Temp_Limit = 0 And temp_unit = TempUnits.Fahrenheit) Then
                    t_temp = "32.0"
                End If
                .Item(row_num, 1, -1) = t_temp
                .Item(row_num, 2, -1) = "AlarmSettingParameters.Sens_Low_Temp_Limit"
                ' The row is registered for one-decimal display before row_num advances, so the
                ' list receives this row's number.
                Decimal_rows.Insert(Utilities.increase(m_intRowIndexForDecimal), row_num)
                .Item(row_num, 3, -1) = Utilities.increase(row_num)

                .Item(row_num, 0, -1) = Language("AlarmSettingParameters.Sens_high_Temp_Limit")
                .Item(row_num, 1, -1) = TempToView(m_objAlarmSettingParameters.Sens_high_Temp_Limit, False)
                .Item(row_num, 2, -1) = "AlarmSettingParameters.Sens_high_Temp_Limit"
                Decimal_rows.Insert(Utilities.increase(m_intRowIndexForDecimal), row_num)
                .Item(row_num, 3, -1) = Utilities.increase(row_num)

                .Item(row_num, 0, -1) = Language("AlarmSettingParameters.Sens_Low_Alarm_Diff")
                ' Differences go through DiffToView rather than TempToView; UpdateStruct reverses
                ' them with DiffToTransmit.
                .Item(row_num, 1, -1) = DiffToView(m_objAlarmSettingParameters.Sens_Low_Alarm_Diff)
                .Item(row_num, 2, -1) = "AlarmSettingParameters.Sens_Low_Alarm_Diff"
                Decimal_rows.Insert(Utilities.increase(m_intRowIndexForDecimal), row_num)
                .Item(row_num, 3, -1) = Utilities.increase(row_num)

                .Item(row_num, 0, -1) = Language("AlarmSettingParameters.Sens_High_Alarm_Diff")
                .Item(row_num, 1, -1) = DiffToView(m_objAlarmSettingParameters.Sens_High_Alarm_Diff)
                .Item(row_num, 2, -1) = "AlarmSettingParameters.Sens_High_Alarm_Diff"
                Decimal_rows.Insert(Utilities.increase(m_intRowIndexForDecimal), row_num)
                .Item(row_num, 3, -1) = Utilities.increase(row_num)

                header_rows_list.Insert(Utilities.increase(m_intRowIndexForHeader), row_num)
                .Item(row_num, 0, -1) = Language("AlarmSetting_AlarmTestHeader")
                .Item(Utilities.increase(row_num), 1, -1) = ""

                .Item(row_num, 0, -1) = Language("AlarmSettingParameters.Alarm_Test_Begin")
                ' Times are shown via FromNumToTime and read back with FromTimeToNum in
                ' UpdateStruct.
                .Item(row_num, 1, -1) = Utilities.FromNumToTime(m_objAlarmSettingParameters.Alarm_Test_Begin)
                .Item(row_num, 2, -1) = "AlarmSettingParameters.Alarm_Test_Begin"
                .Item(row_num, 3, -1) = Utilities.increase(row_num)

                .Item(row_num, 0, -1) = Language("AlarmSettingParameters.Alarm_test_day")
                ' The day byte is cast to WeekDays, and its member name builds the language key,
                ' the same key the combo list uses, so the shown text matches one combo item.
                .Item(row_num, 1, -1) = Language("WeekDays_" & CStr(CType(m_objAlarmSettingParameters.Alarm_test_day, WeekDays).ToString))
                .Item(row_num, 2, -1) = "AlarmSettingParameters.Alarm_test_day"
                ' Column 3 gets row_num directly here, because increase is used in the combo
                ' registration below, which receives the same row number.
                .Item(row_num, 3, -1) = row_num
                Utilities.define_grid_cell_combo(Utilities.increase(row_num), 7, "WeekDays", combo_rows, Nothing, Nothing)

                .Item(row_num, 0, -1) = Language("AlarmSettingParameters.Alarm_Test_Sec")
                .Item(row_num, 1, -1) = m_objAlarmSettingParameters.Alarm_Test_Sec
                .Item(row_num, 2, -1) = "AlarmSettingParameters.Alarm_Test_Sec"
                .Item(row_num, 3, -1) = Utilities.increase(row_num)

                header_rows_list.Insert(Utilities.increase(m_intRowIndexForHeader), row_num)
                .Item(row_num, 0, -1) = Language("AlarmSetting_AugerOverTimeHeader")
                .Item(Utilities.increase(row_num), 1, -1) = ""

                .Item(row_num, 0, -1) = Language("AlarmSettingParameters.Feed_OverFlow_Delay_min")
                .Item(row_num, 1, -1) = m_objAlarmSettingParameters.Feed_OverFlow_Delay_min
                .Item(row_num, 2, -1) = "AlarmSettingParameters.Feed_OverFlow_Delay_min"
                .Item(row_num, 3, -1) = Utilities.increase(row_num)

                .Item(row_num, 0, -1) = Language("AlarmSettingParameters.Feed_OverFlow_Relay")
                ' The relay byte is appended to the combo key; for example, 1 gives the key ending
                ' in _Combo1, matching item 1 in the combo list.
                .Item(row_num, 1, -1) = Language("AlarmSetting_FeederOffDuringOvertime_Combo" & CStr(m_objAlarmSettingParameters.Feed_OverFlow_Relay))
                .Item(row_num, 2, -1) = "AlarmSettingParameters.Feed_OverFlow_Relay"
                .Item(row_num, 3, -1) = row_num
                Utilities.define_grid_cell_combo(Utilities.increase(row_num), 2, "AlarmSetting_FeederOffDuringOvertime_Combo", combo_rows, Nothing, Nothing)

                header_rows_list.Insert(Utilities.increase(m_intRowIndexForHeader), row_num)
                .Item(row_num, 0, -1) = Language("AlarmSetting_AugerEmptyAlarm")
                .Item(Utilities.increase(row_num), 1, -1) = ""

                .Item(row_num, 0, -1) = Language("AlarmSettingParameters.Auger_Empty_Cond_Delay")
                .Item(row_num, 1, -1) = m_objAlarmSettingParameters.Auger_Empty_Cond_Delay
                .Item(row_num, 2, -1) = "AlarmSettingParameters.Auger_Empty_Cond_Delay"
                .Item(row_num, 3, -1) = Utilities.increase(row_num)

                .Item(row_num, 0, -1) = Language("AlarmSettingParameters.Auger_Empty_Alarm")
                .Item(row_num, 1, -1) = m_objAlarmSettingParameters.Auger_Empty_Alarm
                .Item(row_num, 2, -1) = "AlarmSettingParameters.Auger_Empty_Alarm"
                .Item(row_num, 3, -1) = Utilities.increase(row_num)

            End With
            ' Advanced rows continue numbering from the row after Auger_Empty_Alarm.
            If (Me.m_intAlarmMode = ADVANCED) Then
                ConvertDataForAdvancedMode(dg_table, row_num)
            End If

            ' Runs only after every row, basic and advanced, is in place.
            UpdateHelpArray(dg_table)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "BirdInventory::UpdateDataGridVer1")
        End Try
    End Sub

    ''' <summary>
    ''' row_num is passed by value, so numbering continues here without changing the caller's
    ''' counter; the rows added here make up the advanced part of the count in SetRowsAndColsNum.
    ''' </summary>
    Private Sub ConvertDataForAdvancedMode(ByRef dg_table As datagridTable, ByVal row_num As Integer)
        With dg_table
            header_rows_list.Insert(Utilities.increase(m_intRowIndexForHeader), row_num)
            .Item(row_num, 0, -1) = Language("AlarmSetting_FeedHeader")
            .Item(Utilities.increase(row_num), 1, -1) = ""

            .Item(row_num, 0, -1) = Language("AlarmSettingParameters.Low_Feed_Begin")
            .Item(row_num, 1, -1) = Utilities.FromNumToTime(m_objAlarmSettingParameters.Low_Feed_Begin)
            .Item(row_num, 2, -1) = "AlarmSettingParameters.Low_Feed_Begin"
            .Item(row_num, 3, -1) = Utilities.increase(row_num)

            .Item(row_num, 0, -1) = Language("AlarmSettingParameters.Low_Feed_End")
            .Item(row_num, 1, -1) = Utilities.FromNumToTime(m_objAlarmSettingParameters.Low_Feed_End)
            .Item(row_num, 2, -1) = "AlarmSettingParameters.Low_Feed_End"
            .Item(row_num, 3, -1) = Utilities.increase(row_num)

            For i As Integer = 0 To m_intNumberOfSilos - 1
                ' The label's # becomes the 1-based silo number, and the key gets the same suffix.
                ' For example, silo index 0 gives the key AlarmSettingParameters.Low_FeedLimit1,
                ' which UpdateStructAdvancedMode looks up.
                .Item(row_num, 0, -1) = Language("AlarmSettingParameters.Low_FeedLimit").ToString().Replace("#", (i + 1).ToString())
                .Item(row_num, 1, -1) = WeightToView(m_objAlarmSettingParameters.Low_Feed(i), True)
                .Item(row_num, 2, -1) = "AlarmSettingParameters.Low_FeedLimit" & (i + 1).ToString()
                .Item(row_num, 3, -1) = Utilities.increase(row_num)
            Next

            header_rows_list.Insert(Utilities.increase(m_intRowIndexForHeader), row_num)
            .Item(row_num, 0, -1) = Language("AlarmSetting_AuxHeader")
            .Item(Utilities.increase(row_num), 1, -1) = ""

            .Item(row_num, 0, -1) = Language("AlarmSettingParameters.Dry_Alarm_Relay_0")
            ' Relay bytes are shown as plain numbers, not combos, and are read back with a Byte
            ' conversion.
            .Item(row_num, 1, -1) = m_objAlarmSettingParameters.Dry_Alarm_Relay(0)
            .Item(row_num, 2, -1) = "AlarmSettingParameters.Dry_Alarm_Relay_0"
            .Item(row_num, 3, -1) = Utilities.increase(row_num)

            .Item(row_num, 0, -1) = Language("AlarmSettingParameters.Dry_Alarm_Relay_1")
            .Item(row_num, 1, -1) = m_objAlarmSettingParameters.Dry_Alarm_Relay(1)
            .Item(row_num, 2, -1) = "AlarmSettingParameters.Dry_Alarm_Relay_1"
            .Item(row_num, 3, -1) = Utilities.increase(row_num)

            .Item(row_num, 0, -1) = Language("AlarmSettingParameters.Dry_Alarm_Relay_2")
            .Item(row_num, 1, -1) = m_objAlarmSettingParameters.Dry_Alarm_Relay(2)
            .Item(row_num, 2, -1) = "AlarmSettingParameters.Dry_Alarm_Relay_2"
            .Item(row_num, 3, -1) = Utilities.increase(row_num)

            .Item(row_num, 0, -1) = Language("AlarmSettingParameters.Dry_Alarm_Relay_3")
            .Item(row_num, 1, -1) = m_objAlarmSettingParameters.Dry_Alarm_Relay(3)
            .Item(row_num, 2, -1) = "AlarmSettingParameters.Dry_Alarm_Relay_3"
            .Item(row_num, 3, -1) = Utilities.increase(row_num)

            .Item(row_num, 0, -1) = Language("AlarmSettingParameters.Dry_Alarm_Delay")
            .Item(row_num, 1, -1) = m_objAlarmSettingParameters.Dry_Alarm_Delay
            .Item(row_num, 2, -1) = "AlarmSettingParameters.Dry_Alarm_Delay"
            .Item(row_num, 3, -1) = Utilities.increase(row_num)

            header_rows_list.Insert(Utilities.increase(m_intRowIndexForHeader), row_num)
            .Item(row_num, 0, -1) = Language("AlarmSetting_CircuitBreakerHeader")
            .Item(Utilities.increase(row_num), 1, -1) = ""

            .Item(row_num, 0, -1) = Language("AlarmSettingParameters.Circuit_Temp")
            ' Circuit_Temp goes through TempToView without the Fahrenheit zero override used for
            ' Sens_Low_Temp_Limit.
            .Item(row_num, 1, -1) = TempToView(m_objAlarmSettingParameters.Circuit_Temp, False)
            .Item(row_num, 2, -1) = "AlarmSettingParameters.Circuit_Temp"
            Decimal_rows.Insert(Utilities.increase(m_intRowIndexForDecimal), row_num)
            .Item(row_num, 3, -1) = Utilities.increase(row_num)
        End With
    End Sub

    ''' <summary>
    ''' Compares s with Utilities.SearchedValue according to s's runtime type name: strings ignore
    ''' case, combo_def entries compare their grid_row, and anything else uses late-bound equality.
    ''' </summary>
    Private Function FindValueIndexInArray(ByVal s As Object) As Boolean
        Dim t As String = s.GetType().Name
        Select Case t
            Case "String"
                If (s.ToLower() = Utilities.SearchedValue.ToLower()) Then
                    Return True
                End If
            Case "combo_def"
                Dim t_combo As DalnoMex.combo_def = CType(s, DalnoMex.combo_def)
                If (t_combo.grid_row = Utilities.SearchedValue) Then
                    Return True
                End If
            Case Else
                If (s = Utilities.SearchedValue) Then
                    Return True
                End If
        End Select

        Return False

    End Function

    Private Function GetValueFromGridByName(ByVal dg_table As datagridTable, ByVal param_name As String, Optional ByVal param_index As Integer = 0, Optional ByRef param_row_number As Integer = 0) As Object
        ' Filters on the key text that the conversion writes in column index 2. Each key is
        ' written once per conversion, so param_index 0 picks that row.
        Dim selectedrows() As DataRow = dg_table.GetDataTable.Select("Column3='" & param_name & "'")
        Dim t_value As Object = Nothing
        ' With no matching row the array is empty and indexing it throws; inside UpdateStruct that
        ' becomes a message box and AbortTransmit.
        t_value = selectedrows(param_index)(1)
        ' The row number from column 3 is handed back through the ByRef parameter.
        param_row_number = CInt(selectedrows(param_index)(3))
        Return t_value
    End Function

    ''' <summary>
    ''' Same lookup, returning only the row number; UpdateStruct uses it to read combo rows from the
    ''' display grid.
    ''' </summary>
    Private Function GetRowNumFromGridByName(ByVal dg_table As datagridTable, ByVal param_name As String, Optional ByVal param_index As Integer = 0) As Object
        Dim selectedrows() As DataRow = dg_table.GetDataTable.Select("Column3='" & param_name & "'")
        Dim t_value As Object = Nothing
        t_value = selectedrows(param_index)(3)
        Return t_value
    End Function
#End Region

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        ' A conversion failure stops at that field. Fields before it already hold the new
        ' values, later ones keep the old; the message box reports it and AbortTransmit is set.
        Try
            ' Every key read in this block is written by the basic part of the conversion, so
            ' these lookups find their rows in either mode.
            m_objAlarmSettingParameters.Alarm_Delay = CType(GetValueFromGridByName(dg_table, "AlarmSettingParameters.Alarm_Delay"), Int16)
            m_objAlarmSettingParameters.Alarm_Reminder = CType(GetValueFromGridByName(dg_table, "AlarmSettingParameters.Alarm_Reminder"), Byte)
            ' Temperatures, and the differences below, are converted back from the display unit
            ' before they are stored.
            m_objAlarmSettingParameters.Sens_Low_Temp_Limit = TempToTransmit(CSng(GetValueFromGridByName(dg_table, "AlarmSettingParameters.Sens_Low_Temp_Limit")))
            m_objAlarmSettingParameters.Sens_high_Temp_Limit = TempToTransmit(CSng(GetValueFromGridByName(dg_table, "AlarmSettingParameters.Sens_high_Temp_Limit")))

            m_objAlarmSettingParameters.Sens_Low_Alarm_Diff = DiffToTransmit(CSng(GetValueFromGridByName(dg_table, "AlarmSettingParameters.Sens_Low_Alarm_Diff")))
            m_objAlarmSettingParameters.Sens_High_Alarm_Diff = DiffToTransmit(CSng(GetValueFromGridByName(dg_table, "AlarmSettingParameters.Sens_High_Alarm_Diff")))
            m_objAlarmSettingParameters.Alarm_Test_Begin = Utilities.FromTimeToNum(CStr(GetValueFromGridByName(dg_table, "AlarmSettingParameters.Alarm_Test_Begin")))
            ' The data table holds translated text for combo rows, so the value is read from the
            ' display grid's cell at the row number kept in column 3 and converted to Byte.
            m_objAlarmSettingParameters.Alarm_test_day = CType(dg_display.Item(CInt(GetRowNumFromGridByName(dg_table, "AlarmSettingParameters.Alarm_test_day")), 1), Byte)
            m_objAlarmSettingParameters.Alarm_Test_Sec = CType(GetValueFromGridByName(dg_table, "AlarmSettingParameters.Alarm_Test_Sec"), Int16)
            m_objAlarmSettingParameters.Feed_OverFlow_Delay_min = CType(GetValueFromGridByName(dg_table, "AlarmSettingParameters.Feed_OverFlow_Delay_min"), Byte)
            m_objAlarmSettingParameters.Feed_OverFlow_Relay = CType(dg_display.Item(CInt(GetRowNumFromGridByName(dg_table, "AlarmSettingParameters.Feed_OverFlow_Relay")), 1), Byte)
            ' The value is converted straight to UInt16, so a negative value fails
            ' CUShort.
            m_objAlarmSettingParameters.Auger_Empty_Cond_Delay = CUShort(GetValueFromGridByName(dg_table, "AlarmSettingParameters.Auger_Empty_Cond_Delay"))
            m_objAlarmSettingParameters.Auger_Empty_Alarm = CUShort(GetValueFromGridByName(dg_table, "AlarmSettingParameters.Auger_Empty_Alarm"))

            ' The advanced keys exist only if the grid was built in advanced mode. The same mode
            ' field drives both steps, so it must not change between building the grid and
            ' updating.
            If (Me.m_intAlarmMode = ADVANCED) Then
                UpdateStructAdvancedMode(dg_table, dg_display, AbortTransmit)
            End If


        Catch ex As Exception
            MessageBox.Show(ex.Message, "AlarmSetting::UpdateStructVer9")
            AbortTransmit = True
        End Try
    End Sub

    ''' <summary>
    ''' Failures here are not caught locally. They propagate to UpdateStruct's handler, which shows
    ''' them and sets AbortTransmit; fields already assigned keep their new values.
    ''' </summary>
    Private Sub UpdateStructAdvancedMode(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        m_objAlarmSettingParameters.Low_Feed_Begin = Utilities.FromTimeToNum(CStr(GetValueFromGridByName(dg_table, "AlarmSettingParameters.Low_Feed_Begin")))
        m_objAlarmSettingParameters.Low_Feed_End = Utilities.FromTimeToNum(CStr(GetValueFromGridByName(dg_table, "AlarmSettingParameters.Low_Feed_End")))

        ' Reads one limit per silo through the numbered keys written in
        ' ConvertDataForAdvancedMode, converting back from the display weight unit with
        ' WeightToTransmit.
        For i As Integer = 0 To m_intNumberOfSilos - 1
            m_objAlarmSettingParameters.Low_Feed(i) = WeightToTransmit(CSng(GetValueFromGridByName(dg_table, "AlarmSettingParameters.Low_FeedLimit" & (i + 1).ToString())))
        Next

        m_objAlarmSettingParameters.Dry_Alarm_Relay(0) = CType(GetValueFromGridByName(dg_table, "AlarmSettingParameters.Dry_Alarm_Relay_0"), Byte)
        m_objAlarmSettingParameters.Dry_Alarm_Relay(1) = CType(GetValueFromGridByName(dg_table, "AlarmSettingParameters.Dry_Alarm_Relay_1"), Byte)
        m_objAlarmSettingParameters.Dry_Alarm_Relay(2) = CType(GetValueFromGridByName(dg_table, "AlarmSettingParameters.Dry_Alarm_Relay_2"), Byte)
        m_objAlarmSettingParameters.Dry_Alarm_Relay(3) = CType(GetValueFromGridByName(dg_table, "AlarmSettingParameters.Dry_Alarm_Relay_3"), Byte)

        m_objAlarmSettingParameters.Dry_Alarm_Delay = CType(GetValueFromGridByName(dg_table, "AlarmSettingParameters.Dry_Alarm_Delay"), Int16)
        m_objAlarmSettingParameters.Circuit_Temp = TempToTransmit(CSng(GetValueFromGridByName(dg_table, "AlarmSettingParameters.Circuit_Temp")))
    End Sub


#End Region

End Class
