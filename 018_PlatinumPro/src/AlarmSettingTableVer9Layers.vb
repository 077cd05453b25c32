' Reads a controller's alarm-setting records from a byte buffer, shows them in a two-column grid,
' writes edited cells back into the records and packs the records for sending. CopyDataForReceive
' fills m_listStructAlarmSetting. ConvertDataFromStructureToDataTableLayers then turns each
' displayed record into a grid row, stores that row number in the record and collects the header,
' combo and decimal rows. PrepareGridForDisplay applies those collected rows to the grid.
' UpdateStruct reads each record's value back from its stored row, and CopyDataForTransmit packs
' the whole list in the same field order used on receive. A record's Title chooses how its value
' is formatted and converted, its Type picks special cases, and some rows appear only for
' controller types _1115 and _1119.
Imports DalnoMex
Imports System.Data
Imports System.Windows.Forms
Imports ControllerTables


''' <summary>
''' One instance holds one table's records. The grid lists built during conversion stay in the
''' instance and are read later by PrepareGridForDisplay.
''' </summary>
Public Class AlarmSettingTableVer9Layers
    Inherits cPlatinumProTable

#Region "Variables"

    ''' <summary>
    ''' Holds every record in buffer order, hidden ones included, so that transmit sends back
    ''' exactly what was received plus any edits.
    ''' </summary>
    Protected m_listStructAlarmSetting As New List(Of AlarmSetting_Struct)
    Private m_objSysAlarmSetting As Sys_Alarm_Setting
    ''' <summary>
    ''' Scratch record shared by all methods: each loop loads an element into it, changes it, then
    ''' stores it back, because list items are structures and are handled as copies.
    ''' </summary>
    Private m_objAlarmSettingParameters As AlarmSetting_Struct

    Dim header_rows() As Byte
    ''' <summary>
    ''' This list and the three lists below are filled only by
    ''' ConvertDataFromStructureToDataTableLayers and read only by PrepareGridForDisplay, so
    ''' conversion has to run first or the grid gets no headers, combos or number formats.
    ''' </summary>
    Dim header_rows_list As New List(Of Integer)
    Dim combo_rows As New List(Of Object)
    Dim Decimal_rows As New List(Of Object)
    Dim LongDecimal_rows As New List(Of Object)

    Private m_intRowIndexForCombo As Integer = 0
    Private m_intRowIndexForHeader As Integer = 0
    Private m_intRowIndexForDecimal As Integer = 0

    Private m_listIntTypesCount As New List(Of EnumAlarmSettingTableVer9_Layers)
    Private m_intMaxAlarmsParameter As Integer
    Dim Local_Total_Row As Integer

    Private Structure combo_def
        Dim grid_row As Integer
        Dim nof_combo_rows As Integer
        Dim type As String

        Dim name As String
    End Structure
#End Region

#Region "Properties"
    Public Overrides Property TableSize() As Integer
        Get
            Return MyBase.TableSize
        End Get
        Set(ByVal value As Integer)
            ' With reading from the controller switched on and a known record size, the record
            ' count is the table size divided by the record size, rounded down; for example, 125
            ' bytes with 12-byte records gives 10 records, and the 5 extra bytes are ignored.
            m_intTotalTableDataSize = value
            If (m_boolReadTableSizeFromController And m_intRecordSize > 0) Then
                m_intMaxAlarmsParameter = m_intTotalTableDataSize \ m_intRecordSize
            End If
        End Set
    End Property

#End Region

#Region "Initializes"

    ''' <summary>
    ''' Reading the table size from the controller is switched on here, which lets the TableSize
    ''' setter work out how many records CopyDataForReceive reads.
    ''' </summary>
    Public Sub New()
        m_intTableCommandID = 59
        _ShowColumnsHeader = False
        enable_send_to = True
        m_boolReadTableSizeFromController = True
    End Sub

    ''' <summary>
    ''' Must run before the TableSize setter, because the setter skips the record count while
    ''' m_intRecordSize is still zero.
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        Call MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        Me.m_objAlarmSettingParameters = New AlarmSetting_Struct
        ' The one byte taken off matches the Byte row field, which is grid bookkeeping and is
        ' never converted to or from the buffer.
        Me.m_intRecordSize = Utilities.sizeof(Me.m_objAlarmSettingParameters) - 1
    End Sub

