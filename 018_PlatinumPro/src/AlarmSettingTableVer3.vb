' Maps the controller's alarm setting table between a raw byte buffer, a list of fixed-size
' records and a two-column editable grid. CopyDataForReceive decodes records into
' m_listStructAlarmSetting. ConvertDataFromStructureToDataTable then lays out the displayed
' records as grid rows, choosing one of two layouts by controller type, and stores in each record
' the grid row it used; it also fills lists of header, combo and decimal rows.
' PrepareGridForDisplay styles the rows named in those lists. UpdateStruct reads edited cells back
' through the stored row numbers, and CopyDataForTransmit encodes every record, shown or not, in
' the field order used on receive. Conversion must therefore run before styling and before
' UpdateStruct, and both must make the same choice of hidden types through IsHiddenInPigsLayout.
Imports DalnoMex

Public Class AlarmSettingTableVer3

    Inherits cPlatinumProTable

    ''' <summary>
    ''' Holds every record in controller order; only those with IsDisplay = 1 are shown. It is the
    ''' source for both the grid and transmission.
    ''' </summary>
    Protected m_listStructAlarmSetting As New List(Of AlarmSetting_Struct)

    ''' <summary>
    ''' Alarm parameter structure.
    ''' </summary>
    ''' <remarks></remarks>
    Structure AlarmSetting_Struct
        ''' <summary>
        ''' Alarm kind; its enum name forms the AlarmSetParameters_ and AlarmSetParametersHeader_
        ''' language keys and the row's lookup key, and several layout branches switch on it.
        ''' </summary>
        Dim Type As EnumAlarmSettingTableVer3
        ''' <summary>
        ''' Zero-based instance of a repeated alarm kind; labels and keys show Num + 1, so Num 0
        ''' appears as 1.
        ''' </summary>
        Dim Num As Integer
        ''' <summary>
        ''' Value in controller units; the ...ToView helpers convert it for the grid and the
        ''' ...ToTransmit helpers in UpdateStruct convert it back.
        ''' </summary>
        Dim Value As Single
        ''' <summary>
        ''' Display kind read by both layouts and UpdateStruct: 0 a plain value, 1 a header row with
        ''' no value, 2 a combo choice, 3 a time, 4 a temperature, 5 a difference.
        ''' </summary>
        Dim Title As Short
        ''' <summary>
        ''' Only records with a value of 1 are shown.
        ''' </summary>
        Dim IsDisplay As Short
        ''' <summary>
        ''' Grid row written by the conversion methods and read by UpdateStruct. Neither copy
        ''' routine converts it, so after a receive it stays 0 until a conversion runs.
        ''' </summary>
        Dim row As Byte
    End Structure

    Private Structure combo_def
        Dim grid_row As Integer
        Dim nof_combo_rows As Integer
        Dim type As String
        Dim name As String
    End Structure

    ''' <summary>
    ''' System alarm setting object.
    ''' </summary>
    ''' <remarks></remarks>
    Private m_objSysAlarmSetting As Sys_Alarm_Setting

    ''' <summary>
    ''' Alarm Parameters object.
    ''' </summary>
    ''' <remarks></remarks>
    Private m_objAlarmSettingParameters As AlarmSetting_Struct
    ''' <summary>
    ''' Table headline array.
    ''' </summary>
    ''' <remarks></remarks>
    Dim header_rows() As Byte

    ''' <summary>
    ''' Grid rows that PrepareGridForDisplay marks as headers; each layout adds every Title 1 row it
    ''' creates.
    ''' </summary>
    Dim header_rows_list As New List(Of Integer)
    ''' <summary>
    ''' Table combo rows array.
    ''' </summary>
    ''' <remarks></remarks>
    Dim combo_rows As New List(Of Object)

    ''' <summary>
    ''' temperature grid cell values array
    ''' </summary>
    ''' <remarks></remarks>
    Dim Decimal_rows As New List(Of Object)

    ''' <summary>
    ''' long double grid cell values array
    ''' </summary>
    ''' <remarks></remarks>
    Dim LongDecimal_rows As New List(Of Object)


    Private m_intRowIndexForCombo As Integer = 0
    ''' <summary>
    ''' Insert position for header_rows_list, advanced by Increase for each header row; unlike
    ''' timer_rows and ppm_rows it is a field, not a local of the conversion call.
    ''' </summary>
    Private m_intRowIndexForHeader As Integer = 0
    Private m_intRowIndexForDecimal As Integer = 0

    ''' <summary>
    ''' List of available alarms
    ''' </summary>
    ''' <remarks></remarks>
    Private m_listIntTypesCount As New List(Of EnumAlarmSettingTableVer3)

    ''' <summary>
    ''' Record count computed in the TableSize setter and used as the bound of the receive loop. It
    ''' is set nowhere else, so it stays 0 if the record size is still 0 when the size arrives.
    ''' </summary>
    Private m_intMaxAlarmsParameter As Integer

    Private Local_Total_Row As Integer

    ''' <summary>
    ''' Turning on m_boolReadTableSizeFromController lets the TableSize setter derive the record
    ''' count from the size the controller reports.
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
            ' The total byte size is kept even when no count can be computed.
            m_intTotalTableDataSize = value
            If m_boolReadTableSizeFromController And m_intRecordSize > 0 Then
                ' "\" truncates, so a partial trailing record is not counted. For example, with a
                ' record size of 13, a size of 136 and a size of 137 both give 10.
                m_intMaxAlarmsParameter = m_intTotalTableDataSize \ m_intRecordSize
            End If
        End Set
    End Property
    ''' <summary>
    ''' Sets up the record size that TableSize needs. This must run before the table size is set, or
    ''' m_intMaxAlarmsParameter stays 0 and nothing is received.
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        m_objAlarmSettingParameters = New AlarmSetting_Struct()
        ' The one byte taken off matches row, the trailing Byte field that neither copy routine
        ' transfers.
        m_intRecordSize = sizeof(m_objAlarmSettingParameters) - 1
    End Sub

    ''' <summary>
    ''' copy the data from the tranmit buffer to the desired structure.
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub CopyDataForReceive()
        ' Fields are read in the same order that CopyDataForTransmit writes them, so the two
        ' sequences must change together.
        Dim byte_offset As Integer = 1
        ' A conversion error ends the loop without a message; records already added stay in the
        ' list.
        Try
            ' Reads m_intMaxAlarmsParameter records; with a count of 0 the loop does not run.
            For i = 0 To m_intMaxAlarmsParameter - 1
                ' A fresh structure for each record leaves its row at 0 until a layout assigns
                ' one.
                m_objAlarmSettingParameters = New AlarmSetting_Struct()
                ElementConverterA(conv_buf, m_objAlarmSettingParameters.Type, DataDirection.Receive, byte_offset)
                ElementConverterA(conv_buf, m_objAlarmSettingParameters.Num, DataDirection.Receive, byte_offset)
                ElementConverterA(conv_buf, m_objAlarmSettingParameters.Value, DataDirection.Receive, byte_offset)
                ElementConverterA(conv_buf, m_objAlarmSettingParameters.Title, DataDirection.Receive, byte_offset)
                ElementConverterA(conv_buf, m_objAlarmSettingParameters.IsDisplay, DataDirection.Receive, byte_offset)
                ' Every record is kept so that all of them are written back on transmit.
                m_listStructAlarmSetting.Add(m_objAlarmSettingParameters)
            Next
        Catch ex As Exception
        End Try

    End Sub


    ''' <summary>
    ''' copy the data from the input structure to the transmit buffer.
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub CopyDataForTransmit()
        ' Uses the same field order as CopyDataForReceive, so a record goes back in the layout it
        ' came in.
        Dim byte_offset As Integer = 1
        Dim ind As Byte = 0
        Try
            ' Writes every record in list order, including those with IsDisplay other than 1, so
            ' settings that are not shown go back with their received values.
            For i = 0 To m_listStructAlarmSetting.Count - 1
                ' The list holds structures, so this is a copy and the loop leaves the list
                ' unchanged.
                m_objAlarmSettingParameters = m_listStructAlarmSetting(i)
                ElementConverterA(conv_buf, m_objAlarmSettingParameters.Type, DataDirection.Send, byte_offset)
                ElementConverterA(conv_buf, m_objAlarmSettingParameters.Num, DataDirection.Send, byte_offset)
                ElementConverterA(conv_buf, m_objAlarmSettingParameters.Value, DataDirection.Send, byte_offset)
                ElementConverterA(conv_buf, m_objAlarmSettingParameters.Title, DataDirection.Send, byte_offset)
                ElementConverterA(conv_buf, m_objAlarmSettingParameters.IsDisplay, DataDirection.Send, byte_offset)
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' define the column aligment.
    ''' </summary>
    ''' <param name="dg_display"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        ' Reads only the row lists filled during conversion, so it must run after
        ' ConvertDataFromStructureToDataTable.
        Dim param_row_index As Integer
        Dim upd_row As DalnoMex.combo_def


        ' Column 0 holds the label and is made read-only; column 1 holds the editable value.
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        'to avoid cell select, Mark1
        For param_row_index = 0 To combo_rows.Count - 1
            ' Every registered combo row gets a combo cell in column 1 before the next loop fills
            ' the entries.
            upd_row = combo_rows(param_row_index)
            dg_display.CellPresentation(upd_row.grid_row, 1) = New DataGridViewComboBoxCell
        Next

        For param_row_index = 0 To combo_rows.Count - 1
            Dim k As Integer, n As Integer
            upd_row = combo_rows(param_row_index)
            k = 0

            ' Runs from 0 to nof_combo_rows inclusive, so a row registered with 7 gets eight
            ' entries (0 to 7) and one registered with 1 gets two. Entry n is the localized text
            ' for value n.
            For n = 0 To upd_row.nof_combo_rows
                If upd_row.name = "WeekDays" Then
                    ' CType(n, WeekDays).ToString gives the member name, or the digits of n when
                    ' WeekDays has no member with that value.
                    dg_display.ComboCellList(upd_row.grid_row, 1) = Language.Item(upd_row.name + "_" + CType(n, WeekDays).ToString)
                ElseIf upd_row.name = "COMBO_NO_YES" Then
                    ' COMBO_NO_YES maps to the PP_Yes_No keys, the same text the full layout
                    ' writes into the cell for Stop_Feeding_On_Blackout and
                    ' More_Water_Regardless_Feeding.
                    dg_display.ComboCellList(upd_row.grid_row, 1) = Language.Item("PP_Yes_No" & n)
                ElseIf upd_row.name = "PerMinOrHour" Then
                    ' PerMinOrHour maps to the PP_PerMinOrHour keys, which both layouts also use
                    ' for the cell text of Feed_Run_Time_Limit.
                    dg_display.ComboCellList(upd_row.grid_row, 1) = Language.Item("PP_PerMinOrHour" & n)
                Else
                    ' Other names serve directly as the key prefix; for Dosing_Type that gives
                    ' AlarmSetting_FeederOffDuringOvertime_Combo0 to Combo2.
                    dg_display.ComboCellList(upd_row.grid_row, 1) = Language.Item(upd_row.name & n)
                End If
            Next

        Next
        'go over all rows and set header rows 
        For param_row_index = 0 To header_rows_list.Count - 1
            ' These are the Title 1 rows recorded during conversion.
            dg_display.SetRowAsHeader(header_rows_list(param_row_index), 0)
        Next
        'go over decimal rows 
        For param_row_index = 0 To Decimal_rows.Count - 1
            ' One decimal place for temperature and difference rows, and in the full layout also
            ' for the hopper, phase rotation and sick bay rows.
            dg_display.CellFormat(Decimal_rows.Item(param_row_index), 1) = "{0:0.0}"
        Next
        'go over long decimal rows 
        For param_row_index = 0 To LongDecimal_rows.Count - 1
            ' Two decimal places for the pressure rows.
            dg_display.CellFormat(LongDecimal_rows.Item(param_row_index), 1) = "{0:0.00}"
        Next

        ' Returns True in every case.
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        ' The data table has five columns but only label and value are shown. Column 2 holds the
        ' lookup key that the name helpers search as Column3, and column 3 holds the row's own
        ' index.
        m_intTableTotalColumns = 5
        m_intNumberOFColumnsToDisplay = 2
    End Sub

    ''' <summary>
    ''' Convert a Sys_Alarm_Setting object to a formatted System.Windows.Forms.DataGridView control.
    ''' </summary>
    ''' <param name="dg_table">formatted datagrid control to populate with Sys_Alarm_Setting object</param>
    ''' <remarks></remarks>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        ' Pig and piglet controllers get the layout that leaves out the types in
        ' IsHiddenInPigsLayout. UpdateStruct makes the same test, so the two must agree.
        Select Case m_enumPlatinumType
            Case ControllerType.Pigs_Platinum, ControllerType.Piglets_Platinum
                ConvertDataFromStructureToDataTablePigs(dg_table)
            Case Else
                ConvertDataFromStructureToDataTableAll(dg_table)
        End Select
    End Sub
    ''' <summary>
    ''' Builds the pig and piglet layout. It walks the records in list order, adds one grid row for
    ''' each displayed record whose type is not hidden, and stores that row's index in the record
    ''' for UpdateStruct.
    ''' </summary>
    Sub ConvertDataFromStructureToDataTablePigs(ByRef dg_table As datagridTable)
        ' param_row_index counts the rows added so far and so is the index of the next row;
        ' timer_rows and ppm_rows are insert positions for Decimal_rows and LongDecimal_rows.
        Dim param_row_index As Integer = 0, timer_rows As Integer = 0, ppm_rows As Integer = 0
        Try
            With dg_table

                For j As Int16 = 0 To m_listStructAlarmSetting.Count - 1
                    m_objAlarmSettingParameters = m_listStructAlarmSetting(j)

                    ' Records with IsDisplay other than 1 add no row and keep whatever row value
                    ' they already had.
                    If Not m_listStructAlarmSetting(j).IsDisplay = 1 Then
                        Continue For
                    End If
                    ' Title decides how the value cell is formatted and whether the row is a
                    ' header or a combo.
                    Select Case m_objAlarmSettingParameters.Title
                        Case 0
                            Select Case m_listStructAlarmSetting(j).Type
                                Case EnumAlarmSettingTableVer3.NOF_Of_Alarms_Per_Parameter
                                    dg_table.AddRow()
                                    ' The # in the label text is replaced by the one-based
                                    ' instance, so Num 2 shows as 3.
                                    dg_table(param_row_index, 0, -1) = Language.Item("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString).ToString.Replace("#", m_objAlarmSettingParameters.Num + 1)
                                    dg_table(param_row_index, 1, -1) = WeightToView(m_listStructAlarmSetting(j).Value, True)
                                    ' Because + binds tighter than &, the key ends in the sum,
                                    ' e.g. a space and 1 for Num 0. This keeps keys distinct
                                    ' between instances of the same type.
                                    dg_table(param_row_index, 2, -1) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString & " " & m_objAlarmSettingParameters.Num + 1
                                    ' Column 3 stores the row's own index, which
                                    ' GetRowNumFromGridByName and GetValueFromGridByName return.
                                    dg_table(param_row_index, 3, -1) = param_row_index
                                ' These types add no row in the pig layout and must stay in
                                ' IsHiddenInPigsLayout.
                                Case EnumAlarmSettingTableVer3.Hopper1_Level_Empty, EnumAlarmSettingTableVer3.Hopper2_Level_Empty, EnumAlarmSettingTableVer3.Hopper_Change_Limit, _
                                    EnumAlarmSettingTableVer3.Max_Pressure_Diff, EnumAlarmSettingTableVer3.Min_Temp_For_Heat
                                    'do nothing
                                Case EnumAlarmSettingTableVer3.Hopper1_Min_Temp, EnumAlarmSettingTableVer3.Hopper2_Min_Temp, EnumAlarmSettingTableVer3.Second_Phase_Rotation_Fail_Alarm, _
                                    EnumAlarmSettingTableVer3.Third_Phase_Rotation_Fail_Alarm, EnumAlarmSettingTableVer3.Sick_Bay_Temparature_Max
                                    'do nothing - columns are not manipulated with this title code
                                Case EnumAlarmSettingTableVer3.Feed_Meter_Alarm
                                    ' Feed meter alarms are numbered like the per-parameter ones,
                                    ' with label and key ending in Num + 1.
                                    dg_table.AddRow()
                                    dg_table(param_row_index, 0, -1) = Language.Item("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString) & " " & m_objAlarmSettingParameters.Num + 1
                                    dg_table(param_row_index, 1, -1) = String.Format(m_listStructAlarmSetting(j).Value, "0")
                                    dg_table(param_row_index, 2, -1) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString & " " & m_objAlarmSettingParameters.Num + 1
                                    dg_table(param_row_index, 3, -1) = param_row_index
                                Case EnumAlarmSettingTableVer3.Max_Pressure, EnumAlarmSettingTableVer3.Low_Pressure
                                    dg_table.AddRow()
                                    Dim BAR As String = " (BAR)"
                                    ' The unit suffix is BAR by default and PSI when length_unit
                                    ' is MM.
                                    If length_unit = LengthUnits.MM Then BAR = " (PSI)"
                                    dg_table(param_row_index, 0, -1) = Language.Item("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString) & BAR
                                    dg_table(param_row_index, 1, -1) = PsiToView(m_listStructAlarmSetting(j).Value)
                                    dg_table(param_row_index, 2, -1) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                    ' Recorded so that PrepareGridForDisplay formats the row with
                                    ' two decimals.
                                    LongDecimal_rows.Insert(ppm_rows.Increase, param_row_index)
                                    dg_table(param_row_index, 3, -1) = param_row_index
                                Case Else
                                    ' Any other Title 0 type gets a plain row with no unit
                                    ' conversion; UpdateStruct reads it back unconverted.
                                    dg_table.AddRow()
                                    dg_table(param_row_index, 0, -1) = Language.Item("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                    dg_table(param_row_index, 1, -1) = String.Format(m_listStructAlarmSetting(j).Value, "0")
                                    dg_table(param_row_index, 2, -1) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                    dg_table(param_row_index, 3, -1) = param_row_index
                            End Select
                        Case Is = 1
                            Select Case m_listStructAlarmSetting(j).Type
                                ' These header types produce no row in the pig layout and appear
                                ' in IsHiddenInPigsLayout.
                                Case Is = EnumAlarmSettingTableVer3.Sprinkler_Setting, EnumAlarmSettingTableVer3.Right_Ventilation, EnumAlarmSettingTableVer3.Rejection_Valve
                                Case Else 'add row - if you add row remember that all the rows change indexes
                                    .AddRow()
                                    ' Recorded for header styling. Header rows get no key in
                                    ' column 2, so the name lookups never find them.
                                    header_rows_list.Insert(m_intRowIndexForHeader.Increase, param_row_index)
                                    dg_table(param_row_index, 0, -1) = Language.Item("AlarmSetParametersHeader_" & m_objAlarmSettingParameters.Type.ToString)
                                    ' Header rows carry an empty value cell.
                                    dg_table(param_row_index, 1, -1) = ""
                            End Select
                        Case Is = 2
                            Select Case m_objAlarmSettingParameters.Type
                                Case EnumAlarmSettingTableVer3.Rotatic_Hob_Days
                                    .AddRow()
                                    dg_table(param_row_index, 0, -1) = Language.Item("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                    ' The stored number is shown as the matching WeekDays text,
                                    ' one of the entries PrepareGridForDisplay lists for this row.
                                    dg_table(param_row_index, 1, -1) = Language.Item("WeekDays_" & CType(m_objAlarmSettingParameters.Value, WeekDays).ToString)
                                    dg_table(param_row_index, 2, -1) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                    dg_table(param_row_index, 3, -1) = param_row_index
                                    ' Registers the row as a combo named WeekDays with entries 0
                                    ' to 7.
                                    define_grid_cell_combo(param_row_index, 7, "WeekDays", combo_rows, Nothing, Nothing)
                                Case EnumAlarmSettingTableVer3.Dosing_Type
                                    .AddRow()
                                    dg_table(param_row_index, 0, -1) = Language.Item("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                    dg_table(param_row_index, 1, -1) = Language.Item("AlarmSetting_FeederOffDuringOvertime_Combo" & m_objAlarmSettingParameters.Value)
                                    dg_table(param_row_index, 2, -1) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                    dg_table(param_row_index, 3, -1) = param_row_index
                                    ' Registers three entries, 0 to 2.
                                    define_grid_cell_combo(param_row_index, 2, "AlarmSetting_FeederOffDuringOvertime_Combo", combo_rows, Nothing, Nothing)
                                Case EnumAlarmSettingTableVer3.Feed_Run_Time_Limit
                                    .AddRow()
                                    dg_table(param_row_index, 0, -1) = Language.Item("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                    dg_table(param_row_index, 1, -1) = Language.Item("PP_PerMinOrHour" & m_objAlarmSettingParameters.Value)
                                    dg_table(param_row_index, 2, -1) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                    dg_table(param_row_index, 3, -1) = param_row_index
                                    ' Registers two entries, 0 and 1.
                                    define_grid_cell_combo(param_row_index, 1, "PerMinOrHour", combo_rows, Nothing, Nothing)
                                Case EnumAlarmSettingTableVer3.Stop_Feeding_On_Blackout, EnumAlarmSettingTableVer3.More_Water_Regardless_Feeding
                                Case Else
                            End Select
                        Case Is = 3
                            Select Case m_listStructAlarmSetting(j).Type
                                ' These time types are hidden in the pig layout and appear in the
                                ' IsHiddenInPigsLayout.
                                Case EnumAlarmSettingTableVer3.Feeder_Duration_Verificatio_Min, EnumAlarmSettingTableVer3.Water_Stop_After_Feed, _
                                    EnumAlarmSettingTableVer3.Num_Of_Minutes_To_Overrun_Alarm, EnumAlarmSettingTableVer3.Time_Limit_for_reach_Max_Temp_Alarm
                                Case Else
                                    .AddRow()
                                    dg_table(param_row_index, 0, -1) = Language.Item("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                    ' FromNumToTime gives the time text; UpdateStruct converts it
                                    ' back with FromTimeToNum.
                                    dg_table(param_row_index, 1, -1) = FromNumToTime(m_listStructAlarmSetting(j).Value)
                                    dg_table(param_row_index, 2, -1) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                    dg_table(param_row_index, 3, -1) = param_row_index
                            End Select
                        Case Is = 4
                            .AddRow()
                            dg_table(param_row_index, 0, -1) = Language.Item("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                            ' This layout passes False to TempToView, while the full layout passes
                            ' True.
                            dg_table(param_row_index, 1, -1) = TempToView(m_listStructAlarmSetting(j).Value, False)
                            dg_table(param_row_index, 2, -1) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                            ' Recorded so that PrepareGridForDisplay formats the row with one
                            ' decimal.
                            Decimal_rows.Insert(timer_rows.Increase, param_row_index)
                            dg_table(param_row_index, 3, -1) = param_row_index
                        Case Is = 5
                            .AddRow()
                            dg_table(param_row_index, 0, -1) = Language.Item("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                            dg_table(param_row_index, 1, -1) = DiffToView(m_listStructAlarmSetting(j).Value)
                            dg_table(param_row_index, 2, -1) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                            Decimal_rows.Insert(timer_rows.Increase, param_row_index)
                            dg_table(param_row_index, 3, -1) = param_row_index
                    End Select


                    ' Every type that adds no grid row above must be in IsHiddenInPigsLayout. Continue For
                    ' skips the row assignment and the increment below, and that keeps
                    ' param_row_index equal to the number of rows added. A type missing from this
                    ' list would shift every later row by one. A listed type that did add a row
                    ' would have its row overwritten by the next record.
                    If IsHiddenInPigsLayout(m_listStructAlarmSetting(j).Type) Then Continue For
                    ' Reached only for types that are not hidden, so the stored row is the one
                    ' just added.
                    m_objAlarmSettingParameters.row = param_row_index
                    ' The list returns a copy of the structure, so without this write-back the new
                    ' row would be lost.
                    m_listStructAlarmSetting(j) = m_objAlarmSettingParameters
                    param_row_index += 1
                Next

            End With

            ' Equals the number of rows added; records not displayed and hidden types are
            ' excluded.
            m_intTableTotalRows = param_row_index

            UpdateHelpArray(dg_table)
        Catch ex As Exception
            ' Errors are logged and not rethrown; rows added before the error stay in the grid.
            WriteErrorToFile("AlarmSettingTableVer3", "ConvertDataFromStructureToDataTable", m_intControllerID, 0, ex.ToString, 0, False, "", False)
        End Try

    End Sub
    ''' <summary>
    ''' Builds the layout for every other controller type. Nothing is hidden here, so each displayed
    ''' record takes the next row index.
    ''' </summary>
    Sub ConvertDataFromStructureToDataTableAll(ByRef dg_table As datagridTable)
        Dim param_row_index As Integer = 0, timer_rows As Integer = 0, ppm_rows As Integer = 0
        Try
            With dg_table

                For j As Int16 = 0 To m_listStructAlarmSetting.Count - 1
                    m_objAlarmSettingParameters = m_listStructAlarmSetting(j)

                    If Not m_listStructAlarmSetting(j).IsDisplay = 1 Then
                        Continue For
                    End If
                    Select Case m_objAlarmSettingParameters.Title
                        Case 0
                            Select Case m_listStructAlarmSetting(j).Type
                                Case EnumAlarmSettingTableVer3.NOF_Of_Alarms_Per_Parameter

                                    dg_table.AddRow()
                                    dg_table(param_row_index, 0, -1) = Language.Item("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString).ToString.Replace("#", m_objAlarmSettingParameters.Num + 1)
                                    dg_table(param_row_index, 1, -1) = WeightToView(m_listStructAlarmSetting(j).Value, True)
                                    dg_table(param_row_index, 2, -1) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString & " " & m_objAlarmSettingParameters.Num + 1
                                    dg_table(param_row_index, 3, -1) = param_row_index
                                Case EnumAlarmSettingTableVer3.Hopper1_Min_Temp, EnumAlarmSettingTableVer3.Hopper2_Min_Temp, EnumAlarmSettingTableVer3.Second_Phase_Rotation_Fail_Alarm, _
                                    EnumAlarmSettingTableVer3.Third_Phase_Rotation_Fail_Alarm, EnumAlarmSettingTableVer3.Sick_Bay_Temparature_Max

                                    dg_table.AddRow()
                                    dg_table(param_row_index, 0, -1) = Language.Item("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                    ' These Title 0 types are also recorded in Decimal_rows, so
                                    ' they show one decimal unlike other plain values.
                                    dg_table(param_row_index, 1, -1) = String.Format(m_listStructAlarmSetting(j).Value, "0:0.0")
                                    dg_table(param_row_index, 2, -1) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                    Decimal_rows.Insert(timer_rows.Increase, param_row_index)
                                    dg_table(param_row_index, 3, -1) = param_row_index
                                Case EnumAlarmSettingTableVer3.Max_Pressure, EnumAlarmSettingTableVer3.Low_Pressure

                                    dg_table.AddRow()
                                    Dim BAR As String = " (BAR)"
                                    If length_unit = LengthUnits.MM Then BAR = " (PSI)"
                                    dg_table(param_row_index, 0, -1) = Language.Item("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString) & BAR
                                    dg_table(param_row_index, 1, -1) = PsiToView(m_listStructAlarmSetting(j).Value)
                                    dg_table(param_row_index, 2, -1) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                    LongDecimal_rows.Insert(ppm_rows.Increase, param_row_index)
                                    dg_table(param_row_index, 3, -1) = param_row_index

                                Case EnumAlarmSettingTableVer3.Feed_Meter_Alarm

                                    dg_table.AddRow()
                                    ' Label and key end in Num + 1, as in the pig layout.
                                    dg_table(param_row_index, 0, -1) = Language.Item("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString) & " " & m_objAlarmSettingParameters.Num + 1
                                    dg_table(param_row_index, 1, -1) = String.Format(m_listStructAlarmSetting(j).Value, "0")
                                    dg_table(param_row_index, 2, -1) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString & " " & m_objAlarmSettingParameters.Num + 1
                                    dg_table(param_row_index, 3, -1) = param_row_index
                                Case Else
                                    dg_table.AddRow()
                                    dg_table(param_row_index, 0, -1) = Language.Item("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                    dg_table(param_row_index, 1, -1) = String.Format(m_listStructAlarmSetting(j).Value, "0")
                                    dg_table(param_row_index, 2, -1) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                    dg_table(param_row_index, 3, -1) = param_row_index
                            End Select
                        Case Is = 1
                            dg_table.AddRow()
                            ' In this layout every Title 1 record becomes a header row.
                            header_rows_list.Insert(m_intRowIndexForHeader.Increase, param_row_index)
                            dg_table(param_row_index, 0, -1) = Language.Item("AlarmSetParametersHeader_" & m_objAlarmSettingParameters.Type.ToString)
                            dg_table(param_row_index, 1, -1) = ""

                        Case Is = 2
                            Select Case m_objAlarmSettingParameters.Type
                                Case EnumAlarmSettingTableVer3.Rotatic_Hob_Days

                                    dg_table.AddRow()
                                    dg_table(param_row_index, 0, -1) = Language.Item("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                    dg_table(param_row_index, 1, -1) = Language.Item("WeekDays_" & CType(m_objAlarmSettingParameters.Value, WeekDays).ToString)
                                    dg_table(param_row_index, 2, -1) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                    dg_table(param_row_index, 3, -1) = param_row_index
                                    define_grid_cell_combo(param_row_index, 7, "WeekDays", combo_rows, Nothing, Nothing)
                                Case EnumAlarmSettingTableVer3.Stop_Feeding_On_Blackout, EnumAlarmSettingTableVer3.More_Water_Regardless_Feeding
                                    dg_table.AddRow()
                                    dg_table(param_row_index, 0, -1) = Language.Item("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                    ' Value 0 or 1 selects PP_Yes_No0 or PP_Yes_No1, and the combo
                                    ' registered below lists both.
                                    dg_table(param_row_index, 1, -1) = Language.Item("PP_Yes_No" & m_objAlarmSettingParameters.Value)
                                    dg_table(param_row_index, 2, -1) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                    dg_table(param_row_index, 3, -1) = param_row_index
                                    define_grid_cell_combo(param_row_index, 1, "COMBO_NO_YES", combo_rows, Nothing, Nothing)
                                Case EnumAlarmSettingTableVer3.Dosing_Type
                                    dg_table.AddRow()
                                    dg_table(param_row_index, 0, -1) = Language.Item("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                    dg_table(param_row_index, 1, -1) = Language.Item("AlarmSetting_FeederOffDuringOvertime_Combo" & m_objAlarmSettingParameters.Value)
                                    dg_table(param_row_index, 2, -1) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                    dg_table(param_row_index, 3, -1) = param_row_index
                                    define_grid_cell_combo(param_row_index, 2, "AlarmSetting_FeederOffDuringOvertime_Combo", combo_rows, Nothing, Nothing)
                                Case EnumAlarmSettingTableVer3.Feed_Run_Time_Limit
                                    dg_table.AddRow()
                                    dg_table(param_row_index, 0, -1) = Language.Item("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                    dg_table(param_row_index, 1, -1) = Language.Item("PP_PerMinOrHour" & m_objAlarmSettingParameters.Value)
                                    dg_table(param_row_index, 2, -1) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                    dg_table(param_row_index, 3, -1) = param_row_index
                                    define_grid_cell_combo(param_row_index, 1, "PerMinOrHour", combo_rows, Nothing, Nothing)

                            End Select
                        Case Is = 3
                            dg_table.AddRow()
                            dg_table(param_row_index, 0, -1) = Language.Item("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                            ' Time rows are shown for every type here, including those the pig
                            ' layout hides.
                            dg_table(param_row_index, 1, -1) = FromNumToTime(m_listStructAlarmSetting(j).Value)
                            dg_table(param_row_index, 2, -1) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                            dg_table(param_row_index, 3, -1) = param_row_index
                        Case Is = 4
                            dg_table.AddRow()
                            dg_table(param_row_index, 0, -1) = Language.Item("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                            ' Here TempToView is called with True.
                            dg_table(param_row_index, 1, -1) = TempToView(m_listStructAlarmSetting(j).Value, True)
                            dg_table(param_row_index, 2, -1) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                            Decimal_rows.Insert(timer_rows.Increase, param_row_index)
                            dg_table(param_row_index, 3, -1) = param_row_index
                        Case Is = 5
                            dg_table.AddRow()
                            dg_table(param_row_index, 0, -1) = Language.Item("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                            dg_table(param_row_index, 1, -1) = DiffToView(m_listStructAlarmSetting(j).Value)
                            dg_table(param_row_index, 2, -1) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                            Decimal_rows.Insert(timer_rows.Increase, param_row_index)
                            dg_table(param_row_index, 3, -1) = param_row_index
                    End Select

                    ' Every displayed record, whatever its Title, advances the row index by one
                    ' here.
                    m_objAlarmSettingParameters.row = param_row_index
                    m_listStructAlarmSetting(j) = m_objAlarmSettingParameters
                    param_row_index += 1
                Next

            End With

            ' Equals the number of displayed records.
            m_intTableTotalRows = param_row_index

            UpdateHelpArray(dg_table)
        Catch ex As Exception
            WriteErrorToFile("AlarmSettingTableVer3", "ConvertDataFromStructureToDataTable", m_intControllerID, 0, ex.ToString, 0, False, "", False)
        End Try

    End Sub
    ''' <summary>
    ''' Match test against SearchedValue by the element's runtime type: strings compare without
    ''' regard to case, DalnoMex.combo_def items by grid_row, anything else by plain equality. A
    ''' Nothing element throws at GetType.
    ''' </summary>
    Private Function FindValueIndexInArray(ByVal s As Object) As Boolean
        Select Case s.GetType.Name
            Case GetType(String).Name
                ' Lower-casing both sides makes "Abc" match "ABC".
                If s.ToLower = SearchedValue.ToLower Then
                    Return True
                End If
            Case GetType(DalnoMex.combo_def).Name
                If DirectCast(s, DalnoMex.combo_def).grid_row = SearchedValue Then
                    Return True
                End If
            Case Else
                If s = SearchedValue Then Return True
        End Select
        Return False
    End Function

    ''' <summary>
    ''' Finds the data table rows whose Column3 key equals param_name, returns column 1 of the
    ''' param_index-th match and puts its column 3 row number in param_row_number. With no match, or
    ''' fewer than param_index + 1 matches, indexing the result array throws.
    ''' </summary>
    Private Function GetValueFromGridByName(ByVal dg_table As datagridTable, ByVal param_name As String, Optional ByVal param_index As Integer = 0, Optional ByRef param_row_number As Integer = 0) As Object
        Dim param_value As Object = Nothing
        ' Single quotes are doubled for the DataTable filter syntax, so a name a'b is searched as
        ' 'a''b' and matches literally.
        Dim datarow() As DataRow = dg_table.GetDataTable.Select("Column3='" & Replace(param_name, "'", "''") & "'")
        param_value = datarow(param_index)(1)
        param_row_number = datarow(param_index)(3)
        Return param_value
    End Function
    ''' <summary>
    ''' True for types that add no grid row in the pig and piglet layout: its row counter skips
    ''' them, and UpdateStruct reads no row for them.
    ''' </summary>
    Private Function IsHiddenInPigsLayout(ByVal type As EnumAlarmSettingTableVer3) As Boolean
        ' Only the pig layout and the pig and piglet branch of UpdateStruct consult this list; the
        ' full layout shows all of these types.
        Select Case type
            Case EnumAlarmSettingTableVer3.Sprinkler_Setting, EnumAlarmSettingTableVer3.Right_Ventilation, EnumAlarmSettingTableVer3.Rejection_Valve, _
                EnumAlarmSettingTableVer3.Stop_Feeding_On_Blackout, EnumAlarmSettingTableVer3.More_Water_Regardless_Feeding, _
                EnumAlarmSettingTableVer3.Hopper1_Level_Empty, EnumAlarmSettingTableVer3.Hopper2_Level_Empty, EnumAlarmSettingTableVer3.Hopper_Change_Limit, _
                EnumAlarmSettingTableVer3.Max_Pressure_Diff, EnumAlarmSettingTableVer3.Min_Temp_For_Heat, _
                EnumAlarmSettingTableVer3.Hopper1_Min_Temp, EnumAlarmSettingTableVer3.Hopper2_Min_Temp, EnumAlarmSettingTableVer3.Second_Phase_Rotation_Fail_Alarm, _
                EnumAlarmSettingTableVer3.Third_Phase_Rotation_Fail_Alarm, EnumAlarmSettingTableVer3.Sick_Bay_Temparature_Max, _
                EnumAlarmSettingTableVer3.Feeder_Duration_Verificatio_Min, EnumAlarmSettingTableVer3.Water_Stop_After_Feed, _
                EnumAlarmSettingTableVer3.Num_Of_Minutes_To_Overrun_Alarm, EnumAlarmSettingTableVer3.Time_Limit_for_reach_Max_Temp_Alarm
                Return True
        End Select
        Return False
    End Function
    ''' <summary>
    ''' Same lookup as GetValueFromGridByName but returns only column 3, the row number, and throws
    ''' in the same way when no row matches.
    ''' </summary>
    Private Function GetRowNumFromGridByName(ByVal dg_table As datagridTable, ByVal param_name As String, Optional ByVal param_index As Integer = 0) As Object
        Dim param_value As Object = Nothing
        Dim datarow() As DataRow = dg_table.GetDataTable.Select("Column3='" & Replace(param_name, "'", "''") & "'")
        param_value = datarow(param_index)(3)
        Return param_value
    End Function

    ''' <summary>
    ''' Updates the given Sys_Alarm_Setting object with the data provided from the datagridTable object.
    ''' </summary>
    ''' <param name="dg_table">datagridTable object containing cells to read values from for the given Sys_Alarm_Setting object paramaters</param>
    ''' <remarks></remarks>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        ' Reverses the conversion. Each displayed record reads column 1 of the row stored in its
        ' row field, converts by Title, and is written back to the list. A conversion in the same
        ' layout must have run first, since row is otherwise still 0 and every record would read
        ' row 0.
        Try


            With dg_table
                For j As Int16 = 0 To m_listStructAlarmSetting.Count - 1
                    m_objAlarmSettingParameters = m_listStructAlarmSetting(j)
                    ' Non-displayed records were given no row, so they keep their received value.
                    If Not m_listStructAlarmSetting(j).IsDisplay = 1 Then
                        Continue For

                    End If
                    ' Hidden pig-layout types own no grid row, so they are skipped and keep their
                    ' received value.
                    If (m_enumPlatinumType = ControllerType.Pigs_Platinum Or m_enumPlatinumType = ControllerType.Piglets_Platinum) AndAlso IsHiddenInPigsLayout(m_objAlarmSettingParameters.Type) Then
                        Continue For
                    End If
                    Select Case m_objAlarmSettingParameters.Title

                        Case Is = 0
                            Select Case m_listStructAlarmSetting(j).Type
                                Case Is = EnumAlarmSettingTableVer3.NOF_Of_Alarms_Per_Parameter
                                    ' Each branch undoes the conversion applied when the row was
                                    ' built: weight here, pressure next, none for other plain
                                    ' values.
                                    m_objAlarmSettingParameters.Value = WeightToTransmit(dg_table(m_objAlarmSettingParameters.row, 1, -1))
                                Case Is = EnumAlarmSettingTableVer3.Max_Pressure, EnumAlarmSettingTableVer3.Low_Pressure
                                    m_objAlarmSettingParameters.Value = Me.PsiToTransmit(dg_table(m_objAlarmSettingParameters.row, 1, -1))
                                Case Else
                                    m_objAlarmSettingParameters.Value = dg_table(m_objAlarmSettingParameters.row, 1, -1)


                            End Select
                        ' Header rows hold no value, so the record is left as it was.
                        Case Is = 1

                        Case Is = 2

                            ' Combo values are read from the display grid rather than from
                            ' dg_table.
                            m_objAlarmSettingParameters.Value = dg_display.Item(m_objAlarmSettingParameters.row, 1)

                        Case Is = 3
                            ' FromTimeToNum turns the time text back into the stored number.
                            m_objAlarmSettingParameters.Value = FromTimeToNum(dg_table(m_objAlarmSettingParameters.row, 1, -1))

                        Case Is = 4

                            ' Undoes TempToView.
                            m_objAlarmSettingParameters.Value = TempToTransmit(dg_table(m_objAlarmSettingParameters.row, 1, -1))
                        Case Is = 5

                            ' Undoes DiffToView.
                            m_objAlarmSettingParameters.Value = DiffToTransmit(dg_table(m_objAlarmSettingParameters.row, 1, -1))

                    End Select

                    ' Writes the changed copy back; without it the new Value would be lost.
                    m_listStructAlarmSetting(j) = m_objAlarmSettingParameters

                Next

            End With
        Catch ex As Exception
            ' Errors are logged and not rethrown; records updated before the error keep their new
            ' values.
            WriteErrorToFile("AlarmSettingTableVer3", "UpdateStruct", m_intControllerID, 0, ex.ToString, 0, False, "", False)
        End Try
    End Sub
End Class
