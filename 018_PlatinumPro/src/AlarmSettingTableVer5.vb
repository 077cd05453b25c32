''' <summary>
''' Keeps a list of alarm-setting records that are decoded from a byte buffer, shown in an editable
''' two-column grid and encoded back. The record count comes from the TableSize setter and the
''' record size from InitializeTable. CopyDataForReceive then fills m_listStructAlarmSetting.
''' ConvertDataFromStructureToDataTableAll adds grid rows for displayed records, stores each
''' record's grid row in its row field and collects the combo, header and decimal row lists that
''' PrepareGridForDisplay applies. UpdateStruct reads edited cells back through the stored row
''' numbers, and CopyDataForTransmit writes the list out. The grid must be built before
''' PrepareGridForDisplay or UpdateStruct runs, because both rely on state that only the build step
''' fills.
''' </summary>
Public Class AlarmSettingTableVer5
    Inherits cPlatinumProTable

    ''' <summary>
    ''' Sets the table's command ID and hides column headers. It also switches on
    ''' m_boolReadTableSizeFromController, without which the TableSize setter never derives a record
    ''' count and CopyDataForReceive reads nothing.
    ''' </summary>
    Public Sub New()
        MyBase.new
        m_intTableCommandID = &H3B
        _ShowColumnsHeader = False
        enable_send_to = True
        m_boolReadTableSizeFromController = True
    End Sub

    ''' <summary>
    ''' Only the setter adds behaviour: assigning the size fixes how many records CopyDataForReceive
    ''' will decode. If the size is set while m_intRecordSize is still 0, before InitializeTable has
    ''' run, m_intMaxAlarmsParameter keeps its old value, which starts at 0.
    ''' </summary>
    Public Overrides Property TableSize() As Integer
        Get
            Return MyBase.TableSize
        End Get
        Set(ByVal value As Integer)
            m_intTotalTableDataSize = value
            ' The record count is the byte size reported by the controller divided by the record
            ' size. \ truncates, so a partial trailing record is not counted. With a record size
            ' of 13, 130, 136 and 137 bytes all give 10 records.
            If m_boolReadTableSizeFromController And m_intRecordSize > 0 Then m_intMaxAlarmsParameter = m_intTotalTableDataSize \ m_intRecordSize
        End Set
    End Property


    ''' <summary>
    ''' One alarm-setting record. Type, Num, Value, Title and IsDisplay are moved to and from the
    ''' buffer in that order. The row field never touches the buffer; it holds the grid line
    ''' assigned while building the table. Title picks how the record is shown (0 to 5), and only
    ''' IsDisplay = 1 gets a grid row.
    ''' </summary>
    Public Structure AlarmSetting_Struct
        Dim Type As DalnoMex.EnumAlarmSettingTableVer5
        Dim Num As Integer
        Dim Value As Single
        Dim Title As Short
        Dim IsDisplay As Short
        Dim row As Byte
    End Structure
    ''' <summary>
    ''' All records in the order received; the same order is sent back.
    ''' </summary>
    Protected m_listStructAlarmSetting As New List(Of AlarmSetting_Struct)
    Private m_objSysAlarmSetting As Sys_Alarm_Setting

    ''' <summary>
    ''' Shared working copy of a record. Every loop loads it from the list or creates it new before
    ''' use, then writes it back where needed, so no value carries over between methods.
    ''' </summary>
    Private m_objAlarmSettingParameters As AlarmSetting_Struct
    Private header_rows() As Byte
    ''' <summary>
    ''' Grid rows, filled while building the table, that PrepareGridForDisplay turns into header
    ''' rows.
    ''' </summary>
    Private header_rows_list As New List(Of Integer)
    Private Structure combo_def
        Dim grid_row As Integer
        Dim nof_combo_rows As Integer
        Dim type As String
        Dim name As String

    End Structure
    ''' <summary>
    ''' Holds DalnoMex.combo_def entries registered by define_grid_cell_combo, read by
    ''' PrepareGridForDisplay.
    ''' </summary>
    Private combo_rows As New List(Of Object)
    ''' <summary>
    ''' Grid rows whose value cell gets one decimal place ("{0:0.0}") in PrepareGridForDisplay;
    ''' LongDecimal_rows below gets two ("{0:0.00}").
    ''' </summary>
    Private Decimal_rows As New List(Of Object)
    Private LongDecimal_rows As New List(Of Object)
    Private m_intRowIndexForCombo As Integer = 0
    ''' <summary>
    ''' Insertion position into header_rows_list, advanced by DalnoMex.Utilities.increase each time
    ''' a header row is recorded.
    ''' </summary>
    Private m_intRowIndexForHeader As Integer = 0
    Private m_intRowIndexForDecimal As Integer = 0
    Private m_listIntTypesCount As New List(Of DalnoMex.EnumAlarmSettingTableVer5)


    ''' <summary>
    ''' Number of records CopyDataForReceive decodes. Only the TableSize setter assigns it.
    ''' </summary>
    Private m_intMaxAlarmsParameter As Integer
    Private Local_Total_Row As Integer

    ''' <summary>
    ''' The base class is initialised first, then the record size is fixed. The row field is a Byte
    ''' that neither copy method moves, and the size used for record counting is one less than what
    ''' sizeof reports for the structure.
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        m_objAlarmSettingParameters = New AlarmSetting_Struct
        m_intRecordSize = DalnoMex.Utilities.sizeof(m_objAlarmSettingParameters) - 1


    End Sub

    ''' <summary>
    ''' Decoding starts at buffer index 1. The order of the five ElementConverterA calls defines the
    ''' record layout and must match CopyDataForTransmit field for field.
    ''' </summary>
    Protected Overrides Sub CopyDataForReceive()
        Dim offset As Integer = 1
        m_listStructAlarmSetting.Clear()
        Try
            ' Runs m_intMaxAlarmsParameter times. With a count of 0 the loop is skipped and the
            ' list stays empty, so the grid and the transmit both see no records.
            For i As Integer = 0 To m_intMaxAlarmsParameter - 1
                m_objAlarmSettingParameters = New AlarmSetting_Struct

                DalnoMex.Utilities.ElementConverterA(conv_buf, _
                                                            m_objAlarmSettingParameters.Type, _
                                                            DalnoMex.DataDirection.FromBufferToVariable, _
                                                            offset)

                DalnoMex.Utilities.ElementConverterA(conv_buf, _
                                                           m_objAlarmSettingParameters.Num, _
                                                           DalnoMex.DataDirection.FromBufferToVariable, _
                                                           offset)
                DalnoMex.Utilities.ElementConverterA(conv_buf, _
                                                          m_objAlarmSettingParameters.Value, _
                                                          DalnoMex.DataDirection.FromBufferToVariable, _
                                                          offset)
                DalnoMex.Utilities.ElementConverterA(conv_buf, _
                                                           m_objAlarmSettingParameters.Title, _
                                                           DalnoMex.DataDirection.FromBufferToVariable, _
                                                           offset)
                DalnoMex.Utilities.ElementConverterA(conv_buf, _
                                                           m_objAlarmSettingParameters.IsDisplay, _
                                                           DalnoMex.DataDirection.FromBufferToVariable, _
                                                           offset)
                ' Every record is kept, in the order received, in a list emptied before reading.
                ' Transmit walks this list, so all records are written back.
                m_listStructAlarmSetting.Add(m_objAlarmSettingParameters)

            Next
            offset = 64
        Catch ex As Exception
            ' Any exception is logged and swallowed, so the caller gets no failure signal. Records
            ' added before the failing one stay in the list.
            DalnoMex.Utilities.WriteErrorToFile("NewAlaramSetting", _
                                                 "CopyDataForReceive", _
                                                 m_intControllerID, _
                                                 0, _
                                                 ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Writes the records back starting at buffer index 1, using the same field order
    ''' CopyDataForReceive reads, so each record returns to the position it was read from.
    ''' </summary>
    Protected Overrides Sub CopyDataForTransmit()
        Dim offset As Integer = 1
        Dim intDecimalCount, X As Byte
        intDecimalCount = 0
        X = 0


        Try
            ' Bounded by the list count rather than m_intMaxAlarmsParameter, so exactly the
            ' records held in memory are written. An empty list writes nothing.
            For i As Integer = 0 To m_listStructAlarmSetting.Count - 1
                m_objAlarmSettingParameters = m_listStructAlarmSetting(i)
                DalnoMex.Utilities.ElementConverterA(conv_buf, _
                                                            m_objAlarmSettingParameters.Type, _
                                                            DalnoMex.DataDirection.FromVariableToBuffer, _
                                                            offset)

                DalnoMex.Utilities.ElementConverterA(conv_buf, _
                                                            m_objAlarmSettingParameters.Num, _
                                                            DalnoMex.DataDirection.FromVariableToBuffer, _
                                                            offset)
                DalnoMex.Utilities.ElementConverterA(conv_buf, _
                                                           m_objAlarmSettingParameters.Value, _
                                                           DalnoMex.DataDirection.FromVariableToBuffer, _
                                                           offset)
                DalnoMex.Utilities.ElementConverterA(conv_buf, _
                                                           m_objAlarmSettingParameters.Title, _
                                                           DalnoMex.DataDirection.FromVariableToBuffer, _
                                                           offset)
                DalnoMex.Utilities.ElementConverterA(conv_buf, _
                                                           m_objAlarmSettingParameters.IsDisplay, _
                                                           DalnoMex.DataDirection.FromVariableToBuffer, _
                                                           offset)

            Next

        Catch ex As Exception
            ' Failures are only logged. Part of the buffer may already hold new values when the
            ' exception is caught.
            DalnoMex.Utilities.WriteErrorToFile("NewAlaramSetting", _
                                                 "CopyDataForTransmit", _
                                                 m_intControllerID, _
                                                 0, _
                                                 ex.ToString())
        End Try

    End Sub

    ''' <summary>
    ''' Applies presentation to the display grid using the lists that
    ''' ConvertDataFromStructureToDataTableAll filled: combo rows, header rows and decimal rows. Run
    ''' it before the build step and it finds nothing to apply.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Dim m_combo_row As DalnoMex.combo_def

        dg_display.ColumnAlignment(0) = Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        ' Column 0 holds the labels and is locked, so only the value column can be edited.
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        Dim basic_index As Integer = 0
        ' First pass: each registered row's value cell is replaced with a combo cell. The item
        ' lists are filled in the second pass below.
        For basic_index = 0 To combo_rows.Count - 1
            m_combo_row = CType(combo_rows(basic_index), DalnoMex.combo_def)
            dg_display.CellPresentation(m_combo_row.grid_row, 1) = New Windows.Forms.DataGridViewComboBoxCell
        Next
        For basic_index = 0 To combo_rows.Count - 1
            m_combo_row = CType(combo_rows(basic_index), DalnoMex.combo_def)
            Dim cur_type_index As Integer = 0
            ' The bound is inclusive, so an entry with nof_combo_rows of 2 gets three items, keyed
            ' with suffixes 0, 1 and 2.
            For j As Integer = 0 To m_combo_row.nof_combo_rows
                ' The key pattern matches the one used for the cell text in the build step. For
                ' example, Related items are "PP_Related0" to "PP_Related2", and a record whose
                ' Value is 1 shows "PP_Related1", one of the list items.
                If m_combo_row.name = "WeekDays" Then
                    dg_display.ComboCellList(m_combo_row.grid_row, 1) = Language(m_combo_row.name & "_" & CType(j, DalnoMex.WeekDays).ToString())
                Else

                    If m_combo_row.name = "COMBO_NO_YES" Then
                        dg_display.ComboCellList(m_combo_row.grid_row, 1) = Language("PP_Yes_No" & j)
                    Else
                        If m_combo_row.name = "Related" Then
                            dg_display.ComboCellList(m_combo_row.grid_row, 1) = Language("PP_Related" & j)
                        Else
                            If m_combo_row.name = "PerMinOrHour" Then
                                dg_display.ComboCellList(m_combo_row.grid_row, 1) = Language("PP_PerMinOrHour" & j)
                            Else
                                ' Any other combo name builds its item keys as the name followed
                                ' by the index.
                                dg_display.ComboCellList(m_combo_row.grid_row, 1) = Language(m_combo_row.name & j)
                            End If
                        End If

                    End If
                End If
            Next
        Next

        ' Header rows are marked through column 0, the label column.
        For k As Integer = 0 To header_rows_list.Count - 1

            dg_display.SetRowAsHeader(header_rows_list(k), 0)
        Next

        ' Only the display format changes here; the stored cell values are left as they are.
        For k As Integer = 0 To Decimal_rows.Count - 1
            dg_display.CellFormat(CType(Decimal_rows(k), Integer), 1) = "{0:0.0}"
        Next
        For k As Integer = 0 To LongDecimal_rows.Count - 1
            dg_display.CellFormat(CType(LongDecimal_rows(k), Integer), 1) = "{0:0.00}"
        Next
        Return True
    End Function
    ''' <summary>
    ''' The table has five columns, of which the first two (label and value) are shown. The build
    ''' step writes columns 0 to 3: label, value, lookup key and row number.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()

        m_intTableTotalColumns = 5
        m_intNumberOFColumnsToDisplay = 2
    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)

        ' All table building goes through ConvertDataFromStructureToDataTableAll.
        ConvertDataFromStructureToDataTableAll(dg_table)
    End Sub
    ''' <summary>
    ''' Adds one grid row per displayed record, in list order, and chooses the row's form by Title.
    ''' Title 0 is a plain or converted number, 1 a header with an empty value, 2 a combo, 3 a time,
    ''' and 4 and 5 values with one decimal. Each row stores a translated label in column 0, the
    ''' value in column 1, a lookup key in column 2 and its own row number in column 3.
    ''' </summary>
    Public Sub ConvertDataFromStructureToDataTableAll(ByRef dg_table As DalnoMex.datagridTable)
        ' X is the index of the next grid row. It matches the row AddRow just appended only while
        ' every added row also advances X.
        Dim X As Integer = 0
        Dim number_of_decimal_rows As Integer = 0
        Dim number_of_longDecimal_rows As Integer = 0

        Try
            With dg_table
                For Y As Short = 0 To m_listStructAlarmSetting.Count - 1
                    m_objAlarmSettingParameters = m_listStructAlarmSetting(Y)
                    ' Records with any other IsDisplay value get no row and keep their previous
                    ' row field.
                    If m_listStructAlarmSetting(Y).IsDisplay = 1 Then
                        Select Case m_objAlarmSettingParameters.Title
                            Case 0

                                Select Case m_listStructAlarmSetting(Y).Type
                                    Case DalnoMex.EnumAlarmSettingTableVer5.AlarmSetParameters_HourMeters
                                        dg_table.AddRow()

                                        ' Num is zero-based, and "#" in the translated label
                                        ' becomes Num + 1. Num 0 gives "1", Num 3 gives "4".
                                        .Item(X, 0) = CType(Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString()), String).Replace("#", (m_objAlarmSettingParameters.Num + 1).ToString)
                                        .Item(X, 1) = WeightToView(m_listStructAlarmSetting(Y).Value)

                                        ' The key carries the same Num + 1 suffix, so each
                                        ' HourMeters record gets its own key for lookups by name.
                                        .Item(X, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString() & " " & (m_objAlarmSettingParameters.Num + 1)
                                        .Item(X, 3) = X

                                    ' On C1106_PP and CRV1117_PP these Title 0 types get no row;
                                    ' on any other controller they show the plain value.
                                    Case DalnoMex.EnumAlarmSettingTableVer5.AlarmSetParameters_ExhTempHI, DalnoMex.EnumAlarmSettingTableVer5.AlarmSetParameters_ExhTempLo, DalnoMex.EnumAlarmSettingTableVer5.AlarmSetParameters_OilTempHI, DalnoMex.EnumAlarmSettingTableVer5.AlarmSetParameters_CoolantHI, DalnoMex.EnumAlarmSettingTableVer5.AlarmSetParameters_WaterTempHI, DalnoMex.EnumAlarmSettingTableVer5.AlarmSetParameters_Humidity, DalnoMex.EnumAlarmSettingTableVer5.AlarmSetParameters_CPUTempHI, DalnoMex.EnumAlarmSettingTableVer5.AlarmSetParameters_BoxTemp, DalnoMex.EnumAlarmSettingTableVer5.AlarmSetParameters_SpecificFuelConsumption, DalnoMex.EnumAlarmSettingTableVer5.AlarmSetParameters_TurbAxialSpeed, DalnoMex.EnumAlarmSettingTableVer5.AlarmSetParameters_BTUGroup
                                        Select Case m_enumPlatinumType
                                            Case DalnoMex.ControllerType.C1106_PP, DalnoMex.ControllerType.CRV1117_PP
                                                '1106 and 1117 should not alter the rec size from 1113, so we don't add them in table.
                                            Case Else
                                                dg_table.AddRow()
                                                .Item(X, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString())
                                                .Item(X, 1) = String.Format(m_listStructAlarmSetting(Y).Value, "0")
                                                .Item(X, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString()
                                                .Item(X, 3) = X
                                        End Select
                                    ' Same controller rule as above. These rows also go into
                                    ' Decimal_rows, so they are shown with one decimal place.
                                    Case DalnoMex.EnumAlarmSettingTableVer5.AlarmSetParameters_MAXPress, DalnoMex.EnumAlarmSettingTableVer5.AlarmSetParameters_MINPress, DalnoMex.EnumAlarmSettingTableVer5.AlarmSetParameters_BootBatteryLow, DalnoMex.EnumAlarmSettingTableVer5.AlarmSetParameters_RunBatteryLow, DalnoMex.EnumAlarmSettingTableVer5.AlarmSetParameters_FreqMinHI
                                        Select Case m_enumPlatinumType
                                            Case DalnoMex.ControllerType.C1106_PP, DalnoMex.ControllerType.CRV1117_PP
                                                '1106 and 1117 should not alter the rec size from 1113, so we don't add them in table.
                                            Case Else
                                                dg_table.AddRow()

                                                .Item(X, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString())
                                                .Item(X, 1) = String.Format(m_listStructAlarmSetting(Y).Value, "0:0.0")
                                                .Item(X, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString()
                                                Decimal_rows.Insert(DalnoMex.Utilities.increase(number_of_decimal_rows), X)
                                                .Item(X, 3) = X
                                        End Select

                                    ' Groups records show Num + 1 after the label; Num 2 gives "…
                                    ' 3".
                                    Case DalnoMex.EnumAlarmSettingTableVer5.AlarmSetParameters_Groups
                                        dg_table.AddRow()

                                        .Item(X, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString()) & " " & m_objAlarmSettingParameters.Num + 1
                                        .Item(X, 1) = String.Format(m_listStructAlarmSetting(Y).Value, "0")
                                        .Item(X, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString() & " " & (m_objAlarmSettingParameters.Num + 1)
                                        .Item(X, 3) = X


                                    ' The label's unit follows length_unit: " (PSI)" for English
                                    ' units and " (BAR)" otherwise. The value goes through
                                    ' PsiToView, and UpdateStruct reverses it with PsiToTransmit.
                                    Case DalnoMex.EnumAlarmSettingTableVer5.AlarmSetParameters_EvacTime, DalnoMex.EnumAlarmSettingTableVer5.AlarmSetParameters_PressDropTime
                                        dg_table.AddRow()
                                        Dim UnitsString As String

                                        UnitsString = " (BAR)"
                                        If length_unit = DalnoMex.LengthUnits.English Then
                                            UnitsString = " (PSI)"

                                        End If

                                        .Item(X, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString()) & UnitsString
                                        .Item(X, 1) = PsiToView(m_listStructAlarmSetting(Y).Value)
                                        .Item(X, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString()
                                        ' Rows recorded here get two decimal places in
                                        ' PrepareGridForDisplay.
                                        LongDecimal_rows.Insert(DalnoMex.Utilities.increase(number_of_longDecimal_rows), X)
                                        .Item(X, 3) = X

                                    ' Any other Title 0 type shows its value as is and gets no
                                    ' conversion on the way back.
                                    Case Else
                                        dg_table.AddRow()

                                        .Item(X, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString())
                                        .Item(X, 1) = String.Format(m_listStructAlarmSetting(Y).Value, "0")
                                        .Item(X, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString()
                                        .Item(X, 3) = X
                                End Select
                            ' Title 1 records become header rows with an empty value. UpdateStruct
                            ' reads nothing back for them.
                            Case 1
                                Select Case m_listStructAlarmSetting(Y).Type
                                    ' On C1106_PP and CRV1117_PP these header types are left out;
                                    ' every other header type always gets a row.
                                    Case DalnoMex.EnumAlarmSettingTableVer5.AlarmSetParameters_HourMeters, _
                                    DalnoMex.EnumAlarmSettingTableVer5.AlarmSetParameters_MaxSpeed, _
                                        DalnoMex.EnumAlarmSettingTableVer5.AlarmSetParameters_RunStarterTime, _
                                        DalnoMex.EnumAlarmSettingTableVer5.AlarmSetParameters_BootStarterTime, _
                                        DalnoMex.EnumAlarmSettingTableVer5.AlarmSetParameters_EvacTime, _
                                        DalnoMex.EnumAlarmSettingTableVer5.AlarmSetParameters_RPM_Ignition, _
                                        DalnoMex.EnumAlarmSettingTableVer5.AlarmSetParameters_PressDropTime
                                        Select Case m_enumPlatinumType
                                            Case DalnoMex.ControllerType.C1106_PP, DalnoMex.ControllerType.CRV1117_PP
                                                '1106 and 1117 should not alter the rec size from 1113, so we don't add them in table.
                                            Case Else
                                                dg_table.AddRow()
                                                ' The row is recorded so PrepareGridForDisplay can
                                                ' style it as a header.
                                                header_rows_list.Insert(DalnoMex.Utilities.increase(m_intRowIndexForHeader), X)
                                                .Item(X, 0) = Language("AlarmSetParametersHeader_" & m_objAlarmSettingParameters.Type.ToString())
                                                .Item(X, 1) = ""
                                        End Select
                                    Case Else
                                        dg_table.AddRow()
                                        header_rows_list.Insert(DalnoMex.Utilities.increase(m_intRowIndexForHeader), X)
                                        .Item(X, 0) = Language("AlarmSetParametersHeader_" & m_objAlarmSettingParameters.Type.ToString())
                                        .Item(X, 1) = ""

                                End Select
                            ' Title 2 records show translated text and register their row as a
                            ' combo so it becomes a drop-down. Only the types listed below get a
                            ' row.
                            Case 2
                                Select Case m_objAlarmSettingParameters.Type

                                    Case DalnoMex.EnumAlarmSettingTableVer5.AlarmSetParameters_BootEndDay, _
                                 DalnoMex.EnumAlarmSettingTableVer5.AlarmSetParameters_BootIsRelated, _
                                 DalnoMex.EnumAlarmSettingTableVer5.AlarmSetParameters_RunIsRelated
                                        dg_table.AddRow()

                                        .Item(X, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString())
                                        ' Value is cast to DalnoMex.WeekDays and its name forms
                                        ' the key, the same pattern the WeekDays combo items use.
                                        .Item(X, 1) = Language("WeekDays_" & CType(m_objAlarmSettingParameters.Value, DalnoMex.WeekDays).ToString())
                                        .Item(X, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString()
                                        .Item(X, 3) = X
                                        ' Registers row X as a WeekDays combo in combo_rows for
                                        ' PrepareGridForDisplay.
                                        DalnoMex.Utilities.define_grid_cell_combo(X, 7, "WeekDays", combo_rows)

                                    Case DalnoMex.EnumAlarmSettingTableVer5.AlarmSetParameters_SkipSensorPass, _
                                 DalnoMex.EnumAlarmSettingTableVer5.AlarmSetParameters_SkipHar, _
                                 DalnoMex.EnumAlarmSettingTableVer5.AlarmSetParameters_SkipOil
                                        dg_table.AddRow()

                                        .Item(X, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString())
                                        ' Value is appended to the key, so Value 1 gives
                                        ' "PP_Related1".
                                        .Item(X, 1) = Language("PP_Related" & m_objAlarmSettingParameters.Value)
                                        .Item(X, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString()
                                        .Item(X, 3) = X
                                        DalnoMex.Utilities.define_grid_cell_combo(X, 2, "Related", combo_rows)

                                    ' On C1106_PP and CRV1117_PP this type gets no row.
                                    Case DalnoMex.EnumAlarmSettingTableVer5.AlarmSetParameters_FreqDelayTime
                                        Select Case m_enumPlatinumType
                                            Case DalnoMex.ControllerType.C1106_PP, DalnoMex.ControllerType.CRV1117_PP
                                                '1106 and 1117 should not alter the rec size from 1113, so we don't add them in table.
                                            Case Else
                                                dg_table.AddRow()
                                                .Item(X, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString())
                                                .Item(X, 1) = Language("PP_PerMinOrHour" & m_objAlarmSettingParameters.Value)
                                                .Item(X, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString()
                                                .Item(X, 3) = X
                                                DalnoMex.Utilities.define_grid_cell_combo(X, 1, "PerMinOrHour", combo_rows)
                                        End Select

                                End Select
                            ' Title 3 values are shown through FromNumToTime, and UpdateStruct
                            ' converts the edited text back with FromTimeToNum.
                            Case 3
                                Select Case m_listStructAlarmSetting(Y).Type

                                    ' These two time types are left out on C1106_PP and
                                    ' CRV1117_PP.
                                    Case DalnoMex.EnumAlarmSettingTableVer5.AlarmSetParameters_RunBatteryCheckHour, _
                                     DalnoMex.EnumAlarmSettingTableVer5.AlarmSetParameters_BootBatteryCheckHour

                                        Select Case m_enumPlatinumType
                                            Case DalnoMex.ControllerType.C1106_PP, DalnoMex.ControllerType.CRV1117_PP
                                                '1106 and 1117 should not alter the rec size from 1113, so we don't add them in table.
                                            Case Else
                                                dg_table.AddRow()

                                                .Item(X, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString())
                                                .Item(X, 1) = DalnoMex.Utilities.FromNumToTime(m_listStructAlarmSetting(Y).Value)
                                                .Item(X, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString()
                                                .Item(X, 3) = X

                                        End Select
                                    Case Else
                                        dg_table.AddRow()

                                        .Item(X, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString())
                                        .Item(X, 1) = DalnoMex.Utilities.FromNumToTime(m_listStructAlarmSetting(Y).Value)
                                        .Item(X, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString()
                                        .Item(X, 3) = X
                                End Select
                            ' Title 4 goes through TempToView and is shown with one decimal place.
                            ' UpdateStruct reverses it with TempToTransmit.
                            Case 4
                                dg_table.AddRow()

                                .Item(X, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString())
                                .Item(X, 1) = TempToView(m_listStructAlarmSetting(Y).Value)

                                .Item(X, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString()
                                Decimal_rows.Insert(DalnoMex.Utilities.increase(number_of_decimal_rows), X)
                                .Item(X, 3) = X

                            ' Title 5 goes through DiffToView and is shown with one decimal place.
                            ' UpdateStruct reverses it with DiffToTransmit.
                            Case 5

                                dg_table.AddRow()

                                .Item(X, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString())
                                .Item(X, 1) = DiffToView(m_listStructAlarmSetting(Y).Value)

                                .Item(X, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString()
                                Decimal_rows.Insert(DalnoMex.Utilities.increase(number_of_decimal_rows), X)

                                .Item(X, 3) = X

                        End Select
                        ' X is the next grid row, and it advances only here, after the Select
                        ' above may or may not have added a row. For C1106_PP and CRV1117_PP a
                        ' listed type takes no row number. So the types skipped above and the
                        ' types HasNoRowOn1106 lists have to name the same records, or the row
                        ' stored for UpdateStruct points at a neighbouring grid line.
                        If Not HasNoRowOn1106(m_listStructAlarmSetting(Y).Type) Then
                            ' The row number is kept in the record so UpdateStruct can read the edited value
                            ' back from the same grid line. List(Of Structure) returns a copy, so the changed
                            ' copy has to be stored back into the list. 1106 and 1117 should not alter the rec
                            ' size from 1113, so the listed types take no row there.
                            m_objAlarmSettingParameters.row = X
                            m_listStructAlarmSetting(Y) = m_objAlarmSettingParameters
                            X += 1
                        End If


                    End If

                Next

            End With

            ' The count of numbered rows becomes the table's row total before the help data is
            ' refreshed from the finished grid.
            m_intTableTotalRows = X
            UpdateHelpArray(dg_table)

        Catch ex As Exception
            ' Failures are logged under the public method's name, and rows added before the
            ' failure stay in dg_table.
            DalnoMex.Utilities.WriteErrorToFile("NewAlaramSetting", _
                                                 "ConvertDataFromStructureToDataTable", _
                                                 m_intControllerID, _
                                                 0, _
                                                 ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Match test against DalnoMex.Utilities.SearchedValue. Strings compare ignoring case,
    ''' combo entries compare by grid_row, and anything else uses late-bound =. The branch is chosen
    ''' by the short name of the runtime type.
    ''' </summary>
    Private Function FindValueIndexInArray(ByVal s As Object) As Boolean

        ' The branch is chosen by the runtime type's short name, so any type named combo_def, from
        ' any namespace, reaches the cast below.
        Select Case s.GetType.Name
            Case "String"
                If (s.ToLower() = DalnoMex.Utilities.SearchedValue.ToLower()) Then
                    Return True
                End If
            Case "combo_def"
                Dim temp_combo As DalnoMex.combo_def = CType(s, DalnoMex.combo_def)
                If (temp_combo.grid_row = DalnoMex.Utilities.SearchedValue) Then
                    Return True
                End If
            Case Else
                ' The comparison is late-bound, so its result depends on the runtime types of both
                ' operands.
                If (s = DalnoMex.Utilities.SearchedValue) Then
                    Return True
                End If
        End Select
        Return False

    End Function

    ''' <summary>
    ''' Finds the grid rows whose Column3 equals param_name and returns column 1 of the match at
    ''' param_index, the first by default. It also passes that match's stored row number out through
    ''' param_row_number. With no match the array is empty and the indexing throws.
    ''' </summary>
    Private Function GetValueFromGridByName(ByVal dg_table As DalnoMex.datagridTable, ByVal param_name As String, Optional ByVal param_index As Integer = 0, Optional ByRef param_row_number As Integer = 0) As Object
        Dim m_obj_ret As Object = Nothing
        ' Single quotes are doubled so the name stays one string literal in the filter expression;
        ' "O'Ring" becomes "O''Ring".
        Dim dr_array() As DataRow = dg_table.GetDataTable.Select("Column3='" & Replace(param_name, "'", "''") & "'")
        m_obj_ret = dr_array(param_index).Item(1)
        param_row_number = CType(dr_array(param_index).Item(3), Integer)
        Return m_obj_ret
    End Function
    ''' <summary>
    ''' Same lookup as GetValueFromGridByName, but it returns only the stored row number from column
    ''' 3.
    ''' </summary>
    Private Function GetRowNumFromGridByName(ByVal dg_table As DalnoMex.datagridTable, ByVal param_name As String, Optional ByVal param_index As Integer = 0) As Object
        Dim m_obj_ret As Object = Nothing
        Dim dr_array() As DataRow = dg_table.GetDataTable.Select("Column3='" & Replace(param_name, "'", "''") & "'")
        m_obj_ret = dr_array(param_index).Item(3)
        Return m_obj_ret
    End Function
    ''' <summary>
    ''' True for the types that get no grid row on C1106_PP and CRV1117_PP: the row counter in
    ''' ConvertDataFromStructureToDataTableAll skips them, and UpdateStruct reads no row for them.
    ''' </summary>
    Private Function HasNoRowOn1106(ByVal type As DalnoMex.EnumAlarmSettingTableVer5) As Boolean
        ' On every other controller type no record is skipped, so each displayed record gets a row
        ' number.
        If m_enumPlatinumType <> DalnoMex.ControllerType.C1106_PP AndAlso m_enumPlatinumType <> DalnoMex.ControllerType.CRV1117_PP Then Return False
        Select Case type
            Case DalnoMex.EnumAlarmSettingTableVer5.AlarmSetParameters_MAXPress, _
            DalnoMex.EnumAlarmSettingTableVer5.AlarmSetParameters_MINPress, _
            DalnoMex.EnumAlarmSettingTableVer5.AlarmSetParameters_OilTempHI, _
            DalnoMex.EnumAlarmSettingTableVer5.AlarmSetParameters_FreqMinHI, _
            DalnoMex.EnumAlarmSettingTableVer5.AlarmSetParameters_HourMeters, _
            DalnoMex.EnumAlarmSettingTableVer5.AlarmSetParameters_SkipSensorPass, _
            DalnoMex.EnumAlarmSettingTableVer5.AlarmSetParameters_WaterTempHI, _
            DalnoMex.EnumAlarmSettingTableVer5.AlarmSetParameters_CoolantHI, _
            DalnoMex.EnumAlarmSettingTableVer5.AlarmSetParameters_ExhTempHI, _
            DalnoMex.EnumAlarmSettingTableVer5.AlarmSetParameters_ExhTempLo, _
            DalnoMex.EnumAlarmSettingTableVer5.AlarmSetParameters_Humidity, _
            DalnoMex.EnumAlarmSettingTableVer5.AlarmSetParameters_CPUTempHI, _
            DalnoMex.EnumAlarmSettingTableVer5.AlarmSetParameters_SpecificFuelConsumption, _
            DalnoMex.EnumAlarmSettingTableVer5.AlarmSetParameters_TurbAxialSpeed, _
            DalnoMex.EnumAlarmSettingTableVer5.AlarmSetParameters_BTUGroup, _
            DalnoMex.EnumAlarmSettingTableVer5.AlarmSetParameters_EvacTime, _
            DalnoMex.EnumAlarmSettingTableVer5.AlarmSetParameters_FreqDelayTime, _
            DalnoMex.EnumAlarmSettingTableVer5.AlarmSetParameters_BootBatteryLow, _
            DalnoMex.EnumAlarmSettingTableVer5.AlarmSetParameters_RunBatteryCheckHour, _
            DalnoMex.EnumAlarmSettingTableVer5.AlarmSetParameters_RunBatteryLow, _
            DalnoMex.EnumAlarmSettingTableVer5.AlarmSetParameters_BootIsRelated, _
            DalnoMex.EnumAlarmSettingTableVer5.AlarmSetParameters_BootStarterTime, _
            DalnoMex.EnumAlarmSettingTableVer5.AlarmSetParameters_BootBatteryCheckHour, _
            DalnoMex.EnumAlarmSettingTableVer5.AlarmSetParameters_RunIsRelated, _
            DalnoMex.EnumAlarmSettingTableVer5.AlarmSetParameters_RunStarterTime, DalnoMex.EnumAlarmSettingTableVer5.AlarmSetParameters_BoxTemp, _
            DalnoMex.EnumAlarmSettingTableVer5.AlarmSetParameters_FreqMinOrPress, DalnoMex.EnumAlarmSettingTableVer5.AlarmSetParameters_FreqLearnTimer, _
            DalnoMex.EnumAlarmSettingTableVer5.AlarmSetParameters_FreqIsUse, DalnoMex.EnumAlarmSettingTableVer5.AlarmSetParameters_RTC_SRV_CopySpare
                Return True
        End Select
        Return False
    End Function
    ''' <summary>
    ''' Walks the records in the same order as the build step and writes each edited value back into
    ''' the list through the row number stored in the record. Call it only after the grid has been
    ''' built from the current list, or the stored rows point at the wrong lines.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Try

            With dg_table

                For I As Short = 0 To m_listStructAlarmSetting.Count - 1
                    m_objAlarmSettingParameters = m_listStructAlarmSetting(I)
                    ' Uses the same filter that decides row numbering, so records that got no row
                    ' are never read from the grid.
                    If m_listStructAlarmSetting(I).IsDisplay = 1 AndAlso Not HasNoRowOn1106(m_listStructAlarmSetting(I).Type) Then

                        Select Case m_objAlarmSettingParameters.Title
                            Case 0
                                Select Case m_listStructAlarmSetting(I).Type
                                    Case DalnoMex.EnumAlarmSettingTableVer5.AlarmSetParameters_HourMeters
                                        ' Each conversion here is the inverse of the one used when
                                        ' the grid was built, so an unedited cell should give back
                                        ' the value it showed.
                                        m_objAlarmSettingParameters.Value = WeightToTransmit(.Item(CType(m_objAlarmSettingParameters.row, Integer), 1))
                                    Case DalnoMex.EnumAlarmSettingTableVer5.AlarmSetParameters_EvacTime, DalnoMex.EnumAlarmSettingTableVer5.AlarmSetParameters_PressDropTime
                                        m_objAlarmSettingParameters.Value = PsiToTransmit(.Item(CType(m_objAlarmSettingParameters.row, Integer), 1))
                                    Case Else
                                        ' The raw cell value is assigned straight to the Single
                                        ' field, relying on implicit conversion.
                                        m_objAlarmSettingParameters.Value = .Item(CType(m_objAlarmSettingParameters.row, Integer), 1)
                                End Select

                            ' Header rows carry no value, so Value keeps what was received.
                            Case 1
                            Case 2
                                ' Combo values are read from the display grid rather than from
                                ' dg_table.
                                m_objAlarmSettingParameters.Value = dg_display(CType(m_objAlarmSettingParameters.row, Integer), 1)

                            Case 3
                                m_objAlarmSettingParameters.Value = DalnoMex.Utilities.FromTimeToNum(.Item(CType(m_objAlarmSettingParameters.row, Integer), 1))
                            Case 4
                                m_objAlarmSettingParameters.Value = TempToTransmit(.Item(CType(m_objAlarmSettingParameters.row, Integer), 1))

                            Case 5
                                m_objAlarmSettingParameters.Value = DiffToTransmit(.Item(CType(m_objAlarmSettingParameters.row, Integer), 1))

                        End Select

                    End If

                    ' Every record is stored back, changed or not, because reading from the list
                    ' returned a copy. Records skipped above are stored back unchanged.
                    m_listStructAlarmSetting(I) = m_objAlarmSettingParameters
                Next

            End With
        Catch ex As Exception
            ' Failures are logged and not rethrown. Records processed before the failure keep
            ' their updated values; the rest keep their old ones.
            DalnoMex.Utilities.WriteErrorToFile("NewAlaramSetting", _
                                                      "UpdateStruct", _
                                                      m_intControllerID, _
                                                      0, _
                                                      ex.ToString())
        End Try
    End Sub

End Class
