' Shows a controller's alarm settings as a two-column grid of names and values, and writes the
' edited values back. CopyData moves the AlarmSetting_Struct fields to or from conv_buf in a fixed
' order and takes the alarm mode from the related Sys_Alarm_Setting object.
' ConvertDataFromStructureToDataTable then writes the rows, giving each a key string, and records
' which rows are headers, combo cells or one-decimal cells. PrepareGridForDisplay turns those
' records into grid styling, and UpdateStruct reads each value back by its key into the same
' struct. The alarm mode and m_enumPlatinumType decide which rows exist, and SetRowsAndColsNum
' must count exactly the rows the conversion writes.
#Region " IMPORTS "

Imports System.Data.OleDb
Imports System.Threading.Thread
Imports DalnoMex
Imports DalnoMex.CommandControl
Imports DalnoMex.Utilities
Imports DalnoMex.TransferProtocol

#End Region

''' <summary>
''' Each data row carries a key string in Col2Variable, and UpdateStruct finds its value only
''' through that key. A row added to the conversion therefore needs the same key in the update path
''' and one more row in SetRowsAndColsNum. The three row lists are filled during conversion and read
''' afterwards by PrepareGridForDisplay.
''' </summary>
Public Class AlarmSetting
    Inherits cPlatinumProTable

#Region "Variables"

    ''' <summary>
    ''' Found by runtime type name in InitializeTable. CopyData reads its AlarmMode, which decides
    ''' whether the advanced rows are built and read back.
    ''' </summary>
    Private m_objSysAlarmSetting As Sys_Alarm_Setting
    ''' <summary>
    ''' The one parameter instance shared by every method: CopyData fills or drains it, the
    ''' conversion displays it and UpdateStruct overwrites it from the grid.
    ''' </summary>
    Private m_objAlarmSettingParameters As AlarmSetting_Struct
    Private header_rows As Byte()
    ''' <summary>
    ''' Row indices of the section header rows, appended during conversion and styled as headers in
    ''' PrepareGridForDisplay.
    ''' </summary>
    Private header_rows_list As New List(Of Integer)
    ''' <summary>
    ''' Entries added by define_grid_cell_combo during conversion; PrepareGridForDisplay reads each
    ''' one back as DalnoMex.combo_def.
    ''' </summary>
    Private combo_rows As New List(Of Object)
    ''' <summary>
    ''' Row indices whose value cell is shown with one decimal place: temperatures, temperature
    ''' differences, the circuit temperature and the values kept in tenths.
    ''' </summary>
    Private Decimal_rows As New List(Of Object)

    ''' <summary>
    ''' Alarm mode value that adds the feed, water, bird scale, aux and circuit breaker sections;
    ''' any other mode shows only the basic rows.
    ''' </summary>
    Const ADVANCED As Byte = 1

    Private m_intAlarmMode As Byte
    Private m_intRowIndexForCombo As Integer = 0
    ''' <summary>
    ''' Insert positions for header_rows_list and Decimal_rows. Each Insert passes increase(counter)
    ''' and so lands at the list's end, which keeps the recorded rows in ascending order.
    ''' </summary>
    Private m_intRowIndexForHeader As Integer = 0
    Private m_intRowIndexForDecimal As Integer = 0

#End Region

#Region "Initializations"

    Private Structure combo_def
        Dim grid_row As Integer
        Dim nof_combo_rows As Integer
        Dim type As String
        Dim name As String
    End Structure

    ''' <summary>
    ''' Holds every setting in the form exchanged through conv_buf. It is a class, so the With
    ''' blocks in UpdateStruct change the shared instance in place. Times are stored as numbers
    ''' converted with FromNumToTime and FromTimeToNum. OverFlow_At1, OverFlow_At2,
    ''' OverFlow_At_Night, Fogger_Overflow and Shortage hold ten times the value shown.
    ''' </summary>
    Private Class AlarmSetting_Struct
        Public Alarm_Delay As Short
        Public Alarm_Reminder As Byte
        Public Alarm_test_day As Byte 'PROTOCOL_Platinum_UI.Application_App.WeekDays
        Public Alarm_Test_Begin As Short 'PROTOCOL_Platinum_UI.Application_App.DaysTime
        Public Alarm_Test_Sec As Short
        Public Feed_OverFlow_Delay_min As Byte
        Public Feed_OverFlow_Relay As Byte
        Public OverFlow_Light As Byte
        Public OverFlow_Delay As Byte
        Public OverFlow_ExDelay As Byte 'enum PROTOCOL_Platinum_UI.Application_App.PP_Delay_Diff_Settings
        Public Dry_Alarm_Delay As Short
        ''' <summary>
        ''' Four entries, indices 0 to 3; when m_enumPlatinumType is 1103 only the first two are
        ''' shown and updated.
        ''' </summary>
        Public Dry_Alarm_Relay(3) As Byte
        ''' <summary>
        ''' Four per-silo limits, indices 0 to 3. CopyData and both advanced-mode loops index them
        ''' up to m_intNumberOfSilos - 1, so that count must not exceed four.
        ''' </summary>
        Public Low_Feed(3) As Single
        Public Low_Feed_Begin As Short
        Public Low_Feed_End As Short
        Public Day1_Curve As Short
        Public Day2_Curve As Short
        Public OverFlow_At1 As UInt16
        Public OverFlow_At2 As UInt16
        Public OverFlow_At_Night As UInt16

        Public Shortage_Light As Byte
        Public Shortage_Delay As Byte
        Public Shortage_Begin As Short
        Public Shortage_End As Short
        Public Shortage As UInt16

        Public Scales_AlarmFrom As Short
        Public Scales_AlarmTo As Short
        Public Auger_Empty_Cond_Delay As UInt16
        Public Auger_Empty_Alarm As UInt16
        Public Circuit_Temp As Single


        Public Sens_Low_Alarm_Diff As Single
        Public Sens_High_Alarm_Diff As Single
        Public Sens_Low_Temp_Limit As Single
        Public Sens_high_Temp_Limit As Single
        Public Fogger_Overflow As UInt16
        ''' <summary>
        ''' Never shown in the grid; it is converted only so that the fields after it in conv_buf
        ''' keep their positions.
        ''' </summary>
        Public Dummy As Byte
    End Class

#End Region

#Region "Properties"

