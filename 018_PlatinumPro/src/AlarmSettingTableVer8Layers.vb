' Reads alarm-setting records from the controller's table buffer into a list, shows the visible
' ones as label/value rows in a grid, and writes edited values back into the list and out to the
' buffer. The TableSize setter and InitializeTable together fix how many records
' CopyDataForReceive reads. ConvertDataFromStructureToDataTableLayers builds the grid rows, stores
' each record's grid row in its row field, and fills the header, combo and decimal row lists.
' PrepareGridForDisplay styles cells from those lists, so it must run after the conversion.
' UpdateStruct reads each value back from its stored row, and CopyDataForTransmit packs every
' record in list order.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports DalnoMex
Public Class AlarmSettingTableVer8Layers
#Region "Declerations"
    Inherits cPlatinumProTable
    ''' <summary>
    ''' Holds the records in the order they were received. It is shared by the receive, grid, update
    ''' and transmit methods, and holds hidden records too.
    ''' </summary>
    Protected m_listStructAlarmSetting As New List(Of AlarmSetting_Struct)
    Private m_objSysAlarmSetting As Sys_Alarm_Setting
    Private m_objAlarmSettingParameters As AlarmSetting_Struct
    Private header_rows() As Byte
    ''' <summary>
    ''' Grid rows to draw as section headers. ConvertDataFromStructureToDataTableLayers fills it for
    ''' Title 1 records, and PrepareGridForDisplay reads it.
    ''' </summary>
    Private header_rows_list As New List(Of Integer)
    ''' <summary>
    ''' Holds DalnoMex.combo_def entries added by Utilities.define_grid_cell_combo for Title 2
    ''' records. PrepareGridForDisplay turns each entry into a combo box cell and fills its item
    ''' list.
    ''' </summary>
    Private combo_rows As New List(Of Object)
    ''' <summary>
    ''' Grid rows whose value cell is formatted with one decimal place, such as Title 4 and Title 5
    ''' rows and some Title 0 types.
    ''' </summary>
    Private Decimal_rows As New List(Of Object)
    ''' <summary>
    ''' Grid rows whose value cell is formatted with two decimal places, used for the pressure
    ''' types.
    ''' </summary>
    Private LongDecimal_rows As New List(Of Object)
    Private m_intRowIndexForCombo As Integer = 0
    ''' <summary>
    ''' Running insert position into header_rows_list. As a field, it is not reset between
    ''' conversions.
    ''' </summary>
    Private m_intRowIndexForHeader As Integer = 0
    Private m_intRowIndexForDecimal As Integer = 0
    Private m_listIntTypesCount As New List(Of EnumAlarmSettingTableVer8_Layers)
    ''' <summary>
    ''' Number of records CopyDataForReceive reads. It is set only by the TableSize setter.
    ''' </summary>
    Private m_intMaxAlarmsParameter As Integer
    Private Local_Total_Row As Integer