#End Region

#Region "Data Convert"

    ''' <summary>
    ''' Reads m_intMaxAlarmsParameter records and appends them to the list. The buffer position
    ''' starts at 1.
    ''' </summary>
    Protected Overrides Sub CopyDataForReceive()
        Dim index As Integer = 1
        Try
            Dim Num As Integer = 0
            ' When the record count was never set it stays zero, so the loop body never runs and
            ' no records are added.
            For Num = 0 To m_intMaxAlarmsParameter - 1 Step 1
                m_objAlarmSettingParameters = New AlarmSetting_Struct
                ' The same index is passed to all five calls, so the fields are read one after
                ' another in the order Type, Num, Value, Title, IsDisplay; CopyDataForTransmit
                ' must keep the same order.
                Call Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Type, DataDirection.down, index)
                Call Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Num, DataDirection.down, index)
                Call Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Value, DataDirection.down, index)
                Call Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Title, DataDirection.down, index)
                Call Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.IsDisplay, DataDirection.down, index)
                ' Every record is kept, displayed or not, so all of them are packed for transmit.
                ' Any exception ends the loop silently, and records read before it stay in the list.
                m_listStructAlarmSetting.Add(m_objAlarmSettingParameters)
            Next
            index = 72
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Writes every record in the list back into conv_buf, starting at position 1, in the same
    ''' field order used by CopyDataForReceive.
    ''' </summary>
    Protected Overrides Sub CopyDataForTransmit()
        Dim index As Integer = 1
        Dim decimal_count As Byte = 0

        Try
            Dim Num As Integer = 0
            ' Hidden records are packed too, so their values go back unchanged; an exception stops
            ' the packing silently and leaves the remaining records unwritten.
            For Num = 0 To m_listStructAlarmSetting.Count - 1 Step 1
                m_objAlarmSettingParameters = m_listStructAlarmSetting(Num)
                Call Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Type, DataDirection.up, index)
                Call Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Num, DataDirection.up, index)
                Call Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Value, DataDirection.up, index)
                Call Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Title, DataDirection.up, index)
                Call Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.IsDisplay, DataDirection.up, index)
            Next
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "Convert for Grid"

    ''' <summary>
    ''' Applies the rows collected during conversion: column 0 holds read-only labels and column 1
    ''' holds the values, some of them as combo boxes, header rows or decimal-formatted cells.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean


        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns.Item(0).ReadOnly = True

        Dim i As Integer
        Dim cd As DalnoMex.combo_def
        ' Every combo row first gets a combo-box cell in column 1, and only then are its choices
        ' added in the loop below.
        For i = 0 To combo_rows.Count - 1 Step 1
            cd = combo_rows.Item(i)
            dg_display.CellPresentation(cd.grid_row, 1) = New DataGridViewComboBoxCell()
        Next

        For i = 0 To combo_rows.Count - 1 Step 1

            cd = combo_rows.Item(i)
            Dim row As Integer = 0
            ' The loop runs from 0 to nof_combo_rows inclusive, so a definition gives
            ' nof_combo_rows + 1 choices; "WeekDays" defined with 7 gives the eight texts for
            ' values 0 to 7, and "COMBO_NO_YES" defined with 1 gives PP_Yes_No0 and PP_Yes_No1.
            For j As Integer = 0 To cd.nof_combo_rows
                ' Each choice text is built from the same language key that the conversion used to
                ' show the current value, so the cell text matches one of the choices.
                If (cd.name = "WeekDays") Then
                    dg_display.ComboCellList(cd.grid_row, 1) = Me.Language(cd.name & "_" & CType(j, WeekDays).ToString())
                ElseIf (cd.name = "COMBO_NO_YES") Then
                    dg_display.ComboCellList(cd.grid_row, 1) = Me.Language("PP_Yes_No" & j)
                ElseIf cd.name = "Related" Then
                    dg_display.ComboCellList(cd.grid_row, 1) = Me.Language("PP_Related" & j)
                ElseIf cd.name = "PerMinOrHour" Then
                    dg_display.ComboCellList(cd.grid_row, 1) = Me.Language("PP_PerMinOrHour" & j)
                Else
                    dg_display.ComboCellList(cd.grid_row, 1) = Me.Language(cd.name & j)
                End If
            Next
        Next

        ' Only column 0 is marked, because header rows leave their value cell empty.
        For i = 0 To Me.header_rows_list.Count - 1 Step 1
            dg_display.SetRowAsHeader(Me.header_rows_list(i), 0)
        Next

        ' Rows listed for one decimal place, such as temperatures, differentials and the ratio and
        ' period types.
        For i = 0 To Me.Decimal_rows.Count - 1 Step 1
            dg_display.CellFormat(Me.Decimal_rows(i), 1) = "{0:0.0}"
        Next

        ' Pressure rows shown through PsiToView get two decimal places.
        For i = 0 To Me.LongDecimal_rows.Count - 1 Step 1
            dg_display.CellFormat(Me.LongDecimal_rows(i), 1) = "{0:0.00}" '7.235.100R
        Next
        Return True

    End Function

    ''' <summary>
    ''' Five data columns hold, in order, the label, the value, the key name, the row number and one
    ''' spare column; only the label and the value are shown.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        Me.m_intTableTotalColumns = 5
        Me.m_intNumberOFColumnsToDisplay = 2
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        ConvertDataFromStructureToDataTableLayers(dg_table)
    End Sub

    ''' <summary>
    ''' Walks all records and adds a grid row only for records with IsDisplay = 1; rows counts the
    ''' grid rows added so far and becomes each new row's index. Column 2 gets a key name for
    ''' looking rows up by name, and column 3 gets the row number.
    ''' </summary>
    Public Sub ConvertDataFromStructureToDataTableLayers(ByRef dg_table As datagridTable)
        Dim rows As Integer = 0
        Dim decimal_count As Integer = 0 '7.235.100R
        Dim longdecimal_count As Integer = 0 '7.235.100R

        Try
            With dg_table
                For CurrentRow As Short = 0 To Me.m_listStructAlarmSetting.Count - 1
                    m_objAlarmSettingParameters = Me.m_listStructAlarmSetting(CurrentRow)
                    ' Hidden records add no row and keep their stored row value, and UpdateStruct
                    ' skips them as well.
                    If Me.m_listStructAlarmSetting(CurrentRow).IsDisplay = 1 Then
                        Select Case m_objAlarmSettingParameters.Title
                            Case eALARM_SET_PARAMETERS_TITLE.ASP_TITLE_NONE

                                Select Case m_listStructAlarmSetting(CurrentRow).Type
                                    Case EnumAlarmSettingTableVer9_Layers.PRESSURE_SWITCH_MIN_VALUE_101

                                        Call dg_table.AddRow()
                                        ' A "#" in the language text is replaced by Num + 1; with
                                        ' Num = 0 the label shows "1", so repeated switches get
                                        ' separate labels.
                                        dg_table(rows, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString()).ToString().Replace("#", (m_objAlarmSettingParameters.Num + 1).ToString())
                                        dg_table(rows, 1) = WeightToView(Me.m_listStructAlarmSetting(CurrentRow).Value, True)
                                        ' The & operator binds more loosely than +, so Num + 1 is
                                        ' added first; Num = 2 gives the key
                                        ' "AlarmSetParameters_PRESSURE_SWITCH_MIN_VALUE_101 3",
                                        ' which tells repeated records apart.
                                        dg_table(rows, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString() & " " & m_objAlarmSettingParameters.Num + 1
                                        dg_table(rows, 3) = rows

                                    Case EnumAlarmSettingTableVer9_Layers.COMP_MIN_PRESSURE_RATIO
                                        Call dg_table.AddRow()
                                        '7.265.225 N
                                        dg_table(rows, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString())
                                        dg_table(rows, 1) = WeightToView(Me.m_listStructAlarmSetting(CurrentRow).Value, True)
                                        dg_table(rows, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString()
                                        dg_table(rows, 3) = rows
                                        '7.265.225 N
                                    Case EnumAlarmSettingTableVer9_Layers.OIL_RISE_LL_CLOSED  '7.235.100R א
                                        Call dg_table.AddRow()
                                        ' Records of this type share one label text, so Num + 1 is
                                        ' added to tell them apart.
                                        dg_table(rows, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString()) & " " & m_objAlarmSettingParameters.Num + 1
                                        dg_table(rows, 1) = String.Format(Me.m_listStructAlarmSetting(CurrentRow).Value, "0")
                                        dg_table(rows, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString() & " " & m_objAlarmSettingParameters.Num + 1
                                        dg_table(rows, 3) = rows
                                        ' 7.15.310 R ב
                                    Case EnumAlarmSettingTableVer9_Layers.PRESSURE_RATIO, EnumAlarmSettingTableVer9_Layers.OIL_LEVEL_DELAY_PERIOD, EnumAlarmSettingTableVer9_Layers.PUMP_DOWN_MODE_PERIOD, EnumAlarmSettingTableVer9_Layers.LL_MODE_DELAY_PERIOD_UNIT_TIME, EnumAlarmSettingTableVer9_Layers.SEC_WHEN_PUMP_DOWN_END
                                        Call dg_table.AddRow()
                                        dg_table(rows, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString())
                                        dg_table(rows, 1) = String.Format(Me.m_listStructAlarmSetting(CurrentRow).Value, "0:0.0")
                                        dg_table(rows, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString()
                                        ' Registers the row for the one-decimal format;
                                        ' decimal_count gives its position in Decimal_rows.
                                        Decimal_rows.Insert(Utilities.increase(decimal_count), rows)
                                        dg_table(rows, 3) = rows
                                        ' 7.15.310 R *

                                    Case EnumAlarmSettingTableVer9_Layers.AMAL, EnumAlarmSettingTableVer9_Layers.PRESSURE_RATIO_LADDER_72  '7.235.100R א
                                        Call dg_table.AddRow()
                                        ' The label carries the unit chosen by length_unit, so it
                                        ' matches the value that PsiToView produces.
                                        Dim psi As String = " (BAR)" '7.265.225 N
                                        If Me.length_unit = LengthUnits.psi Then
                                            psi = " (PSI)" '7.265.225 N
                                        End If
                                        dg_table(rows, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString()) & psi
                                        dg_table(rows, 1) = PsiToView(Me.m_listStructAlarmSetting(CurrentRow).Value)
                                        dg_table(rows, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString()
                                        ' Registers the row for the two-decimal format used for
                                        ' pressure values.
                                        LongDecimal_rows.Insert(Utilities.increase(longdecimal_count), rows)
                                        dg_table(rows, 3) = rows


                                    Case EnumAlarmSettingTableVer9_Layers.NUM_OF_ACT_COMP, EnumAlarmSettingTableVer9_Layers.NUM_OF_CONTR_COMP

                                        ' These counts are shown only on _1119 and _1115
                                        ' controllers; on any other type no row is added, and
                                        ' UpdateStruct uses the same check before reading the
                                        ' cell.
                                        Select Case m_enumPlatinumType
                                            Case ControllerType._1119, ControllerType._1115
                                                Call dg_table.AddRow()
                                                dg_table(rows, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString())
                                                dg_table(rows, 1) = String.Format(Me.m_listStructAlarmSetting(CurrentRow).Value, "0")
                                                dg_table(rows, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString()
                                                dg_table(rows, 3) = rows
                                        End Select
                                    Case Else
                                        Call dg_table.AddRow()
                                        dg_table(rows, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString())
                                        dg_table(rows, 1) = String.Format(Me.m_listStructAlarmSetting(CurrentRow).Value, "0")
                                        dg_table(rows, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString()
                                        dg_table(rows, 3) = rows

                                End Select

                            Case eALARM_SET_PARAMETERS_TITLE.ASP_TITLE_HEADER


                                Select Case m_objAlarmSettingParameters.Type
                                    Case EnumAlarmSettingTableVer9_Layers.COMP_GROUP
                                        ' The compressor-group header appears only on _1115 and
                                        ' _1119 controllers; every other header type is always
                                        ' added.
                                        If m_enumPlatinumType = ControllerType._1115 Or m_enumPlatinumType = ControllerType._1119 Then
                                            Call dg_table.AddRow()
                                            ' Records the header row for SetRowAsHeader;
                                            ' m_intRowIndexForHeader gives its position in the
                                            ' list.
                                            Me.header_rows_list.Insert(Utilities.increase(Me.m_intRowIndexForHeader), rows)
                                            dg_table(rows, 0) = Language("AlarmSetParametersHeader_" & m_objAlarmSettingParameters.Type.ToString())
                                            dg_table(rows, 1) = ""
                                        End If
                                    Case Else
                                        Call dg_table.AddRow()
                                        Me.header_rows_list.Insert(Utilities.increase(Me.m_intRowIndexForHeader), rows)
                                        dg_table(rows, 0) = Language("AlarmSetParametersHeader_" & m_objAlarmSettingParameters.Type.ToString())
                                        dg_table(rows, 1) = ""
                                End Select

                            Case eALARM_SET_PARAMETERS_TITLE.ASP_TITLE_COMBO
                                Select Case m_objAlarmSettingParameters.Type
                                    Case EnumAlarmSettingTableVer9_Layers.ALARM_DELAY_ACTIVATED_10
                                        Call dg_table.AddRow()
                                        dg_table(rows, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString())
                                        ' The stored value is cast to WeekDays to build the same
                                        ' key as the matching combo choice; for example, value 3
                                        ' gives "WeekDays_" plus the name of WeekDays member 3.
                                        dg_table(rows, 1) = Language("WeekDays_" & CType(m_objAlarmSettingParameters.Value, WeekDays).ToString())
                                        dg_table(rows, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString()
                                        dg_table(rows, 3) = rows
                                        ' Asks for seven as the count, which yields choices 0 to 7
                                        ' in PrepareGridForDisplay.
                                        define_grid_cell_combo(rows, 7, "WeekDays", combo_rows)
                                    Case EnumAlarmSettingTableVer9_Layers.COMP_RELATED_14, EnumAlarmSettingTableVer9_Layers.FANS_RELATED_17
                                        Call dg_table.AddRow()
                                        dg_table(rows, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString())
                                        dg_table(rows, 1) = Language("PP_Related" & m_objAlarmSettingParameters.Value)
                                        dg_table(rows, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString()
                                        dg_table(rows, 3) = rows
                                        ' A count of two gives the three choices PP_Related0 to
                                        ' PP_Related2.
                                        define_grid_cell_combo(rows, 2, "Related", combo_rows)

                                    Case EnumAlarmSettingTableVer9_Layers.COMP_TEMP_ACTIVE_27, EnumAlarmSettingTableVer9_Layers.REFRIGERANT_LEAK, EnumAlarmSettingTableVer9_Layers.AMAL_DATA_AUTO_ENABLE, EnumAlarmSettingTableVer9_Layers.LOG_PP_POWER_ARCHIVE
                                        ' מיד אחרי נפילת מתח F0066 + SendLog
                                        Call dg_table.AddRow()
                                        dg_table(rows, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString())
                                        dg_table(rows, 1) = Language("PP_Yes_No" & m_objAlarmSettingParameters.Value)
                                        ' Unlike the other rows, this key uses the numeric Type
                                        ' rather than its name, so a lookup by name must use the
                                        ' number for these types.
                                        dg_table(rows, 2) = "AlarmSetParameters_" & CInt(m_objAlarmSettingParameters.Type)
                                        dg_table(rows, 3) = rows
                                        ' A count of one gives the two choices PP_Yes_No0 and
                                        ' PP_Yes_No1, matching the 0 or 1 stored value.
                                        define_grid_cell_combo(rows, 1, "COMBO_NO_YES", combo_rows)

                                    Case EnumAlarmSettingTableVer9_Layers.MANUAL_DEFROST_15min_STATISTIC

                                        Call dg_table.AddRow()
                                        dg_table(rows, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString())
                                        dg_table(rows, 1) = Language("PP_PerMinOrHour" & m_objAlarmSettingParameters.Value)
                                        dg_table(rows, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString()
                                        dg_table(rows, 3) = rows
                                        ' A count of one gives the two choices PP_PerMinOrHour0
                                        ' and PP_PerMinOrHour1.
                                        define_grid_cell_combo(rows, 1, "PerMinOrHour", combo_rows)


                                    Case Else
                                End Select

                            Case eALARM_SET_PARAMETERS_TITLE.ASP_TITLE_TIME

                                Select Case m_objAlarmSettingParameters.Type
                                    Case EnumAlarmSettingTableVer9_Layers.DEFROST_WORK_TIME, EnumAlarmSettingTableVer9_Layers.DEFROST_WEEK_ALERT

                                        Select Case m_enumPlatinumType
                                            Case ControllerType._1119, ControllerType._1115
                                                Call dg_table.AddRow()
                                                dg_table(rows, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString())
                                                ' Time records store a number that FromNumToTime
                                                ' turns into display text; UpdateStruct reverses
                                                ' this with FromTimeToNum.
                                                dg_table(rows, 1) = FromNumToTime(Me.m_listStructAlarmSetting(CurrentRow).Value)
                                                dg_table(rows, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString()
                                                dg_table(rows, 3) = rows
                                        End Select

                                    Case Else
                                        Call dg_table.AddRow()
                                        dg_table(rows, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString())
                                        dg_table(rows, 1) = FromNumToTime(Me.m_listStructAlarmSetting(CurrentRow).Value)
                                        dg_table(rows, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString()
                                        dg_table(rows, 3) = rows
                                End Select

                            Case eALARM_SET_PARAMETERS_TITLE.ASP_TITLE_TEMPERATURE
                                Call dg_table.AddRow()
                                dg_table(rows, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString())
                                ' The value is converted to the display unit with TempToView and
                                ' shown with one decimal place.
                                dg_table(rows, 1) = Me.TempToView(Me.m_listStructAlarmSetting(CurrentRow).Value, True)
                                dg_table(rows, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString()
                                Decimal_rows.Insert(Utilities.increase(decimal_count), rows)
                                dg_table(rows, 3) = rows

                            Case eALARM_SET_PARAMETERS_TITLE.ASP_TITLE_DIFF
                                Call dg_table.AddRow()
                                dg_table(rows, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString())
                                ' Differentials are converted with DiffToView and, like
                                ' temperatures, shown with one decimal place.
                                dg_table(rows, 1) = Me.DiffToView(Me.m_listStructAlarmSetting(CurrentRow).Value)
                                dg_table(rows, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString()
                                Decimal_rows.Insert(Utilities.increase(decimal_count), rows)
                                dg_table(rows, 3) = rows


                        End Select
                        ' The record remembers its grid row so that UpdateStruct can read the edit
                        ' back. The field is a Byte, so a row above 255 cannot be stored; the
                        ' resulting exception is caught and logged below.
                        Me.m_objAlarmSettingParameters.row = rows
                        Me.m_listStructAlarmSetting(CurrentRow) = m_objAlarmSettingParameters

                        ' rows advances only when this record actually added a row. For example,
                        ' if record 0 adds row 0, the count becomes 1 and rows goes to 1; if
                        ' record 1 is NUM_OF_ACT_COMP on another controller, nothing is added, the
                        ' count stays 1 and rows stays 1.
                        If dg_table.GetDataTable.Rows.Count > rows Then
                            rows += 1
                        End If

                    End If

                Next
            End With
            ' The final count of added rows becomes the table's total row count before the help
            ' array is updated from the grid.
            Me.m_intTableTotalRows = rows
            Call MyBase.UpdateHelpArray(dg_table)

        Catch ex As Exception
            ' Any failure stops the walk: rows added so far stay in the grid and
            ' m_intTableTotalRows is not updated.
            WriteErrorToFile("NewAlaramSetting", "ConvertDataFromStructureToDataTable", m_intControllerID, , ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Matches s against SearchedValue according to the runtime type of s: strings ignore case,
    ''' combo definitions match on grid_row, and anything else uses plain equality.
    ''' </summary>
    Private Function FindValueIndexInArray(ByVal s As Object) As Boolean
        Select Case s.GetType().Name
            Case "String"
                If s.ToLower = SearchedValue.ToLower Then
                    Return True
                End If
            Case "combo_def"
                Dim cd As DalnoMex.combo_def = s
                If cd.grid_row = SearchedValue Then
                    Return True
                End If

            Case Else
                If s = SearchedValue Then
                    Return True
                End If
        End Select
        Return False
    End Function

    ''' <summary>
    ''' Finds a row by the key text in Column3 and returns its value cell, handing back the row
    ''' number from column 3 through param_row_number.
    ''' </summary>
    Private Function GetValueFromGridByName(ByVal dg_table As datagridTable, ByVal param_name As String, Optional ByVal param_index As Integer = 0, Optional ByRef param_row_number As Integer = 0) As Object
        Dim temp_value As Object = Nothing

        ' The key is placed in the filter text as it is; when there are duplicate matches,
        ' param_index picks one, and when nothing matches, the indexing below throws.
        Dim df_row() As DataRow = dg_table.GetDataTable.Select("Column3='" & param_name & "'")
        temp_value = df_row(param_index)(1)
        param_row_number = df_row(param_index)(3)

        Return temp_value
    End Function

    ''' <summary>
    ''' Same lookup as GetValueFromGridByName, but returns only the stored row number.
    ''' </summary>
    Private Function GetRowNumFromGridByName(ByVal dg_table As datagridTable, ByVal param_name As String, Optional ByVal param_index As Integer = 0) As Object
        Dim temp_value As Object = Nothing

        Dim df_row() As DataRow = dg_table.GetDataTable.Select("Column3='" & param_name & "'")
        temp_value = df_row(param_index)(3)

        Return temp_value
    End Function

    ''' <summary>
    ''' Reverses the conversion: for each displayed record, reads the cell at the record's stored
    ''' row and converts it back with the inverse of the function used for display.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Try

            With dg_table
                For CurrentRow As Short = 0 To Me.m_listStructAlarmSetting.Count - 1

                    m_objAlarmSettingParameters = Me.m_listStructAlarmSetting(CurrentRow)
                    ' Hidden records are stored back unchanged at the end of the loop.
                    If Me.m_listStructAlarmSetting(CurrentRow).IsDisplay = 1 Then
                        Select Case m_objAlarmSettingParameters.Title
                            Case eALARM_SET_PARAMETERS_TITLE.ASP_TITLE_NONE

                                Select Case m_listStructAlarmSetting(CurrentRow).Type
                                    '7.26.330 R א
                                    Case EnumAlarmSettingTableVer9_Layers.COMP_MIN_PRESSURE_RATIO, EnumAlarmSettingTableVer9_Layers.PRESSURE_SWITCH_MIN_VALUE_101
                                        ' Reverses the WeightToView used when these rows were
                                        ' shown.
                                        m_objAlarmSettingParameters.Value = (WeightToTransmit(dg_table(CInt(m_objAlarmSettingParameters.row), 1)))
                                        '7.26.330 R ב
                                    Case EnumAlarmSettingTableVer9_Layers.AMAL, EnumAlarmSettingTableVer9_Layers.PRESSURE_RATIO_LADDER_72
                                        ' Reverses PsiToView, so the stored value goes back to the
                                        ' controller's unit whatever unit the grid shows.
                                        m_objAlarmSettingParameters.Value = (PsiToTransmit(dg_table(CInt(m_objAlarmSettingParameters.row), 1)))
                                    Case EnumAlarmSettingTableVer9_Layers.NUM_OF_ACT_COMP, EnumAlarmSettingTableVer9_Layers.NUM_OF_CONTR_COMP
                                        Select Case m_enumPlatinumType
                                            Case ControllerType._1119, ControllerType._1115
                                                m_objAlarmSettingParameters.Value = dg_table(CInt(m_objAlarmSettingParameters.row), 1)
                                        End Select
                                    Case Else
                                        m_objAlarmSettingParameters.Value = dg_table(CInt(m_objAlarmSettingParameters.row), 1)

                                End Select


                            ' Header rows carry no value, so the record is left as it is.
                            Case eALARM_SET_PARAMETERS_TITLE.ASP_TITLE_HEADER

                            Case eALARM_SET_PARAMETERS_TITLE.ASP_TITLE_COMBO
                                ' Combo values are read from dg_display, not dg_table, and stored
                                ' straight into the Single Value field.
                                m_objAlarmSettingParameters.Value = dg_display(CInt(m_objAlarmSettingParameters.row), 1)
                            Case eALARM_SET_PARAMETERS_TITLE.ASP_TITLE_TIME
                                Select Case m_objAlarmSettingParameters.Type
                                    Case EnumAlarmSettingTableVer9_Layers.DEFROST_WORK_TIME, EnumAlarmSettingTableVer9_Layers.DEFROST_WEEK_ALERT

                                        Select Case m_enumPlatinumType
                                            Case ControllerType._1119, ControllerType._1115
                                                ' Uses the same controller check as the conversion,
                                                ' because these rows exist in the grid only on _1119
                                                ' and _1115.
                                                m_objAlarmSettingParameters.Value = FromTimeToNum(dg_table(CInt(m_objAlarmSettingParameters.row), 1))
                                        End Select
                                    Case Else
                                        m_objAlarmSettingParameters.Value = FromTimeToNum(dg_table(CInt(m_objAlarmSettingParameters.row), 1))
                                End Select
                            Case eALARM_SET_PARAMETERS_TITLE.ASP_TITLE_TEMPERATURE
                                m_objAlarmSettingParameters.Value = (TempToTransmit(dg_table(CInt(m_objAlarmSettingParameters.row), 1)))
                            Case eALARM_SET_PARAMETERS_TITLE.ASP_TITLE_DIFF
                                m_objAlarmSettingParameters.Value = (DiffToTransmit(dg_table(CInt(m_objAlarmSettingParameters.row), 1)))

                        End Select

                    End If

                    ' Written back on every pass, because the list holds copies of the structure
                    ' and changes made to the scratch record would otherwise be lost.
                    Me.m_listStructAlarmSetting(CurrentRow) = m_objAlarmSettingParameters

                Next
            End With

        Catch ex As Exception
            WriteErrorToFile("NewAlaramSetting", "UpdateStruct", m_intControllerID, , ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' One alarm parameter. The first five fields are exchanged with the controller in declaration
    ''' order, and row is filled only on the grid side.
    ''' </summary>
    Structure AlarmSetting_Struct
        Dim Type As EnumAlarmSettingTableVer9_Layers
        Dim Num As Integer
        ''' <summary>
        ''' Raw controller value; how it is shown depends on Title and Type.
        ''' </summary>
        Dim Value As Single
        ''' <summary>
        ''' Compared against eALARM_SET_PARAMETERS_TITLE values to choose how the value is displayed
        ''' and converted back; a title outside those cases adds no row.
        ''' </summary>
        Dim Title As Short
        Dim IsDisplay As Short
        ''' <summary>
        ''' Grid row given to the record by the last conversion; a Byte, so it can hold 0 to 255.
        ''' </summary>
        Dim row As Byte
    End Structure

#End Region

End Class
