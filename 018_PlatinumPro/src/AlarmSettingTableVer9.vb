' Reads alarm-setting records from a controller buffer, shows the displayed ones as a grid of
' labels and values, and writes edited values back for transmission. InitializeTable fixes the
' record size. The TableSize setter turns the controller's byte count into a record count, and
' CopyDataForReceive fills m_listStructAlarmSetting with that many records.
' ConvertDataFromStructureToDataTableAll chooses a row layout and a unit conversion from each
' record's Title and Type, and stores the chosen grid row in the record. It also collects the
' combo, header and decimal rows that PrepareGridForDisplay applies afterwards. UpdateStruct reads
' each row back through the matching inverse conversion, and CopyDataForTransmit writes the whole
' list back in received order.
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports DalnoMex

''' <summary>
''' Each record's Title chooses the kind of row: 0 plain value, 1 header, 2 combo, 3 time, 4
''' TempToView value, 5 DiffToView value. Its Type chooses the label key, the unit and whether the
''' row depends on m_enumPlatinumType.
''' </summary>
Public Class AlarmSettingTableVer9
    Inherits cPlatinumProTable

    ''' <summary>
    ''' Holds every record received, displayed or not, in controller order. This same list is sent
    ''' back on transmit.
    ''' </summary>
    Protected m_listStructAlarmSetting As New List(Of AlarmSetting_Struct)
    Private m_objSysAlarmSetting As Sys_Alarm_Setting
    Private m_objAlarmSettingParameters As AlarmSetting_Struct
    Private header_rows() As Byte
    ''' <summary>
    ''' Grid row indexes that PrepareGridForDisplay draws as headers in column 0; filled for Title 1
    ''' records.
    ''' </summary>
    Private header_rows_list As New List(Of Integer)
    ''' <summary>
    ''' Entries added by Utilities.define_grid_cell_combo for Title 2 rows, read back as
    ''' DalnoMex.combo_def by PrepareGridForDisplay.
    ''' </summary>
    Private combo_rows As New List(Of Object)
    ''' <summary>
    ''' Grid rows whose value cell PrepareGridForDisplay formats with one decimal place ("{0:0.0}").
    ''' </summary>
    Private Decimal_rows As New List(Of Object)
    ''' <summary>
    ''' Grid rows formatted with two decimal places ("{0:0.00}"); only the pressure types 58 and 59
    ''' are added.
    ''' </summary>
    Private LongDecimal_rows As New List(Of Object)
    Private Structure combo_def
        Dim grid_row As Integer
        Dim nof_combo_rows As Integer
        Dim type As String
        Dim name As String
    End Structure
    Private m_intRowIndexForCombo As Integer = 0
    ''' <summary>
    ''' Insertion position passed to Utilities.increase when a header row is added to
    ''' header_rows_list.
    ''' </summary>
    Private m_intRowIndexForHeader As Integer = 0
    Private m_intRowIndexForDecimal As Integer = 0
    Private m_listIntTypesCount As New List(Of EnumAlarmSettingTableVer9)
    ''' <summary>
    ''' Number of records expected from the controller, set only by the TableSize setter and used as
    ''' the CopyDataForReceive loop bound.
    ''' </summary>
    Private m_intMaxAlarmsParameter As Integer
    Private Local_Total_Row As Integer

    ''' <summary>
    ''' Sets the command id and enables reading the size from the controller. With
    ''' m_boolReadTableSizeFromController True, the TableSize setter derives the record count
    ''' instead of leaving it at zero.
    ''' </summary>
    Public Sub New()
        m_intTableCommandID = &H3B
        _ShowColumnsHeader = False
        enable_send_to = True
        m_boolReadTableSizeFromController = True
    End Sub

    ''' <summary>
    ''' The getter defers to the base class. The setter keeps the total byte size and, when allowed,
    ''' derives the number of records from it.
    ''' </summary>
    Public Overrides Property TableSize As Integer

        Get
            Return MyBase.TableSize
        End Get

        Set(value As Integer)
            m_intTotalTableDataSize = value
            If m_boolReadTableSizeFromController And m_intRecordSize > 0 Then
                ' This only runs once InitializeTable has set m_intRecordSize. If TableSize is set
                ' earlier, the record count stays 0 and nothing is received. "\" truncates, so a
                ' partial trailing record is not counted; e.g. 120 bytes of 12-byte records gives 20.
                m_intMaxAlarmsParameter = m_intTotalTableDataSize \ m_intRecordSize
            End If
        End Set
    End Property

    ''' <summary>
    ''' After the base initialisation, fixes m_intRecordSize, which the TableSize setter needs
    ''' before it can compute a record count.
    ''' </summary>
    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        m_objAlarmSettingParameters = New AlarmSetting_Struct
        ' The byte subtracted matches the trailing row field, which is never converted to or from
        ' the buffer. The record size therefore covers the five converted fields only.
        m_intRecordSize = Utilities.sizeof(m_objAlarmSettingParameters) - 1
    End Sub

    ''' <summary>
    ''' Decodes m_intMaxAlarmsParameter records from conv_buf and appends each to
    ''' m_listStructAlarmSetting. Any exception ends the loop silently, leaving the records decoded
    ''' so far.
    ''' </summary>
    Protected Overrides Sub CopyDataForReceive()
        ' Reading starts at offset 1 of conv_buf; CopyDataForTransmit starts writing at the same
        ' offset so both use one layout.
        Dim intReceiveByteIndex = 1

        Try
            ' With a record count of 0 (TableSize set before InitializeTable), the loop body never
            ' runs and the list gets no records.
            For intLoopIndex1 As Integer = 0 To m_intMaxAlarmsParameter - 1
                m_objAlarmSettingParameters = New AlarmSetting_Struct
                ' The shared index is passed to every call, so the fields are taken in sequence:
                ' Type, Num, Value, Title, IsDisplay. CopyDataForTransmit must keep this exact
                ' order.
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Type, 1, intReceiveByteIndex)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Num, 1, intReceiveByteIndex)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Value, 1, intReceiveByteIndex)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Title, 1, intReceiveByteIndex)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.IsDisplay, 1, intReceiveByteIndex)
                ' Every record is kept, displayed or not, so CopyDataForTransmit writes all of
                ' them back in place.
                m_listStructAlarmSetting.Add(m_objAlarmSettingParameters)
            Next
            intReceiveByteIndex = 72
        Catch ex As Exception
        End Try


    End Sub

    ''' <summary>
    ''' Writes every record in m_listStructAlarmSetting back into conv_buf in list order, including
    ''' hidden ones. The controller therefore gets the full table, with untouched records unchanged.
    ''' </summary>
    Protected Overrides Sub CopyDataForTransmit()

        ' Offset 1 and the field order below mirror CopyDataForReceive, so each record lands where
        ' it was read from.
        Dim intTransmitByteIndex = 1
        Dim new_byte_val As Byte = 0

        Try
            For intLoopIndex As Integer = 0 To m_listStructAlarmSetting.Count - 1
                m_objAlarmSettingParameters = m_listStructAlarmSetting(intLoopIndex)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Type, 0, intTransmitByteIndex)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Num, 0, intTransmitByteIndex)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Value, 0, intTransmitByteIndex)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Title, 0, intTransmitByteIndex)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.IsDisplay, 0, intTransmitByteIndex)
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Applies display details collected by ConvertDataFromStructureToDataTableAll: combo cells,
    ''' header rows and decimal formats. It must run after that conversion, since the lists it reads
    ''' are filled there.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        ' combo_rows holds the DalnoMex combo_def, not the private structure declared in
        ' this class.
        Dim cmb As DalnoMex.combo_def

        ' First turns every combo row's value cell into a combo box cell, so the item lists below
        ' have a combo to attach to.
        For ind = 0 To combo_rows.Count - 1
            cmb = combo_rows(ind)
            dg_display.CellPresentation(cmb.grid_row, 1) = New DataGridViewComboBoxCell
        Next

        ' Fills each combo's items from language keys; the WeekDays combo uses enum member names,
        ' the others a numeric suffix.
        For ind = 0 To combo_rows.Count - 1
            cmb = combo_rows(ind)
            ' The bound is inclusive, so a combo with nof_combo_rows of 2 gets three entries, with
            ' suffixes 0, 1 and 2.
            For combo_num As Integer = 0 To cmb.nof_combo_rows
                ' WeekDays keys come from the WeekDays enum name for each index, while
                ' "COMBO_NO_YES", "Related" and "PerMinOrHour" map to "PP_"-prefixed keys. Any
                ' other name is used directly as the prefix.
                If cmb.name = "WeekDays" Then
                    dg_display.ComboCellList(cmb.grid_row, 1) = Language(cmb.name & "_" & CType(combo_num, WeekDays).ToString)
                Else
                    If cmb.name = "COMBO_NO_YES" Then
                        dg_display.ComboCellList(cmb.grid_row, 1) = Language("PP_Yes_No" & combo_num)
                    Else
                        If cmb.name = "Related" Then
                            dg_display.ComboCellList(cmb.grid_row, 1) = Language("PP_Related" & combo_num)
                        Else
                            If cmb.name = "PerMinOrHour" Then
                                dg_display.ComboCellList(cmb.grid_row, 1) = Language("PP_PerMinOrHour" & combo_num)
                            Else
                                dg_display.ComboCellList(cmb.grid_row, 1) = Language(cmb.name & combo_num)
                            End If
                        End If
                    End If
                End If
            Next
        Next

        ' Header rows are marked on column 0, where the header title text was placed.
        For ind = 0 To header_rows_list.Count - 1
            dg_display.SetRowAsHeader(header_rows_list(ind), 0)
        Next

        ' Temperature, difference and the decimal plain types (29, 31, 32, 35, 40) display with
        ' one decimal place.
        For ind = 0 To Decimal_rows.Count - 1
            dg_display.CellFormat(Decimal_rows(ind), 1) = "{0:0.0}"
        Next

        ' Pressure values display with two decimal places.
        For ind = 0 To LongDecimal_rows.Count - 1
            dg_display.CellFormat(LongDecimal_rows(ind), 1) = "{0:0.00}"
        Next

        Return True
    End Function

    ''' <summary>
    ''' Five table columns (label, value, key, row number and one more); only the first two are
    ''' shown.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 5
        m_intNumberOFColumnsToDisplay = 2
    End Sub

    ''' <summary>
    ''' Every conversion goes through the full routine below.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        ConvertDataFromStructureToDataTableAll(dg_table)
    End Sub


    ''' <summary>
    ''' Builds one grid row per displayed record. Column 0 holds the localized label, 1 the value in
    ''' display units, 2 the language key and 3 the row index. The chosen row is stored in the
    ''' record so UpdateStruct can read it back.
    ''' </summary>
    Public Sub ConvertDataFromStructureToDataTableAll(ByRef dg_table As datagridTable)

        ' Counts rows actually added. It becomes m_intTableTotalRows and the row value stored in
        ' each record.
        Dim intRowIndex As Integer = 0
        Dim AlarmSettingTitle As Integer = 0
        Dim DecimalIndex As Integer = 0
        Dim LongDecimalIndex As Integer = 0
        Dim local_type As EnumAlarmSettingTableVer9

        Try
            With dg_table
                ' Walks the records in controller order; hidden records (IsDisplay not 1) get no
                ' row and keep their previous row value.
                For intLoopIndex As Int16 = 0 To m_listStructAlarmSetting.Count - 1
                    m_objAlarmSettingParameters = m_listStructAlarmSetting(intLoopIndex)

                    ' Hidden records get no row.
                    If m_listStructAlarmSetting(intLoopIndex).IsDisplay = 1 Then
                        AlarmSettingTitle = m_objAlarmSettingParameters.Title

                        ' Title picks the kind of row; each branch adds a row with AddRow and
                        ' fills it at intRowIndex. The Select after this one advances the index.
                        Select Case AlarmSettingTitle
                            Case 0
                                local_type = m_listStructAlarmSetting(intLoopIndex).Type
                                Select Case local_type
                                    ' Type 24 labels carry a "#" placeholder, replaced with the
                                    ' 1-based Num; for example Num 2 shows as "3".
                                    Case 24

                                        dg_table.AddRow()
                                        ' The key in column 2 appends the same 1-based number with
                                        ' a space, keeping it distinct per Num.
                                        .Item(intRowIndex, 0, -1) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString).ToString.Replace("#", (m_objAlarmSettingParameters.Num + 1).ToString)
                                        .Item(intRowIndex, 1, -1) = MyBase.WeightToView(m_listStructAlarmSetting(intLoopIndex).Value, True)
                                        .Item(intRowIndex, 2, -1) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString & " " & (m_objAlarmSettingParameters.Num + 1)
                                        .Item(intRowIndex, 3, -1) = intRowIndex

                                    Case 25
                                        dg_table.AddRow()
                                        .Item(intRowIndex, 0, -1) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                        .Item(intRowIndex, 1, -1) = MyBase.WeightToView(m_listStructAlarmSetting(intLoopIndex).Value, True)
                                        .Item(intRowIndex, 2, -1) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                        .Item(intRowIndex, 3, -1) = intRowIndex
                                    ' On S20 and IM_3100 controllers these types get no row. The
                                    ' row-advancing Select below and HasGridRow skip them for the
                                    ' same controllers.
                                    Case 28, 30, 33, 34, 42
                                        Select Case m_enumPlatinumType
                                            Case ControllerType.S20, ControllerType.IM_3100

                                            Case Else
                                                dg_table.AddRow()
                                                .Item(intRowIndex, 0, -1) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                                .Item(intRowIndex, 1, -1) = String.Format(m_listStructAlarmSetting(intLoopIndex).Value, "0")
                                                .Item(intRowIndex, 2, -1) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                                .Item(intRowIndex, 3, -1) = intRowIndex
                                        End Select


                                    ' Same controller rule as the previous group, but these rows
                                    ' are also listed for one-decimal formatting.
                                    Case 29, 31, 32, 35, 40
                                        Select Case m_enumPlatinumType
                                            Case ControllerType.S20, ControllerType.IM_3100

                                            Case Else
                                                dg_table.AddRow()
                                                .Item(intRowIndex, 0, -1) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                                .Item(intRowIndex, 1, -1) = String.Format(m_listStructAlarmSetting(intLoopIndex).Value, "0:0.0")
                                                .Item(intRowIndex, 2, -1) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                                Decimal_rows.Insert(Utilities.increase(DecimalIndex), intRowIndex)
                                                .Item(intRowIndex, 3, -1) = intRowIndex
                                        End Select

                                    ' Type 26, 27, 36 to 39, 41 and 44 to 46 rows here are not
                                    ' filtered by controller, yet the row-advancing Select below
                                    ' skips them on S20 and IM_3100.
                                    Case 26, 27, 36, 37, 38, 39, 41, 43, 44, 45, 46, 47
                                        dg_table.AddRow()
                                        .Item(intRowIndex, 0, -1) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                        .Item(intRowIndex, 1, -1) = String.Format(m_listStructAlarmSetting(intLoopIndex).Value, "0")
                                        .Item(intRowIndex, 2, -1) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                        .Item(intRowIndex, 3, -1) = intRowIndex
                                    ' Type 48 appends the 1-based Num to both the label and the
                                    ' key, like type 24.
                                    Case 48
                                        dg_table.AddRow()
                                        .Item(intRowIndex, 0, -1) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString) & " " & (m_objAlarmSettingParameters.Num + 1)
                                        .Item(intRowIndex, 1, -1) = String.Format(m_listStructAlarmSetting(intLoopIndex).Value, "0")
                                        .Item(intRowIndex, 2, -1) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString & " " & (m_objAlarmSettingParameters.Num + 1)
                                        .Item(intRowIndex, 3, -1) = intRowIndex
                                    Case Else
                                        Select Case local_type
                                            ' Pressure types show BAR or PSI in the label
                                            ' according to length_unit. PsiToView converts the
                                            ' value, and UpdateStruct undoes it with
                                            ' PsiToTransmit.
                                            Case 58, 59
                                                dg_table.AddRow()
                                                Dim local_pressure_unit As String = " (BAR)"
                                                If length_unit = LengthUnits.imperial Then local_pressure_unit = " (PSI)"
                                                .Item(intRowIndex, 0, -1) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString) & local_pressure_unit
                                                .Item(intRowIndex, 1, -1) = PsiToView(m_listStructAlarmSetting(intLoopIndex).Value)
                                                .Item(intRowIndex, 2, -1) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                                LongDecimal_rows.Insert(Utilities.increase(LongDecimalIndex), intRowIndex)
                                                .Item(intRowIndex, 3, -1) = intRowIndex
                                            Case Else
                                                dg_table.AddRow()
                                                .Item(intRowIndex, 0, -1) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                                .Item(intRowIndex, 1, -1) = String.Format(m_listStructAlarmSetting(intLoopIndex).Value, "0")
                                                .Item(intRowIndex, 2, -1) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                                .Item(intRowIndex, 3, -1) = intRowIndex
                                        End Select
                                End Select

                            ' Headers get only a title and an empty value cell, with no key or row
                            ' number in columns 2 and 3. UpdateStruct leaves their values
                            ' untouched.
                            Case 1  ''HEADER
                                Select Case m_listStructAlarmSetting(intLoopIndex).Type
                                    Case 26, 36, 44
                                        Select Case m_enumPlatinumType
                                            Case ControllerType.S20, ControllerType.IM_3100

                                            Case Else
                                                dg_table.AddRow()
                                                ' Records the header's grid row so
                                                ' PrepareGridForDisplay styles it; header types 26,
                                                ' 36 and 44 are omitted for S20 and IM_3100.
                                                header_rows_list.Insert(Utilities.increase(m_intRowIndexForHeader), intRowIndex)
                                                .Item(intRowIndex, 0, -1) = Language("AlarmSetParametersHeader_" & m_objAlarmSettingParameters.Type.ToString)
                                                .Item(intRowIndex, 1, -1) = ""
                                        End Select
                                    Case Else
                                        dg_table.AddRow()
                                        header_rows_list.Insert(Utilities.increase(m_intRowIndexForHeader), intRowIndex)
                                        .Item(intRowIndex, 0, -1) = Language("AlarmSetParametersHeader_" & m_objAlarmSettingParameters.Type.ToString)
                                        .Item(intRowIndex, 1, -1) = ""
                                End Select


                            ' Combo rows display the localized text of the current value. Each
                            ' branch registers the row as a combo of a given size for
                            ' PrepareGridForDisplay.
                            Case 2

                                Select Case m_objAlarmSettingParameters.Type
                                    Case 10
                                        '' weekday combo
                                        dg_table.AddRow()
                                        .Item(intRowIndex, 0, -1) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                        .Item(intRowIndex, 1, -1) = Language("WeekDays_" & CType(m_objAlarmSettingParameters.Value, WeekDays).ToString)
                                        .Item(intRowIndex, 2, -1) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                        .Item(intRowIndex, 3, -1) = intRowIndex
                                        ' Registered with 7, so the inclusive item loop in
                                        ' PrepareGridForDisplay lists WeekDays indexes 0 to 7.
                                        Utilities.define_grid_cell_combo(intRowIndex, 7, "WeekDays", combo_rows, Nothing, Nothing)

                                    Case 14, 17
                                        '' Related combo
                                        dg_table.AddRow()
                                        .Item(intRowIndex, 0, -1) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                        .Item(intRowIndex, 1, -1) = Language("PP_Related" & m_objAlarmSettingParameters.Value)
                                        .Item(intRowIndex, 2, -1) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                        .Item(intRowIndex, 3, -1) = intRowIndex
                                        ' Registered with 2, giving three "PP_Related" items,
                                        ' suffixes 0 to 2.
                                        Utilities.define_grid_cell_combo(intRowIndex, 2, "Related", combo_rows, Nothing, Nothing)
                                    Case 27, 39
                                        '' no_yes combo
                                        Select Case m_enumPlatinumType
                                            Case ControllerType.S20, ControllerType.IM_3100

                                            Case Else
                                                dg_table.AddRow()
                                                .Item(intRowIndex, 0, -1) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                                .Item(intRowIndex, 1, -1) = Language("PP_Yes_No" & m_objAlarmSettingParameters.Value)
                                                ' CInt puts the numeric Type into the key, unlike
                                                ' other rows, where ToString gives the enum member's
                                                ' name when one is defined.
                                                .Item(intRowIndex, 2, -1) = "AlarmSetParameters_" & CInt(m_objAlarmSettingParameters.Type)
                                                .Item(intRowIndex, 3, -1) = intRowIndex
                                                Utilities.define_grid_cell_combo(intRowIndex, 1, "COMBO_NO_YES", combo_rows, Nothing, Nothing)
                                        End Select


                                    Case 41
                                        '' Per min/Hour combo
                                        Select Case m_enumPlatinumType
                                            Case ControllerType.S20, ControllerType.IM_3100

                                            Case Else
                                                dg_table.AddRow()
                                                .Item(intRowIndex, 0, -1) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                                .Item(intRowIndex, 1, -1) = Language("PP_PerMinOrHour" & m_objAlarmSettingParameters.Value)
                                                .Item(intRowIndex, 2, -1) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                                .Item(intRowIndex, 3, -1) = intRowIndex
                                                Utilities.define_grid_cell_combo(intRowIndex, 1, "PerMinOrHour", combo_rows, Nothing, Nothing)
                                        End Select

                                    Case 55, 68
                                        dg_table.AddRow()
                                        .Item(intRowIndex, 0, -1) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                        .Item(intRowIndex, 1, -1) = Language("PP_Yes_No" & m_objAlarmSettingParameters.Value)
                                        .Item(intRowIndex, 2, -1) = "AlarmSetParameters_" & CInt(m_objAlarmSettingParameters.Type)
                                        .Item(intRowIndex, 3, -1) = intRowIndex
                                        Utilities.define_grid_cell_combo(intRowIndex, 1, "COMBO_NO_YES", combo_rows, Nothing, Nothing)

                                End Select

                            ' Time rows show the stored number through FromNumToTime. UpdateStruct
                            ' converts back with FromTimeToNum.
                            Case 3

                                Select Case m_listStructAlarmSetting(intLoopIndex).Type
                                    Case 37, 38, 45, 46
                                        Select Case m_enumPlatinumType
                                            Case ControllerType.S20, ControllerType.IM_3100

                                            Case Else
                                                dg_table.AddRow()
                                                .Item(intRowIndex, 0, -1) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                                .Item(intRowIndex, 1, -1) = Utilities.FromNumToTime(m_listStructAlarmSetting(intLoopIndex).Value)
                                                .Item(intRowIndex, 2, -1) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                                .Item(intRowIndex, 3, -1) = intRowIndex
                                        End Select
                                    Case 61, 62
                                        Select Case m_enumPlatinumType

                                            ' Types 61 and 62 appear only when m_enumPlatinumType
                                            ' is one of these two cast values; HasGridRow repeats
                                            ' this test.
                                            Case CType(1113, ControllerType), CType(1116, ControllerType)
                                                dg_table.AddRow()
                                                .Item(intRowIndex, 0, -1) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                                .Item(intRowIndex, 1, -1) = Utilities.FromNumToTime(m_listStructAlarmSetting(intLoopIndex).Value)
                                                .Item(intRowIndex, 2, -1) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                                .Item(intRowIndex, 3, -1) = intRowIndex
                                            Case Else

                                        End Select
                                    Case Else
                                        dg_table.AddRow()
                                        .Item(intRowIndex, 0, -1) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                        .Item(intRowIndex, 1, -1) = Utilities.FromNumToTime(m_listStructAlarmSetting(intLoopIndex).Value)
                                        .Item(intRowIndex, 2, -1) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                        .Item(intRowIndex, 3, -1) = intRowIndex
                                End Select

                            ' Temperature rows use TempToView in display units and are formatted
                            ' with one decimal place.
                            Case 4
                                dg_table.AddRow()
                                .Item(intRowIndex, 0, -1) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                .Item(intRowIndex, 1, -1) = MyBase.TempToView(m_listStructAlarmSetting(intLoopIndex).Value, True)
                                .Item(intRowIndex, 2, -1) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                Decimal_rows.Insert(Utilities.increase(DecimalIndex), intRowIndex)
                                .Item(intRowIndex, 3, -1) = intRowIndex

                            ' DiffToView rows are converted back with DiffToTransmit in
                            ' UpdateStruct.
                            Case 5
                                dg_table.AddRow()
                                .Item(intRowIndex, 0, -1) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                .Item(intRowIndex, 1, -1) = MyBase.DiffToView(m_listStructAlarmSetting(intLoopIndex).Value)
                                .Item(intRowIndex, 2, -1) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                Decimal_rows.Insert(Utilities.increase(DecimalIndex), intRowIndex)
                                .Item(intRowIndex, 3, -1) = intRowIndex
                        End Select

                        ' Advances the row index only for records that were given a row above,
                        ' following the same rules as HasGridRow.
                        Select Case m_listStructAlarmSetting(intLoopIndex).Type
                            Case 26 To 42, 44 To 46
                                Select Case m_enumPlatinumType
                                    Case ControllerType.S20, ControllerType.IM_3100

                                    Case Else
                                        ' AlarmSetting_Struct is a value type, so the updated copy
                                        ' must be stored back into the list for the row to
                                        ' persist.
                                        m_objAlarmSettingParameters.row = intRowIndex
                                        m_listStructAlarmSetting(intLoopIndex) = m_objAlarmSettingParameters
                                        intRowIndex += 1

                                End Select
                            ' HasGridRow decides here because whether 61 and 62 got a row depends
                            ' on both Title and controller type.
                            Case 61, 62
                                If HasGridRow(m_objAlarmSettingParameters) Then
                                    m_objAlarmSettingParameters.row = intRowIndex
                                    m_listStructAlarmSetting(intLoopIndex) = m_objAlarmSettingParameters
                                    intRowIndex += 1
                                End If
                            Case Else
                                m_objAlarmSettingParameters.row = intRowIndex
                                m_listStructAlarmSetting(intLoopIndex) = m_objAlarmSettingParameters
                                intRowIndex += 1

                        End Select
                    End If
                Next
            End With
            ' Total rows added, counting header rows; on an exception this and the help array
            ' update are skipped.
            m_intTableTotalRows = intRowIndex
            MyBase.UpdateHelpArray(dg_table)

        Catch ex As Exception
            ' Failures are logged and swallowed; the grid keeps whatever rows were added before
            ' the error.
            Utilities.WriteErrorToFile("NewAlaramSetting", "ConvertDataFromStructureToDataTable", m_intControllerID, 0, ex.ToString(), 0, False, "", False)
        End Try

    End Sub

    ''' <summary>
    ''' Matches s against Utilities.SearchedValue: strings ignoring case, combo_def entries by
    ''' grid_row, and anything else by late-bound equality.
    ''' </summary>
    Private Function FindValueIndexInArray(ByVal s As Object) As Boolean
        ' Dispatch is by the runtime type's short name, so the match depends on the type name
        ' alone, not its namespace.
        Dim local_type As String = s.GetType().Name
        Select Case local_type
            Case "String"
                If s.ToLower() = Utilities.SearchedValue.ToLower() Then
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
    ''' Returns the value (index 1) of the param_index-th row whose Column3 equals param_name, and
    ''' passes that row's index-3 entry out through param_row_number.
    ''' </summary>
    Private Function GetValueFromGridByName(ByVal dg_table As datagridTable, ByVal param_name As String, Optional ByVal param_index As Integer = 0, Optional ByRef param_row_number As Integer = 0) As Object

        Dim local_val As Object = Nothing

        Dim results() As DataRow
        ' Single quotes are doubled so a name containing an apostrophe stays a valid DataTable
        ' filter literal.
        results = dg_table.GetDataTable.Select("Column3='" & param_name.Replace("'", "''") & "'")
        ' If fewer than param_index + 1 rows match, indexing throws; nothing here catches it.
        local_val = results(param_index)(1)
        param_row_number = results(param_index)(3)
        Return local_val

    End Function

    ''' <summary>
    ''' Like GetValueFromGridByName, but returns only the index-3 entry of the matching row.
    ''' </summary>
    Private Function GetRowNumFromGridByName(ByVal dg_table As datagridTable, ByVal param_name As String, Optional ByVal param_index As Integer = 0) As Object

        Dim local_val As Object = Nothing

        Dim results() As DataRow
        results = dg_table.GetDataTable.Select("Column3='" & param_name.Replace("'", "''") & "'")
        local_val = results(param_index)(3)
        Return local_val

    End Function

    ''' <summary>
    ''' True when ConvertDataFromStructureToDataTableAll gives this record its own grid row.
    ''' </summary>
    Private Function HasGridRow(ByVal rec As AlarmSetting_Struct) As Boolean
        ' Must agree with the AddRow branches and the row-advancing Select in
        ' ConvertDataFromStructureToDataTableAll. Otherwise UpdateStruct would read a record whose
        ' row field was not set by that conversion.
        Select Case rec.Type
            Case 26 To 42, 44 To 46
                Return m_enumPlatinumType <> ControllerType.S20 AndAlso m_enumPlatinumType <> ControllerType.IM_3100
            ' Only the Title 3 branch filters 61 and 62 by controller, so under any other Title
            ' they count as having a row.
            Case 61, 62
                Return rec.Title <> 3 OrElse m_enumPlatinumType = CType(1113, ControllerType) OrElse m_enumPlatinumType = CType(1116, ControllerType)
        End Select
        Return True
    End Function

    ''' <summary>
    ''' Copies edited grid values back into m_listStructAlarmSetting by each record's stored row,
    ''' applying the inverse of the display conversion. ConvertDataFromStructureToDataTableAll must
    ''' have run first so the row fields are set.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        Try
            With dg_table
                ' Hidden records and those without a row keep their received Value; they are still
                ' written back at the end of each pass.
                For intLoopIndex As Int16 = 0 To m_listStructAlarmSetting.Count - 1
                    m_objAlarmSettingParameters = m_listStructAlarmSetting(intLoopIndex)
                    ' HasGridRow keeps controller-filtered records from reading a row that belongs
                    ' to another record.
                    If m_listStructAlarmSetting(intLoopIndex).IsDisplay = 1 AndAlso HasGridRow(m_objAlarmSettingParameters) Then
                        Select Case m_objAlarmSettingParameters.Title
                            Case 0
                                Select Case m_listStructAlarmSetting(intLoopIndex).Type
                                    ' Weight types go back through WeightToTransmit, pressure
                                    ' through PsiToTransmit; other plain values are taken from the
                                    ' cell as they are.
                                    Case 24, 25
                                        m_objAlarmSettingParameters.Value = MyBase.WeightToTransmit(.Item(m_objAlarmSettingParameters.row, 1, -1))
                                    Case 58, 59
                                        m_objAlarmSettingParameters.Value = PsiToTransmit(.Item(m_objAlarmSettingParameters.row, 1, -1))
                                    Case Else
                                        m_objAlarmSettingParameters.Value = .Item(m_objAlarmSettingParameters.row, 1, -1)
                                End Select


                            Case 1



                            ' The table cell holds localized combo text, so the value is read from
                            ' dg_display at the same row and column instead.
                            Case 2
                                '' combo
                                m_objAlarmSettingParameters.Value = dg_display(m_objAlarmSettingParameters.row, 1)

                            ' Time text is turned back into the stored number, the inverse of
                            ' FromNumToTime used for display.
                            Case 3
                                m_objAlarmSettingParameters.Value = Utilities.FromTimeToNum(.Item(m_objAlarmSettingParameters.row, 1, -1))

                            Case 4
                                m_objAlarmSettingParameters.Value = MyBase.TempToTransmit(.Item(m_objAlarmSettingParameters.row, 1, -1))

                            Case 5
                                m_objAlarmSettingParameters.Value = MyBase.DiffToTransmit(.Item(m_objAlarmSettingParameters.row, 1, -1))

                        End Select
                    End If
                    ' Writing the copy back is required because the list returns a copy of the
                    ' structure.
                    m_listStructAlarmSetting(intLoopIndex) = m_objAlarmSettingParameters

                Next
            End With

        Catch ex As Exception

            ' Failures are logged and swallowed; records processed before the error keep their new
            ' values.
            Utilities.WriteErrorToFile("NewAlaramSetting", "UpdateStruct", m_intControllerID, 0, ex.ToString(), 0, False, "", False)
        End Try

    End Sub

    ''' <summary>
    ''' One alarm setting. Type, Num, Value, Title and IsDisplay are exchanged with the controller
    ''' in that order, while row exists only on this side.
    ''' </summary>
    Public Structure AlarmSetting_Struct
        ''' <summary>
        ''' Type selects the label key and, with Title, the display and conversion rules.
        ''' </summary>
        Dim Type As EnumAlarmSettingTableVer9
        Dim Num As Integer
        ''' <summary>
        ''' Stored in controller units; conversion to display units happens only when building the
        ''' grid.
        ''' </summary>
        Dim Value As Single
        Dim Title As Short
        Dim IsDisplay As Short
        ''' <summary>
        ''' Grid row assigned by ConvertDataFromStructureToDataTableAll and read by UpdateStruct; as
        ''' a Byte it holds 0 to 255 and is never sent.
        ''' </summary>
        Dim row As Byte
    End Structure

End Class