#End Region

    Public Sub New()
        MyBase.New()
        m_intTableCommandID = 59
        _ShowColumnsHeader = False
        enable_send_to = True
    End Sub

    ''' <summary>
    ''' When several related objects match the type name, the last one wins. When none matches, the
    ''' field stays Nothing, and the AlarmMode read at the end of CopyData then throws into that
    ''' method's catch.
    ''' </summary>
    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        For i As Integer = 0 To CType(_RelatedObjects, List(Of Object)).Count - 1
            Select Case CType(_RelatedObjects, List(Of Object)).Item(i).GetType.Name
                Case NameOf(Sys_Alarm_Setting)
                    m_objSysAlarmSetting = CType(_RelatedObjects, List(Of Object)).Item(i)
            End Select
        Next i
        ' A new parameter object is made on every initialization, so all values are zero until
        ' CopyData loads them.
        m_objAlarmSettingParameters = New AlarmSetting_Struct
    End Sub

    Public Overrides Sub CopyData(data_direction As DalnoMex.DataDirection)
        ' Every call below receives the same c as the running buffer position. The call order
        ' therefore is the buffer layout, and inserting, removing or reordering a line shifts
        ' every field after it.
        Dim c As Integer = 1

        Try
            ' Layout: fourteen Byte fields (including the four relays and Dummy), then twelve
            ' Short fields, then seven UInt16 fields, then one Single per silo and five more
            ' Single values.
            DalnoMex.Utilities.ElementConverterA(Me.conv_buf, Me.m_objAlarmSettingParameters.Alarm_Reminder, data_direction, c)
            DalnoMex.Utilities.ElementConverterA(Me.conv_buf, Me.m_objAlarmSettingParameters.Alarm_test_day, data_direction, c)
            DalnoMex.Utilities.ElementConverterA(Me.conv_buf, Me.m_objAlarmSettingParameters.Feed_OverFlow_Delay_min, data_direction, c)
            DalnoMex.Utilities.ElementConverterA(Me.conv_buf, Me.m_objAlarmSettingParameters.Feed_OverFlow_Relay, data_direction, c)
            DalnoMex.Utilities.ElementConverterA(Me.conv_buf, Me.m_objAlarmSettingParameters.OverFlow_Light, data_direction, c)
            DalnoMex.Utilities.ElementConverterA(Me.conv_buf, Me.m_objAlarmSettingParameters.OverFlow_Delay, data_direction, c)
            DalnoMex.Utilities.ElementConverterA(Me.conv_buf, Me.m_objAlarmSettingParameters.OverFlow_ExDelay, data_direction, c)
            DalnoMex.Utilities.ElementConverterA(Me.conv_buf, Me.m_objAlarmSettingParameters.Shortage_Light, data_direction, c)
            DalnoMex.Utilities.ElementConverterA(Me.conv_buf, Me.m_objAlarmSettingParameters.Shortage_Delay, data_direction, c)
            DalnoMex.Utilities.ElementConverterA(Me.conv_buf, Me.m_objAlarmSettingParameters.Dry_Alarm_Relay(0), data_direction, c)
            DalnoMex.Utilities.ElementConverterA(Me.conv_buf, Me.m_objAlarmSettingParameters.Dry_Alarm_Relay(1), data_direction, c)
            DalnoMex.Utilities.ElementConverterA(Me.conv_buf, Me.m_objAlarmSettingParameters.Dry_Alarm_Relay(2), data_direction, c)
            DalnoMex.Utilities.ElementConverterA(Me.conv_buf, Me.m_objAlarmSettingParameters.Dry_Alarm_Relay(3), data_direction, c)
            DalnoMex.Utilities.ElementConverterA(Me.conv_buf, Me.m_objAlarmSettingParameters.Dummy, data_direction, c)

            DalnoMex.Utilities.ElementConverterA(Me.conv_buf, Me.m_objAlarmSettingParameters.Alarm_Delay, data_direction, c)
            DalnoMex.Utilities.ElementConverterA(Me.conv_buf, Me.m_objAlarmSettingParameters.Alarm_Test_Begin, data_direction, c)
            DalnoMex.Utilities.ElementConverterA(Me.conv_buf, Me.m_objAlarmSettingParameters.Alarm_Test_Sec, data_direction, c)
            DalnoMex.Utilities.ElementConverterA(Me.conv_buf, Me.m_objAlarmSettingParameters.Dry_Alarm_Delay, data_direction, c)
            DalnoMex.Utilities.ElementConverterA(Me.conv_buf, Me.m_objAlarmSettingParameters.Low_Feed_Begin, data_direction, c)
            DalnoMex.Utilities.ElementConverterA(Me.conv_buf, Me.m_objAlarmSettingParameters.Low_Feed_End, data_direction, c)
            DalnoMex.Utilities.ElementConverterA(Me.conv_buf, Me.m_objAlarmSettingParameters.Day1_Curve, data_direction, c)
            DalnoMex.Utilities.ElementConverterA(Me.conv_buf, Me.m_objAlarmSettingParameters.Day2_Curve, data_direction, c)
            DalnoMex.Utilities.ElementConverterA(Me.conv_buf, Me.m_objAlarmSettingParameters.Shortage_Begin, data_direction, c)
            DalnoMex.Utilities.ElementConverterA(Me.conv_buf, Me.m_objAlarmSettingParameters.Shortage_End, data_direction, c)
            DalnoMex.Utilities.ElementConverterA(Me.conv_buf, Me.m_objAlarmSettingParameters.Scales_AlarmFrom, data_direction, c)
            DalnoMex.Utilities.ElementConverterA(Me.conv_buf, Me.m_objAlarmSettingParameters.Scales_AlarmTo, data_direction, c)

            DalnoMex.Utilities.ElementConverterA(Me.conv_buf, Me.m_objAlarmSettingParameters.OverFlow_At1, data_direction, c)
            DalnoMex.Utilities.ElementConverterA(Me.conv_buf, Me.m_objAlarmSettingParameters.OverFlow_At2, data_direction, c)
            DalnoMex.Utilities.ElementConverterA(Me.conv_buf, Me.m_objAlarmSettingParameters.OverFlow_At_Night, data_direction, c)
            DalnoMex.Utilities.ElementConverterA(Me.conv_buf, Me.m_objAlarmSettingParameters.Auger_Empty_Cond_Delay, data_direction, c)
            DalnoMex.Utilities.ElementConverterA(Me.conv_buf, Me.m_objAlarmSettingParameters.Auger_Empty_Alarm, data_direction, c)

            DalnoMex.Utilities.ElementConverterA(Me.conv_buf, Me.m_objAlarmSettingParameters.Shortage, data_direction, c) '2
            DalnoMex.Utilities.ElementConverterA(Me.conv_buf, Me.m_objAlarmSettingParameters.Fogger_Overflow, data_direction, c) '2

            ' The silo count changes where the last five Single values sit: with 2 silos they
            ' follow two Low_Feed entries, with 4 silos they follow four.
            For i = 0 To Me.m_intNumberOfSilos - 1
                DalnoMex.Utilities.ElementConverterA(Me.conv_buf, Me.m_objAlarmSettingParameters.Low_Feed(i), data_direction, c)  'floats 4 bytes each....
            Next i
            DalnoMex.Utilities.ElementConverterA(Me.conv_buf, Me.m_objAlarmSettingParameters.Circuit_Temp, data_direction, c) 'floats 4 bytes each....
            DalnoMex.Utilities.ElementConverterA(Me.conv_buf, Me.m_objAlarmSettingParameters.Sens_Low_Alarm_Diff, data_direction, c) 'floats 4 bytes each....
            DalnoMex.Utilities.ElementConverterA(Me.conv_buf, Me.m_objAlarmSettingParameters.Sens_High_Alarm_Diff, data_direction, c) 'floats 4 bytes each....
            DalnoMex.Utilities.ElementConverterA(Me.conv_buf, Me.m_objAlarmSettingParameters.Sens_Low_Temp_Limit, data_direction, c) 'floats 4 bytes each....
            DalnoMex.Utilities.ElementConverterA(Me.conv_buf, Me.m_objAlarmSettingParameters.Sens_high_Temp_Limit, data_direction, c) 'floats 4 bytes each....
            ' Read after the buffer is processed. The row count, the conversion and UpdateStruct
            ' all branch on this mode, so they follow the most recent CopyData.
            m_intAlarmMode = Me.m_objSysAlarmSetting.AlarmMode
        Catch ex As Exception
            ' Any failure only shows a message. Fields converted before the failure keep their new
            ' values, and m_intAlarmMode keeps its previous one.
            MessageBox.Show(ex.Message, "Alarm Settings::CopyDataVer9")
        End Try
    End Sub

    ''' <summary>
    ''' Applies the styling recorded during conversion: combo cells with localized entries, header
    ''' rows and one-decimal formats. It always returns True.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.ColumnAlignment(LogicColumn.Device_AlarmSetting_Col0Device) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(LogicColumn.Device_AlarmSetting_Col1Value) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns.Item(0).ReadOnly = True ' devices names should be grayed and in readonly mode

        ' combo_rows, header_rows_list and Decimal_rows are filled while the table is built, so
        ' the table must be converted before the grid is prepared. Both loops cast to
        ' DalnoMex.combo_def, not to the private combo_def in this class.
        For i = 0 To combo_rows.Count - 1
            Dim a As DalnoMex.combo_def = CType(combo_rows.Item(i), DalnoMex.combo_def)
            ' This first pass only turns each listed value cell into a combo box cell; the entries
            ' are added in the second pass.
            dg_display.CellPresentation(a.grid_row, LogicColumn.Device_AlarmSetting_Col1Value) = New DataGridViewComboBoxCell()
        Next

        For i = 0 To combo_rows.Count - 1
            Dim a As DalnoMex.combo_def = CType(combo_rows.Item(i), DalnoMex.combo_def)
            ' The upper bound is inclusive, so nof_combo_rows = 1 gives two entries, keyed name &
            ' "0" and name & "1". These match the keys the conversion uses for the current value,
            ' e.g. PP_Yes_No0 for a stored 0.
            For j As Integer = 0 To a.nof_combo_rows
                If a.name = "WeekDays" Then
                    ' Weekday entries use the WeekDays enum member names, the same key form as the
                    ' test-day value. A j with no enum member gives its number as the name.
                    dg_display.ComboCellList(a.grid_row, LogicColumn.Device_AlarmSetting_Col1Value) = Language(a.name & "_" & CType(j, WeekDays).ToString)
                Else
                    dg_display.ComboCellList(a.grid_row, LogicColumn.Device_AlarmSetting_Col1Value) = Language(a.name & CStr(j))
                End If
            Next
        Next

        For i = 0 To header_rows_list.Count - 1
            dg_display.SetRowAsHeader(header_rows_list.Item(i), LogicColumn.Device_AlarmSetting_Col0Device)
        Next


        For i = 0 To Decimal_rows.Count - 1
            ' "{0:0.0}" shows one decimal place, e.g. 12.5 stays 12.5 and 20 shows as 20.0.
            dg_display.CellFormat(Decimal_rows.Item(i), LogicColumn.Device_AlarmSetting_Col1Value) = "{0:0.0}"
        Next

        Return True
    End Function

    ''' <summary>
    ''' The counts equal the rows written by the conversion. The basic rows are 14, plus 3
    ''' auger-empty rows when the type is not 1103. Advanced mode adds 28 fixed rows (30 when not
    ''' 1103) and one row per silo. Example: type 1103 with 2 silos in advanced mode gives 43 + 2 -
    ''' 1 = 44 rows, that is 14 + 28 + 2.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 5
        m_intNumberOFColumnsToDisplay = 2
        Select Case m_enumPlatinumType
            Case 1103
                m_intTableTotalRows = 14

            Case Else
                m_intTableTotalRows = 17

        End Select
        If m_intAlarmMode = ADVANCED Then

            Select Case m_enumPlatinumType
                Case 1103
                    m_intTableTotalRows = 43
                Case Else
                    ' in 20 silo Low fed limit & Low Feed defined for each silo
                    m_intTableTotalRows = 48
            End Select
            ' The advanced totals include one silo row, so only the extra silos are added here.
            m_intTableTotalRows += m_intNumberOfSilos - 1
        End If
    End Sub

    ''' <summary>
    ''' Writes the basic rows top to bottom, with l as the running row index; every row block
    ''' advances l by exactly one through increase. Each data row gets a localized name, a value, a
    ''' key and its own row index. The advanced sections continue from the final l.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        Dim a As Integer = 0
        Dim l As Integer = 0
        Try
            With dg_table

                .Item(l, LogicColumn.Device_AlarmSetting_Col0Device) = Language("AlarmSettingParameters.Alarm_Delay")
                ' The number's own text is passed as the format string and has no placeholders, so
                ' the result is just the digits of Alarm_Delay.
                .Item(l, LogicColumn.Device_AlarmSetting_Col1Value) = String.Format(CStr(CInt(m_objAlarmSettingParameters.Alarm_Delay)), "0")
                .Item(l, LogicColumn.Device_AlarmSetting_Col2Variable) = "AlarmSettingParameters.Alarm_Delay"
                .Item(l, LogicColumn.Device_AlarmSetting_Col3RowNum) = increase(l)

                .Item(l, LogicColumn.Device_AlarmSetting_Col0Device) = Language("AlarmSettingParameters.Alarm_Reminder")
                .Item(l, LogicColumn.Device_AlarmSetting_Col1Value) = String.Format(CStr(m_objAlarmSettingParameters.Alarm_Reminder), "0")
                .Item(l, LogicColumn.Device_AlarmSetting_Col2Variable) = "AlarmSettingParameters.Alarm_Reminder"
                .Item(l, LogicColumn.Device_AlarmSetting_Col3RowNum) = increase(l)

                ' Each header is recorded before l advances, so the list gets the header's own
                ' row. The blank value and the advance come in the next line.
                header_rows_list.Insert(increase(m_intRowIndexForHeader), l)
                .Item(l, LogicColumn.Device_AlarmSetting_Col0Device) = Language("AlarmSetting_SensorHeader")
                .Item(increase(l), LogicColumn.Device_AlarmSetting_Col1Value) = ""

                .Item(l, LogicColumn.Device_AlarmSetting_Col0Device) = Language("AlarmSettingParameters.Sens_Low_Temp_Limit")
                Dim strLowTempLimit As String = MyBase.TempToView(m_objAlarmSettingParameters.Sens_Low_Temp_Limit, False)
                ' When the stored limit is 0 and temp_unit equals TempUnits value 1, the text
                ' "32.0" replaces TempToView's result.
                If m_objAlarmSettingParameters.Sens_Low_Temp_Limit = 0 And Me.temp_unit = CType(1, TempUnits) Then
                    strLowTempLimit = "32.0"
                End If

                .Item(l, LogicColumn.Device_AlarmSetting_Col1Value) = strLowTempLimit
                .Item(l, LogicColumn.Device_AlarmSetting_Col2Variable) = "AlarmSettingParameters.Sens_Low_Temp_Limit"
                ' Recorded before Col3RowNum's increase(l), so the one-decimal format goes to this
                ' row and not the next.
                Decimal_rows.Insert(increase(Me.m_intRowIndexForDecimal), l)
                .Item(l, LogicColumn.Device_AlarmSetting_Col3RowNum) = increase(l)


                .Item(l, LogicColumn.Device_AlarmSetting_Col0Device) = Language("AlarmSettingParameters.Sens_high_Temp_Limit")
                .Item(l, LogicColumn.Device_AlarmSetting_Col1Value) = MyBase.TempToView(m_objAlarmSettingParameters.Sens_high_Temp_Limit, False)
                .Item(l, LogicColumn.Device_AlarmSetting_Col2Variable) = "AlarmSettingParameters.Sens_high_Temp_Limit"
                Decimal_rows.Insert(increase(Me.m_intRowIndexForDecimal), l)
                .Item(l, LogicColumn.Device_AlarmSetting_Col3RowNum) = increase(l)

                .Item(l, LogicColumn.Device_AlarmSetting_Col0Device) = Language("AlarmSettingParameters.Sens_Low_Alarm_Diff")
                .Item(l, LogicColumn.Device_AlarmSetting_Col1Value) = MyBase.DiffToView(m_objAlarmSettingParameters.Sens_Low_Alarm_Diff)
                .Item(l, LogicColumn.Device_AlarmSetting_Col2Variable) = "AlarmSettingParameters.Sens_Low_Alarm_Diff"
                Decimal_rows.Insert(increase(Me.m_intRowIndexForDecimal), l)
                .Item(l, LogicColumn.Device_AlarmSetting_Col3RowNum) = increase(l)


                .Item(l, LogicColumn.Device_AlarmSetting_Col0Device) = Language("AlarmSettingParameters.Sens_High_Alarm_Diff")
                .Item(l, LogicColumn.Device_AlarmSetting_Col1Value) = MyBase.DiffToView(m_objAlarmSettingParameters.Sens_High_Alarm_Diff)
                .Item(l, LogicColumn.Device_AlarmSetting_Col2Variable) = "AlarmSettingParameters.Sens_High_Alarm_Diff"
                Decimal_rows.Insert(increase(Me.m_intRowIndexForDecimal), l)
                .Item(l, LogicColumn.Device_AlarmSetting_Col3RowNum) = increase(l)

                'Alarm Test
                header_rows_list.Insert(increase(m_intRowIndexForHeader), l)
                .Item(l, LogicColumn.Device_AlarmSetting_Col0Device) = Language("AlarmSetting_AlarmTestHeader")
                .Item(increase(l), LogicColumn.Device_AlarmSetting_Col1Value) = ""

                .Item(l, LogicColumn.Device_AlarmSetting_Col0Device) = Language("AlarmSettingParameters.Alarm_Test_Begin")
                .Item(l, LogicColumn.Device_AlarmSetting_Col1Value) = DalnoMex.Utilities.FromNumToTime(m_objAlarmSettingParameters.Alarm_Test_Begin)
                .Item(l, LogicColumn.Device_AlarmSetting_Col2Variable) = "AlarmSettingParameters.Alarm_Test_Begin"
                .Item(l, LogicColumn.Device_AlarmSetting_Col3RowNum) = increase(l)

                .Item(l, LogicColumn.Device_AlarmSetting_Col0Device) = Language("AlarmSettingParameters.Alarm_test_day")
                .Item(l, LogicColumn.Device_AlarmSetting_Col1Value) = Language("WeekDays_" & CType(m_objAlarmSettingParameters.Alarm_test_day, WeekDays).ToString)
                .Item(l, LogicColumn.Device_AlarmSetting_Col2Variable) = "AlarmSettingParameters.Alarm_test_day"
                ' Combo rows store l itself as the row number. define_grid_cell_combo(increase(l),
                ' ...) then registers this row in combo_rows and advances l.
                .Item(l, LogicColumn.Device_AlarmSetting_Col3RowNum) = l
                define_grid_cell_combo(increase(l), 7, "WeekDays", combo_rows, Nothing, Nothing)

                .Item(l, LogicColumn.Device_AlarmSetting_Col0Device) = Language("AlarmSettingParameters.Alarm_Test_Sec")
                .Item(l, LogicColumn.Device_AlarmSetting_Col1Value) = m_objAlarmSettingParameters.Alarm_Test_Sec
                .Item(l, LogicColumn.Device_AlarmSetting_Col2Variable) = "AlarmSettingParameters.Alarm_Test_Sec"
                .Item(l, LogicColumn.Device_AlarmSetting_Col3RowNum) = increase(l)

                header_rows_list.Insert(increase(m_intRowIndexForHeader), l)
                .Item(l, LogicColumn.Device_AlarmSetting_Col0Device) = Language("AlarmSetting_AugerOverTimeHeader")
                .Item(increase(l), LogicColumn.Device_AlarmSetting_Col1Value) = ""

                .Item(l, LogicColumn.Device_AlarmSetting_Col0Device) = Language("AlarmSettingParameters.Feed_OverFlow_Delay_min")
                .Item(l, LogicColumn.Device_AlarmSetting_Col1Value) = m_objAlarmSettingParameters.Feed_OverFlow_Delay_min
                .Item(l, LogicColumn.Device_AlarmSetting_Col2Variable) = "AlarmSettingParameters.Feed_OverFlow_Delay_min"
                .Item(l, LogicColumn.Device_AlarmSetting_Col3RowNum) = increase(l)

                .Item(l, LogicColumn.Device_AlarmSetting_Col0Device) = Language("AlarmSettingParameters.Feed_OverFlow_Relay")
                ' The value text is the combo key with the stored number appended, e.g. a stored 1
                ' shows the text for AlarmSetting_FeederOffDuringOvertime_Combo1.
                .Item(l, LogicColumn.Device_AlarmSetting_Col1Value) = Language("AlarmSetting_FeederOffDuringOvertime_Combo" & m_objAlarmSettingParameters.Feed_OverFlow_Relay)
                .Item(l, LogicColumn.Device_AlarmSetting_Col2Variable) = "AlarmSettingParameters.Feed_OverFlow_Relay"
                .Item(l, LogicColumn.Device_AlarmSetting_Col3RowNum) = l
                define_grid_cell_combo(increase(l), 2, "AlarmSetting_FeederOffDuringOvertime_Combo", combo_rows, Nothing, Nothing)

                ' These three extra rows account for the 17 versus 14 basic rows in
                ' SetRowsAndColsNum, and UpdateStruct reads them back under the same type test.
                If m_enumPlatinumType <> 1103 Then
                    header_rows_list.Insert(increase(m_intRowIndexForHeader), l)
                    .Item(l, LogicColumn.Device_AlarmSetting_Col0Device) = Language("AlarmSetting_AugerEmptyAlarm")
                    .Item(increase(l), LogicColumn.Device_AlarmSetting_Col1Value) = ""

                    .Item(l, LogicColumn.Device_AlarmSetting_Col0Device) = Language("AlarmSettingParameters.Auger_Empty_Cond_Delay")
                    .Item(l, LogicColumn.Device_AlarmSetting_Col1Value) = m_objAlarmSettingParameters.Auger_Empty_Cond_Delay
                    .Item(l, LogicColumn.Device_AlarmSetting_Col2Variable) = "AlarmSettingParameters.Auger_Empty_Cond_Delay"
                    .Item(l, LogicColumn.Device_AlarmSetting_Col3RowNum) = increase(l)

                    .Item(l, LogicColumn.Device_AlarmSetting_Col0Device) = Language("AlarmSettingParameters.Auger_Empty_Alarm")
                    .Item(l, LogicColumn.Device_AlarmSetting_Col1Value) = m_objAlarmSettingParameters.Auger_Empty_Alarm
                    .Item(l, LogicColumn.Device_AlarmSetting_Col2Variable) = "AlarmSettingParameters.Auger_Empty_Alarm"
                    .Item(l, LogicColumn.Device_AlarmSetting_Col3RowNum) = increase(l)

                End If


            End With

            ' The value 1 is the same as ADVANCED. l is passed by value, so the advanced rows
            ' start right after the basic ones.
            If m_intAlarmMode = 1 Then
                ConvertDataForAdvancedMode(dg_table, l)
            End If

            MyBase.UpdateHelpArray(dg_table)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "BirdInventory::UpdateDataGridVer1")
        End Try
    End Sub

    ''' <summary>
    ''' Appends the advanced sections from row_num onward with the same write-and-increase pattern
    ''' as the basic rows. Changes to row_num stay local.
    ''' </summary>
    Private Sub ConvertDataForAdvancedMode(ByRef dg_table As datagridTable, ByVal row_num As Integer)
        With dg_table

            header_rows_list.Insert(increase(m_intRowIndexForHeader), row_num)
            .Item(row_num, LogicColumn.Device_AlarmSetting_Col0Device) = Language("AlarmSetting_FeedHeader")
            .Item(increase(row_num), LogicColumn.Device_AlarmSetting_Col1Value) = ""

            .Item(row_num, LogicColumn.Device_AlarmSetting_Col0Device) = Language("AlarmSettingParameters.Low_Feed_Begin")
            .Item(row_num, LogicColumn.Device_AlarmSetting_Col1Value) = DalnoMex.Utilities.FromNumToTime(m_objAlarmSettingParameters.Low_Feed_Begin)
            .Item(row_num, LogicColumn.Device_AlarmSetting_Col2Variable) = "AlarmSettingParameters.Low_Feed_Begin"
            .Item(row_num, LogicColumn.Device_AlarmSetting_Col3RowNum) = increase(row_num)


            .Item(row_num, LogicColumn.Device_AlarmSetting_Col0Device) = Language("AlarmSettingParameters.Low_Feed_End")
            .Item(row_num, LogicColumn.Device_AlarmSetting_Col1Value) = DalnoMex.Utilities.FromNumToTime(m_objAlarmSettingParameters.Low_Feed_End)
            .Item(row_num, LogicColumn.Device_AlarmSetting_Col2Variable) = "AlarmSettingParameters.Low_Feed_End"
            .Item(row_num, LogicColumn.Device_AlarmSetting_Col3RowNum) = increase(row_num)

            ' The per-silo keys depend on Table_Version, and UpdateStructAdvancedMode makes the
            ' same test. The two branches must stay matched, or the key lookups find no row.
            If (MyBase.Table_Version >= 73) Then
                For i = 0 To Me.m_intNumberOfSilos - 1

                    ' "#" in the localized label becomes the 1-based silo number; silo index 0
                    ' gives label "...1" and key AlarmSettingParameters.Low_SiloLimit1.
                    .Item(row_num, LogicColumn.Device_AlarmSetting_Col0Device) = Language("AlarmSettingParameters.Low_SiloLimit").ToString.Replace("#", (i + 1).ToString)
                    .Item(row_num, LogicColumn.Device_AlarmSetting_Col1Value) = MyBase.WeightToView(m_objAlarmSettingParameters.Low_Feed(i), True)
                    .Item(row_num, LogicColumn.Device_AlarmSetting_Col2Variable) = "AlarmSettingParameters.Low_SiloLimit" & (i + 1).ToString
                    .Item(row_num, LogicColumn.Device_AlarmSetting_Col3RowNum) = increase(row_num)
                Next
            Else
                For i = 0 To Me.m_intNumberOfSilos - 1

                    .Item(row_num, LogicColumn.Device_AlarmSetting_Col0Device) = Language("AlarmSettingParameters.Low_FeedLimit").ToString.Replace("#", (i + 1).ToString)
                    .Item(row_num, LogicColumn.Device_AlarmSetting_Col1Value) = MyBase.WeightToView(m_objAlarmSettingParameters.Low_Feed(i), True)
                    .Item(row_num, LogicColumn.Device_AlarmSetting_Col2Variable) = "AlarmSettingParameters.Low_FeedLimit" & (i + 1).ToString
                    .Item(row_num, LogicColumn.Device_AlarmSetting_Col3RowNum) = increase(row_num)
                Next
            End If

            header_rows_list.Insert(increase(m_intRowIndexForHeader), row_num)
            .Item(row_num, LogicColumn.Device_AlarmSetting_Col0Device) = Language("AlarmSetting_WaterOverFlowHeader")
            .Item(increase(row_num), LogicColumn.Device_AlarmSetting_Col1Value) = ""

            .Item(row_num, LogicColumn.Device_AlarmSetting_Col0Device) = Language("AlarmSettingParameters.OverFlow_Light")
            ' Shown as the text for PP_Yes_No plus the stored number, matching one of that combo's
            ' entries.
            .Item(row_num, LogicColumn.Device_AlarmSetting_Col1Value) = Language("PP_Yes_No" & m_objAlarmSettingParameters.OverFlow_Light)
            .Item(row_num, LogicColumn.Device_AlarmSetting_Col2Variable) = "AlarmSettingParameters.OverFlow_Light"
            .Item(row_num, LogicColumn.Device_AlarmSetting_Col3RowNum) = row_num
            define_grid_cell_combo(increase(row_num), 1, "PP_Yes_No", combo_rows, Nothing, Nothing)

            .Item(row_num, LogicColumn.Device_AlarmSetting_Col0Device) = Language("AlarmSettingParameters.Day1_Curve")
            .Item(row_num, LogicColumn.Device_AlarmSetting_Col1Value) = m_objAlarmSettingParameters.Day1_Curve
            .Item(row_num, LogicColumn.Device_AlarmSetting_Col2Variable) = "AlarmSettingParameters.Day1_Curve"
            .Item(row_num, LogicColumn.Device_AlarmSetting_Col3RowNum) = increase(row_num)


            .Item(row_num, LogicColumn.Device_AlarmSetting_Col0Device) = Language("AlarmSettingParameters.OverFlow_At1")
            ' Stored in tenths: a stored 125 shows 12.5, because UInt16 / 10 yields a Double. The
            ' row is then given one decimal place.
            .Item(row_num, LogicColumn.Device_AlarmSetting_Col1Value) = m_objAlarmSettingParameters.OverFlow_At1 / 10
            .Item(row_num, LogicColumn.Device_AlarmSetting_Col2Variable) = "AlarmSettingParameters.OverFlow_At1"
            Decimal_rows.Insert(increase(Me.m_intRowIndexForDecimal), row_num)
            .Item(row_num, LogicColumn.Device_AlarmSetting_Col3RowNum) = increase(row_num)

            .Item(row_num, LogicColumn.Device_AlarmSetting_Col0Device) = Language("AlarmSettingParameters.Day2_Curve")
            .Item(row_num, LogicColumn.Device_AlarmSetting_Col1Value) = m_objAlarmSettingParameters.Day2_Curve
            .Item(row_num, LogicColumn.Device_AlarmSetting_Col2Variable) = "AlarmSettingParameters.Day2_Curve"
            .Item(row_num, LogicColumn.Device_AlarmSetting_Col3RowNum) = increase(row_num)

            .Item(row_num, LogicColumn.Device_AlarmSetting_Col0Device) = Language("AlarmSettingParameters.OverFlow_At2")
            .Item(row_num, LogicColumn.Device_AlarmSetting_Col1Value) = m_objAlarmSettingParameters.OverFlow_At2 / 10
            .Item(row_num, LogicColumn.Device_AlarmSetting_Col2Variable) = "AlarmSettingParameters.OverFlow_At2"
            Decimal_rows.Insert(increase(Me.m_intRowIndexForDecimal), row_num)
            .Item(row_num, LogicColumn.Device_AlarmSetting_Col3RowNum) = increase(row_num)

            .Item(row_num, LogicColumn.Device_AlarmSetting_Col0Device) = Language("AlarmSettingParameters.OverFlow_At_Night")
            .Item(row_num, LogicColumn.Device_AlarmSetting_Col1Value) = m_objAlarmSettingParameters.OverFlow_At_Night / 10
            .Item(row_num, LogicColumn.Device_AlarmSetting_Col2Variable) = "AlarmSettingParameters.OverFlow_At_Night"
            Decimal_rows.Insert(increase(Me.m_intRowIndexForDecimal), row_num)
            .Item(row_num, LogicColumn.Device_AlarmSetting_Col3RowNum) = increase(row_num)

            .Item(row_num, LogicColumn.Device_AlarmSetting_Col0Device) = Language("AlarmSettingParameters.OverFlow_Delay")
            .Item(row_num, LogicColumn.Device_AlarmSetting_Col1Value) = m_objAlarmSettingParameters.OverFlow_Delay
            .Item(row_num, LogicColumn.Device_AlarmSetting_Col2Variable) = "AlarmSettingParameters.OverFlow_Delay"
            .Item(row_num, LogicColumn.Device_AlarmSetting_Col3RowNum) = increase(row_num)

            .Item(row_num, LogicColumn.Device_AlarmSetting_Col0Device) = Language("AlarmSettingParameters.OverFlow_ExDelay")
            .Item(row_num, LogicColumn.Device_AlarmSetting_Col1Value) = m_objAlarmSettingParameters.OverFlow_ExDelay
            .Item(row_num, LogicColumn.Device_AlarmSetting_Col2Variable) = "AlarmSettingParameters.OverFlow_ExDelay"
            .Item(row_num, LogicColumn.Device_AlarmSetting_Col3RowNum) = increase(row_num)

            .Item(row_num, LogicColumn.Device_AlarmSetting_Col0Device) = Language("AlarmSettingParameters.Fogger_Overflow")
            .Item(row_num, LogicColumn.Device_AlarmSetting_Col1Value) = m_objAlarmSettingParameters.Fogger_Overflow / 10
            .Item(row_num, LogicColumn.Device_AlarmSetting_Col2Variable) = "AlarmSettingParameters.Fogger_Overflow"
            Decimal_rows.Insert(increase(Me.m_intRowIndexForDecimal), row_num)
            .Item(row_num, LogicColumn.Device_AlarmSetting_Col3RowNum) = increase(row_num)

            '___water shortage
            header_rows_list.Insert(increase(m_intRowIndexForHeader), row_num)
            .Item(row_num, LogicColumn.Device_AlarmSetting_Col0Device) = Language("AlarmSetting_WaterShortageHeader")
            .Item(increase(row_num), LogicColumn.Device_AlarmSetting_Col1Value) = ""
            .Item(row_num, LogicColumn.Device_AlarmSetting_Col0Device) = Language("AlarmSettingParameters.Shortage_Begin")
            .Item(row_num, LogicColumn.Device_AlarmSetting_Col1Value) = DalnoMex.Utilities.FromNumToTime(m_objAlarmSettingParameters.Shortage_Begin)
            .Item(row_num, LogicColumn.Device_AlarmSetting_Col2Variable) = "AlarmSettingParameters.Shortage_Begin"
            .Item(row_num, LogicColumn.Device_AlarmSetting_Col3RowNum) = increase(row_num)


            .Item(row_num, LogicColumn.Device_AlarmSetting_Col0Device) = Language("AlarmSettingParameters.Shortage_End")
            .Item(row_num, LogicColumn.Device_AlarmSetting_Col1Value) = DalnoMex.Utilities.FromNumToTime(m_objAlarmSettingParameters.Shortage_End)
            .Item(row_num, LogicColumn.Device_AlarmSetting_Col2Variable) = "AlarmSettingParameters.Shortage_End"
            .Item(row_num, LogicColumn.Device_AlarmSetting_Col3RowNum) = increase(row_num)

            .Item(row_num, LogicColumn.Device_AlarmSetting_Col0Device) = Language("AlarmSettingParameters.Shortage_Light")
            .Item(row_num, LogicColumn.Device_AlarmSetting_Col1Value) = Language("PP_Yes_No" & m_objAlarmSettingParameters.Shortage_Light)
            .Item(row_num, LogicColumn.Device_AlarmSetting_Col2Variable) = "AlarmSettingParameters.Shortage_Light"
            .Item(row_num, LogicColumn.Device_AlarmSetting_Col3RowNum) = row_num
            define_grid_cell_combo(increase(row_num), 1, "PP_Yes_No", combo_rows, Nothing, Nothing)

            .Item(row_num, LogicColumn.Device_AlarmSetting_Col0Device) = Language("AlarmSettingParameters.Shortage")
            .Item(row_num, LogicColumn.Device_AlarmSetting_Col1Value) = m_objAlarmSettingParameters.Shortage / 10
            .Item(row_num, LogicColumn.Device_AlarmSetting_Col2Variable) = "AlarmSettingParameters.Shortage"
            Decimal_rows.Insert(increase(Me.m_intRowIndexForDecimal), row_num)
            .Item(row_num, LogicColumn.Device_AlarmSetting_Col3RowNum) = increase(row_num)

            .Item(row_num, LogicColumn.Device_AlarmSetting_Col0Device) = Language("AlarmSettingParameters.Shortage_Delay")
            .Item(row_num, LogicColumn.Device_AlarmSetting_Col1Value) = m_objAlarmSettingParameters.Shortage_Delay
            .Item(row_num, LogicColumn.Device_AlarmSetting_Col2Variable) = "AlarmSettingParameters.Shortage_Delay"
            .Item(row_num, LogicColumn.Device_AlarmSetting_Col3RowNum) = increase(row_num)

            ''' __bird scale

            header_rows_list.Insert(increase(m_intRowIndexForHeader), row_num)
            .Item(row_num, LogicColumn.Device_AlarmSetting_Col0Device) = Language("AlarmSetting_BirdScaleHeader")
            .Item(increase(row_num), LogicColumn.Device_AlarmSetting_Col1Value) = ""

            .Item(row_num, LogicColumn.Device_AlarmSetting_Col0Device) = Language("AlarmSettingParameters.Scales_AlarmFrom")
            .Item(row_num, LogicColumn.Device_AlarmSetting_Col1Value) = DalnoMex.Utilities.FromNumToTime(m_objAlarmSettingParameters.Scales_AlarmFrom)
            .Item(row_num, LogicColumn.Device_AlarmSetting_Col2Variable) = "AlarmSettingParameters.Scales_AlarmFrom"
            .Item(row_num, LogicColumn.Device_AlarmSetting_Col3RowNum) = increase(row_num)

            .Item(row_num, LogicColumn.Device_AlarmSetting_Col0Device) = Language("AlarmSettingParameters.Scales_AlarmTo")
            .Item(row_num, LogicColumn.Device_AlarmSetting_Col1Value) = DalnoMex.Utilities.FromNumToTime(m_objAlarmSettingParameters.Scales_AlarmTo)
            .Item(row_num, LogicColumn.Device_AlarmSetting_Col2Variable) = "AlarmSettingParameters.Scales_AlarmTo"
            .Item(row_num, LogicColumn.Device_AlarmSetting_Col3RowNum) = increase(row_num)

            '' Aux izing
            header_rows_list.Insert(increase(m_intRowIndexForHeader), row_num)
            .Item(row_num, LogicColumn.Device_AlarmSetting_Col0Device) = Language("AlarmSetting_AuxHeader")
            .Item(increase(row_num), LogicColumn.Device_AlarmSetting_Col1Value) = ""

            .Item(row_num, LogicColumn.Device_AlarmSetting_Col0Device) = Language("AlarmSettingParameters.Dry_Alarm_Relay_0")
            .Item(row_num, LogicColumn.Device_AlarmSetting_Col1Value) = m_objAlarmSettingParameters.Dry_Alarm_Relay(0)
            .Item(row_num, LogicColumn.Device_AlarmSetting_Col2Variable) = "AlarmSettingParameters.Dry_Alarm_Relay_0"
            .Item(row_num, LogicColumn.Device_AlarmSetting_Col3RowNum) = increase(row_num)

            .Item(row_num, LogicColumn.Device_AlarmSetting_Col0Device) = Language("AlarmSettingParameters.Dry_Alarm_Relay_1")
            .Item(row_num, LogicColumn.Device_AlarmSetting_Col1Value) = m_objAlarmSettingParameters.Dry_Alarm_Relay(1)
            .Item(row_num, LogicColumn.Device_AlarmSetting_Col2Variable) = "AlarmSettingParameters.Dry_Alarm_Relay_1"
            .Item(row_num, LogicColumn.Device_AlarmSetting_Col3RowNum) = increase(row_num)

            ' Relays 2 and 3 are left out when the type is 1103, which is the two-row difference
            ' between the advanced totals 28 and 30.
            If m_enumPlatinumType <> 1103 Then
                .Item(row_num, LogicColumn.Device_AlarmSetting_Col0Device) = Language("AlarmSettingParameters.Dry_Alarm_Relay_2")
                .Item(row_num, LogicColumn.Device_AlarmSetting_Col1Value) = m_objAlarmSettingParameters.Dry_Alarm_Relay(2)
                .Item(row_num, LogicColumn.Device_AlarmSetting_Col2Variable) = "AlarmSettingParameters.Dry_Alarm_Relay_2"
                .Item(row_num, LogicColumn.Device_AlarmSetting_Col3RowNum) = increase(row_num)

                .Item(row_num, LogicColumn.Device_AlarmSetting_Col0Device) = Language("AlarmSettingParameters.Dry_Alarm_Relay_3")
                .Item(row_num, LogicColumn.Device_AlarmSetting_Col1Value) = m_objAlarmSettingParameters.Dry_Alarm_Relay(3)
                .Item(row_num, LogicColumn.Device_AlarmSetting_Col2Variable) = "AlarmSettingParameters.Dry_Alarm_Relay_3"
                .Item(row_num, LogicColumn.Device_AlarmSetting_Col3RowNum) = increase(row_num)
            End If

            .Item(row_num, LogicColumn.Device_AlarmSetting_Col0Device) = Language("AlarmSettingParameters.Dry_Alarm_Delay")
            .Item(row_num, LogicColumn.Device_AlarmSetting_Col1Value) = m_objAlarmSettingParameters.Dry_Alarm_Delay
            .Item(row_num, LogicColumn.Device_AlarmSetting_Col2Variable) = "AlarmSettingParameters.Dry_Alarm_Delay"
            .Item(row_num, LogicColumn.Device_AlarmSetting_Col3RowNum) = increase(row_num)

            header_rows_list.Insert(increase(m_intRowIndexForHeader), row_num)
            .Item(row_num, LogicColumn.Device_AlarmSetting_Col0Device) = Language("AlarmSetting_CircuitBreakerHeader")
            .Item(increase(row_num), LogicColumn.Device_AlarmSetting_Col1Value) = ""

            .Item(row_num, LogicColumn.Device_AlarmSetting_Col0Device) = Language("AlarmSettingParameters.Circuit_Temp")
            .Item(row_num, LogicColumn.Device_AlarmSetting_Col1Value) = MyBase.TempToView(m_objAlarmSettingParameters.Circuit_Temp, False)
            .Item(row_num, LogicColumn.Device_AlarmSetting_Col2Variable) = "AlarmSettingParameters.Circuit_Temp"
            Decimal_rows.Insert(increase(Me.m_intRowIndexForDecimal), row_num)
            .Item(row_num, LogicColumn.Device_AlarmSetting_Col3RowNum) = increase(row_num)

        End With

    End Sub

    ''' <summary>
    ''' Returns True when s equals SearchedValue. Strings are compared ignoring case, and combo
    ''' entries only by grid_row.
    ''' </summary>
    Private Function FindValueIndexInArray(ByVal s As Object) As Boolean
        Select Case s.GetType.Name
            Case "String" 'combo itema alwayes return values that depends on lntuage
                If s.ToLower = SearchedValue.ToLower Then
                    Return True
                End If

            ' GetType.Name carries no namespace, so this case matches both the private combo_def
            ' and DalnoMex.combo_def, and compares only grid_row.
            Case "combo_def"
                If CType(s, DalnoMex.combo_def).grid_row = SearchedValue Then
                    Return True
                End If

            Case Else
                ' Any other type uses = on Object operands, which is resolved at run time.
                If (s = SearchedValue) Then
                    Return True
                End If

        End Select

        Return False
    End Function

    ''' <summary>
    ''' Finds the rows whose Column3 equals param_name and takes the param_index-th match. It
    ''' returns that row's column 1 value and outputs its column 3 row number through
    ''' param_row_number.
    ''' </summary>
    Private Function GetValueFromGridByName(ByVal dg_table As datagridTable, ByVal param_name As String, Optional ByVal param_index As Integer = 0, Optional ByRef param_row_number As Integer = 0) As Object
        Dim a As Object = Nothing
        ' param_name is placed between single quotes in the filter expression, so it must not
        ' contain a quote itself.
        Dim dr() As DataRow = dg_table.GetDataTable.Select("Column3='" & param_name & "'")
        ' When no row carries the key, this index throws; in UpdateStruct that ends in the catch,
        ' which sets AbortTransmit.
        a = dr(param_index).Item(1)
        param_row_number = dr(param_index).Item(3)
        Return a
    End Function
    ''' <summary>
    ''' Returns only the stored row number for a key. UpdateStruct uses it to read combo values from
    ''' the display grid.
    ''' </summary>
    Private Function GetRowNumFromGridByName(ByVal dg_table As datagridTable, ByVal param_name As String, Optional ByVal param_index As Integer = 0) As Object
        Dim a As Object = Nothing
        Dim dr() As DataRow = dg_table.GetDataTable.Select("Column3='" & param_name & "'")
        a = dr(param_index).Item(3)
        Return a
    End Function

    ''' <summary>
    ''' Copies the edited grid back into the parameter object by key, applying each field's reverse
    ''' conversion. The basic fields are read here and the advanced ones only in advanced mode.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Try

            With m_objAlarmSettingParameters
                ' Object values are narrowed to the field types at run time. An entry of 300 for a
                ' Byte field throws OverflowException, and non-numeric text throws
                ' InvalidCastException; both end in the catch.
                .Alarm_Delay = GetValueFromGridByName(dg_table, "AlarmSettingParameters.Alarm_Delay")
                .Alarm_Reminder = GetValueFromGridByName(dg_table, "AlarmSettingParameters.Alarm_Reminder")
                .Sens_Low_Temp_Limit = MyBase.TempToTransmit(GetValueFromGridByName(dg_table, "AlarmSettingParameters.Sens_Low_Temp_Limit"))
                .Sens_high_Temp_Limit = MyBase.TempToTransmit(GetValueFromGridByName(dg_table, "AlarmSettingParameters.Sens_high_Temp_Limit"))
                .Sens_Low_Alarm_Diff = MyBase.DiffToTransmit(GetValueFromGridByName(dg_table, "AlarmSettingParameters.Sens_Low_Alarm_Diff"))
                .Sens_High_Alarm_Diff = MyBase.DiffToTransmit(GetValueFromGridByName(dg_table, "AlarmSettingParameters.Sens_High_Alarm_Diff"))
                .Alarm_Test_Begin = DalnoMex.Utilities.FromTimeToNum(GetValueFromGridByName(dg_table, "AlarmSettingParameters.Alarm_Test_Begin"))
                ' Combo fields are read from dg_display at the row found by key, not from the
                ' table, which holds only their localized text.
                m_objAlarmSettingParameters.Alarm_test_day = dg_display.Item(GetRowNumFromGridByName(dg_table, "AlarmSettingParameters.Alarm_test_day"), LogicColumn.Device_AlarmSetting_Col1Value)

                .Alarm_Test_Sec = GetValueFromGridByName(dg_table, "AlarmSettingParameters.Alarm_Test_Sec")
                .Feed_OverFlow_Delay_min = GetValueFromGridByName(dg_table, "AlarmSettingParameters.Feed_OverFlow_Delay_min")
            End With
            m_objAlarmSettingParameters.Feed_OverFlow_Relay = dg_display.Item(GetRowNumFromGridByName(dg_table, "AlarmSettingParameters.Feed_OverFlow_Relay"), LogicColumn.Device_AlarmSetting_Col1Value)

            If m_enumPlatinumType <> 1103 Then
                With m_objAlarmSettingParameters
                    ' The value is converted straight to UInt16, so a negative value throws into
                    ' the catch below.
                    .Auger_Empty_Cond_Delay = CUShort(GetValueFromGridByName(dg_table, "AlarmSettingParameters.Auger_Empty_Cond_Delay"))
                    .Auger_Empty_Alarm = CUShort(GetValueFromGridByName(dg_table, "AlarmSettingParameters.Auger_Empty_Alarm"))
                End With
            End If
            ' Same condition as the conversion, so the advanced keys are looked up only when those
            ' rows were written.
            If m_intAlarmMode = ADVANCED Then
                UpdateStructAdvancedMode(dg_table, dg_display, AbortTransmit)
            End If

        Catch ex As Exception
            ' Setting AbortTransmit tells the caller not to send. Fields assigned before the
            ' failure keep their new values.
            MessageBox.Show(ex.Message, "AlarmSetting::UpdateStructVer9")
            AbortTransmit = True
        End Try
    End Sub


    ''' <summary>
    ''' Reverses ConvertDataForAdvancedMode key by key. OverFlow_Light and Shortage_Light are read
    ''' from dg_display like the combo fields in UpdateStruct. Exceptions here are not caught
    ''' locally; they reach UpdateStruct's catch, and the AbortTransmit parameter is not set in this
    ''' method.
    ''' </summary>
    Private Sub UpdateStructAdvancedMode(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        With m_objAlarmSettingParameters
            .Low_Feed_Begin = DalnoMex.Utilities.FromTimeToNum(GetValueFromGridByName(dg_table, "AlarmSettingParameters.Low_Feed_Begin"))
            .Low_Feed_End = DalnoMex.Utilities.FromTimeToNum(GetValueFromGridByName(dg_table, "AlarmSettingParameters.Low_Feed_End"))


            'Limits
            If (MyBase.Table_Version >= 73) Then
                ' Must use the same version test and key names as the conversion's silo rows.
                For i = 0 To Me.m_intNumberOfSilos - 1
                    .Low_Feed(i) = MyBase.WeightToTransmit(GetValueFromGridByName(dg_table, "AlarmSettingParameters.Low_SiloLimit" & (i + 1).ToString))
                Next
            Else
                For i = 0 To Me.m_intNumberOfSilos - 1
                    .Low_Feed(i) = MyBase.WeightToTransmit(GetValueFromGridByName(dg_table, "AlarmSettingParameters.Low_FeedLimit" & (i + 1).ToString))
                Next
            End If
            'End Limits

            .OverFlow_Light = dg_display.Item(GetRowNumFromGridByName(dg_table, "AlarmSettingParameters.OverFlow_Light"), LogicColumn.Device_AlarmSetting_Col1Value)
            .Day1_Curve = GetValueFromGridByName(dg_table, "AlarmSettingParameters.Day1_Curve")
            ' Multiplies the shown value back to tenths: 12.5 becomes 125. CShort throws
            ' OverflowException when the result passes the Short range, i.e. entries above about
            ' 3276.7.
            .OverFlow_At1 = CShort(GetValueFromGridByName(dg_table, "AlarmSettingParameters.OverFlow_At1") * 10)
            .Day2_Curve = GetValueFromGridByName(dg_table, "AlarmSettingParameters.Day2_Curve")
            .OverFlow_At2 = CShort(GetValueFromGridByName(dg_table, "AlarmSettingParameters.OverFlow_At2") * 10)
            .OverFlow_At_Night = CShort(GetValueFromGridByName(dg_table, "AlarmSettingParameters.OverFlow_At_Night") * 10)
            .OverFlow_Delay = GetValueFromGridByName(dg_table, "AlarmSettingParameters.OverFlow_Delay")
            .OverFlow_ExDelay = GetValueFromGridByName(dg_table, "AlarmSettingParameters.OverFlow_ExDelay")
            .Fogger_Overflow = CShort(GetValueFromGridByName(dg_table, "AlarmSettingParameters.Fogger_Overflow") * 10)

            .Shortage_Begin = DalnoMex.Utilities.FromTimeToNum(GetValueFromGridByName(dg_table, "AlarmSettingParameters.Shortage_Begin"))
            .Shortage_End = DalnoMex.Utilities.FromTimeToNum(GetValueFromGridByName(dg_table, "AlarmSettingParameters.Shortage_End"))
            .Shortage_Light = dg_display.Item(GetRowNumFromGridByName(dg_table, "AlarmSettingParameters.Shortage_Light"), LogicColumn.Device_AlarmSetting_Col1Value)
            ' Shortage goes through CSng rather than CShort before the UInt16 assignment, so its
            ' upper limit is that of UInt16: 6553.5 shown.
            .Shortage = CSng(GetValueFromGridByName(dg_table, "AlarmSettingParameters.Shortage")) * 10
            .Shortage_Delay = GetValueFromGridByName(dg_table, "AlarmSettingParameters.Shortage_Delay")
            .Scales_AlarmFrom = DalnoMex.Utilities.FromTimeToNum(GetValueFromGridByName(dg_table, "AlarmSettingParameters.Scales_AlarmFrom"))
            .Scales_AlarmTo = DalnoMex.Utilities.FromTimeToNum(GetValueFromGridByName(dg_table, "AlarmSettingParameters.Scales_AlarmTo"))
            .Dry_Alarm_Relay(0) = GetValueFromGridByName(dg_table, "AlarmSettingParameters.Dry_Alarm_Relay_0")
            .Dry_Alarm_Relay(1) = GetValueFromGridByName(dg_table, "AlarmSettingParameters.Dry_Alarm_Relay_1")
            ' For type 1103, relays 2 and 3 are not touched and keep the values CopyData last
            ' loaded.
            If m_enumPlatinumType <> 1103 Then
                .Dry_Alarm_Relay(2) = GetValueFromGridByName(dg_table, "AlarmSettingParameters.Dry_Alarm_Relay_2")
                .Dry_Alarm_Relay(3) = GetValueFromGridByName(dg_table, "AlarmSettingParameters.Dry_Alarm_Relay_3")
            End If
            .Dry_Alarm_Delay = GetValueFromGridByName(dg_table, "AlarmSettingParameters.Dry_Alarm_Delay")
            ' TempToTransmit reverses the TempToView applied when this row was written.
            .Circuit_Temp = MyBase.TempToTransmit(GetValueFromGridByName(dg_table, "AlarmSettingParameters.Circuit_Temp"))
        End With
    End Sub

End Class
