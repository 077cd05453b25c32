' Holds the controller's alarm-setting records and moves them between the raw byte buffer, an
' editable two-column grid and back again. TableSize derives the record count, CopyDataForReceive
' parses conv_buf into m_listStructAlarmSetting, and ConvertDataFromStructureToDataTable turns
' each displayed record into a grid row, storing that row number in the record.
' PrepareGridForDisplay then styles rows from the header, combo and decimal lists that the
' conversion filled, so it must run after the conversion. UpdateStruct reads edited cells back
' through the stored row numbers, and CopyDataForTransmit writes every record to conv_buf in the
' order received. Prefill and Solar controllers use a layout that leaves out some parameter types,
' and SkippedInPigLayout keeps conversion and update in step for them.
Imports Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Imports System.Data.SqlClient
Imports System.Data
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports Microsoft.Win32
Imports System.Resources
Imports System.ComponentModel
Imports System.Linq
Imports DalnoMex
Imports SolnoLio
Imports DalnoMex.Utilities
Imports System.Data.OleDb
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.ComponentModel.TypeConverter
Imports System.Security.Cryptography

''' <summary>
''' Each record's Title code chooses how it is shown and edited: 0 plain number, 1 section header, 2
''' combo, 3 time, 4 temperature and 5 difference, as the Select Case branches below treat them.
''' </summary>
Public Class AlarmSettingTableVer4
    Inherits cPlatinumProTable

    ''' <summary>
    ''' Sequential layout with pack 1 lays the fields end to end with no padding, so the size
    ''' measured in InitializeTable is the plain sum of the field sizes.
    ''' </summary>
    <StructLayoutAttribute(LayoutKind.Sequential, charset:=System.Runtime.InteropServices.CharSet.Ansi, pack:=1)>
    Structure AlarmSetting_Struct
        Dim Type As EnumAlarmSettingTableVer4
        Dim Num As Integer
        ''' <summary>
        ''' Every kind of parameter is held as a Single, including combo indexes and encoded times;
        ''' Title decides how it is converted for display.
        ''' </summary>
        Dim Value As Single
        Dim Title As Short
        ''' <summary>
        ''' Only records with IsDisplay = 1 get a grid row; the others keep their received values
        ''' and are still transmitted.
        ''' </summary>
        Dim IsDisplay As Short
        ''' <summary>
        ''' Grid row of this record, set during conversion and used by UpdateStruct to find the
        ''' edited cell; it is never read from or written to the byte buffer.
        ''' </summary>
        Dim row As Byte
    End Structure
    Dim m_objSysAlarmSetting As Sys_Alarm_Setting
    ''' <summary>
    ''' Shared scratch record that every loop over the list overwrites, so its contents mean
    ''' something only within one iteration.
    ''' </summary>
    Dim m_objAlarmSettingParameters As AlarmSetting_Struct
    Dim header_rows As Byte()
    ''' <summary>
    ''' These row lists are filled during conversion and consumed by PrepareGridForDisplay: header
    ''' rows, combo definitions, one-decimal rows and two-decimal rows.
    ''' </summary>
    Dim header_rows_list As New List(Of Integer)
    Dim combo_rows As New List(Of Object)
    Dim Decimal_rows As New List(Of Object)
    Dim LongDecimal_rows As New List(Of Object)
    Private m_intRowIndexForCombo As Integer = 0
    ''' <summary>
    ''' Position counter for header_rows_list; being a field, unlike the local decimal counters, it
    ''' keeps its value from one conversion to the next.
    ''' </summary>
    Private m_intRowIndexForHeader As Integer = 0
    Private m_intRowIndexForDecimal As Integer = 0
    Private Structure combo_def
        Dim grid_row As Integer
        Dim nof_combo_rows As Integer
        Dim type As String
        Dim name As String
    End Structure

    Private m_listIntTypesCount As New List(Of EnumAlarmSettingTableVer4)
    ''' <summary>
    ''' Number of records CopyDataForReceive parses, derived from the total size in the TableSize
    ''' setter.
    ''' </summary>
    Private m_intMaxAlarmsParameter As Integer
    Private Local_Total_Row As Integer
    ''' <summary>
    ''' Records in buffer order; this is also the transmit order, and each entry's row links it to
    ''' its grid row.
    ''' </summary>
    Protected m_listStructAlarmSetting As New List(Of AlarmSetting_Struct)

    ''' <summary>
    ''' Setting m_boolReadTableSizeFromController is what lets the TableSize setter derive the
    ''' record count from the size the controller reports.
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
            ' The count is computed only when a record size exists, so InitializeTable must run
            ' before the size is assigned; otherwise m_intMaxAlarmsParameter keeps its previous
            ' value.
            If m_boolReadTableSizeFromController And m_intRecordSize > 0 Then
                ' Record count is total bytes over bytes per record, for example 200 / 20 = 10
                ' records. "\" truncates, so a partial trailing record is not counted.
                m_intMaxAlarmsParameter = m_intTotalTableDataSize \ m_intRecordSize
            End If
        End Set
    End Property

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        m_objAlarmSettingParameters = New AlarmSetting_Struct
        ' The byte taken off matches row, the last field, which the receive and transmit
        ' converters never touch, so the record size covers only the five transferred fields.
        m_intRecordSize = sizeof(m_objAlarmSettingParameters) - 1
    End Sub

    ''' <summary>
    ''' convert conv_buf to structure AlarmSetting_Struct 
    ''' </summary>
    Protected Overrides Sub CopyDataForReceive()
        Dim byteOffset As Integer
        ' Reading starts at index 1 of conv_buf; CopyDataForTransmit starts at the same index, so
        ' both sides agree on where the first record lies.
        byteOffset = 1
        ' Any conversion failure ends the loop silently, leaving the records parsed before it in
        ' the list.
        Try
            ' Reads m_intMaxAlarmsParameter records; with a count of zero nothing is read.
            For i = 0 To m_intMaxAlarmsParameter - 1
                ' Assigning Nothing to a structure gives it default values, so row starts at 0 and
                ' no field carries over from the previous record.
                m_objAlarmSettingParameters = Nothing
                ' Fields are read in declaration order; CopyDataForTransmit writes them in the
                ' same order, and this sequence must match the byte layout of a record.
                ElementConverterA(conv_buf, m_objAlarmSettingParameters.Type, DataDirection.FromByteArray, byteOffset)
                ElementConverterA(conv_buf, m_objAlarmSettingParameters.Num, DataDirection.FromByteArray, byteOffset)
                ElementConverterA(conv_buf, m_objAlarmSettingParameters.Value, DataDirection.FromByteArray, byteOffset)
                ElementConverterA(conv_buf, m_objAlarmSettingParameters.Title, DataDirection.FromByteArray, byteOffset)
                ElementConverterA(conv_buf, m_objAlarmSettingParameters.IsDisplay, DataDirection.FromByteArray, byteOffset)
                ' Every record is kept, so transmit writes back all of them, in this order.
                m_listStructAlarmSetting.Add(m_objAlarmSettingParameters)
            Next
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' convert structure AlarmSetting_Struct to conv_buf
    ''' </summary>
    Protected Overrides Sub CopyDataForTransmit()
        Dim byteOffset As Integer
        ' Starting at the same offset as receive puts each field back at the byte it came from on
        ' a round trip.
        byteOffset = 1
        Dim i As Byte = 0

        Try
            ' Every record is written, displayed or not, so hidden parameters go back with the
            ' values they arrived with.
            For index = 0 To m_listStructAlarmSetting.Count - 1
                m_objAlarmSettingParameters = m_listStructAlarmSetting(index)

                ElementConverterA(conv_buf, m_objAlarmSettingParameters.Type, DataDirection.ToByteArray, byteOffset)
                ElementConverterA(conv_buf, m_objAlarmSettingParameters.Num, DataDirection.ToByteArray, byteOffset)
                ElementConverterA(conv_buf, m_objAlarmSettingParameters.Value, DataDirection.ToByteArray, byteOffset)
                ElementConverterA(conv_buf, m_objAlarmSettingParameters.Title, DataDirection.ToByteArray, byteOffset)
                ElementConverterA(conv_buf, m_objAlarmSettingParameters.IsDisplay, DataDirection.ToByteArray, byteOffset)
            Next
        Catch ex As Exception
            ' Unlike receive, a failure here is logged and then rethrown, so it reaches the caller
            ' instead of being hidden.
            WriteErrorToFile("NewAlaramSetting", "CopyDataForTransmit", m_intControllerID, 0, ex.ToString, 0, False, "", False)
            Throw
        End Try
    End Sub


    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Dim j As Integer
        ' Column 0 holds the parameter label and column 1 its value; the label column is made
        ' read-only so only values can be edited.
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.Columns.Item(0).ReadOnly = True
        Dim combo_def_value As DalnoMex.combo_def

        ' This first pass turns the value cell of each combo row into a combo box cell before any
        ' option is added to it.
        For i = 0 To combo_rows.Count - 1
            combo_def_value = combo_rows(i)
            dg_display.CellPresentation(combo_def_value.grid_row, 1) = New DataGridViewComboBoxCell() ''define for the datagrid  .grid_row, 1
        Next

        For i = 0 To combo_rows.Count - 1
            combo_def_value = combo_rows(i)
            ' The loop includes nof_combo_rows, so a value of n yields n + 1 options with keys
            ' ending 0 through n; COMBO_NO_YES defined with 1 gives PP_Yes_No0 and PP_Yes_No1.
            For cnt As Integer = 0 To combo_def_value.nof_combo_rows
                ' Option keys use the same prefix and number that the conversion used for the
                ' cell's current text, so the text shown, for example PP_Yes_No1 for a Value of 1,
                ' matches one of the options.
                If combo_def_value.name = "WeekDays" Then
                    ' WeekDays options use the enum name of each index; defined with 7 this looks
                    ' up keys for indexes 0 to 7.
                    dg_display.ComboCellList(combo_def_value.grid_row, 1) = Language(combo_def_value.name & "_" & CType(CByte(cnt), WeekDays).ToString) 'add the combo data options
                ElseIf combo_def_value.name = "COMBO_NO_YES" Then
                    dg_display.ComboCellList(combo_def_value.grid_row, 1) = Language("PP_Yes_No" & cnt)
                ElseIf combo_def_value.name = "Related" Then
                    dg_display.ComboCellList(combo_def_value.grid_row, 1) = Language("PP_Related" & cnt) 'add the combo data options
                ElseIf combo_def_value.name = "PerMinOrHour" Then
                    dg_display.ComboCellList(combo_def_value.grid_row, 1) = Language("PP_PerMinOrHour" & cnt)
                Else
                    dg_display.ComboCellList(combo_def_value.grid_row, 1) = Language(combo_def_value.name & cnt)  'add the combo data options

                End If
            Next
        Next

        ' set the row as header
        For i = 0 To header_rows_list.Count - 1
            ' Rows collected as headers during conversion are styled as section headers here.
            dg_display.SetRowAsHeader(header_rows_list(i), 0)
        Next
        ' Temperature, difference and some numeric rows show one decimal; pressure rows below show
        ' two.
        For i = 0 To Decimal_rows.Count - 1
            dg_display.CellFormat(Decimal_rows(i), 1) = "{0:0.0}"
        Next
        For i = 0 To LongDecimal_rows.Count - 1
            dg_display.CellFormat(LongDecimal_rows(i), 1) = "{0:0.00}"
        Next

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        ' Conversion fills four columns (label, value, parameter key, row number), but only the
        ' first two are displayed, so the key and row number stay hidden.
        m_intTableTotalColumns = 5
        m_intNumberOFColumnsToDisplay = 2
    End Sub

    ''' <summary>
    ''' convert structure AlarmSetting_Struct to datatable dg_table
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        ' Prefill and Solar controllers get the layout that omits some types; every other
        ' controller gets the layout that shows all displayed records.
        Select Case m_enumPlatinumType
            Case ControllerType.PlatinumPrefill, ControllerType.PlatinumSolar
                ConvertDataFromStructureToDataTablePigs(dg_table)

            Case Else
                ConvertDataFromStructureToDataTableAll(dg_table)


        End Select
    End Sub
    ''' <summary>
    ''' Builds the grid for Prefill and Solar controllers, skipping some parameter types entirely,
    ''' and stores each shown record's row number for UpdateStruct.
    ''' </summary>
    Public Sub ConvertDataFromStructureToDataTablePigs(ByRef dg_table As DalnoMex.datagridTable)
        Dim intCounterRow As Integer = 0
        Dim intCounterRowDecimal As Integer = 0
        Dim intLongDecimal As Integer = 0

        Try
            With dg_table
                For I As Short = 0 To m_listStructAlarmSetting.Count - 1
                    m_objAlarmSettingParameters = m_listStructAlarmSetting(I)
                    ' Hidden records get no row and keep the row value they had, which is why
                    ' UpdateStruct checks IsDisplay before reading a cell.
                    If m_listStructAlarmSetting(I).IsDisplay = 1 Then
                        Select Case m_objAlarmSettingParameters.Title
                            Case 0
                                Select Case m_listStructAlarmSetting(I).Type
                                    ' A '#' in the label becomes Num + 1, so Num 0 shows as 1; the
                                    ' key in column 2 gets the same number, which keeps several
                                    ' records of this type apart.
                                    Case EnumAlarmSettingTableVer4.WeightDifferentBetweenScales
                                        dg_table.AddRow()
                                        dg_table(intCounterRow, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString()).ToString().Replace("#", (m_objAlarmSettingParameters.Num + 1).ToString())
                                        dg_table(intCounterRow, 1) = Me.WeightToView(m_listStructAlarmSetting(I).Value, True)

                                        ' In VB, + binds tighter than &, so Num + 1 is added
                                        ' before concatenation; Num 2 gives the key suffix " 3".
                                        dg_table(intCounterRow, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString() & " " & m_objAlarmSettingParameters.Num + 1
                                        dg_table(intCounterRow, 3) = intCounterRow
                                    ' These types add no row in this layout; they must lie inside
                                    ' SkippedInPigLayout's ranges so the row counter does not
                                    ' advance for them.
                                    Case EnumAlarmSettingTableVer4.SourceUnitDifferences, EnumAlarmSettingTableVer4.RoomModulateUnitDifferences, EnumAlarmSettingTableVer4.BoilerDifferences, EnumAlarmSettingTableVer4.WeightsAlarm, EnumAlarmSettingTableVer4.HumiditySetPoint
                                    Case EnumAlarmSettingTableVer4.FrostTemp, EnumAlarmSettingTableVer4.TempChangeRate, EnumAlarmSettingTableVer4.HighTemperature, EnumAlarmSettingTableVer4.TempCoolingSetPoint, EnumAlarmSettingTableVer4.HeatingSetPoint
                                    Case EnumAlarmSettingTableVer4.FlixibleTunnelDuration
                                        dg_table.AddRow()

                                        dg_table(intCounterRow, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString()) & " " & m_objAlarmSettingParameters.Num + 1
                                        dg_table(intCounterRow, 1) = String.Format(CType(m_listStructAlarmSetting(I).Value, String), "0")

                                        dg_table(intCounterRow, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString() & " " & m_objAlarmSettingParameters.Num + 1
                                        dg_table(intCounterRow, 3) = intCounterRow
                                    Case EnumAlarmSettingTableVer4.OutsidePressureHighAlarm, EnumAlarmSettingTableVer4.OutsidePressureLowAlarm
                                        dg_table.AddRow()
                                        Dim strPressString As String = " (BAR)"
                                        ' The unit suffix in the label follows the length-unit
                                        ' setting, which also decides how PsiToView scales the
                                        ' value.
                                        If length_unit = LengthUnits.PSI_INCH Then strPressString = " (PSI)"

                                        dg_table(intCounterRow, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString()) & strPressString
                                        dg_table(intCounterRow, 1) = Me.PsiToView(m_listStructAlarmSetting(I).Value)

                                        dg_table(intCounterRow, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString()
                                        ' Recorded so PrepareGridForDisplay shows pressure with
                                        ' two decimals.
                                        LongDecimal_rows.Insert(increase(intLongDecimal), intCounterRow)
                                        dg_table(intCounterRow, 3) = intCounterRow
                                    Case Else
                                        dg_table.AddRow()

                                        dg_table(intCounterRow, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString())
                                        dg_table(intCounterRow, 1) = String.Format(CType(m_listStructAlarmSetting(I).Value, String), "0")

                                        dg_table(intCounterRow, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString()
                                        dg_table(intCounterRow, 3) = intCounterRow
                                End Select
                            Case 1 'header
                                Select Case m_listStructAlarmSetting(I).Type
                                    ' These header types add no row in this layout and are covered
                                    ' by SkippedInPigLayout's ranges.
                                    Case EnumAlarmSettingTableVer4.OverTime_3, EnumAlarmSettingTableVer4.DeviceCalibrationTemp, EnumAlarmSettingTableVer4.BypassTimer
                                    Case Else
                                        dg_table.AddRow()

                                        ' The header row index is recorded for
                                        ' PrepareGridForDisplay, and its value cell is left empty.
                                        header_rows_list.Insert(increase(m_intRowIndexForHeader), intCounterRow)
                                        dg_table(intCounterRow, 0) = Language("AlarmSetParametersHeader_" & m_objAlarmSettingParameters.Type.ToString())
                                        dg_table(intCounterRow, 1) = ""
                                End Select
                            ' Only the two types handled below add a combo row; the rest,
                            ' including FeederOverFeeding and FeederOverWeighing, add none.
                            Case 2 'combo
                                Select Case m_objAlarmSettingParameters.Type
                                    Case EnumAlarmSettingTableVer4.StartingDayOfExtension
                                        dg_table.AddRow()
                                        dg_table(intCounterRow, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString())
                                        dg_table(intCounterRow, 1) = Language("WeekDays_" & CType(m_objAlarmSettingParameters.Value, WeekDays).ToString)
                                        dg_table(intCounterRow, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                        dg_table(intCounterRow, 3) = intCounterRow
                                        ' With the inclusive option loop, 7 yields eight WeekDays
                                        ' entries, indexes 0 to 7, and the cell text above is one
                                        ' of them.
                                        define_grid_cell_combo(intCounterRow, 7, "WeekDays", combo_rows, Nothing, Nothing)
                                    Case EnumAlarmSettingTableVer4.BypassGreaterThanXHours
                                        dg_table.AddRow()

                                        dg_table(intCounterRow, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString())
                                        ' Value is a Single, so & turns it into text; a Value of 1
                                        ' gives the key ending Combo1, which is the second option
                                        ' defined below.
                                        dg_table(intCounterRow, 1) = Language("AlarmSetting_FeederOffDuringOvertime_Combo" & m_objAlarmSettingParameters.Value)
                                        dg_table(intCounterRow, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                        dg_table(intCounterRow, 3) = intCounterRow
                                        define_grid_cell_combo(intCounterRow, 2, "AlarmSetting_FeederOffDuringOvertime_Combo", combo_rows, Nothing, Nothing)
                                    Case EnumAlarmSettingTableVer4.FeederOverFeeding, EnumAlarmSettingTableVer4.FeederOverWeighing
                                    Case Else

                                End Select
                            Case 3 'time
                                Select Case m_listStructAlarmSetting(I).Type
                                    ' Time types in these ranges add no row in this layout; the
                                    ' ranges rely on the numeric order of the enum.
                                    Case EnumAlarmSettingTableVer4.DeviceCalibrationTime To EnumAlarmSettingTableVer4.Overtime_4, EnumAlarmSettingTableVer4.BypassStartTime To EnumAlarmSettingTableVer4.BypassEndTime
                                    Case Else
                                        dg_table.AddRow()
                                        dg_table(intCounterRow, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString())
                                        ' FromNumToTime produces the text that UpdateStruct turns
                                        ' back into a number with FromTimeToNum.
                                        dg_table(intCounterRow, 1) = FromNumToTime(m_listStructAlarmSetting(I).Value)
                                        dg_table(intCounterRow, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                        dg_table(intCounterRow, 3) = intCounterRow
                                End Select
                            Case 4
                                dg_table.AddRow()

                                dg_table(intCounterRow, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString())
                                ' The second argument is False here but True in the all-records
                                ' layout; both branches are otherwise alike.
                                dg_table(intCounterRow, 1) = TempToView(m_listStructAlarmSetting(I).Value, False)

                                dg_table(intCounterRow, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                Decimal_rows.Insert(increase(intCounterRowDecimal), intCounterRow)
                                dg_table(intCounterRow, 3) = intCounterRow

                            Case 5
                                dg_table.AddRow()

                                dg_table(intCounterRow, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString())
                                ' DiffToView is reversed by DiffToTransmit in UpdateStruct.
                                dg_table(intCounterRow, 1) = DiffToView(m_listStructAlarmSetting(I).Value)

                                dg_table(intCounterRow, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                Decimal_rows.Insert(increase(intCounterRowDecimal), intCounterRow)
                                dg_table(intCounterRow, 3) = intCounterRow
                        End Select
                        ' Types that added no row must fall in SkippedInPigLayout's ranges so the
                        ' counter stays equal to the rows added. Otherwise the next record writes
                        ' one row past the last AddRow. The ranges follow the enum order.
                        If Not SkippedInPigLayout(m_listStructAlarmSetting(I).Type) Then
                            ' The list holds structure copies, so the updated scratch record must
                            ' be stored back for UpdateStruct to see the row number.
                            m_objAlarmSettingParameters.row = intCounterRow
                            m_listStructAlarmSetting(I) = m_objAlarmSettingParameters
                            intCounterRow += 1
                        End If

                    End If

                Next
            End With
            ' The grid's row count equals the rows actually added, given the counter rule above.
            m_intTableTotalRows = intCounterRow
            UpdateHelpArray(dg_table)

        Catch ex As Exception
            ' Failures are logged and swallowed, so rows added before the failure remain in the
            ' grid.
            WriteErrorToFile("NewAlaramSetting", "ConvertDataFromStructureToDataTable", m_intControllerID, 0, ex.ToString, 0, False, "", False)

        End Try

    End Sub

    ''' <summary>
    ''' Builds the grid for controllers other than Prefill and Solar; the row counter advances for
    ''' every displayed record, with no types skipped.
    ''' </summary>
    Public Sub ConvertDataFromStructureToDataTableAll(ByRef dg_table As DalnoMex.datagridTable)
        Dim intCounterRow As Integer = 0
        Dim intCounterRowDecimal As Integer = 0
        Dim intLongDecimal As Integer = 0

        Try
            With dg_table
                For I As Short = 0 To m_listStructAlarmSetting.Count - 1
                    m_objAlarmSettingParameters = m_listStructAlarmSetting(I)

                    If m_listStructAlarmSetting(I).IsDisplay = 1 Then
                        Select Case m_objAlarmSettingParameters.Title
                            Case 0
                                Select Case m_listStructAlarmSetting(I).Type
                                    Case EnumAlarmSettingTableVer4.WeightDifferentBetweenScales
                                        dg_table.AddRow()
                                        dg_table(intCounterRow, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString()).ToString().Replace("#", (m_objAlarmSettingParameters.Num + 1).ToString())
                                        dg_table(intCounterRow, 1) = Me.WeightToView(m_listStructAlarmSetting(I).Value, True)

                                        dg_table(intCounterRow, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString() & " " & m_objAlarmSettingParameters.Num + 1
                                        dg_table(intCounterRow, 3) = intCounterRow
                                    ' In this layout these types are listed as one-decimal rows,
                                    ' while the Pigs layout gives them no row at all.
                                    Case EnumAlarmSettingTableVer4.FrostTemp, EnumAlarmSettingTableVer4.TempChangeRate, EnumAlarmSettingTableVer4.HighTemperature, EnumAlarmSettingTableVer4.TempCoolingSetPoint, EnumAlarmSettingTableVer4.HeatingSetPoint

                                        dg_table.AddRow()
                                        dg_table(intCounterRow, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString())
                                        dg_table(intCounterRow, 1) = String.Format(CType(m_listStructAlarmSetting(I).Value, String), "0:0.0")

                                        dg_table(intCounterRow, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString()
                                        Decimal_rows.Insert(increase(intCounterRowDecimal), intCounterRow)
                                        dg_table(intCounterRow, 3) = intCounterRow

                                    Case EnumAlarmSettingTableVer4.FlixibleTunnelDuration
                                        dg_table.AddRow()

                                        dg_table(intCounterRow, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString()) & " " & m_objAlarmSettingParameters.Num + 1
                                        dg_table(intCounterRow, 1) = String.Format(CType(m_listStructAlarmSetting(I).Value, String), "0")

                                        dg_table(intCounterRow, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString() & " " & m_objAlarmSettingParameters.Num + 1
                                        dg_table(intCounterRow, 3) = intCounterRow
                                    Case EnumAlarmSettingTableVer4.OutsidePressureHighAlarm, EnumAlarmSettingTableVer4.OutsidePressureLowAlarm
                                        dg_table.AddRow()
                                        Dim strPressString As String = " (BAR)"
                                        If length_unit = LengthUnits.PSI_INCH Then strPressString = " (PSI)"

                                        dg_table(intCounterRow, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString()) & strPressString
                                        dg_table(intCounterRow, 1) = PsiToView(m_listStructAlarmSetting(I).Value)

                                        dg_table(intCounterRow, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString()
                                        LongDecimal_rows.Insert(increase(intLongDecimal), intCounterRow)
                                        dg_table(intCounterRow, 3) = intCounterRow
                                    Case Else
                                        dg_table.AddRow()

                                        dg_table(intCounterRow, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString())
                                        dg_table(intCounterRow, 1) = String.Format(CType(m_listStructAlarmSetting(I).Value, String), "0")
                                        dg_table(intCounterRow, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString()
                                        dg_table(intCounterRow, 3) = intCounterRow
                                End Select

                            ' Every header type gets a row here, with no exclusions.
                            Case 1
                                dg_table.AddRow()
                                header_rows_list.Insert(increase(m_intRowIndexForHeader), intCounterRow)
                                dg_table(intCounterRow, 0) = Language("AlarmSetParametersHeader_" & m_objAlarmSettingParameters.Type.ToString())
                                dg_table(intCounterRow, 1) = ""

                            Case 2
                                Select Case m_objAlarmSettingParameters.Type
                                    Case EnumAlarmSettingTableVer4.StartingDayOfExtension
                                        dg_table.AddRow()
                                        dg_table(intCounterRow, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString())
                                        dg_table(intCounterRow, 1) = Language("WeekDays_" & CType(m_objAlarmSettingParameters.Value, WeekDays).ToString)
                                        dg_table(intCounterRow, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                        dg_table(intCounterRow, 3) = intCounterRow
                                        define_grid_cell_combo(intCounterRow, 7, "WeekDays", combo_rows, Nothing, Nothing)
                                    ' These yes/no rows are defined with 1, giving two options,
                                    ' PP_Yes_No0 and PP_Yes_No1.
                                    Case EnumAlarmSettingTableVer4.FeederOverFeeding, EnumAlarmSettingTableVer4.FeederOverWeighing
                                        dg_table.AddRow()
                                        dg_table(intCounterRow, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString())
                                        dg_table(intCounterRow, 1) = Language("PP_Yes_No" & m_objAlarmSettingParameters.Value)
                                        ' CStr of an enum gives its numeric value, so the key in
                                        ' this column is the number, not the name used by the
                                        ' other rows; lookups by key for these rows must use the
                                        ' number.
                                        dg_table(intCounterRow, 2) = "AlarmSetParameters_" & CStr(m_objAlarmSettingParameters.Type)
                                        dg_table(intCounterRow, 3) = intCounterRow
                                        define_grid_cell_combo(intCounterRow, 1, "COMBO_NO_YES", combo_rows, Nothing, Nothing)
                                    ' Defined with 2, giving three options, PP_Related0 to
                                    ' PP_Related2.
                                    Case EnumAlarmSettingTableVer4.BypassGreaterThanXHours, EnumAlarmSettingTableVer4.SlickExtension_2
                                        dg_table.AddRow()
                                        dg_table(intCounterRow, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString())
                                        dg_table(intCounterRow, 1) = Language("PP_Related" & m_objAlarmSettingParameters.Value)
                                        dg_table(intCounterRow, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                        dg_table(intCounterRow, 3) = intCounterRow

                                        'set the combo config according to the current information
                                        define_grid_cell_combo(intCounterRow, 2, "Related", combo_rows, Nothing, Nothing)
                                    ' Defined with 1, giving two options, PP_PerMinOrHour0 and
                                    ' PP_PerMinOrHour1.
                                    Case EnumAlarmSettingTableVer4.OverloadAdjustmentAndTransferWeightAlarm
                                        dg_table.AddRow()
                                        dg_table(intCounterRow, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString())
                                        dg_table(intCounterRow, 1) = Language("PP_PerMinOrHour" & m_objAlarmSettingParameters.Value)
                                        dg_table(intCounterRow, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                        dg_table(intCounterRow, 3) = intCounterRow
                                        define_grid_cell_combo(intCounterRow, 1, "PerMinOrHour", combo_rows, Nothing, Nothing)
                                End Select
                            Case 3
                                dg_table.AddRow()

                                dg_table(intCounterRow, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString())
                                dg_table(intCounterRow, 1) = FromNumToTime(m_listStructAlarmSetting(I).Value)

                                dg_table(intCounterRow, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                dg_table(intCounterRow, 3) = intCounterRow

                            Case 4
                                dg_table.AddRow()

                                dg_table(intCounterRow, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString())
                                dg_table(intCounterRow, 1) = TempToView(m_listStructAlarmSetting(I).Value, True)

                                dg_table(intCounterRow, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                Decimal_rows.Insert(increase(intCounterRowDecimal), intCounterRow)
                                dg_table(intCounterRow, 3) = intCounterRow
                            Case 5
                                dg_table.AddRow()

                                dg_table(intCounterRow, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString())
                                dg_table(intCounterRow, 1) = DiffToView(m_listStructAlarmSetting(I).Value)

                                dg_table(intCounterRow, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                Decimal_rows.Insert(increase(intCounterRowDecimal), intCounterRow)
                                dg_table(intCounterRow, 3) = intCounterRow
                        End Select

                        ' The counter advances for each displayed record, so each must add exactly
                        ' one row above; a Title outside 0 to 5 or a combo type not listed adds
                        ' none, and the next record then writes to a row that was never added.
                        m_objAlarmSettingParameters.row = intCounterRow
                        m_listStructAlarmSetting(I) = m_objAlarmSettingParameters
                        intCounterRow += 1
                    End If
                Next
            End With
            m_intTableTotalRows = intCounterRow
            UpdateHelpArray(dg_table)

        Catch ex As Exception
            WriteErrorToFile("NewAlaramSetting", "ConvertDataFromStructureToDataTable", m_intControllerID, 0, ex.ToString, 0, False, "", False)

        End Try

    End Sub

    ''' <summary>
    ''' Matches one element against SearchedValue: strings ignoring case, combo definitions by
    ''' grid_row, anything else with the = operator; all three comparisons are late bound because s
    ''' is Object.
    ''' </summary>
    Private Function FindValueIndexInArray(ByVal s As Object) As Boolean
        Select Case s.GetType.Name
            Case "String"
                If s.ToLower = SearchedValue.ToLower Then Return True
            Case "combo_def"
                ' The type is matched by its simple name, so the cast expects the DalnoMex
                ' combo_def.
                If CType(s, DalnoMex.combo_def).grid_row = SearchedValue Then Return True
            Case Else
                If s = SearchedValue Then Return True
        End Select
        Return False
    End Function

    Private Function GetValueFromGridByName(ByVal dg_table As datagridTable, ByVal param_name As String, Optional ByVal param_index As Integer = 0, Optional ByRef param_row_number As Integer = 0) As Object
        Dim res As Object = Nothing
        ' Doubling single quotes makes a name such as a'b appear as 'a''b' in the filter, so it is
        ' matched literally instead of ending the string.
        Dim rr As DataRow() = dg_table.GetDataTable.Select("Column3='" & Replace(param_name, "'", "''") & "'")
        ' param_index picks among rows sharing a key; with fewer than param_index + 1 matches,
        ' indexing the array throws.
        res = rr(param_index)(1)
        param_row_number = rr(param_index)(3)  ' we return also the row, as it is the unique way to know the row (unlike the column number)
        Return res
    End Function
    ''' <summary>
    ''' Same lookup as GetValueFromGridByName but returns only the stored row number; it fails the
    ''' same way when there is no match.
    ''' </summary>
    Private Function GetRowNumFromGridByName(ByVal dg_table As datagridTable, ByVal param_name As String, Optional ByVal param_index As Integer = 0) As Object
        Dim res As Object = Nothing
        Dim rr As DataRow() = dg_table.GetDataTable.Select("Column3='" & Replace(param_name, "'", "''") & "'")
        res = rr(param_index)(3)
        Return res
    End Function

    ''' <summary>
    ''' Returns True only for Prefill and Solar controllers and only for types in the listed enum
    ''' ranges; those are the types the Pigs conversion gives no row.
    ''' </summary>
    Private Function SkippedInPigLayout(ByVal type As EnumAlarmSettingTableVer4) As Boolean
        If m_enumPlatinumType <> ControllerType.PlatinumPrefill AndAlso m_enumPlatinumType <> ControllerType.PlatinumSolar Then Return False
        Select Case type
            ' The ranges depend on the numeric order of EnumAlarmSettingTableVer4, so reordering
            ' the enum changes which types are skipped.
            Case EnumAlarmSettingTableVer4.OverTime_3 To EnumAlarmSettingTableVer4.HeatingSetPoint, EnumAlarmSettingTableVer4.HumiditySetPoint To EnumAlarmSettingTableVer4.BypassEndTime
                Return True
        End Select
        Return False
    End Function

    ''' <summary>
    ''' Reads edited grid values back into the records, using the row number the conversion stored
    ''' in each one, so it must run after ConvertDataFromStructureToDataTable.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Try
            With dg_table
                For index_struct As Short = 0 To m_listStructAlarmSetting.Count - 1
                    m_objAlarmSettingParameters = m_listStructAlarmSetting(index_struct)
                    ' Skipped records never had row set in the Pigs layout; without this check
                    ' they would read some other record's cell.
                    If m_listStructAlarmSetting(index_struct).IsDisplay = 1 AndAlso Not SkippedInPigLayout(m_objAlarmSettingParameters.Type) Then
                        Select Case m_objAlarmSettingParameters.Title

                            Case 0
                                Select Case m_listStructAlarmSetting(index_struct).Type
                                    Case EnumAlarmSettingTableVer4.WeightDifferentBetweenScales
                                        ' The cell is parsed as a Single and converted back from
                                        ' display units, reversing WeightToView.
                                        m_objAlarmSettingParameters.Value = WeightToTransmit(CSng(dg_table(CInt(m_objAlarmSettingParameters.row), 1))) ' display is float
                                    Case EnumAlarmSettingTableVer4.OutsidePressureHighAlarm, EnumAlarmSettingTableVer4.OutsidePressureLowAlarm
                                        m_objAlarmSettingParameters.Value = PsiToTransmit(CSng(dg_table(CInt(m_objAlarmSettingParameters.row), 1))) ' display is float
                                    Case Else
                                        m_objAlarmSettingParameters.Value = CSng(dg_table(CInt(m_objAlarmSettingParameters.row), 1)) ' display is float
                                End Select
                            Case 1 'header
                            Case 2 'combo
                                ' Combo values are taken from the display grid rather than from
                                ' dg_table.
                                m_objAlarmSettingParameters.Value = dg_display.Item(CInt(m_objAlarmSettingParameters.row), 1)
                            Case 3 'time
                                ' FromTimeToNum reverses the FromNumToTime text written during
                                ' conversion.
                                m_objAlarmSettingParameters.Value = FromTimeToNum(CStr(dg_table(CInt(m_objAlarmSettingParameters.row), 1)))
                            Case 4
                                m_objAlarmSettingParameters.Value = TempToTransmit(CSng(dg_table(CInt(m_objAlarmSettingParameters.row), 1)))

                            Case 5
                                m_objAlarmSettingParameters.Value = DiffToTransmit(CSng(dg_table(CInt(m_objAlarmSettingParameters.row), 1)))

                        End Select

                    End If
                    ' Every record is stored back, and hidden and skipped ones unchanged, so the
                    ' list stays complete for CopyDataForTransmit.
                    m_listStructAlarmSetting(index_struct) = m_objAlarmSettingParameters
                Next
            End With
        Catch ex As Exception
            ' Errors are logged and swallowed; records updated before the failure keep their new
            ' values.
            WriteErrorToFile("NewAlaramSetting", "UpdateStruct", m_intControllerID, 0, ex.ToString, 0, False, "", False)

        End Try

    End Sub


End Class
