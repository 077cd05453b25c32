' Reads a table of alarm-setting records from the controller's byte buffer and shows the
' displayable ones as a two-column label/value grid. It writes the edited values back into the
' same buffer layout for sending. The setter of TableSize turns the total byte size into a record
' count, using the record size that InitializeTable computes. CopyDataForReceive fills
' m_listStructAlarmSetting from the buffer. ConvertDataFromStructureToDataTableAll then builds the
' grid rows, stores each record's grid row in its row field, and collects header, combo and
' decimal row lists; PrepareGridForDisplay styles those rows and UpdateStruct reads values back
' through row. CopyDataForTransmit serialises the whole list, so the grid must be built before it
' is styled or read back.
Imports System.Windows.Forms
Imports DalnoMex
Imports System.Data
Public Class AlarmSettingTableVer6
    Inherits cPlatinumProTable
    ''' <summary>
    ''' Holds every received record, in buffer order; those with IsDisplay = 1 are displayed and
    ''' edited, and all are transmitted.
    ''' </summary>
    Protected m_listStructAlarmSetting As New List(Of AlarmSetting_Struct)
    Private m_objSysAlarmSetting As Sys_Alarm_Setting
    Private m_objAlarmSettingParameters As AlarmSetting_Struct
    Dim header_rows() As Byte

    ''' <summary>
    ''' Grid row indexes of section-header rows, which are records with Title 1.
    ''' ConvertDataFromStructureToDataTableAll fills it and PrepareGridForDisplay reads it.
    ''' </summary>
    Dim header_rows_list As New List(Of Integer)
    ''' <summary>
    ''' Combo definitions registered through define_grid_cell_combo while the grid is built.
    ''' PrepareGridForDisplay reads each one back as a DalnoMex.combo_def and uses its grid_row,
    ''' nof_combo_rows and name.
    ''' </summary>
    Dim combo_rows As New List(Of Object)
    ''' <summary>
    ''' Grid rows whose value cell gets the one-decimal format "{0:0.0}": temperature, differential
    ''' and cut-in/cut-out values.
    ''' </summary>
    Dim Decimal_rows As New List(Of Object)
    ''' <summary>
    ''' Grid rows whose value cell gets the two-decimal format "{0:0.00}": the pressure rows
    ''' converted with PsiToView.
    ''' </summary>
    Dim LongDecimal_rows As New List(Of Object)
    Dim m_intRowIndexForCombo As Integer = 0
    ''' <summary>
    ''' Insert position in header_rows_list, passed to Utilities.increase. As a field it keeps its
    ''' value from one grid build to the next, unlike the local decimal indexes.
    ''' </summary>
    Dim m_intRowIndexForHeader As Integer = 0
    Dim m_intRowIndexForDecimal As Integer = 0

    Private m_listIntTypesCount As New List(Of EnumAlarmSettingTableVer6)
    ''' <summary>
    ''' Number of records to parse on receive, set only by the TableSize setter.
    ''' </summary>
    Private m_intMaxAlarmsParameter As Integer

    Dim Local_Total_Row As Integer

    ''' <summary>
    ''' Command 59 identifies the table. Setting m_boolReadTableSizeFromController lets the
    ''' TableSize setter derive the record count from the size the controller reports.
    ''' </summary>
    Public Sub New()
        m_intTableCommandID = 59
        _ShowColumnsHeader = False
        enable_send_to = True
        m_boolReadTableSizeFromController = True
    End Sub

    Public Overrides Property TableSize() As Integer
        Get
            Return MyBase.TableSize
        End Get
        Set(ByVal value As Integer)
            m_intTotalTableDataSize = value
            ' The count is only recalculated once InitializeTable has set m_intRecordSize; with a
            ' record size of 0 the setter stores the byte size and leaves the count as it was.
            If m_boolReadTableSizeFromController And m_intRecordSize > 0 Then
                ' \ truncates, so a partial trailing record is not counted. For example, 240
                ' bytes at a record size of 12 gives 20 records, and 250 bytes also gives 20.
                m_intMaxAlarmsParameter = m_intTotalTableDataSize \ m_intRecordSize
            End If
        End Set
    End Property
    ''' <summary>
    ''' The base initialisation runs first, then the record size is fixed from a fresh
    ''' AlarmSetting_Struct.
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As System.Collections.Generic.List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        m_objAlarmSettingParameters = New AlarmSetting_Struct
        ' The 1 subtracted matches the one-byte row field, which the converters below never read
        ' or write; only Type, Num, Value, Title and IsDisplay travel in the buffer.
        m_intRecordSize = (Utilities.sizeof(m_objAlarmSettingParameters)) - 1
    End Sub

    ''' <summary>
    ''' Fields are read in a fixed order (Type, Num, Value, Title, IsDisplay), and every call shares
    ''' one converter_stage that starts at 1. CopyDataForTransmit writes in the same order, so a
    ''' received record goes back in the same layout.
    ''' </summary>
    Protected Overrides Sub CopyDataForReceive()
        Dim converter_stage As Integer = 1
        Try
            ' With a count of 0 the loop does not run and the list gains nothing.
            For l_intTempCounter = 0 To m_intMaxAlarmsParameter - 1
                ' A new structure per record gives each one default fields, so row starts at 0
                ' until the grid is built.
                m_objAlarmSettingParameters = New AlarmSetting_Struct
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Type, DataDirection.Receive, converter_stage)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Num, DataDirection.Receive, converter_stage)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Value, DataDirection.Receive, converter_stage)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Title, DataDirection.Receive, converter_stage)

                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.IsDisplay, DataDirection.Receive, converter_stage)
                ' Every record is kept, so CopyDataForTransmit writes all of them back.
                m_listStructAlarmSetting.Add(m_objAlarmSettingParameters)
            Next
            converter_stage = 67
        Catch ex As Exception


        End Try
    End Sub

    ''' <summary>
    ''' Writes every record in list order, whether displayed or not, using the field order of
    ''' CopyDataForReceive. Values edited in the grid only appear here after UpdateStruct has stored
    ''' them in the list.
    ''' </summary>
    Protected Overrides Sub CopyDataForTransmit()
        Dim converter_stage As Integer
        Dim decimalCount As Byte
        converter_stage = 1
        decimalCount = 0
        Try
            For l_intTempCounter = 0 To m_listStructAlarmSetting.Count - 1
                ' The list holds structures, so this is a copy; it is only read here.
                m_objAlarmSettingParameters = m_listStructAlarmSetting(l_intTempCounter)


                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Type, DataDirection.Transmit, converter_stage)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Num, DataDirection.Transmit, converter_stage)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Value, DataDirection.Transmit, converter_stage)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Title, DataDirection.Transmit, converter_stage)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.IsDisplay, DataDirection.Transmit, converter_stage)

            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Depends on the lists filled while the grid was built, so it must run after
    ''' ConvertDataFromStructureToDataTableAll. Column 0 is the read-only label and column 1 the
    ''' value.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Dim combo As New DalnoMex.combo_def
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        ' The cells are first made combo cells in one pass; the item lists are filled in a second
        ' pass below.
        For l_intTempCounter = 0 To combo_rows.Count - 1
            combo = combo_rows(l_intTempCounter)
            dg_display.CellPresentation(combo.grid_row, 1) = New System.Windows.Forms.DataGridViewComboBoxCell
        Next

        For l_intTempCounter = 0 To combo_rows.Count - 1
            combo = combo_rows(l_intTempCounter)
            Dim tempC As Integer = 0
            ' The upper bound is inclusive, so a nof_combo_rows of 2 yields three items with
            ' indexes 0, 1 and 2.
            For tempC = 0 To combo.nof_combo_rows
                ' Each item key is built the same way as the value text written while the grid was
                ' built, such as "PP_Yes_No" followed by the index, so the cell's current text is
                ' one of the items. For WeekDays the index is cast to the WeekDays enum and its
                ' member name follows "WeekDays_".
                If combo.name = "WeekDays" Then
                    dg_display.ComboCellList(combo.grid_row, 1) = Language(combo.name & "_" & CType(tempC, WeekDays).ToString)
                ElseIf (combo.name = "COMBO_NO_YES") Then
                    dg_display.ComboCellList(combo.grid_row, 1) = Language("PP_Yes_No" & tempC)
                ElseIf (combo.name = "Related") Then
                    dg_display.ComboCellList(combo.grid_row, 1) = Language("PP_Related" & tempC)
                ElseIf (combo.name = "PerMinOrHour") Then
                    dg_display.ComboCellList(combo.grid_row, 1) = Language("PP_PerMinOrHour" & tempC)
                Else
                    dg_display.ComboCellList(combo.grid_row, 1) = Language(combo.name & tempC)
                End If
            Next

        Next



        ' Only column 0 is marked as a header; header rows carry an empty value in column 1.
        For l_intTempCounter = 0 To header_rows_list.Count - 1

            dg_display.SetRowAsHeader(header_rows_list(l_intTempCounter), 0)

        Next

        For l_intTempCounter = 0 To Decimal_rows.Count - 1

            dg_display.CellFormat(Decimal_rows(l_intTempCounter), 1) = "{0:0.0}"

        Next
        For l_intTempCounter = 0 To LongDecimal_rows.Count - 1

            dg_display.CellFormat(LongDecimal_rows(l_intTempCounter), 1) = "{0:0.00}"

        Next

        Return True
    End Function

    ''' <summary>
    ''' Five columns exist in the table but only the first two (label and value) are shown; columns
    ''' 2 and 3 hold each row's name key and row number.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 5
        m_intNumberOFColumnsToDisplay = 2
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        ConvertDataFromStructureToDataTableAll(dg_table)
    End Sub
    ''' <summary>
    ''' Handles only records with IsDisplay = 1. Title picks the kind of row: 0 a plain or
    ''' unit-converted number, 1 a section header, 2 a combo choice, 3 a time, 4 a temperature and 5
    ''' a differential. Type then picks the label and any special handling. Column 2 holds the
    ''' "AlarmSetParameters_" name key and column 3 the row number, which GetValueFromGridByName and
    ''' GetRowNumFromGridByName look up.
    ''' </summary>
    Public Sub ConvertDataFromStructureToDataTableAll(ByRef dg_table As datagridTable)
        Dim rowIndex As Integer = 0
        Dim decimalIndex As Integer = 0
        Dim longdecimalIndex As Integer = 0
        Try
            ' Every AddRow appends at the end, so the row just added sits at rowIndex until
            ' rowIndex is advanced after the Select below.
            With dg_table
                For l_intTempCounter As Short = 0 To m_listStructAlarmSetting.Count - 1

                    m_objAlarmSettingParameters = m_listStructAlarmSetting(l_intTempCounter)
                    If (m_listStructAlarmSetting(l_intTempCounter).IsDisplay = 1) Then
                        Select Case m_objAlarmSettingParameters.Title
                            Case 0
                                Select Case m_listStructAlarmSetting(l_intTempCounter).Type
                                    Case EnumAlarmSettingTableVer6.PumpRST_INT
                                        dg_table.AddRow()
                                        ' The "#" in the translated label is replaced with the
                                        ' one-based Num, so Num 0 shows as "1"; the name key in
                                        ' column 2 gets the same suffix, making each pump's key
                                        ' distinct.
                                        .Item(rowIndex, 0) = Language.Item("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString).ToString.Replace("#", m_objAlarmSettingParameters.Num + 1)
                                        .Item(rowIndex, 1) = WeightToView(m_listStructAlarmSetting(l_intTempCounter).Value, True)
                                        .Item(rowIndex, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString & " " & m_objAlarmSettingParameters.Num + 1
                                        .Item(rowIndex, 3) = rowIndex
                                    Case EnumAlarmSettingTableVer6.Low_Uniformity_Delta_TEMP
                                        dg_table.AddRow()
                                        .Item(rowIndex, 0) = Language.Item("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                        .Item(rowIndex, 1) = WeightToView(m_listStructAlarmSetting(l_intTempCounter).Value, True)
                                        .Item(rowIndex, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                        .Item(rowIndex, 3) = rowIndex
                                    Case EnumAlarmSettingTableVer6.Low_Pressure_Drop1_IN,
                                         EnumAlarmSettingTableVer6.Low_Pressure_Ratio1_IN,
                                         EnumAlarmSettingTableVer6.Low_Pressure_Drop2_IN,
                                         EnumAlarmSettingTableVer6.Low_Pressure_Ratio2_IN,
                                         EnumAlarmSettingTableVer6.Low_Pressure_Drop3_IN
                                        ' No row is added for these types on the two FREESENSE
                                        ' models.
                                        Select Case m_enumPlatinumType
                                            Case ControllerType.FREESENSE_FCX_1106,
                                                 ControllerType.FREESENSE_FCX_1117

                                            Case Else
                                                dg_table.AddRow()

                                                .Item(rowIndex, 0) = Language.Item("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                                .Item(rowIndex, 1) = String.Format(m_listStructAlarmSetting(l_intTempCounter).Value, "0")
                                                .Item(rowIndex, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                                .Item(rowIndex, 3) = rowIndex

                                        End Select


                                    Case EnumAlarmSettingTableVer6.Suction_Cut_Out_TEMP,
                                         EnumAlarmSettingTableVer6.Suction_Cut_Out_PSI,
                                         EnumAlarmSettingTableVer6.Discharge_Cut_In_TEMP,
                                         EnumAlarmSettingTableVer6.Discharge_Cut_In_PSI,
                                         EnumAlarmSettingTableVer6.Liquid_TEMP
                                        Select Case m_enumPlatinumType
                                            Case ControllerType.FREESENSE_FCX_1106,
                                                 ControllerType.FREESENSE_FCX_1117

                                            Case Else
                                                dg_table.AddRow()

                                                .Item(rowIndex, 0) = Language.Item("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                                .Item(rowIndex, 1) = String.Format(m_listStructAlarmSetting(l_intTempCounter).Value, "0:0.0")
                                                .Item(rowIndex, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString

                                                ' Records the row for one-decimal formatting,
                                                ' matching the "0:0.0" pattern of these values.
                                                Decimal_rows.Insert(Utilities.increase(decimalIndex), rowIndex)

                                                .Item(rowIndex, 3) = rowIndex

                                        End Select
                                    Case EnumAlarmSettingTableVer6.Fan0_Arrests_Count
                                        dg_table.AddRow()

                                        ' Fans share one type, so the one-based Num is appended to
                                        ' both label and key; Num 2 gives " 3".
                                        .Item(rowIndex, 0) = Language.Item("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString) & " " & m_objAlarmSettingParameters.Num + 1
                                        .Item(rowIndex, 1) = String.Format(m_listStructAlarmSetting(l_intTempCounter).Value, "0")
                                        .Item(rowIndex, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString & " " & m_objAlarmSettingParameters.Num + 1
                                        .Item(rowIndex, 3) = rowIndex

                                    Case EnumAlarmSettingTableVer6.P115_dP_Gen18,
                                         EnumAlarmSettingTableVer6.HighPressureDrop
                                        dg_table.AddRow()

                                        ' The unit shown follows length_unit: BAR by default, PSI
                                        ' when American units are set. UpdateStruct converts back
                                        ' with PsiToTransmit.
                                        Dim tempPressureUnit As String = " (BAR)"
                                        If (length_unit = LengthUnits.AMERICAN_UNITS) Then
                                            tempPressureUnit = " (PSI)"

                                        End If
                                        .Item(rowIndex, 0) = Language.Item("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString) & tempPressureUnit
                                        .Item(rowIndex, 1) = Me.PsiToView(m_listStructAlarmSetting(l_intTempCounter).Value)
                                        .Item(rowIndex, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                        ' Pressure rows get the two-decimal format.
                                        LongDecimal_rows.Insert(Utilities.increase(longdecimalIndex), rowIndex)

                                        .Item(rowIndex, 3) = rowIndex
                                    Case Else


                                        dg_table.AddRow()
                                        .Item(rowIndex, 0) = Language.Item("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                        .Item(rowIndex, 1) = String.Format(m_listStructAlarmSetting(l_intTempCounter).Value, "0")
                                        .Item(rowIndex, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                        .Item(rowIndex, 3) = rowIndex

                                End Select

                            ' Title 1 rows are section headers: an empty value, no name key and no
                            ' row number in columns 2 and 3. UpdateStruct leaves these records
                            ' unchanged.
                            Case 1
                                Select Case m_listStructAlarmSetting(l_intTempCounter).Type

                                    Case EnumAlarmSettingTableVer6.Pump0_INT,
                                         EnumAlarmSettingTableVer6.SectionX_INT,
                                         EnumAlarmSettingTableVer6.Fan0_INT

                                        Select Case m_enumPlatinumType
                                            Case ControllerType.FREESENSE_FCX_1106,
                                                 ControllerType.FREESENSE_FCX_1117

                                            Case Else
                                                dg_table.AddRow()
                                                ' The header is shown on every model except the two
                                                ' FREESENSE ones, where this section is left out.
                                                header_rows_list.Insert(Utilities.increase(m_intRowIndexForHeader), rowIndex)
                                                .Item(rowIndex, 0) = Language.Item("AlarmSetParametersHeader_" & m_objAlarmSettingParameters.Type.ToString)
                                                .Item(rowIndex, 1) = ""

                                        End Select

                                    Case Else
                                        dg_table.AddRow()
                                        header_rows_list.Insert(Utilities.increase(m_intRowIndexForHeader), rowIndex)
                                        .Item(rowIndex, 0) = Language.Item("AlarmSetParametersHeader_" & m_objAlarmSettingParameters.Type.ToString)

                                        .Item(rowIndex, 1) = ""

                                End Select

                            ' Title 2 rows show the translated choice text and get a combo cell.
                            ' UpdateStruct reads these rows from dg_display, not dg_table.
                            Case 2
                                Select Case m_objAlarmSettingParameters.Type
                                    Case EnumAlarmSettingTableVer6.ConstToWeekSchedule
                                        dg_table.AddRow()

                                        .Item(rowIndex, 0) = Language.Item("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                        ' Value is a Single cast to the WeekDays enum, so 3.0
                                        ' picks the member with value 3, whose name is joined to
                                        ' "WeekDays_".
                                        .Item(rowIndex, 1) = Language("WeekDays_" & CType(m_objAlarmSettingParameters.Value, WeekDays).ToString)
                                        .Item(rowIndex, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                        .Item(rowIndex, 3) = rowIndex
                                        define_grid_cell_combo(rowIndex, 7, "WeekDays", combo_rows, Nothing, Nothing)

                                    Case EnumAlarmSettingTableVer6.RelayOut4_StartTime_SD,
                                         EnumAlarmSettingTableVer6.RelayOut5_StartTime_SD
                                        dg_table.AddRow()

                                        .Item(rowIndex, 0) = Language.Item("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                        ' Value is joined into the key as text, so a Value of 1
                                        ' looks up "PP_Related1", the same key
                                        ' PrepareGridForDisplay uses for item 1.
                                        .Item(rowIndex, 1) = Language("PP_Related" & m_objAlarmSettingParameters.Value)
                                        .Item(rowIndex, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                        .Item(rowIndex, 3) = rowIndex
                                        define_grid_cell_combo(rowIndex, 2, "Related", combo_rows, Nothing, Nothing)
                                    Case EnumAlarmSettingTableVer6.HeatNotConnectedOverride_Enable,
                                         EnumAlarmSettingTableVer6.FanExist_F4_1_CSC2
                                        Select Case m_enumPlatinumType
                                            Case ControllerType.FREESENSE_FCX_1106,
                                                 ControllerType.FREESENSE_FCX_1117

                                            Case Else
                                                dg_table.AddRow()

                                                .Item(rowIndex, 0) = Language.Item("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                                .Item(rowIndex, 1) = Language("PP_Yes_No" & m_objAlarmSettingParameters.Value)
                                                .Item(rowIndex, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                                .Item(rowIndex, 3) = rowIndex
                                                define_grid_cell_combo(rowIndex, 1, "COMBO_NO_YES", combo_rows, Nothing, Nothing)
                                        End Select
                                    Case EnumAlarmSettingTableVer6.BSPDueUnit
                                        Select Case m_enumPlatinumType
                                            Case ControllerType.FREESENSE_FCX_1106,
                                                 ControllerType.FREESENSE_FCX_1117

                                            Case Else
                                                dg_table.AddRow()

                                                .Item(rowIndex, 0) = Language.Item("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                                .Item(rowIndex, 1) = Language("PP_PerMinOrHour" & m_objAlarmSettingParameters.Value)
                                                .Item(rowIndex, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                                .Item(rowIndex, 3) = rowIndex
                                                define_grid_cell_combo(rowIndex, 1, "PerMinOrHour", combo_rows, Nothing, Nothing)
                                        End Select
                                    Case EnumAlarmSettingTableVer6.FanExist_F5_3_CSC2
                                        dg_table.AddRow()

                                        .Item(rowIndex, 0) = Language.Item("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                        .Item(rowIndex, 1) = Language("PP_Yes_No" & m_objAlarmSettingParameters.Value)
                                        .Item(rowIndex, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                        .Item(rowIndex, 3) = rowIndex
                                        define_grid_cell_combo(rowIndex, 1, "COMBO_NO_YES", combo_rows, Nothing, Nothing)

                                End Select

                            ' Title 3 values are shown as times through FromNumToTime;
                            ' UpdateStruct turns them back with FromTimeToNum.
                            Case 3
                                Select Case m_listStructAlarmSetting(l_intTempCounter).Type
                                    Case EnumAlarmSettingTableVer6.FreezeProtection_Temp_F4_1_CSC2,
                                         EnumAlarmSettingTableVer6.FreezeProtection_Temp_F4_2_CSC2,
                                         EnumAlarmSettingTableVer6.FreezeProtection_Temp_F5_3_CSC2,
                                         EnumAlarmSettingTableVer6.FreezeProtection_Temp_F5_4_CSC2
                                        Select Case m_enumPlatinumType
                                            Case ControllerType.FREESENSE_FCX_1106,
                                                 ControllerType.FREESENSE_FCX_1117

                                            Case Else
                                                dg_table.AddRow()
                                                .Item(rowIndex, 0) = Language.Item("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                                .Item(rowIndex, 1) = FromNumToTime(m_listStructAlarmSetting(l_intTempCounter).Value)
                                                .Item(rowIndex, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                                .Item(rowIndex, 3) = rowIndex
                                        End Select
                                    Case Else

                                        dg_table.AddRow()
                                        .Item(rowIndex, 0) = Language.Item("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                        .Item(rowIndex, 1) = FromNumToTime(m_listStructAlarmSetting(l_intTempCounter).Value)
                                        .Item(rowIndex, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                        .Item(rowIndex, 3) = rowIndex
                                End Select
                            ' Temperature rows go through TempToView and get one decimal;
                            ' UpdateStruct reverses them with TempToTransmit.
                            Case 4
                                dg_table.AddRow()
                                .Item(rowIndex, 0) = Language.Item("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                .Item(rowIndex, 1) = TempToView(m_listStructAlarmSetting(l_intTempCounter).Value, True)
                                .Item(rowIndex, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString

                                Decimal_rows.Insert(Utilities.increase(decimalIndex), rowIndex)

                                .Item(rowIndex, 3) = rowIndex


                            ' Differential rows go through DiffToView and get one decimal;
                            ' UpdateStruct reverses them with DiffToTransmit.
                            Case 5
                                dg_table.AddRow()

                                .Item(rowIndex, 0) = Language.Item("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                .Item(rowIndex, 1) = DiffToView(m_listStructAlarmSetting(l_intTempCounter).Value)
                                .Item(rowIndex, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                Decimal_rows.Insert(Utilities.increase(decimalIndex), rowIndex)

                                .Item(rowIndex, 3) = rowIndex


                        End Select

                        ' Only here does a record get its grid row stored and rowIndex advance. On
                        ' the two FREESENSE models, types from Pump0_INT to
                        ' FreezeProtection_Temp_F5_4_CSC2 leave both unchanged, because the model
                        ' checks above add no row for them. row is a Byte, so a rowIndex above 255
                        ' raises an OverflowException, which ends the build through the Catch.
                        Select Case m_listStructAlarmSetting(l_intTempCounter).Type
                            Case EnumAlarmSettingTableVer6.Pump0_INT To EnumAlarmSettingTableVer6.FreezeProtection_Temp_F5_4_CSC2
                                Select Case m_enumPlatinumType
                                    Case ControllerType.FREESENSE_FCX_1106,
                                         ControllerType.FREESENSE_FCX_1117

                                    Case Else
                                        m_objAlarmSettingParameters.row = rowIndex
                                        ' The structure copy is changed, so it must be stored back
                                        ' into the list for UpdateStruct to find the row.
                                        m_listStructAlarmSetting(l_intTempCounter) = m_objAlarmSettingParameters
                                        rowIndex = rowIndex + 1

                                End Select
                            Case Else
                                m_objAlarmSettingParameters.row = rowIndex
                                m_listStructAlarmSetting(l_intTempCounter) = m_objAlarmSettingParameters
                                rowIndex = rowIndex + 1
                        End Select


                    End If

                Next
            End With
            ' The total row count equals the number of rows that advanced rowIndex.
            m_intTableTotalRows = rowIndex
            UpdateHelpArray(dg_table)
        Catch ex As Exception
            ' An exception stops the build at the failing record; rows and lists filled so far
            ' remain.
            WriteErrorToFile("NewAlaramSetting", "ConvertDataFromStructureToDataTable", m_intControllerID, 0, ex.ToString, 0, False, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Compares one item with SearchedValue, choosing the comparison by the item's runtime type
    ''' name. Strings match without regard to case, combo definitions match when grid_row equals
    ''' SearchedValue, and anything else uses late-bound equality.
    ''' </summary>
    Private Function FindValueIndexInArray(ByVal s As Object) As Boolean

        Select Case s.GetType.Name
            Case "String"

                If s.ToLower = SearchedValue.ToLower Then
                    Return True

                End If
            Case "combo_def"
                Dim ss As DalnoMex.combo_def = CType(s, DalnoMex.combo_def)
                If ss.grid_row = SearchedValue Then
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
    ''' Finds rows whose third column equals param_name in a DataTable.Select filter. Single quotes
    ''' are doubled, so "A'B" becomes 'A''B', and Nothing becomes an empty string. param_index
    ''' chooses among rows sharing a name. With no match, indexing the empty result throws. The row
    ''' number from column 3 is returned through param_row_number.
    ''' </summary>
    Private Function GetValueFromGridByName(ByVal dg_table As datagridTable, ByVal param_name As String, Optional ByVal param_index As Integer = 0, Optional ByRef param_row_number As Integer = Nothing) As Object
        Dim value As Object = Nothing
        Dim return_row() As DataRow
        return_row = dg_table.GetDataTable.Select("Column3='" & If(param_name, "").Replace("'", "''") & "'")

        value = return_row(param_index).Item(1)
        param_row_number = return_row(param_index).Item(3)
        Return value

    End Function

    ''' <summary>
    ''' Uses the same lookup as GetValueFromGridByName but returns only the row number from column
    ''' 3.
    ''' </summary>
    Private Function GetRowNumFromGridByName(ByVal dg_table As datagridTable, ByVal param_name As String, Optional ByVal param_index As Integer = 0) As Object
        Dim value As Object = Nothing
        Dim return_row() As DataRow
        return_row = dg_table.GetDataTable.Select("Column3='" & If(param_name, "").Replace("'", "''") & "'")

        value = return_row(param_index).Item(3)

        Return value


    End Function


    ''' <summary>
    ''' Reads each displayed record's value back from the grid row stored in row and converts it to
    ''' the controller's units. Records that are hidden or have no grid row keep their received
    ''' Value. A cell that CSng cannot convert throws; the Catch logs it, and records after that one
    ''' keep their old values.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        Dim index As Short = 0
        Dim val As Single
        Dim boolError As Boolean = False
        Dim SearchIndex As Integer
        Try
            With dg_table

                For index = 0 To m_listStructAlarmSetting.Count - 1
                    m_objAlarmSettingParameters = m_listStructAlarmSetting(index)

                    ' On the two FREESENSE models, types in the range skipped while building the table
                    ' got no grid row, so Value keeps what was received.
                    If (m_listStructAlarmSetting(index).IsDisplay = 1) AndAlso Not ((m_enumPlatinumType = ControllerType.FREESENSE_FCX_1106 OrElse m_enumPlatinumType = ControllerType.FREESENSE_FCX_1117) AndAlso m_objAlarmSettingParameters.Type >= EnumAlarmSettingTableVer6.Pump0_INT AndAlso m_objAlarmSettingParameters.Type <= EnumAlarmSettingTableVer6.FreezeProtection_Temp_F5_4_CSC2) Then

                        Select Case m_objAlarmSettingParameters.Title
                            Case 0

                                Select Case m_listStructAlarmSetting(index).Type
                                    Case EnumAlarmSettingTableVer6.PumpRST_INT,
                                         EnumAlarmSettingTableVer6.Low_Uniformity_Delta_TEMP
                                        ' These two types were shown with WeightToView, so
                                        ' WeightToTransmit reverses that conversion.
                                        m_objAlarmSettingParameters.Value = WeightToTransmit(CSng(dg_table(m_objAlarmSettingParameters.row, 1)))
                                    Case EnumAlarmSettingTableVer6.P115_dP_Gen18,
                                         EnumAlarmSettingTableVer6.HighPressureDrop
                                        m_objAlarmSettingParameters.Value = PsiToTransmit(CSng(dg_table(m_objAlarmSettingParameters.row, 1)))
                                    Case Else

                                        m_objAlarmSettingParameters.Value = CSng(dg_table(m_objAlarmSettingParameters.row, 1))
                                End Select
                            ' Header rows hold no value.
                            Case 1
                            Case 2
                                ' Combo rows are read from the display grid rather than the data
                                ' table.
                                m_objAlarmSettingParameters.Value = CSng(dg_display(m_objAlarmSettingParameters.row, 1))
                            Case 3
                                m_objAlarmSettingParameters.Value = FromTimeToNum(dg_table(m_objAlarmSettingParameters.row, 1))
                            Case 4
                                m_objAlarmSettingParameters.Value = TempToTransmit(CSng(dg_table(m_objAlarmSettingParameters.row, 1)))
                            Case 5
                                m_objAlarmSettingParameters.Value = DiffToTransmit(CSng(dg_table(m_objAlarmSettingParameters.row, 1)))
                        End Select
                    End If
                    ' AlarmSetting_Struct is a structure, so the edited copy only takes effect
                    ' once it is stored back in the list.
                    m_listStructAlarmSetting(index) = m_objAlarmSettingParameters


                Next

            End With

        Catch ex As Exception

            WriteErrorToFile("NewAlaramSetting", "UpdateStruct", m_intControllerID, 0, ex.ToString, 0, False, "", False)
        End Try
    End Sub


    ''' <summary>
    ''' One alarm-setting record. Type and Num identify it, Value holds its setting in controller
    ''' units, Title selects how it is shown, and IsDisplay = 1 puts it in the grid. row is filled
    ''' while the grid is built and is not part of the buffer.
    ''' </summary>
    Public Structure AlarmSetting_Struct
        Dim Type As EnumAlarmSettingTableVer6
        Dim Num As Integer
        Dim Value As Single
        Dim Title As Short
        Dim IsDisplay As Short
        Dim row As Byte
    End Structure

    ''' <summary>
    ''' Holds a grid row, a combo item count, a type and a name; the combo code above uses
    ''' DalnoMex.combo_def instead.
    ''' </summary>
    Private Structure combo_def
        Dim grid_row As Integer
        Dim nof_combo_rows As Integer
        Dim type As String
        Dim name As String
    End Structure
End Class