#End Region
#Region "Enums and Structures"
    Private Structure combo_def
        Public grid_row As Integer
        Public nof_combo_rows As Integer
        Public type As String
        Public name As String
    End Structure
    ''' <summary>
    ''' One controller record. Title chooses how the value is shown and edited (0 numeric, 1 header,
    ''' 2 combo, 3 time, 4 temperature, 5 difference). Only IsDisplay = 1 gets a grid row. The row
    ''' field is filled during grid conversion and is never converted to or from the buffer.
    ''' </summary>
    Public Structure AlarmSetting_Struct
        Public Type As EnumAlarmSettingTableVer8_Layers
        Public Num As Integer
        Public Value As Single
        Public Title As Short
        Public IsDisplay As Short
        Public row As Byte
    End Structure
#End Region

#Region "Initialization"
    ''' <summary>
    ''' Sets the table's command ID, hides column headers and enables sending. Reading the table
    ''' size from the controller is what lets the TableSize setter derive the record count.
    ''' </summary>
    Public Sub New()
        m_intTableCommandID = 59
        Me._ShowColumnsHeader = False
        Me.enable_send_to = True
        m_boolReadTableSizeFromController = True
    End Sub

    Public Overrides Property TableSize() As Integer
        Get
            Return MyBase.TableSize
        End Get
        Set(value As Integer)
            m_intTotalTableDataSize = value
            If m_boolReadTableSizeFromController And m_intRecordSize > 0 Then
                ' "\" truncates, so a partial trailing record is not counted. For example, 700 / 14
                ' and 713 / 14 both give 50. If the record size is not yet positive, the count
                ' keeps its old value.
                m_intMaxAlarmsParameter = m_intTotalTableDataSize \ m_intRecordSize
            End If
        End Set
    End Property
    ''' <summary>
    ''' The base initialization runs first. The record size is set last, so the TableSize setter
    ''' derives a record count only once this has run.
    ''' </summary>
    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        m_objAlarmSettingParameters = New AlarmSetting_Struct()
        ' Takes one byte off the struct size. The row field, a Byte, is the only field the copy
        ' methods never convert.
        m_intRecordSize = Utilities.sizeof(m_objAlarmSettingParameters) - 1
    End Sub
#End Region

#Region "Startup"
    Protected Overrides Sub CopyDataForReceive()
        ' Buffer position handed to each converter call in turn. It starts at 1 and is not reset
        ' between records, so the fields of all records follow one after another.
        Dim count As Integer = 1
        Try
            ' Runs m_intMaxAlarmsParameter times, so a zero count reads nothing and leaves the
            ' list unchanged.
            For i As Integer = 0 To m_intMaxAlarmsParameter - 1
                m_objAlarmSettingParameters = New AlarmSetting_Struct()
                ' Fields are read in the order Type, Num, Value, Title, IsDisplay.
                ' CopyDataForTransmit writes them in this same order.
                Utilities.ElementConverterA(Me.conv_buf, m_objAlarmSettingParameters.Type, DataDirection.FromByteArrayToStructure, count)
                Utilities.ElementConverterA(Me.conv_buf, m_objAlarmSettingParameters.Num, DataDirection.FromByteArrayToStructure, count)
                Utilities.ElementConverterA(Me.conv_buf, m_objAlarmSettingParameters.Value, DataDirection.FromByteArrayToStructure, count)
                Utilities.ElementConverterA(Me.conv_buf, m_objAlarmSettingParameters.Title, DataDirection.FromByteArrayToStructure, count)
                Utilities.ElementConverterA(Me.conv_buf, m_objAlarmSettingParameters.IsDisplay, DataDirection.FromByteArrayToStructure, count)
                ' Every record is kept, hidden ones included, so CopyDataForTransmit packs all
                ' records in received order. Only records whose IsDisplay is exactly 1 get a row.
                m_listStructAlarmSetting.Add(m_objAlarmSettingParameters)
            Next

            count = 71
        Catch ex As Exception
            ' Logs the error and rethrows it, so the caller still sees the failure.
            Utilities.WriteErrorToFile("NewAlaramSetting", "CopyDataForReceive", m_intControllerID, , ex.ToString)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Packs every record in the list, hidden or shown, back into conv_buf. Values edited through
    ''' the grid come from UpdateStruct, which writes them into the list first.
    ''' </summary>
    Protected Overrides Sub CopyDataForTransmit()
        Dim count As Integer = 1
        Dim j As Byte = 0
        Try
            ' An empty list writes nothing to the buffer.
            For i As Integer = 0 To m_listStructAlarmSetting.Count - 1
                m_objAlarmSettingParameters = m_listStructAlarmSetting(i)
                Utilities.ElementConverterA(Me.conv_buf, m_objAlarmSettingParameters.Type, DataDirection.FromStructureToByteArray, count)
                Utilities.ElementConverterA(Me.conv_buf, m_objAlarmSettingParameters.Num, DataDirection.FromStructureToByteArray, count)
                Utilities.ElementConverterA(Me.conv_buf, m_objAlarmSettingParameters.Value, DataDirection.FromStructureToByteArray, count)
                Utilities.ElementConverterA(Me.conv_buf, m_objAlarmSettingParameters.Title, DataDirection.FromStructureToByteArray, count)
                Utilities.ElementConverterA(Me.conv_buf, m_objAlarmSettingParameters.IsDisplay, DataDirection.FromStructureToByteArray, count)
            Next
        Catch ex As Exception
            Utilities.WriteErrorToFile("NewAlaramSetting", "CopyDataForTransmit", m_intControllerID, , ex.ToString)
            Throw
        End Try

    End Sub

#End Region

#Region "Display Methods"

    ''' <summary>
    ''' Styles the grid from the row lists built during conversion. Column 0 shows left-aligned,
    ''' read-only labels, and column 1 shows centered, editable values. All lists are empty until
    ''' ConvertDataFromStructureToDataTableLayers has run.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Dim i As Integer
        Dim combo As DalnoMex.combo_def

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        ' All combo cells are created first, and their item lists are filled in the loop below.
        For i = 0 To combo_rows.Count - 1
            combo = CType(combo_rows(i), DalnoMex.combo_def)
            dg_display.CellPresentation(combo.grid_row, 1) = New DataGridViewComboBoxCell()
        Next
        For i = 0 To combo_rows.Count - 1
            combo = CType(combo_rows(i), DalnoMex.combo_def)
            ' The upper bound is inclusive, so nof_combo_rows + 1 items are added. For example, a
            ' value of 1 gives items 0 and 1.
            For j As Integer = 0 To combo.nof_combo_rows
                ' Each branch builds the same language key the conversion used for the cell's
                ' starting text. For example, COMBO_NO_YES builds "PP_Yes_No" & j, so a stored
                ' value of 1 matches the item "PP_Yes_No1". For WeekDays, j is turned into its
                ' WeekDays enum name.
                If combo.name = "WeekDays" Then
                    dg_display.ComboCellList(combo.grid_row, 1) = Language.Item(combo.name & "_" & CType(j, WeekDays).ToString)
                ElseIf combo.name = "COMBO_NO_YES" Then
                    dg_display.ComboCellList(combo.grid_row, 1) = Language.Item("PP_Yes_No" & j)
                ElseIf combo.name = "Related" Then
                    dg_display.ComboCellList(combo.grid_row, 1) = Language.Item("PP_Related" & j)
                ElseIf combo.name = "PerMinOrHour" Then
                    dg_display.ComboCellList(combo.grid_row, 1) = Language.Item("PP_PerMinOrHour" & j)
                Else
                    dg_display.ComboCellList(combo.grid_row, 1) = Language.Item(combo.name & j)
                End If
            Next
        Next
        For i = 0 To header_rows_list.Count - 1
            dg_display.SetRowAsHeader(header_rows_list(i))
        Next

        For i = 0 To Decimal_rows.Count - 1
            ' "{0:0.0}" shows one decimal place. For example, 12.34 appears as 12.3.
            dg_display.CellFormat(Decimal_rows(i), 1) = "{0:0.0}"
        Next
        For i = 0 To LongDecimal_rows.Count - 1
            ' "{0:0.00}" shows two decimal places. For example, 1.5 appears as 1.50.
            dg_display.CellFormat(LongDecimal_rows(i), 1) = "{0:0.00}"
        Next

        Return True


    End Function

    Public Overrides Sub SetRowsAndColsNum()
        ' Five table columns, of which the first two are displayed. The conversion also writes a
        ' lookup key into column 2 and the row number into column 3.
        m_intTableTotalColumns = 5
        m_intNumberOFColumnsToDisplay = 2
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Me.ConvertDataFromStructureToDataTableLayers(dg_table)
    End Sub

    ''' <summary>
    ''' Adds one grid row for each record with IsDisplay = 1, chosen by Title and then Type. Column
    ''' 0 gets the translated label, column 1 the converted value, column 2 a lookup key, and column
    ''' 3 the row number. The method also fills the header, combo and decimal row lists that
    ''' PrepareGridForDisplay uses.
    ''' </summary>
    Public Sub ConvertDataFromStructureToDataTableLayers(ByRef dg_table As datagridTable)
        ' Next grid row to fill. Starting at 0 assumes dg_table has no rows on entry, because the
        ' check after the Select compares this counter with the table's row count.
        Dim row As Integer = 0
        Dim decimal_count As Integer = 0
        Dim longdecimal_count As Integer = 0
        Try
            With dg_table
                For i As Short = 0 To m_listStructAlarmSetting.Count - 1
                    m_objAlarmSettingParameters = m_listStructAlarmSetting(i)
                    If m_listStructAlarmSetting(i).IsDisplay = 1 Then
                        Select Case m_objAlarmSettingParameters.Title
                            Case 0
                                Select Case m_listStructAlarmSetting(i).Type
                                    Case EnumAlarmSettingTableVer8_Layers.ANTI_FREEZE_RETURN_MAX_TEMPERATURE

                                        dg_table.AddRow()
                                        ' "#" in the translated label is replaced by the 1-based
                                        ' number. For example, Num 0 shows as "1".
                                        .Item(row, 0, -1) = Me.Language.Item("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString).ToString.Replace("#", (m_objAlarmSettingParameters.Num + 1).ToString)
                                        .Item(row, 1, -1) = WeightToView(m_listStructAlarmSetting(i).Value)
                                        ' "+" binds tighter than "&", so Num + 1 is added before
                                        ' joining. For example, Num 2 gives the key
                                        ' "AlarmSetParameters_ANTI_FREEZE_RETURN_MAX_TEMPERATURE
                                        ' 3". The numeric suffix keeps keys apart when several
                                        ' records share a Type.
                                        .Item(row, 2, -1) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString & " " & m_objAlarmSettingParameters.Num + 1
                                        .Item(row, 3, -1) = row

                                    Case EnumAlarmSettingTableVer8_Layers.ANTI_FREEZE_RETURN_MIN_PB
                                        dg_table.AddRow()
                                        .Item(row, 0, -1) = Me.Language.Item("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                        .Item(row, 1, -1) = WeightToView(m_listStructAlarmSetting(i).Value)
                                        .Item(row, 2, -1) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                        .Item(row, 3, -1) = row

                                    Case EnumAlarmSettingTableVer8_Layers.OIL_LOW_LEVEL_TIMER
                                        dg_table.AddRow()
                                        .Item(row, 0, -1) = Me.Language.Item("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString) & " " & (m_objAlarmSettingParameters.Num + 1)
                                        .Item(row, 1, -1) = String.Format(m_listStructAlarmSetting(i).Value, "0")
                                        .Item(row, 2, -1) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString & " " & m_objAlarmSettingParameters.Num + 1
                                        .Item(row, 3, -1) = row

                                    Case EnumAlarmSettingTableVer8_Layers.SH_MASTER_PID_I_TIME, EnumAlarmSettingTableVer8_Layers.CONDENSER_OPENING_TIME, EnumAlarmSettingTableVer8_Layers.OIL_TEMP_LOWER_THAN_TIMER,
                                           EnumAlarmSettingTableVer8_Layers.SUCTION_TEMPERATURE_DIFFERENCE, EnumAlarmSettingTableVer8_Layers.COMPRESSOR_OIL_DIFF_TEMP_ALARM

                                        dg_table.AddRow()
                                        .Item(row, 0, -1) = Me.Language.Item("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                        .Item(row, 1, -1) = String.Format(m_listStructAlarmSetting(i).Value, "0:0.0")
                                        .Item(row, 2, -1) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                        Decimal_rows.Insert(Utilities.increase(decimal_count), row)
                                        .Item(row, 3, -1) = row

                                    Case EnumAlarmSettingTableVer8_Layers.SUCTION_SENSOR_DIFFERENTIAL_PRESSURE, EnumAlarmSettingTableVer8_Layers.SWING_COMPRESSOR_HIGH_PRESSURE

                                        dg_table.AddRow()
                                        ' Only the label changes with the unit setting. PsiToView
                                        ' converts the value, and UpdateStruct reverses it with
                                        ' PsiToTransmit.
                                        Dim units As String = " (BAR)"
                                        If length_unit = LengthUnits.PSI Then
                                            units = " (PSI)"
                                        End If
                                        .Item(row, 0, -1) = Me.Language.Item("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString) & units
                                        .Item(row, 1, -1) = PsiToView(m_listStructAlarmSetting(i).Value)
                                        .Item(row, 2, -1) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                        LongDecimal_rows.Insert(Utilities.increase(longdecimal_count), row)
                                        .Item(row, 3, -1) = row
                                    Case EnumAlarmSettingTableVer8_Layers.OIL_SEPARATOR_KP_TIME, EnumAlarmSettingTableVer8_Layers.OIL_SEPARATOR_HIGH_TEMPERATURE

                                        ' On other controller types no row is added, so the check
                                        ' after the Select leaves the counter unchanged and the
                                        ' record gets no row.
                                        Select Case m_enumPlatinumType
                                            Case ControllerType.PlatinumPro, ControllerType.Reliable
                                                dg_table.AddRow()
                                                .Item(row, 0, -1) = Me.Language.Item("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                                .Item(row, 1, -1) = String.Format(m_listStructAlarmSetting(i).Value, "0")
                                                .Item(row, 2, -1) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                                .Item(row, 3, -1) = row
                                        End Select

                                    Case Else

                                        dg_table.AddRow()
                                        .Item(row, 0, -1) = Me.Language.Item("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                        .Item(row, 1, -1) = String.Format(m_listStructAlarmSetting(i).Value, "0")
                                        .Item(row, 2, -1) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                        .Item(row, 3, -1) = row

                                End Select

                            Case 1
                                Select Case m_objAlarmSettingParameters.Type
                                    Case EnumAlarmSettingTableVer8_Layers.UNIT_INVALIDATION
                                        ' Other controller types get no header for this type, and
                                        ' the record gets no row.
                                        If m_enumPlatinumType = ControllerType.PlatinumPro Or m_enumPlatinumType = ControllerType.Reliable Then
                                            dg_table.AddRow()
                                            ' A header row shows only a label, with an empty
                                            ' value. Nothing goes into columns 2 and 3, and
                                            ' UpdateStruct reads nothing back for Title 1.
                                            header_rows_list.Insert(Utilities.increase(m_intRowIndexForHeader), row)
                                            .Item(row, 0, -1) = Me.Language.Item("AlarmSetParametersHeader_" & m_objAlarmSettingParameters.Type.ToString)
                                            .Item(row, 1, -1) = ""
                                        End If
                                    Case Else
                                        dg_table.AddRow()
                                        header_rows_list.Insert(Utilities.increase(m_intRowIndexForHeader), row)
                                        .Item(row, 0, -1) = Me.Language.Item("AlarmSetParametersHeader_" & m_objAlarmSettingParameters.Type.ToString)
                                        .Item(row, 1, -1) = ""
                                End Select

                            Case 2
                                Select Case m_objAlarmSettingParameters.Type
                                    Case EnumAlarmSettingTableVer8_Layers.FREEZE_DEFROST_DAY_OFF_TIME
                                        dg_table.AddRow()
                                        .Item(row, 0, -1) = Me.Language.Item("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                        ' The numeric value is cast to the WeekDays enum to build
                                        ' the language key. The same key is built for the combo
                                        ' items, so the shown text matches one item.
                                        .Item(row, 1, -1) = Me.Language.Item("WeekDays_" & CType(m_objAlarmSettingParameters.Value, WeekDays).ToString)
                                        .Item(row, 2, -1) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                        .Item(row, 3, -1) = row
                                        ' The second argument differs per combo kind (7, 2 or 1).
                                        ' PrepareGridForDisplay later reads entries back as
                                        ' DalnoMex.combo_def and uses their grid_row, name and
                                        ' nof_combo_rows.
                                        Utilities.define_grid_cell_combo(row, 7, "WeekDays", combo_rows)

                                    Case EnumAlarmSettingTableVer8_Layers.Defrost_Termination_Switch_Type, EnumAlarmSettingTableVer8_Layers.Defrost_Termination_Tempreture_Type
                                        dg_table.AddRow()
                                        .Item(row, 0, -1) = Me.Language.Item("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                        .Item(row, 1, -1) = Me.Language.Item("PP_Related" & m_objAlarmSettingParameters.Value)
                                        .Item(row, 2, -1) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                        .Item(row, 3, -1) = row
                                        Utilities.define_grid_cell_combo(row, 2, "Related", combo_rows)

                                    Case EnumAlarmSettingTableVer8_Layers.BACKUP_COMPRESSOR_SETTING, EnumAlarmSettingTableVer8_Layers.BACKUP_FAN_SETTING, EnumAlarmSettingTableVer8_Layers.INVERTER_PID_SETTING
                                        dg_table.AddRow()
                                        .Item(row, 0, -1) = Me.Language.Item("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                        .Item(row, 1, -1) = Me.Language.Item("PP_Yes_No" & m_objAlarmSettingParameters.Value)
                                        .Item(row, 2, -1) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                        .Item(row, 3, -1) = row
                                        Utilities.define_grid_cell_combo(row, 1, "COMBO_NO_YES", combo_rows)

                                    Case EnumAlarmSettingTableVer8_Layers.Defrost_kW_Hours_Per_Min
                                        dg_table.AddRow()
                                        .Item(row, 0, -1) = Me.Language.Item("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                        .Item(row, 1, -1) = Me.Language.Item("PP_PerMinOrHour" & m_objAlarmSettingParameters.Value)
                                        .Item(row, 2, -1) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                        .Item(row, 3, -1) = row
                                        Utilities.define_grid_cell_combo(row, 1, "PerMinOrHour", combo_rows)
                                End Select
                            Case 3
                                Select Case m_objAlarmSettingParameters.Type
                                    Case EnumAlarmSettingTableVer8_Layers.FAN_HIGH_TEMP_TIME, EnumAlarmSettingTableVer8_Layers.FAN_HIGH_TEMP_TIME_AFTER_STAGE
                                        Select Case m_enumPlatinumType
                                            Case ControllerType.PlatinumPro, ControllerType.Reliable
                                                dg_table.AddRow()
                                                .Item(row, 0, -1) = Me.Language.Item("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                                ' Shown as time text by Utilities.FromNumToTime.
                                                ' UpdateStruct turns it back with
                                                ' Utilities.FromTimeToNum.
                                                .Item(row, 1, -1) = Utilities.FromNumToTime(m_listStructAlarmSetting(i).Value)
                                                .Item(row, 2, -1) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                                .Item(row, 3, -1) = row
                                        End Select
                                    Case Else
                                        dg_table.AddRow()
                                        .Item(row, 0, -1) = Me.Language.Item("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                        .Item(row, 1, -1) = Utilities.FromNumToTime(m_listStructAlarmSetting(i).Value)
                                        .Item(row, 2, -1) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                        .Item(row, 3, -1) = row
                                End Select
                            Case 4
                                dg_table.AddRow()
                                .Item(row, 0, -1) = Me.Language.Item("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                .Item(row, 1, -1) = TempToView(m_listStructAlarmSetting(i).Value)
                                .Item(row, 2, -1) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                Decimal_rows.Insert(Utilities.increase(decimal_count), row)
                                .Item(row, 3, -1) = row
                            Case 5
                                dg_table.AddRow()
                                .Item(row, 0, -1) = Me.Language.Item("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                .Item(row, 1, -1) = DiffToView(m_listStructAlarmSetting(i).Value)
                                .Item(row, 2, -1) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                Decimal_rows.Insert(Utilities.increase(decimal_count), row)
                                .Item(row, 3, -1) = row

                        End Select
                        ' The counter advances only if a row was actually added for this record.
                        ' For example, with 5 rows already present and row = 5, a skipped
                        ' controller-specific type leaves the count at 5, so nothing is stored and
                        ' the next record reuses row 5.
                        If dg_table.GetDataTable.Rows.Count > row Then
                            m_objAlarmSettingParameters.row = row
                            ' The record is a structure, so the copy holding the new row number
                            ' must be stored back into the list for UpdateStruct to find it.
                            m_listStructAlarmSetting(i) = m_objAlarmSettingParameters
                            row += 1
                        End If
                    End If
                Next
            End With
            ' The row count comes from the row counter, not from the list length, since hidden
            ' records get no row.
            m_intTableTotalRows = row
            ' UpdateHelpArray runs only after every row is built. If an exception is thrown first,
            ' this call and the total row count above are both skipped.
            UpdateHelpArray(dg_table)
        Catch ex As Exception
            ' Unlike the copy methods, errors here are logged and not rethrown.
            Utilities.WriteErrorToFile("NewAlaramSetting", "ConvertDataFromStructureToDataTable", m_intControllerID, , ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Match test against Utilities.SearchedValue. Strings match case-insensitively, combo_def
    ''' entries match on grid_row, and any other value uses the "=" comparison.
    ''' </summary>
    Private Function FindValueIndexInArray(ByVal s As Object) As Boolean
        Select Case s.GetType.Name
            Case "String"
                If s.ToLower = Utilities.SearchedValue.ToLower Then Return True
            Case "combo_def"
                If CType(s, DalnoMex.combo_def).grid_row = Utilities.SearchedValue Then Return True
            Case Else
                If s = Utilities.SearchedValue Then Return True
        End Select
        Return False
    End Function

#End Region

#Region "Receive"
    ''' <summary>
    ''' Finds the param_index-th row whose key column equals param_name and returns its value cell.
    ''' The row number from column 3 comes back through param_row_number.
    ''' </summary>
    Private Function GetValueFromGridByName(ByVal dg_table As datagridTable, ByVal param_name As String, Optional ByVal param_index As Integer = 0, Optional ByRef param_row_number As Integer = 0) As Object
        Dim return_val As Object = Nothing
        ' Single quotes are doubled so the name stays inside the filter's quoted literal. If no
        ' row matches, indexing FoundRows throws.
        Dim FoundRows() As DataRow = dg_table.GetDataTable.Select("Column3='" & Replace(param_name, "'", "''") & "'")
        return_val = FoundRows(param_index).Item(1)
        param_row_number = FoundRows(param_index).Item(3)
        Return return_val
    End Function

    ''' <summary>
    ''' Same lookup as GetValueFromGridByName, but it returns only the stored row number.
    ''' </summary>
    Private Function GetRowNumFromGridByName(ByVal dg_table As datagridTable, ByVal param_name As String, Optional ByVal param_index As Integer = 0) As Object
        Dim return_val As Object = Nothing
        Dim FoundRows() As DataRow = dg_table.GetDataTable.Select("Column3='" & Replace(param_name, "'", "''") & "'")
        return_val = FoundRows(param_index).Item(3)
        Return return_val
    End Function

    ''' <summary>
    ''' Reverses the grid conversion. For each displayed record, it reads the edited cell at the row
    ''' stored during conversion and converts the value back into controller units. The record is
    ''' then written back into the list, ready for CopyDataForTransmit.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Try
            With dg_table
                For i As Short = 0 To m_listStructAlarmSetting.Count - 1
                    m_objAlarmSettingParameters = m_listStructAlarmSetting(i)
                    ' Hidden records skip the grid read and are written back unchanged.
                    If m_listStructAlarmSetting(i).IsDisplay = 1 Then
                        Select Case m_objAlarmSettingParameters.Title
                            Case 0
                                Select Case m_listStructAlarmSetting(i).Type
                                    Case EnumAlarmSettingTableVer8_Layers.ANTI_FREEZE_RETURN_MAX_TEMPERATURE, EnumAlarmSettingTableVer8_Layers.ANTI_FREEZE_RETURN_MIN_PB
                                        ' Each To-Transmit call is the inverse of the To-View call
                                        ' the conversion used for the same Type.
                                        m_objAlarmSettingParameters.Value = WeightToTransmit(.Item(m_objAlarmSettingParameters.row, 1, -1))
                                    Case EnumAlarmSettingTableVer8_Layers.SUCTION_SENSOR_DIFFERENTIAL_PRESSURE, EnumAlarmSettingTableVer8_Layers.SWING_COMPRESSOR_HIGH_PRESSURE
                                        m_objAlarmSettingParameters.Value = PsiToTransmit(.Item(m_objAlarmSettingParameters.row, 1, -1))
                                    Case EnumAlarmSettingTableVer8_Layers.OIL_SEPARATOR_KP_TIME, EnumAlarmSettingTableVer8_Layers.OIL_SEPARATOR_HIGH_TEMPERATURE
                                        ' Same controller guard as the conversion. On other types
                                        ' no row was assigned, so no value is read.
                                        Select Case m_enumPlatinumType
                                            Case ControllerType.PlatinumPro, ControllerType.Reliable
                                                m_objAlarmSettingParameters.Value = .Item(m_objAlarmSettingParameters.row, 1, -1)
                                        End Select
                                    Case Else
                                        m_objAlarmSettingParameters.Value = .Item(m_objAlarmSettingParameters.row, 1, -1)
                                End Select
                            ' Header rows carry no value.
                            Case 1

                            Case 2
                                ' Combo rows are read from the display grid, not from dg_table,
                                ' and the value is stored as read.
                                m_objAlarmSettingParameters.Value = dg_display.Item(m_objAlarmSettingParameters.row, 1)

                            Case 3
                                Select Case m_objAlarmSettingParameters.Type
                                    Case EnumAlarmSettingTableVer8_Layers.FAN_HIGH_TEMP_TIME, EnumAlarmSettingTableVer8_Layers.FAN_HIGH_TEMP_TIME_AFTER_STAGE
                                        Select Case m_enumPlatinumType
                                            Case ControllerType.PlatinumPro, ControllerType.Reliable
                                                m_objAlarmSettingParameters.Value = Utilities.FromTimeToNum(CStr(.Item(m_objAlarmSettingParameters.row, 1, -1)))
                                        End Select
                                    Case Else
                                        m_objAlarmSettingParameters.Value = Utilities.FromTimeToNum(CStr(.Item(m_objAlarmSettingParameters.row, 1, -1)))
                                End Select
                            Case 4
                                m_objAlarmSettingParameters.Value = TempToTransmit(.Item(m_objAlarmSettingParameters.row, 1, -1))
                            Case 5
                                m_objAlarmSettingParameters.Value = DiffToTransmit(.Item(m_objAlarmSettingParameters.row, 1, -1))
                        End Select
                    End If

                    ' Runs for every record, because the structure copy must be stored back for
                    ' its new Value to be kept.
                    m_listStructAlarmSetting(i) = m_objAlarmSettingParameters

                Next


            End With
        Catch ex As Exception
            ' Errors are logged and not rethrown, and AbortTransmit is never changed here.
            Utilities.WriteErrorToFile("NewAlaramSetting", "UpdateStruct", m_intControllerID, , ex.ToString)
        End Try
    End Sub

#End Region

End Class
