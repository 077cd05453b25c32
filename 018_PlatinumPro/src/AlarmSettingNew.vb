' Loads a block of alarm-setting records from the controller, shows the ones flagged for display
' as a two-column name/value grid, and writes edited values back before sending the whole block.
' CopyDataForReceive parses the raw buffer into m_listStructAlarmSetting.
' ConvertDataFromStructureToDataTable then builds the grid rows, stores each record's grid index
' in its row field, and fills the header, combo and decimal row lists that PrepareGridForDisplay
' turns into formatting. UpdateStruct reads values back by that stored index and converts them to
' controller units, and CopyDataForTransmit serializes every record in the same field order it was
' read. Pig controller types use a separate layout that gives some record types no row, and
' UpdateStruct skips those same types.
Imports System.Windows.Forms
Imports DalnoMex
Public Class AlarmSettingNew
    Inherits cPlatinumProTable
    ''' <summary>
    ''' Holds every record in controller order; only those flagged for display are shown.
    ''' </summary>
    Protected m_listStructAlarmSetting As New List(Of AlarmSetting_Struct)
    Private m_objSysAlarmSetting As Sys_Alarm_Setting
    ''' <summary>
    ''' Scratch copy of one record, shared by all methods. Because it is a structure, a change to it
    ''' reaches the list only when it is assigned back, which the conversion and update loops do
    ''' after setting row or Value.
    ''' </summary>
    Private m_objAlarmSettingParameters As AlarmSetting_Struct
    Private header_rows() As Byte
    ''' <summary>
    ''' Grid rows to draw as section headers. The Convert methods add Title 1 records here, and
    ''' PrepareGridForDisplay reads the list.
    ''' </summary>
    Private header_rows_list As New List(Of Integer)
    ''' <summary>
    ''' combo_def entries added through define_grid_cell_combo for Title 2 records.
    ''' PrepareGridForDisplay turns the value cell of each listed row into a drop-down.
    ''' </summary>
    Private combo_rows As New List(Of Object)
    ''' <summary>
    ''' Row indices whose value cell gets one decimal place. They are used for temperature and
    ''' difference rows and, in the general layout, for a few Title 0 types.
    ''' </summary>
    Private Decimal_rows As New List(Of Object)
    ''' <summary>
    ''' Row indices shown with two decimals. Only the pressure rows are added here.
    ''' </summary>
    Private LongDecimal_rows As New List(Of Object)
    Private m_intRowIndexForCombo As Integer = 0
    ''' <summary>
    ''' Insertion position for header_rows_list. It is advanced through increase each time a header
    ''' row is added.
    ''' </summary>
    Private m_intRowIndexForHeader As Integer = 0
    Private m_intRowIndexForDecimal As Integer = 0
    Private m_listIntTypesCount As New List(Of EnumAlarmSetting)
    ''' <summary>
    ''' Number of whole records in the controller table. The TableSize setter sets it, and
    ''' CopyDataForReceive uses it as its loop bound.
    ''' </summary>
    Private m_intMaxAlarmsParameter As Integer
    Private Local_Total_Row As Integer
    ''' <summary>
    ''' Marks the table as command 59, hides the column header and allows sending. It also asks for
    ''' the size to be read from the controller, so that the TableSize setter derives the record
    ''' count.
    ''' </summary>
    Public Sub New()
        m_intTableCommandID = 59
        _ShowColumnsHeader = False
        enable_send_to = True
        m_boolReadTableSizeFromController = True
    End Sub
    ''' <summary>
    ''' The getter defers to the base class. The setter also derives m_intMaxAlarmsParameter when
    ''' the size comes from the controller.
    ''' </summary>
    Public Overrides Property TableSize As Integer
        Get

            Return MyBase.TableSize
        End Get
        Set(ByVal value As Integer)
            m_intTotalTableDataSize = value
            ' The record size test keeps the integer division from dividing by zero while the
            ' record size is still unset.
            If m_boolReadTableSizeFromController And m_intRecordSize > 0 Then
                ' \ truncates, so a partial trailing record is not counted. For example, 105 / 10
                ' and 107 / 10 both give 10.
                m_intMaxAlarmsParameter = m_intTotalTableDataSize \ m_intRecordSize

            End If
        End Set
    End Property
    ''' <summary>
    ''' Runs the base initialization, then sets the size of one record from the structure.
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        m_objAlarmSettingParameters = New AlarmSetting_Struct
        ' The row field is a Byte that neither copy method converts, which matches the one byte
        ' removed here; the other five fields make up one record in the buffer.
        m_intRecordSize = Utilities.sizeof(m_objAlarmSettingParameters) - 1
    End Sub
    ''' <summary>
    ''' Parses m_intMaxAlarmsParameter consecutive records from conv_buf and appends each one to
    ''' m_listStructAlarmSetting.
    ''' </summary>
    Protected Overrides Sub CopyDataForReceive()
        Dim conv_i As Integer
        Dim conv_j As Byte
        Dim conv_k As Short
        Dim conv_f As Single
        ' a is the shared buffer position for every field of every record. It starts at offset 1,
        ' the same start CopyDataForTransmit uses.
        Dim a As Integer = 1
        ' A conversion error ends the loop without any report, and the records parsed before it
        ' stay in the list.
        Try
            For i As Integer = 0 To m_intMaxAlarmsParameter - 1
                ' A fresh structure for each record leaves row at its default until conversion
                ' assigns it.
                m_objAlarmSettingParameters = New AlarmSetting_Struct
                ' Fields are read in the order Type, Num, Value, Title, IsDisplay.
                ' CopyDataForTransmit must use the same order for the buffer to round-trip.
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Type, DataDirection.FromByteToElement, a)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Num, DataDirection.FromByteToElement, a)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Value, DataDirection.FromByteToElement, a)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Title, DataDirection.FromByteToElement, a)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.IsDisplay, DataDirection.FromByteToElement, a)

                ' Every record is kept so CopyDataForTransmit writes all of them back; only records
                ' with IsDisplay = 1 are shown in the grid.
                m_listStructAlarmSetting.Add(m_objAlarmSettingParameters)
            Next

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Writes every record in the list back into conv_buf from offset 1, in the receive order and
    ''' whether displayed or not, so hidden records go back as they were received.
    ''' </summary>
    Protected Overrides Sub CopyDataForTransmit()
        Dim conv_i As Integer
        Dim conv_j As Byte
        Dim conv_k As Short
        Dim conv_f As Single
        Dim a As Integer = 1
        Dim index As Byte = 0
        Try
            For i As Integer = 0 To m_listStructAlarmSetting.Count - 1
                m_objAlarmSettingParameters = m_listStructAlarmSetting(i)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Type, DataDirection.FromElementToByte, a)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Num, DataDirection.FromElementToByte, a)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Value, DataDirection.FromElementToByte, a)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Title, DataDirection.FromElementToByte, a)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.IsDisplay, DataDirection.FromElementToByte, a)
            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Applies the presentation gathered by the last Convert call: combo cells, header rows and
    ''' decimal formats, all keyed by grid row index.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        ' Column 0 holds the translated parameter names, so only the value column can be edited.
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        Dim combo_row As DalnoMex.combo_def
        ' Each listed row's value cell is first made a combo box; the next loop fills the item
        ' lists of those same cells.
        For i As Integer = 0 To combo_rows.Count - 1
            combo_row = combo_rows(i)
            dg_display.CellPresentation(combo_row.grid_row, 1) = New DataGridViewComboBoxCell
        Next
        For i As Integer = 0 To combo_rows.Count - 1
            combo_row = combo_rows(i)
            ' The bound is inclusive, so nof_combo_rows + 1 items are added, indexed from 0.
            For j As Integer = 0 To combo_row.nof_combo_rows

                ' Item texts use the same language keys the Convert methods build from the stored
                ' Value. For example, Value 1 on a yes/no row shows Language("PP_Yes_No1"), which
                ' is also item 1 of that row's list.
                If combo_row.name = "WeekDays" Then
                    dg_display.ComboCellList(combo_row.grid_row, 1) = Language(combo_row.name & "_" & CType(j, WeekDays).ToString)
                ElseIf combo_row.name = "COMBO_NO_YES" Then
                    dg_display.ComboCellList(combo_row.grid_row, 1) = Language("PP_Yes_No" & j)
                Else
                    dg_display.ComboCellList(combo_row.grid_row, 1) = Language(combo_row.name & j)
                End If

            Next
        Next
        ' Only column 0 is passed, because that column holds the header text.
        For i As Integer = 0 To header_rows_list.Count - 1
            dg_display.SetRowAsHeader(header_rows_list(i), 0)
        Next
        For i As Integer = 0 To Decimal_rows.Count - 1
            dg_display.CellFormat(Decimal_rows(i), 1) = "{0:0.0}"
        Next
        For i As Integer = 0 To LongDecimal_rows.Count - 1
            dg_display.CellFormat(LongDecimal_rows(i), 1) = "{0:0.00}"
        Next
        Return True
    End Function
    ''' <summary>
    ''' The data table has five columns, and only the first two, name and value, are displayed. The
    ''' Convert methods put the lookup key in column index 2 and the row number in index 3.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()

        m_intTableTotalColumns = 5
        m_intNumberOFColumnsToDisplay = 2

    End Sub
    ''' <summary>
    ''' Chooses the pig layout for the two pig controller types and the general layout for every
    ''' other type. Both layouts fill the same row lists and set each record's row.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Select Case m_enumPlatinumType

            Case ControllerType.PP_PigsWeaner, ControllerType.PP_PigsLarge

                ConvertDataFromStructureToDataTablePigs(dg_table)
            Case Else
                ConvertDataFromStructureToDataTableAll(dg_table)

        End Select

    End Sub
    ''' <summary>
    ''' Builds grid rows for displayed records in list order. Title picks how the value is rendered
    ''' (0 plain or special numeric, 1 header, 2 combo, 3 time, 4 temperature, 5 difference), and
    ''' Type then refines it. Some Type cases add no row, and the end of the loop decides whether
    ''' the row counter moves on.
    ''' </summary>
    Public Sub ConvertDataFromStructureToDataTablePigs(ByRef dg_table As datagridTable)
        ' a is the next grid row index; b and c are the insertion counters for Decimal_rows and
        ' LongDecimal_rows.
        Dim a As Integer = 0
        Dim b As Integer = 0
        Dim c As Integer = 0
        Try


            With dg_table
                For i As Int16 = 0 To m_listStructAlarmSetting.Count - 1
                    m_objAlarmSettingParameters = m_listStructAlarmSetting(i)
                    If (m_listStructAlarmSetting(i).IsDisplay = 1) Then

                        Select Case m_objAlarmSettingParameters.Title

                            Case 0

                                Select Case m_listStructAlarmSetting(i).Type

                                    Case EnumAlarmSetting.Alarm_Feeding_System_Silo_Number_Cell

                                        dg_table.AddRow()
                                        ' The "#" in the translated label becomes the 1-based Num,
                                        ' so Num 2 shows as 3. The key in column 2 gets the same
                                        ' number, so several silo cells keep distinct keys.
                                        .Item(a, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString).ToString.Replace("#", (m_objAlarmSettingParameters.Num + 1).ToString)
                                        .Item(a, 1) = WeightToView(m_listStructAlarmSetting(i).Value, True)
                                        .Item(a, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString & " " & m_objAlarmSettingParameters.Num + 1
                                        .Item(a, 3) = a
                                    ' These types add no row in the pig layout.
                                    Case EnumAlarmSetting.Breed_Day_Alarm To EnumAlarmSetting.Air_Cooling_Humidity_Diff_Group_Alarm, _
                                        EnumAlarmSetting.Tower_Temperature_Diff_Alarm, _
                                        EnumAlarmSetting.Alarm_Feeding_System_52_Alarm
                                    Case EnumAlarmSetting.Feeding_System_Number
                                        dg_table.AddRow()
                                        ' Num + 1 is appended to both the label and the key, so
                                        ' Num 0 gives " 1" and each feeding system keeps its own
                                        ' key.
                                        .Item(a, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString) & " " & m_objAlarmSettingParameters.Num + 1
                                        .Item(a, 1) = String.Format(m_listStructAlarmSetting(i).Value, "0")
                                        .Item(a, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString & " " & m_objAlarmSettingParameters.Num + 1
                                        .Item(a, 3) = a
                                    Case EnumAlarmSetting.Tower_Pressure_Alarm, _
                                        EnumAlarmSetting.Mixing_Fan_Pressure

                                        dg_table.AddRow()
                                        ' The unit suffix follows length_unit. The value goes
                                        ' through PsiToView and is listed for two-decimal
                                        ' formatting.
                                        Dim Bar As String = " (BAR)"
                                        If (length_unit = LengthUnits.PSI) Then
                                            Bar = " (PSI)"
                                        End If
                                        .Item(a, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString) & Bar
                                        .Item(a, 1) = PsiToView(m_listStructAlarmSetting(i).Value)
                                        .Item(a, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                        LongDecimal_rows.Insert(increase(c), a)
                                        .Item(a, 3) = a
                                    Case Else
                                        dg_table.AddRow()
                                        .Item(a, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                        .Item(a, 1) = String.Format(m_listStructAlarmSetting(i).Value, "0")
                                        .Item(a, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                        .Item(a, 3) = a

                                End Select

                            Case 1

                                Select Case m_listStructAlarmSetting(i).Type
                                    ' These header types get no row in the pig layout.
                                    Case EnumAlarmSetting.Pig_Scale_Usage_Setting_Header, _
                                        EnumAlarmSetting.Alarm_Feeding_System_52_Header, _
                                        EnumAlarmSetting.Alarm_Feeding_System_59_Header
                                    Case Else
                                        dg_table.AddRow()
                                        ' Header rows get only a label, with no key or row number.
                                        ' GetValueFromGridByName therefore cannot find them, and
                                        ' UpdateStruct ignores Title 1.
                                        header_rows_list.Insert(increase(m_intRowIndexForHeader), a)
                                        .Item(a, 0) = Language("AlarmSetParametersHeader_" & m_objAlarmSettingParameters.Type.ToString)
                                        .Item(a, 1) = ""

                                End Select

                            Case 2

                                Select Case m_objAlarmSettingParameters.Type

                                    Case EnumAlarmSetting.Breed_Day_Counting_Mode
                                        dg_table.AddRow()
                                        .Item(a, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                        ' The stored Value is cast to WeekDays to pick the
                                        ' language key, which matches the item texts
                                        ' PrepareGridForDisplay lists for "WeekDays".
                                        .Item(a, 1) = Language("WeekDays_" & CType(m_objAlarmSettingParameters.Value, WeekDays).ToString)
                                        .Item(a, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                        .Item(a, 3) = a
                                        define_grid_cell_combo(a, 7, "WeekDays", combo_rows, Nothing, Nothing)
                                    Case EnumAlarmSetting.Work_Overtime_in_Minutes_Alarm
                                        dg_table.AddRow()
                                        .Item(a, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                        ' The Value is appended to the key, so Value 1 gives
                                        ' "AlarmSetting_FeederOffDuringOvertime_Combo1", the same
                                        ' text as item 1 of the combo list.
                                        .Item(a, 1) = Language("AlarmSetting_FeederOffDuringOvertime_Combo" & m_objAlarmSettingParameters.Value)
                                        .Item(a, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                        .Item(a, 3) = a
                                        define_grid_cell_combo(a, 2, "AlarmSetting_FeederOffDuringOvertime_Combo", combo_rows, Nothing, Nothing)
                                    ' The two activation flags get no row in this layout.
                                    Case EnumAlarmSetting.Stage_2_Feeding_System_Activated

                                    Case EnumAlarmSetting.Adapt__feeding_Group_Activated


                                End Select
                            Case 3

                                Select Case m_listStructAlarmSetting(i).Type
                                    ' These time types add no row in the pig layout.
                                    Case EnumAlarmSetting.Alarm_Feeding_System_20_Time, _
                                        EnumAlarmSetting.Alarm_Feeding_System_20_Time_2, _
                                        EnumAlarmSetting.Alarm_Feeding_System_59_Time, _
                                        EnumAlarmSetting.Alarm_Feeding_System_59_Time_2
                                    Case Else

                                        dg_table.AddRow()
                                        .Item(a, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                        ' FromNumToTime renders the stored number as time text,
                                        ' and UpdateStruct reverses it with FromTimeToNum.
                                        .Item(a, 1) = FromNumToTime(m_listStructAlarmSetting(i).Value)
                                        .Item(a, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                        .Item(a, 3) = a

                                End Select
                            Case 4

                                dg_table.AddRow()
                                .Item(a, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                ' The pig layout passes False to TempToView, where the general
                                ' layout passes True.
                                .Item(a, 1) = TempToView(m_listStructAlarmSetting(i).Value, False)
                                .Item(a, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                Decimal_rows.Insert(increase(b), a)
                                .Item(a, 3) = a
                            Case 5
                                dg_table.AddRow()
                                .Item(a, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                .Item(a, 1) = DiffToView(m_listStructAlarmSetting(i).Value)
                                .Item(a, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                Decimal_rows.Insert(increase(b), a)
                                .Item(a, 3) = a
                        End Select


                        ' A record whose type lies between Pig_Scale_Usage_Setting_Header and
                        ' Alarm_Feeding_System_59_Time_2 does not advance the row counter and
                        ' keeps its old row. IsSkippedInPigLayout tests the same range so that
                        ' UpdateStruct does not read such records. The range follows the enum's
                        ' declared order, so the two tests must stay identical.
                        Select Case m_listStructAlarmSetting(i).Type
                            Case EnumAlarmSetting.Pig_Scale_Usage_Setting_Header To EnumAlarmSetting.Alarm_Feeding_System_59_Time_2


                            Case Else
                                ' row is a Byte, so each record's grid index has to fit in 0 to
                                ' 255.
                                m_objAlarmSettingParameters.row = a
                                ' The record must be assigned back because the list holds
                                ' structure copies.
                                m_listStructAlarmSetting(i) = m_objAlarmSettingParameters
                                a += 1

                        End Select

                    End If


                Next
            End With
            ' a now equals the number of row indices handed out, and that becomes the table's row
            ' count.
            m_intTableTotalRows = a
            MyBase.UpdateHelpArray(dg_table)
        Catch ex As Exception
            ' Errors are logged with the controller ID and end the conversion; rows built up to
            ' that point remain.
            WriteErrorToFile("NewAlaramSetting", "ConvertDataFromStructureToDataTable", m_intControllerID, 0, ex.ToString, 0, False, "", False)
        End Try


    End Sub
    ''' <summary>
    ''' Uses the same row-building scheme as the pig layout, with three differences: every displayed
    ''' record advances the row counter, five Title 0 types get one-decimal formatting, and Title 2
    ''' adds yes/no combos for the two activation flags.
    ''' </summary>
    Public Sub ConvertDataFromStructureToDataTableAll(ByRef dg_table As datagridTable)
        Dim a As Integer = 0
        Dim b As Integer = 0
        Dim c As Integer = 0
        Try


            With dg_table
                For i As Int16 = 0 To m_listStructAlarmSetting.Count - 1
                    m_objAlarmSettingParameters = m_listStructAlarmSetting(i)
                    If (m_listStructAlarmSetting(i).IsDisplay = 1) Then

                        Select Case m_objAlarmSettingParameters.Title

                            Case 0

                                Select Case m_listStructAlarmSetting(i).Type
                                    Case EnumAlarmSetting.Alarm_Feeding_System_Silo_Number_Cell
                                        dg_table.AddRow()
                                        .Item(a, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString).ToString.Replace("#", (m_objAlarmSettingParameters.Num + 1).ToString)
                                        .Item(a, 1) = WeightToView(m_listStructAlarmSetting(i).Value, True)
                                        .Item(a, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString & " " & m_objAlarmSettingParameters.Num + 1
                                        .Item(a, 3) = a
                                    Case EnumAlarmSetting.Air_Cooling_Temperature_Diff_Group_Alarm, _
                                        EnumAlarmSetting.Feed_Distributer_3_Motor_Speed_Manual_Percent, _
                                        EnumAlarmSetting.Alarm_Feeding_System_Sensor_change_replace_duration_Percent, _
                                        EnumAlarmSetting.Air_Cooling_Humidity_Diff_Group_Alarm, _
                                        EnumAlarmSetting.Tower_Temperature_Diff_Alarm
                                        dg_table.AddRow()
                                        .Item(a, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                        .Item(a, 1) = String.Format(m_listStructAlarmSetting(i).Value, "0:0.0")
                                        .Item(a, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                        ' These five Title 0 types are listed for one-decimal
                                        ' formatting in PrepareGridForDisplay.
                                        Decimal_rows.Insert(increase(b), a)

                                        .Item(a, 3) = a

                                    Case EnumAlarmSetting.Feeding_System_Number
                                        dg_table.AddRow()
                                        .Item(a, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString) & " " & m_objAlarmSettingParameters.Num + 1
                                        .Item(a, 1) = String.Format(m_listStructAlarmSetting(i).Value, "0")
                                        .Item(a, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString & " " & m_objAlarmSettingParameters.Num + 1
                                        .Item(a, 3) = a

                                    Case EnumAlarmSetting.Tower_Pressure_Alarm, _
                                        EnumAlarmSetting.Mixing_Fan_Pressure


                                        dg_table.AddRow()
                                        Dim Bar As String = " (BAR)"
                                        If (length_unit = LengthUnits.PSI) Then
                                            Bar = " (PSI)"
                                        End If
                                        .Item(a, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString) & Bar
                                        .Item(a, 1) = PsiToView(m_listStructAlarmSetting(i).Value)
                                        .Item(a, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                        LongDecimal_rows.Insert(increase(c), a)
                                        .Item(a, 3) = a

                                    Case Else
                                        dg_table.AddRow()
                                        .Item(a, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                        .Item(a, 1) = String.Format(m_listStructAlarmSetting(i).Value, "0")
                                        .Item(a, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                        .Item(a, 3) = a

                                End Select

                            Case 1

                                dg_table.AddRow()
                                header_rows_list.Insert(increase(m_intRowIndexForHeader), a)
                                .Item(a, 0) = Language("AlarmSetParametersHeader_" & m_objAlarmSettingParameters.Type.ToString)
                                .Item(a, 1) = ""
                            Case 2

                                Select Case m_objAlarmSettingParameters.Type

                                    Case EnumAlarmSetting.Breed_Day_Counting_Mode
                                        dg_table.AddRow()
                                        .Item(a, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                        .Item(a, 1) = Language("WeekDays_" & CType(m_objAlarmSettingParameters.Value, WeekDays).ToString)
                                        .Item(a, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                        .Item(a, 3) = a
                                        define_grid_cell_combo(a, 7, "WeekDays", combo_rows, Nothing, Nothing)
                                    Case EnumAlarmSetting.Work_Overtime_in_Minutes_Alarm
                                        dg_table.AddRow()
                                        .Item(a, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                        .Item(a, 1) = Language("AlarmSetting_FeederOffDuringOvertime_Combo" & m_objAlarmSettingParameters.Value)
                                        .Item(a, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                        .Item(a, 3) = a
                                        define_grid_cell_combo(a, 2, "AlarmSetting_FeederOffDuringOvertime_Combo", combo_rows, Nothing, Nothing)
                                    Case EnumAlarmSetting.Stage_2_Feeding_System_Activated, _
                                        EnumAlarmSetting.Adapt__feeding_Group_Activated

                                        dg_table.AddRow()
                                        .Item(a, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                        ' The Value is appended to "PP_Yes_No", the same keys
                                        ' PrepareGridForDisplay uses for COMBO_NO_YES items.
                                        .Item(a, 1) = Language("PP_Yes_No" & m_objAlarmSettingParameters.Value)
                                        .Item(a, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                        .Item(a, 3) = a
                                        define_grid_cell_combo(a, 1, "COMBO_NO_YES", combo_rows, Nothing, Nothing)

                                End Select
                            Case 3

                                dg_table.AddRow()
                                .Item(a, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                .Item(a, 1) = FromNumToTime(m_listStructAlarmSetting(i).Value)
                                .Item(a, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                .Item(a, 3) = a
                            Case 4

                                dg_table.AddRow()
                                .Item(a, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                ' TempToView is called with True here, unlike in the pig layout.
                                .Item(a, 1) = TempToView(m_listStructAlarmSetting(i).Value, True)
                                .Item(a, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                Decimal_rows.Insert(increase(b), a)
                                .Item(a, 3) = a
                            Case 5
                                dg_table.AddRow()
                                .Item(a, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                .Item(a, 1) = DiffToView(m_listStructAlarmSetting(i).Value)
                                .Item(a, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                Decimal_rows.Insert(increase(b), a)
                                .Item(a, 3) = a
                        End Select

                        ' Every displayed record takes the next row index here. Because row is a
                        ' Byte, more than 256 displayed records would not fit.
                        m_objAlarmSettingParameters.row = a
                        m_listStructAlarmSetting(i) = m_objAlarmSettingParameters
                        a += 1
                    End If


                Next
            End With
            m_intTableTotalRows = a
            MyBase.UpdateHelpArray(dg_table)
        Catch ex As Exception
            WriteErrorToFile("NewAlaramSetting", "ConvertDataFromStructureToDataTable", m_intControllerID, 0, ex.ToString, 0, False, "", False)
        End Try


    End Sub
    ''' <summary>
    ''' Match test against the SearchedValue field. Strings compare case-insensitively, combo_def
    ''' entries compare by grid_row, and anything else compares by equality. Type.Name excludes the
    ''' namespace and containing type, so both combo_def structures reach the second case.
    ''' </summary>
    Private Function FindValueIndexInArray(ByVal s As Object) As Boolean
        Select Case s.GetType.Name
            Case "String"
                If (s.ToLower = SearchedValue.ToLower) Then
                    Return True
                End If
            Case "combo_def"
                If (CType(s, DalnoMex.combo_def).grid_row = SearchedValue) Then
                    Return True
                End If
            Case Else
                If (s = SearchedValue) Then
                    Return True
                End If
        End Select
        Return False
    End Function
    ''' <summary>
    ''' Finds the rows whose key column (Column3, holding the "AlarmSetParameters_" keys) equals
    ''' param_name, with param_index picking among duplicates. Returns the value cell and passes the
    ''' stored row number out through param_row_number. Indexing dr_arr throws if nothing matches or
    ''' param_index is past the matches.
    ''' </summary>
    Private Function GetValueFromGridByName(ByVal dg_table As datagridTable, ByVal param_name As String, Optional param_index As Integer = 0, Optional ByRef param_row_number As Integer = 0) As Object
        Dim ob_result As Object = Nothing
        Dim dr_arr() As DataRow = dg_table.GetDataTable.Select("Column3='" & param_name & "'")
        ob_result = dr_arr(param_index).Item(1)
        param_row_number = dr_arr(param_index).Item(3)
        Return ob_result

    End Function
    ''' <summary>
    ''' Same lookup as GetValueFromGridByName, but it returns only the stored row number from column
    ''' index 3.
    ''' </summary>
    Private Function GetRowNumFromGridByName(ByVal dg_table As datagridTable, ByVal param_name As String, Optional ByVal param_index As Integer = 0) As Object
        Dim ob_result As Object = Nothing
        Dim dr_arr() As DataRow = dg_table.GetDataTable.Select("Column3='" & param_name & "'")
        ob_result = dr_arr(param_index).Item(3)
        Return ob_result

    End Function
    ''' <summary>
    ''' Writes edited grid values back into the records, using the row index each record got during
    ''' conversion. Each value is converted from display units to controller units according to its
    ''' Title, and every record is stored back into the list so that CopyDataForTransmit sends it.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        Try
            With dg_table
                For i As Int16 = 0 To m_listStructAlarmSetting.Count - 1
                    m_objAlarmSettingParameters = m_listStructAlarmSetting(i)
                    ' Hidden records, and pig-layout types that have no row, keep their received
                    ' values.
                    If (m_listStructAlarmSetting(i).IsDisplay = 1) AndAlso Not IsSkippedInPigLayout(m_listStructAlarmSetting(i).Type) Then
                        Select Case m_objAlarmSettingParameters.Title
                            Case 0

                                If (m_listStructAlarmSetting(i).Type = EnumAlarmSetting.Alarm_Feeding_System_Silo_Number_Cell) Then
                                    ' Silo cells were shown through WeightToView, and
                                    ' WeightToTransmit reverses that.
                                    m_objAlarmSettingParameters.Value = WeightToTransmit(.Item(m_objAlarmSettingParameters.row, 1))

                                Else
                                    If (m_listStructAlarmSetting(i).Type = EnumAlarmSetting.Tower_Pressure_Alarm) Or (m_listStructAlarmSetting(i).Type = EnumAlarmSetting.Mixing_Fan_Pressure) Then
                                        m_objAlarmSettingParameters.Value = PsiToTransmit(.Item(m_objAlarmSettingParameters.row, 1))

                                    Else

                                        ' Other Title 0 values are taken from the cell as they are
                                        ' and converted to Single on assignment.
                                        m_objAlarmSettingParameters.Value = .Item(m_objAlarmSettingParameters.row, 1)
                                    End If
                                End If

                            ' Header rows carry no value.
                            Case 1
                            Case 2
                                ' Combo values are read from the display grid rather than from
                                ' dg_table.
                                m_objAlarmSettingParameters.Value = (dg_display.Item(m_objAlarmSettingParameters.row, 1))
                            Case 3
                                m_objAlarmSettingParameters.Value = FromTimeToNum(.Item(m_objAlarmSettingParameters.row, 1))
                            Case 4
                                m_objAlarmSettingParameters.Value = TempToTransmit(.Item(m_objAlarmSettingParameters.row, 1))
                            Case 5
                                m_objAlarmSettingParameters.Value = DiffToTransmit(.Item(m_objAlarmSettingParameters.row, 1))
                        End Select
                    End If
                    ' This runs for every record, so unchanged records are written back as they
                    ' were received.
                    m_listStructAlarmSetting(i) = m_objAlarmSettingParameters

                Next i
            End With
        Catch ex As Exception
            WriteErrorToFile("NewAlaramSetting", "UpdateStruct", m_intControllerID, 0, ex.ToString, 0, False, "", False)
        End Try



    End Sub
    ''' <summary>
    ''' True for types whose row the pig layout does not set, so they have no grid row to read.
    ''' </summary>
    Private Function IsSkippedInPigLayout(ByVal type As EnumAlarmSetting) As Boolean
        Select Case m_enumPlatinumType
            Case ControllerType.PP_PigsWeaner, ControllerType.PP_PigsLarge
                ' The bounds use the enum's numeric order and match the range at the end of the
                ' pig layout's loop.
                Return type >= EnumAlarmSetting.Pig_Scale_Usage_Setting_Header AndAlso type <= EnumAlarmSetting.Alarm_Feeding_System_59_Time_2
        End Select
        Return False
    End Function
    ''' <summary>
    ''' One controller record. Type, Num, Value, Title and IsDisplay are transferred in that order,
    ''' while row is only the grid index assigned during conversion. Title chooses the rendering (0
    ''' to 5, as in the Convert methods), and IsDisplay = 1 shows the record.
    ''' </summary>
    Public Structure AlarmSetting_Struct
        Dim Type As EnumAlarmSetting
        Dim Num As Integer
        Dim Value As Single
        Dim Title As Short
        Dim IsDisplay As Short
        Dim row As Byte
    End Structure
    ''' <summary>
    ''' Has the same fields as DalnoMex.combo_def. PrepareGridForDisplay casts combo_rows entries to
    ''' the DalnoMex type, not to this one.
    ''' </summary>
    Private Structure combo_def
        Dim grid_row As Integer
        Dim nof_combo_rows As Integer
        Dim type As String
        Dim name As String
    End Structure
End Class
