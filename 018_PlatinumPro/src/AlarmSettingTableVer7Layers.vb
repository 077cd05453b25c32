' Converts the controller's alarm-settings table between its binary record form and a two-column
' editable grid. The TableSize setter and InitializeTable fix how many records there are and how
' large each is; CopyDataForReceive then unpacks each record from conv_buf into
' m_listStructAlarmSetting, and CopyDataForTransmit packs the list back in the same field order.
' ConvertDataFromStructureToDataTableLayers builds grid rows from the displayable records, saves
' each record's grid row in its row field, and collects the combo, header and decimal row lists
' that PrepareGridForDisplay then applies to the display grid. UpdateStruct reads edited values
' back through those saved row numbers, so the grid must be built before it runs.
Imports DalnoMex
''' <summary>
''' Specialises cPlatinumProTable for this one table; the overrides below supply the record layout
''' and the mapping between records and grid rows.
''' </summary>
Public Class AlarmSettingTableVer7Layers
    Inherits cPlatinumProTable

    ''' <summary>
    ''' One entry per controller record, in received order, so list position i matches record i in
    ''' the byte buffer; entries are updated in place, never reordered.
    ''' </summary>
    Protected m_listStructAlarmSetting As New List(Of AlarmSetting_Struct)
    Private m_objSysAlarmSetting As Sys_Alarm_Setting
    ''' <summary>
    ''' Scratch record shared by every method below. It is a structure, so changes to it reach the
    ''' list only when it is assigned back by position, as the conversion and UpdateStruct do.
    ''' </summary>
    Private m_objAlarmSettingParameters As AlarmSetting_Struct
    Private header_rows() As Byte
    ''' <summary>
    ''' Grid row numbers of title rows, filled during conversion and turned into header rows by
    ''' PrepareGridForDisplay.
    ''' </summary>
    Private header_rows_list As New List(Of Integer)
    ''' <summary>
    ''' Entries added by define_grid_cell_combo, each carrying a grid row, a highest option number
    ''' and a name that picks the language key prefix for the options.
    ''' </summary>
    Private combo_rows As New List(Of Object)
    ''' <summary>
    ''' Grid rows whose value cell is formatted with one decimal place.
    ''' </summary>
    Private Decimal_rows As New List(Of Object)
    ''' <summary>
    ''' Grid rows whose value cell is formatted with two decimal places.
    ''' </summary>
    Private LongDecimal_rows As New List(Of Object)
    Private m_intRowIndexForCombo As Integer = 0
    ''' <summary>
    ''' Insertion position into header_rows_list, advanced by increase() each time a title row is
    ''' added.
    ''' </summary>
    Private m_intRowIndexForHeader As Integer = 0
    Private m_intRowIndexForDecimal As Integer = 0
    Private m_listIntTypesCount As New List(Of EnumAlarmSettingTableVer7_Layers)
    ''' <summary>
    ''' Number of records CopyDataForReceive reads, worked out in the TableSize setter from the size
    ''' the controller reports.
    ''' </summary>
    Private m_intMaxAlarmsParameter As Integer

    ''' <summary>
    ''' Sets this table's command ID for the base class, hides the column header row, turns on
    ''' enable_send_to, and asks for the table size to come from the controller, which is the
    ''' condition the TableSize setter checks before computing m_intMaxAlarmsParameter.
    ''' </summary>
    Public Sub New()
        m_intTableCommandID = 59
        _ShowColumnsHeader = False
        enable_send_to = True
        m_boolReadTableSizeFromController = True
    End Sub

    ''' <summary>
    ''' Type, Num, Value, Title and IsDisplay are converted to and from bytes in that order by both
    ''' copy methods; row is never converted and serves only as local bookkeeping.
    ''' </summary>
    Public Structure AlarmSetting_Struct
        Dim Type As EnumAlarmSettingTableVer7_Layers
        Dim Num As Integer
        Dim Value As Single
        ''' <summary>
        ''' Chooses how the record is shown and edited: 0 a plain value, 1 a header row, 2 a combo,
        ''' 3 a time, 4 a temperature, 5 a difference.
        ''' </summary>
        Dim Title As Short
        ''' <summary>
        ''' Only 1 produces a grid row; records with any other value stay in the list, are still
        ''' transmitted, and are left untouched by UpdateStruct.
        ''' </summary>
        Dim IsDisplay As Short
        Dim row As Byte     'Save the row on the grid_table for the current parameter
    End Structure

    Private Structure combo_def
        Dim grid_row As Integer
        Dim nof_combo_rows As Integer
        Dim type As String
        Dim name As String
    End Structure

    Dim Local_Total_Row As Integer
    ''' <summary>
    ''' The getter defers to the base class; the setter keeps the byte count and derives the record
    ''' count from it.
    ''' </summary>
    Public Overrides Property TableSize() As Integer
        Get
            Return MyBase.TableSize
        End Get
        Set(ByVal value As Integer)
            ' The raw byte count is kept whether or not the record count can be worked out yet.
            m_intTotalTableDataSize = value
            If m_boolReadTableSizeFromController And m_intRecordSize > 0 Then
                ' This is the number of records in the controller's table. For example, 200 bytes
                ' with 20-byte records gives 10. While m_intRecordSize is still 0 the count is
                ' left as it was, so there is no division by zero. \ drops a partial trailing
                ' record if the size is not an exact multiple.
                m_intMaxAlarmsParameter = m_intTotalTableDataSize \ m_intRecordSize
            End If
        End Set
    End Property

    'call it always from the InitializeTable - to handel the specific table
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        ' Base initialisation runs first, then the record size is fixed for this table.
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        m_objAlarmSettingParameters = New AlarmSetting_Struct()
        ' The record size is set here and not in New, so a TableSize assignment made before
        ' InitializeTable runs leaves m_intMaxAlarmsParameter unchanged.
        m_intRecordSize = Utilities.sizeof(m_objAlarmSettingParameters) - 1

    End Sub

    ''' <summary>
    ''' Reads m_intMaxAlarmsParameter records out of conv_buf and appends them to the list.
    ''' </summary>
    Protected Overrides Sub CopyDataForReceive()
        ' Reading starts at offset 1 in conv_buf, the same offset CopyDataForTransmit writes from.
        ' index is never advanced inside this loop itself, so moving on to successive fields
        ' relies on ElementConverterA advancing it.
        Dim index As Integer = 1

        Try
            For i As Integer = 0 To m_intMaxAlarmsParameter - 1
                ' A fresh record for each pass, so row starts at zero until the grid is built.
                m_objAlarmSettingParameters = New AlarmSetting_Struct()

                ' The field order here must match CopyDataForTransmit and the controller's record
                ' layout, or every later field is read from the wrong offset.
                ElementConverterA(conv_buf, m_objAlarmSettingParameters.Type, DataDirection.FromByteArray, index)
                ElementConverterA(conv_buf, m_objAlarmSettingParameters.Num, DataDirection.FromByteArray, index)
                ElementConverterA(conv_buf, m_objAlarmSettingParameters.Value, DataDirection.FromByteArray, index)
                ElementConverterA(conv_buf, m_objAlarmSettingParameters.Title, DataDirection.FromByteArray, index)
                ElementConverterA(conv_buf, m_objAlarmSettingParameters.IsDisplay, DataDirection.FromByteArray, index)

                ' All records are kept, flagged for display or not. CopyDataForTransmit writes
                ' them all back, one after another in the order they were received.
                m_listStructAlarmSetting.Add(m_objAlarmSettingParameters)

            Next

            index = 68
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Writes every record in the list, hidden ones included, back into conv_buf in list order,
    ''' starting at the same offset 1 the receive side reads from.
    ''' </summary>
    Protected Overrides Sub CopyDataForTransmit()

        Dim index As Integer = 1
        Dim ptr_decimal_index As Byte = 0

        Try
            For i As Integer = 0 To m_listStructAlarmSetting.Count - 1
                m_objAlarmSettingParameters = CType(m_listStructAlarmSetting(i), AlarmSetting_Struct)

                ElementConverterA(conv_buf, m_objAlarmSettingParameters.Type, DataDirection.ToByteArray, index)
                ElementConverterA(conv_buf, m_objAlarmSettingParameters.Num, DataDirection.ToByteArray, index)
                ElementConverterA(conv_buf, m_objAlarmSettingParameters.Value, DataDirection.ToByteArray, index)
                ElementConverterA(conv_buf, m_objAlarmSettingParameters.Title, DataDirection.ToByteArray, index)
                ElementConverterA(conv_buf, m_objAlarmSettingParameters.IsDisplay, DataDirection.ToByteArray, index)

            Next

        Catch ex As Exception
            WriteErrorToFile("NewAlaramSetting", "CopyDataForTransmit", m_intControllerID, 0, ex.ToString)
            ' After logging, the exception is rethrown so the caller sees that the buffer was not
            ' fully built.
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Applies to the display grid the row lists gathered during conversion: labels in column 0 are
    ''' left-aligned and read-only, values in column 1 are centred.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Dim i As Integer

        dg_display.ColumnAlignment(0) = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        ' First pass turns each combo row's value cell into a combo box cell; the second pass
        ' fills its options.
        For i = 0 To combo_rows.Count - 1
            Dim combo As DalnoMex.combo_def = combo_rows(i)
            dg_display.CellPresentation(combo.grid_row, 1) = New System.Windows.Forms.DataGridViewComboBoxCell
        Next

        For i = 0 To combo_rows.Count - 1
            Dim combo As DalnoMex.combo_def = combo_rows(i)
            ' The bound is inclusive, so a combo gets nof_combo_rows + 1 options: "WeekDays"
            ' defined with 7 gets indexes 0 to 7, "COMBO_NO_YES" defined with 1 gets PP_Yes_No0
            ' and PP_Yes_No1, and "Related" defined with 2 gets PP_Related0 to PP_Related2.
            For index As Integer = 0 To combo.nof_combo_rows
                If combo.name = "WeekDays" Then
                    ' The index is cast to WeekDays and its name appended, the same key form the
                    ' conversion uses for the cell's current value, so the shown text matches one
                    ' of the options.
                    dg_display.ComboCellList(combo.grid_row, 1) = Language(combo.name & "_" & CType(index, WeekDays).ToString)
                ElseIf combo.name = "COMBO_NO_YES" Then
                    dg_display.ComboCellList(combo.grid_row, 1) = Language("PP_Yes_No" & index)
                ElseIf combo.name = "Related" Then
                    dg_display.ComboCellList(combo.grid_row, 1) = Language("PP_Related" & index)
                ElseIf combo.name = "PerMinOrHour" Then
                    dg_display.ComboCellList(combo.grid_row, 1) = Language("PP_PerMinOrHour" & index)
                Else
                    ' Any other combo name is used directly as the key prefix, followed by the
                    ' option index.
                    dg_display.ComboCellList(combo.grid_row, 1) = Language(combo.name & index)
                End If
            Next
        Next

        ' Every grid row recorded for a title record is styled as a header.
        For i = 0 To header_rows_list.Count - 1
            dg_display.SetRowAsHeader(header_rows_list(i))
        Next

        For i = 0 To Decimal_rows.Count - 1
            ' set the cell format to decimal with one decimal place.
            dg_display.CellFormat(Decimal_rows(i), 1) = "{0:0.0}"
        Next

        For i = 0 To LongDecimal_rows.Count - 1
            ' set the cell format to decimal with two decimal place.
            dg_display.CellFormat(LongDecimal_rows(i), 1) = "{0:0.00}"
        Next

        ' Returns True whenever it reaches the end.
        Return True

    End Function

    ''' <summary>
    ''' The grid table has five columns but only the first two are shown; the conversion also fills
    ''' column 2 with the record's key name and column 3 with its row number.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 5
        m_intNumberOFColumnsToDisplay = 2
    End Sub

    ''' <summary>
    ''' Delegates to the layered conversion below.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        ConvertDataFromStructureToDataTableLayers(dg_table)
    End Sub

    ''' <summary>
    ''' Builds one grid row per displayed record: a translated label in column 0, the value
    ''' converted for display in column 1, the key name in column 2 and the row number in column 3;
    ''' title rows fill only columns 0 and 1. index is the number of the next grid row.
    ''' </summary>
    Public Sub ConvertDataFromStructureToDataTableLayers(ByRef dg_table As datagridTable)
        Dim index As Integer = 0
        ' The decimal insertion counters are local, so each call starts inserting at position 0.
        Dim dec_index As Integer = 0
        Dim longdec_index As Integer = 0


        Try


            With dg_table


                ' Walks every record in list order; records whose IsDisplay is not 1 add no row
                ' and do not move index.
                For i As Short = 0 To m_listStructAlarmSetting.Count - 1
                    m_objAlarmSettingParameters = m_listStructAlarmSetting(i)
                    If m_listStructAlarmSetting(i).IsDisplay = 1 Then

                        ' Title selects both the display conversion and the kind of cell the value
                        ' gets.
                        Select Case m_objAlarmSettingParameters.Title
                            Case 0
                                Select Case m_listStructAlarmSetting(i).Type
                                    Case EnumAlarmSettingTableVer7_Layers.L1HighHigh
                                        dg_table.AddRow()

                                        ' The translated label has its "#" replaced by Num + 1, so
                                        ' a record with Num 0 is shown as number 1.
                                        .set(index, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString()).ToString().Replace("#", (m_objAlarmSettingParameters.Num + 1).ToString())
                                        ' Displayed through the weight conversion; UpdateStruct
                                        ' reverses it with WeightToTransmit.
                                        .set(index, 1) = WeightToView(CSng(m_listStructAlarmSetting(i).Value), True)
                                        ' The number is appended to the key so records of this
                                        ' type with different Num values get distinct keys.
                                        .set(index, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString() & " " & (m_objAlarmSettingParameters.Num + 1)
                                        .set(index, 3) = index

                                    Case EnumAlarmSettingTableVer7_Layers.MaxCasesPerDay
                                        dg_table.AddRow()

                                        .set(index, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString())
                                        .set(index, 1) = WeightToView(CSng(m_listStructAlarmSetting(i).Value), True)
                                        .set(index, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString()
                                        .set(index, 3) = index

                                    Case EnumAlarmSettingTableVer7_Layers.ASC_Group_Number
                                        dg_table.AddRow()

                                        .set(index, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString()) & " " & (m_objAlarmSettingParameters.Num + 1)
                                        .set(index, 1) = String.Format(m_listStructAlarmSetting(i).Value, "0")
                                        .set(index, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString() & " " & (m_objAlarmSettingParameters.Num + 1)
                                        .set(index, 3) = index

                                    Case EnumAlarmSettingTableVer7_Layers.SMS_Num_to_Text, EnumAlarmSettingTableVer7_Layers.ASC_RPM_Proximity, EnumAlarmSettingTableVer7_Layers.WaterConsumptionDeviation, EnumAlarmSettingTableVer7_Layers.FeedConsumptionDeviation, EnumAlarmSettingTableVer7_Layers.PowerConsumptionDeviation
                                        dg_table.AddRow()

                                        .set(index, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString())
                                        .set(index, 1) = String.Format(m_listStructAlarmSetting(i).Value, "0:0.0")
                                        .set(index, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString()
                                        ' Listed so PrepareGridForDisplay shows this value with
                                        ' one decimal place.
                                        Decimal_rows.Insert(dec_index.increase(), index)
                                        .set(index, 3) = index

                                    Case EnumAlarmSettingTableVer7_Layers.SafetyValvePressureOfset, EnumAlarmSettingTableVer7_Layers.SafetyValvePressureLimit
                                        dg_table.AddRow()
                                        ' The label suffix follows length_unit: PSI when it is
                                        ' Psi, BAR for any other unit.
                                        Dim lengthUnit As String = " (BAR)"
                                        If length_unit = LengthUnits.Psi Then
                                            lengthUnit = " (PSI)"
                                        End If
                                        .set(index, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString()) & lengthUnit
                                        ' Displayed through PsiToView; UpdateStruct reverses it
                                        ' with PsiToTransmit.
                                        .set(index, 1) = PsiToView(m_listStructAlarmSetting(i).Value)
                                        .set(index, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString()
                                        ' Listed so PrepareGridForDisplay shows this pressure with
                                        ' two decimal places.
                                        LongDecimal_rows.Insert(longdec_index.increase(), index)
                                        .set(index, 3) = index

                                    ' On other controller types no row is added here. The row
                                    ' counter below advances for these types only when the
                                    ' controller is MV or NX.
                                    Case EnumAlarmSettingTableVer7_Layers.AlarmCriticalProximity, EnumAlarmSettingTableVer7_Layers.AlarmWarningProximity
                                        Select Case m_enumPlatinumType
                                            Case ControllerType.PlatinumPro_MV, ControllerType.PlatinumPro_NX
                                                dg_table.AddRow()

                                                .set(index, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString())
                                                .set(index, 1) = String.Format(m_listStructAlarmSetting(i).Value, "0")
                                                .set(index, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString()
                                                .set(index, 3) = index
                                        End Select


                                    Case Else
                                        dg_table.AddRow()

                                        .set(index, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString())
                                        .set(index, 1) = String.Format(m_listStructAlarmSetting(i).Value, "0")
                                        .set(index, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString()
                                        .set(index, 3) = index

                                End Select

                            ' Title records give a label-only row with an empty value cell and
                            ' nothing in columns 2 and 3, and their row is listed as a header.
                            Case 1 'Title
                                Select Case m_objAlarmSettingParameters.Type
                                    Case EnumAlarmSettingTableVer7_Layers.GroupDisplayTitle
                                        ' GroupDisplayTitle is shown only on MV or NX; on other
                                        ' controllers no row is added, and the counter below does
                                        ' not advance for it either.
                                        If m_enumPlatinumType = ControllerType.PlatinumPro_MV Or m_enumPlatinumType = ControllerType.PlatinumPro_NX Then

                                            dg_table.AddRow()
                                            header_rows_list.Insert(m_intRowIndexForHeader.increase(), index)


                                            .set(index, 0) = Language("AlarmSetParametersHeader_" & m_objAlarmSettingParameters.Type.ToString())
                                            .set(index, 1) = ""
                                        End If

                                    Case Else
                                        dg_table.AddRow()
                                        header_rows_list.Insert(m_intRowIndexForHeader.increase(), index)
                                        .set(index, 0) = Language("AlarmSetParametersHeader_" & m_objAlarmSettingParameters.Type.ToString())
                                        .set(index, 1) = ""
                                End Select

                            ' Combo records show the translated text of the current option and
                            ' register the row with define_grid_cell_combo, giving the highest
                            ' option number and the name PrepareGridForDisplay uses to build the
                            ' option keys.
                            Case 2 'Combo
                                Select Case m_objAlarmSettingParameters.Type
                                    Case EnumAlarmSettingTableVer7_Layers.DayStartTime
                                        dg_table.AddRow()

                                        .set(index, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString())
                                        ' Value is cast to Byte and then to WeekDays, so a stored
                                        ' 3 shows the translation of the WeekDays member whose
                                        ' value is 3.
                                        .set(index, 1) = Language("WeekDays_" & CType(CType(m_objAlarmSettingParameters.Value, Byte), WeekDays).ToString())
                                        .set(index, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString()
                                        .set(index, 3) = index
                                        define_grid_cell_combo(index, 7, "WeekDays", combo_rows)

                                    Case EnumAlarmSettingTableVer7_Layers.GroupRelated_1, EnumAlarmSettingTableVer7_Layers.GroupRelated_2
                                        dg_table.AddRow()

                                        .set(index, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString())
                                        ' A stored Value of 1 shows the key "PP_Related1", the
                                        ' same key PrepareGridForDisplay builds for option index
                                        ' 1.
                                        .set(index, 1) = Language("PP_Related" & m_objAlarmSettingParameters.Value)
                                        .set(index, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString()
                                        .set(index, 3) = index
                                        define_grid_cell_combo(index, 2, "Related", combo_rows)

                                    Case EnumAlarmSettingTableVer7_Layers.OnlyCritical, EnumAlarmSettingTableVer7_Layers.Remote_Digital_Input_1, EnumAlarmSettingTableVer7_Layers.Remote_Digital_Input_2
                                        dg_table.AddRow()

                                        .set(index, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString())
                                        ' A stored Value of 0 or 1 selects PP_Yes_No0 or
                                        ' PP_Yes_No1, the two options defined for "COMBO_NO_YES".
                                        .set(index, 1) = Language("PP_Yes_No" & m_objAlarmSettingParameters.Value)
                                        .set(index, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString()
                                        .set(index, 3) = index
                                        define_grid_cell_combo(index, 1, "COMBO_NO_YES", combo_rows)

                                    Case EnumAlarmSettingTableVer7_Layers.Kw_Hours_TimeInterval
                                        dg_table.AddRow()

                                        .set(index, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString())
                                        .set(index, 1) = Language("PP_PerMinOrHour" & m_objAlarmSettingParameters.Value)
                                        .set(index, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString()
                                        .set(index, 3) = index
                                        define_grid_cell_combo(index, 1, "PerMinOrHour", combo_rows)

                                End Select

                            ' Time records are shown through FromNumToTime and read back with
                            ' FromTimeToNum; the two types listed first get a row only on MV or
                            ' NX.
                            Case 3 'Time
                                Select Case m_objAlarmSettingParameters.Type
                                    Case EnumAlarmSettingTableVer7_Layers.TemperatureInAscSilenceTime, EnumAlarmSettingTableVer7_Layers.StillNotOperatedTime
                                        Select Case m_enumPlatinumType
                                            Case ControllerType.PlatinumPro_MV, ControllerType.PlatinumPro_NX
                                                dg_table.AddRow()
                                                .set(index, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString())
                                                .set(index, 1) = FromNumToTime(m_listStructAlarmSetting(i).Value)
                                                .set(index, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString()
                                                .set(index, 3) = index
                                        End Select

                                    Case Else
                                        dg_table.AddRow()
                                        .set(index, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString())
                                        .set(index, 1) = FromNumToTime(m_listStructAlarmSetting(i).Value)
                                        .set(index, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString()
                                        .set(index, 3) = index

                                End Select

                            ' Temperature records are shown through TempToView with one decimal
                            ' place and read back with TempToTransmit.
                            Case 4

                                dg_table.AddRow()
                                .set(index, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString())
                                .set(index, 1) = TempToView(CSng(m_listStructAlarmSetting(i).Value), True)
                                .set(index, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString()
                                Decimal_rows.Insert(dec_index.increase(), index)
                                .set(index, 3) = index

                            ' Difference records are shown through DiffToView with one decimal
                            ' place and read back with DiffToTransmit.
                            Case 5
                                dg_table.AddRow()
                                .set(index, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString())
                                .set(index, 1) = DiffToView(CSng(m_listStructAlarmSetting(i).Value))
                                .set(index, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString()
                                Decimal_rows.Insert(dec_index.increase(), index)
                                .set(index, 3) = index


                        End Select

                        ' Saves the record's grid row and advances the row counter. For the five
                        ' listed types this happens only on MV or NX, matching the cases above
                        ' that add a row for them only on those controllers. The record is
                        ' assigned back because it is a structure copy.
                        Select Case m_listStructAlarmSetting(i).Type
                            Case EnumAlarmSettingTableVer7_Layers.GroupDisplayTitle, EnumAlarmSettingTableVer7_Layers.TemperatureInAscSilenceTime, EnumAlarmSettingTableVer7_Layers.StillNotOperatedTime, EnumAlarmSettingTableVer7_Layers.AlarmCriticalProximity, EnumAlarmSettingTableVer7_Layers.AlarmWarningProximity
                                Select Case m_enumPlatinumType
                                    Case ControllerType.PlatinumPro_MV, ControllerType.PlatinumPro_NX
                                        m_objAlarmSettingParameters.row = index
                                        m_listStructAlarmSetting(i) = m_objAlarmSettingParameters
                                        index += 1
                                    Case Else
                                End Select
                            Case Else
                                m_objAlarmSettingParameters.row = index
                                m_listStructAlarmSetting(i) = m_objAlarmSettingParameters
                                index += 1

                        End Select
                    End If
                Next


            End With

            ' The total row count is the number of rows counted during the walk.
            m_intTableTotalRows = index

            UpdateHelpArray(dg_table)

        Catch ex As Exception
            ' Errors are logged and not rethrown, so rows built before the failure remain in the
            ' grid.
            WriteErrorToFile("NewAlaramSetting", "ConvertDataFromStructureToDataTable", m_intControllerID, 0, ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Checks s against SearchedValue: strings case-insensitively, combo_def entries by grid_row,
    ''' and anything else with the = operator.
    ''' </summary>
    Private Function FindValueIndexInArray(ByVal s As Object) As Boolean
        Select Case s.GetType().Name()
            Case "String"
                If s.ToLower = SearchedValue.ToLower Then
                    Return True
                End If
            Case "combo_def"
                If CType(s, DalnoMex.combo_def).grid_row = SearchedValue Then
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
    ''' Finds rows whose Column3 equals param_name, with single quotes doubled so an apostrophe in
    ''' the name does not break the DataTable.Select filter expression. Returns column 1 of the
    ''' param_index-th match and passes its column 3 row number out through param_row_number. If
    ''' fewer than param_index + 1 rows match, indexing dr throws IndexOutOfRangeException.
    ''' </summary>
    Private Function GetValueFromGridByName(ByVal dg_table As datagridTable, ByVal param_name As String, Optional ByVal param_index As Integer = 0, Optional ByRef param_row_number As Integer = 0) As Object
        Dim obj As Object = Nothing

        Dim dr() As DataRow = dg_table.GetDataTable.Select("Column3='" & Replace(param_name, "'", "''") & "'")

        obj = dr(param_index)(1)
        param_row_number = dr(param_index)(3)

        Return obj
    End Function

    ''' <summary>
    ''' Same lookup as GetValueFromGridByName, but returns only the matching row's column 3 row
    ''' number.
    ''' </summary>
    Private Function GetRowNumFromGridByName(ByVal dg_table As datagridTable, ByVal param_name As String, Optional ByVal param_index As Integer = 0) As Object
        Dim obj As Object = Nothing

        Dim dr() As DataRow = dg_table.GetDataTable.Select("Column3='" & Replace(param_name, "'", "''") & "'")

        obj = dr(param_index)(3)

        Return obj
    End Function

    ''' <summary>
    ''' Reverse of the conversion: for each displayed record it reads the edited value from the grid
    ''' row saved in row, converts it back with the matching *ToTransmit routine, and stores it in
    ''' Value. Title records and hidden records keep the values they had.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Try
            With dg_table
                For i As Short = 0 To m_listStructAlarmSetting.Count - 1
                    m_objAlarmSettingParameters = m_listStructAlarmSetting(i)

                    If m_listStructAlarmSetting(i).IsDisplay = 1 Then
                        Select Case m_objAlarmSettingParameters.Title
                            Case 0 'Normal
                                Select Case m_listStructAlarmSetting(i).Type
                                    Case EnumAlarmSettingTableVer7_Layers.L1HighHigh, EnumAlarmSettingTableVer7_Layers.MaxCasesPerDay
                                        ' MaxCasesPerDay goes through the weight conversion in
                                        ' both directions, as it does when displayed.
                                        m_objAlarmSettingParameters.Value = WeightToTransmit(CSng((.item(CInt(m_objAlarmSettingParameters.row), 1))))

                                    Case EnumAlarmSettingTableVer7_Layers.SafetyValvePressureOfset, EnumAlarmSettingTableVer7_Layers.SafetyValvePressureLimit
                                        m_objAlarmSettingParameters.Value = PsiToTransmit(CSng((.item(CInt(m_objAlarmSettingParameters.row), 1))))

                                    ' On controllers other than MV or NX these records had no grid
                                    ' row, so their Value is left as received.
                                    Case EnumAlarmSettingTableVer7_Layers.AlarmCriticalProximity, EnumAlarmSettingTableVer7_Layers.AlarmWarningProximity
                                        Select Case m_enumPlatinumType
                                            Case ControllerType.PlatinumPro_MV, ControllerType.PlatinumPro_NX
                                                m_objAlarmSettingParameters.Value = CSng((.item(CInt(m_objAlarmSettingParameters.row), 1)))
                                        End Select

                                    Case Else
                                        m_objAlarmSettingParameters.Value = CSng((.item(CInt(m_objAlarmSettingParameters.row), 1)))
                                End Select

                            Case 1 'Title
                            Case 2 'Combo
                                ' Combo values are read from dg_display, not dg_table, and depend
                                ' on dg_display.Item giving a value CSng can turn into a number.
                                m_objAlarmSettingParameters.Value = CSng(dg_display.Item(CInt(m_objAlarmSettingParameters.row), 1))
                            Case 3 'Time
                                Select Case m_objAlarmSettingParameters.Type
                                    Case EnumAlarmSettingTableVer7_Layers.TemperatureInAscSilenceTime, EnumAlarmSettingTableVer7_Layers.StillNotOperatedTime
                                        Select Case m_enumPlatinumType
                                            Case ControllerType.PlatinumPro_MV, ControllerType.PlatinumPro_NX
                                                m_objAlarmSettingParameters.Value = FromTimeToNum(CStr(.item(CInt(m_objAlarmSettingParameters.row), 1)))
                                        End Select

                                    Case Else
                                        m_objAlarmSettingParameters.Value = FromTimeToNum(CStr(.item(CInt(m_objAlarmSettingParameters.row), 1)))
                                End Select

                            Case 4
                                m_objAlarmSettingParameters.Value = TempToTransmit(CSng((.item(CInt(m_objAlarmSettingParameters.row), 1))))

                            Case 5
                                m_objAlarmSettingParameters.Value = DiffToTransmit(CSng((.item(CInt(m_objAlarmSettingParameters.row), 1))))
                        End Select
                    End If

                    ' Every record is assigned back, changed or not, because the working structure
                    ' is a copy of the list entry.
                    m_listStructAlarmSetting(i) = m_objAlarmSettingParameters
                Next
            End With
        Catch ex As Exception
            ' Errors are logged and not rethrown; records handled before the failure keep their
            ' new values, and the rest keep their old ones.
            WriteErrorToFile("NewAlaramSetting", "UpdateStruct", m_intControllerID, 0, ex.ToString)
        End Try

    End Sub

End Class
