' Shows a controller's alarm-setting table as a two-column grid and writes the user's edits back
' for sending. Received bytes are unpacked into a list of AlarmSetting_Struct records.
' ConvertDataFromStructureToDataTableLayers turns each displayed record into one grid row, stores
' that row in the record, and fills the header, combo and decimal row lists. PrepareGridForDisplay
' styles the grid from those lists, so it must run after the conversion. UpdateStruct reads edited
' cells back through each stored row, undoing the unit conversions. CopyDataForTransmit then packs
' every record, shown or hidden, in the same field order used on receive.
Imports System.Windows.Forms
Imports DevicesGroupsManager
Imports DalnoMex
Public Class AlarmSettingTableVer6Layers

    Inherits cPlatinumProTable


    ''' <summary>
    ''' This holds every record, in received order; only those with IsDisplay = 1 are shown. It is
    ''' also the set that is transmitted.
    ''' </summary>
    Protected m_listStructAlarmSetting As New List(Of AlarmSetting_Struct)
    Dim m_objSysAlarmSetting As Sys_Alarm_Setting
    ''' <summary>
    ''' Scratch record reused by every method; because the structure is a value type, each method
    ''' that changes it must assign it back into the list.
    ''' </summary>
    Private m_objAlarmSettingParameters As AlarmSetting_Struct
    Dim header_rows As Byte()

    ''' <summary>
    ''' Grid rows that PrepareGridForDisplay turns into header rows; filled only for
    ''' AlarmSetParametersHeader records during the conversion.
    ''' </summary>
    Dim header_rows_list As New List(Of Integer)
    ''' <summary>
    ''' Combo definitions added by Utilities.define_grid_cell_combo during the conversion and read
    ''' back as DalnoMex.combo_def in PrepareGridForDisplay.
    ''' </summary>
    Dim combo_rows As New List(Of Object)
    ''' <summary>
    ''' Grid rows shown with one decimal place: temperatures, differentials and the four delay and
    ''' wait second types.
    ''' </summary>
    Dim Decimal_rows As New List(Of Object)
    ''' <summary>
    ''' Grid rows shown with two decimal places, used for the pressure rows in BAR or PSI.
    ''' </summary>
    Dim LongDecimal_rows As New List(Of Object)
    Dim m_intRowIndexForCombo As Integer = 0
    ''' <summary>
    ''' Running insert position for header_rows_list; it is a field, so it is not reset between
    ''' conversions.
    ''' </summary>
    Dim m_intRowIndexForHeader As Integer = 0
    Dim m_intRowIndexForDecimal As Integer = 0
    Dim m_listIntTypesCount As New List(Of EnumAlarmSettingTableVer6_Layers)
    ''' <summary>
    ''' Number of records CopyDataForReceive reads. Only the TableSize setter assigns it, so it
    ''' stays zero until that setter runs with a positive record size.
    ''' </summary>
    Dim m_intMaxAlarmsParameter As Integer
    Dim Local_Total_Row As Integer
    ''' <summary>
    ''' Sets up the table so that its size is taken from the controller and the grid hides its
    ''' column headers.
    ''' </summary>
    Public Sub New()

        m_intTableCommandID = 59
        _ShowColumnsHeader = False
        enable_send_to = True

        ' The TableSize setter derives the record count only while this flag is set.
        m_boolReadTableSizeFromController = True

    End Sub
    Public Overrides Property TableSize As Integer
        Get
            Return MyBase.TableSize
        End Get
        Set(ByVal value As Integer)
            ' The total is stored on every assignment, even when the record count cannot yet be
            ' derived.
            m_intTotalTableDataSize = value
            If m_boolReadTableSizeFromController And m_intRecordSize > 0 Then

                ' Integer division drops any trailing partial record: with a record size of 12, a
                ' total of 125 bytes gives 10 records. If this runs before InitializeTable has set
                ' m_intRecordSize, the count is left unchanged.
                m_intMaxAlarmsParameter = (m_intTotalTableDataSize \ m_intRecordSize)
            End If
        End Set
    End Property
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object,
                                           Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)


        m_objAlarmSettingParameters = New AlarmSetting_Struct


        ' The record size must be set here before TableSize is assigned, or the setter above
        ' cannot derive the record count.
        m_intRecordSize = Utilities.sizeof(m_objAlarmSettingParameters) - 1

    End Sub
    Protected Overrides Sub CopyDataForReceive()

        'Note: This function can be moved to the ancestor class cPlatinumProTable

        Dim VarTempIndexer As Integer = 1

        Try


            ' Runs m_intMaxAlarmsParameter times, so with a count of zero nothing is read and the
            ' list stays as it was.
            For Entry As Integer = 0 To m_intMaxAlarmsParameter - 1

                m_objAlarmSettingParameters = New AlarmSetting_Struct

                ' The shared indexer starts at 1 and is passed to each conversion in turn. The
                ' order Type, Num, Value, Title, IsDisplay therefore fixes the byte layout and
                ' must match CopyDataForTransmit. The row field is never transferred.
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Type, DataDirection.Receive, VarTempIndexer)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Num, DataDirection.Receive, VarTempIndexer)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Value, DataDirection.Receive, VarTempIndexer)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Title, DataDirection.Receive, VarTempIndexer)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.IsDisplay, DataDirection.Receive, VarTempIndexer)

                ' Every record is kept. Hidden records never reach the grid, and
                ' CopyDataForTransmit sends them back unchanged.
                m_listStructAlarmSetting.Add(m_objAlarmSettingParameters)


            Next

            VarTempIndexer = 67

        Catch ex As Exception

        End Try

    End Sub
    Protected Overrides Sub CopyDataForTransmit()

        Dim VarTempIndexer As Integer = 1

        Dim tempcount As Byte = 0

        Try


            ' Packs every record in list order, including hidden ones, so the controller gets back
            ' as many records as were received.
            For Entry As Integer = 0 To m_listStructAlarmSetting.Count - 1

                m_objAlarmSettingParameters = m_listStructAlarmSetting(Entry)

                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Type, DataDirection.Transmit, VarTempIndexer)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Num, DataDirection.Transmit, VarTempIndexer)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Value, DataDirection.Transmit, VarTempIndexer)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Title, DataDirection.Transmit, VarTempIndexer)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.IsDisplay, DataDirection.Transmit, VarTempIndexer)

            Next

        Catch ex As Exception

        End Try

    End Sub
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        'Note: This function can be moved to the ancestor class cPlatinumProTable 
        '(This is a crucial step to merge 2 projects (Platinum and Platinum2), with asap_implementation) 

        Dim VarTempIndexer As Integer
        Dim def As DalnoMex.combo_def

        ' Column 0 holds the translated label and is read-only; column 1 holds the editable value.
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        ' Every combo row first gets a combo-box cell; its item list is filled in the next loop,
        ' once all the cells exist.
        For VarTempIndexer = 0 To combo_rows.Count - 1

            def = combo_rows(VarTempIndexer)
            dg_display.CellPresentation(def.grid_row, 1) = New DataGridViewComboBoxCell

        Next

        For VarTempIndexer = 0 To combo_rows.Count - 1

            def = combo_rows(VarTempIndexer)
            ' The loop bound is inclusive, so a definition with nof_combo_rows = 2 adds three
            ' items, for j = 0, 1 and 2. These indexes match the Value numbers that the conversion
            ' appends to the same language keys, for example "PP_Yes_No1".
            For j As Integer = 0 To def.nof_combo_rows Step 1

                If def.name = "WeekDays" Then

                    ' For the WeekDays list each index is cast to the WeekDays enum, and its name
                    ' forms the key, as "WeekDays_" plus the enum name.
                    dg_display.ComboCellList(def.grid_row, 1) = Language(def.name & "_" & CType(j, WeekDays).ToString)

                ElseIf def.name = "COMBO_NO_YES" Then
                    dg_display.ComboCellList(def.grid_row, 1) = Language("PP_Yes_No" & j)
                ElseIf def.name = "Related" Then
                    dg_display.ComboCellList(def.grid_row, 1) = Language("PP_Related" & j)
                ElseIf def.name = "PerMinOrHour" Then
                    dg_display.ComboCellList(def.grid_row, 1) = Language("PP_PerMinOrHour" & j)
                Else
                    dg_display.ComboCellList(def.grid_row, 1) = Language(def.name & j)
                End If

            Next

        Next

        For VarTempIndexer = 0 To header_rows_list.Count - 1

            dg_display.SetRowAsHeader(header_rows_list(VarTempIndexer), 0)

        Next

        For VarTempIndexer = 0 To Decimal_rows.Count - 1

            ' One decimal place: a value of 3.14159 is shown as 3.1.
            dg_display.CellFormat(Decimal_rows(VarTempIndexer), 1) = "{0:0.0}"

        Next

        For VarTempIndexer = 0 To LongDecimal_rows.Count - 1

            ' Two decimal places: a value of 3.14159 is shown as 3.14.
            dg_display.CellFormat(LongDecimal_rows(VarTempIndexer), 1) = "{0:0.00}"

        Next


        Return True

    End Function

    Public Overrides Sub SetRowsAndColsNum()

        ' Five columns are kept but only the first two are shown. Index 2 holds the lookup key and
        ' index 3 holds the row number, written by the conversion.
        m_intTableTotalColumns = 5
        m_intNumberOFColumnsToDisplay = 2

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        ' Delegates to the public layers conversion so callers can also reach it directly.
        ConvertDataFromStructureToDataTableLayers(dg_table)
    End Sub

    ''' <summary>
    ''' Builds one grid row per record whose IsDisplay is 1. Title picks the category and Type picks
    ''' the formatting within it. Along the way it fills the header, combo and decimal lists that
    ''' PrepareGridForDisplay reads, and records each record's grid row for UpdateStruct.
    ''' </summary>
    Public Sub ConvertDataFromStructureToDataTableLayers(ByRef dg_table As datagridTable)

        ' This local hides the field of the same name, so only the local counter advances here.
        Dim Local_Total_Row = 0
        Dim intIncreaseLongDecimalRows As Integer = 0
        Dim intIncreaseDecimalRows As Integer = 0
        Try

            With dg_table

                ' Records are visited in received order, so grid order follows the controller's
                ' record order, not any sort on Type or Title.
                For Entry As Short = 0 To m_listStructAlarmSetting.Count - 1

                    m_objAlarmSettingParameters = m_listStructAlarmSetting(Entry)

                    If m_listStructAlarmSetting(Entry).IsDisplay = 1 Then

                        Select Case m_objAlarmSettingParameters.Title


                            Case EnumAlarmSettingTableVer6.AlarmSetParameters

                                Select Case m_listStructAlarmSetting(Entry).Type

                                    Case EnumAlarmSettingTableVer6_Layers.MaxQlitTemp
                                        dg_table.AddRow()
                                        ' The translated text contains "#", which is replaced by
                                        ' the one-based Num: Num = 2 shows "3".
                                        dg_table(Local_Total_Row, 0, -1) = (Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)).ToString.Replace("#", (m_objAlarmSettingParameters.Num + 1).ToString)
                                        dg_table(Local_Total_Row, 1, -1) = WeightToView(m_listStructAlarmSetting(Entry).Value, True)
                                        ' In VB, + binds tighter than &, so Num + 1 is added
                                        ' before concatenation. Num = 2 gives a key ending in "
                                        ' 3", not " 21". The number suffix keeps several
                                        ' MaxQlitTemp rows apart for lookups by name.
                                        dg_table(Local_Total_Row, 2, -1) = ("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString & " " & m_objAlarmSettingParameters.Num + 1)
                                        dg_table(Local_Total_Row, 3, -1) = Local_Total_Row
                                        Exit Select
                                    Case EnumAlarmSettingTableVer6_Layers.MinQlitTemp

                                        dg_table.AddRow()
                                        dg_table(Local_Total_Row, 0, -1) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                        dg_table(Local_Total_Row, 1, -1) = WeightToView(m_listStructAlarmSetting(Entry).Value, True)
                                        dg_table(Local_Total_Row, 2, -1) = ("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                        dg_table(Local_Total_Row, 3, -1) = Local_Total_Row
                                        Exit Select
                                    Case EnumAlarmSettingTableVer6_Layers.AlarmInvertProtectionTimeResetShowHasImportant

                                        dg_table.AddRow()
                                        ' Here the one-based number is appended after a space
                                        ' instead of replacing a placeholder.
                                        dg_table(Local_Total_Row, 0, -1) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString) & " " & (m_objAlarmSettingParameters.Num + 1)
                                        dg_table(Local_Total_Row, 1, -1) = String.Format((m_listStructAlarmSetting(Entry).Value), "0")
                                        dg_table(Local_Total_Row, 2, -1) = ("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString & " " & m_objAlarmSettingParameters.Num + 1)
                                        dg_table(Local_Total_Row, 3, -1) = Local_Total_Row
                                        Exit Select
                                    Case EnumAlarmSettingTableVer6_Layers.ComprErrorDelaySD,
                                        EnumAlarmSettingTableVer6_Layers.ComprErrorWaitSD,
                                        EnumAlarmSettingTableVer6_Layers.EnviorStopWaitingSeconds,
                                        EnumAlarmSettingTableVer6_Layers.EnviorStopDelaySeconds

                                        dg_table.AddRow()
                                        dg_table(Local_Total_Row, 0, -1) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                        dg_table(Local_Total_Row, 1, -1) = String.Format((m_listStructAlarmSetting(Entry).Value), "0:0.0")
                                        dg_table(Local_Total_Row, 2, -1) = ("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                        ' Marks the row for one-decimal display; the insert
                                        ' position comes from Utilities.increase on a counter that
                                        ' starts at zero on each call.
                                        Decimal_rows.Insert(Utilities.increase(intIncreaseDecimalRows), Local_Total_Row)
                                        dg_table(Local_Total_Row, 3, -1) = Local_Total_Row
                                        Exit Select
                                    Case EnumAlarmSettingTableVer6_Layers.MAXPressure,
                                        EnumAlarmSettingTableVer6_Layers.LowPressure,
                                        EnumAlarmSettingTableVer6_Layers.LLP
                                        dg_table.AddRow()
                                        ' The unit suffix is added to the label only; the value
                                        ' itself is converted by PsiToView.
                                        Dim LongDecimal_rows_Name = " (BAR)"
                                        If Me.length_unit = LengthUnits.PSI Then
                                            LongDecimal_rows_Name = " (PSI)"
                                        End If
                                        dg_table(Local_Total_Row, 0, -1) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString) & LongDecimal_rows_Name
                                        dg_table(Local_Total_Row, 1, -1) = PsiToView(m_listStructAlarmSetting(Entry).Value)
                                        dg_table(Local_Total_Row, 2, -1) = ("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                        LongDecimal_rows.Insert(Utilities.increase(intIncreaseLongDecimalRows), Local_Total_Row)
                                        dg_table(Local_Total_Row, 3, -1) = Local_Total_Row

                                        Exit Select
                                    Case Else

                                        dg_table.AddRow()
                                        dg_table(Local_Total_Row, 0, -1) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                        dg_table(Local_Total_Row, 1, -1) = String.Format((m_listStructAlarmSetting(Entry).Value), "0")
                                        dg_table(Local_Total_Row, 2, -1) = ("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                        dg_table(Local_Total_Row, 3, -1) = Local_Total_Row
                                        Exit Select

                                End Select

                            Case EnumAlarmSettingTableVer6.AlarmSetParametersHeader

                                dg_table.AddRow()
                                ' Header rows get only a label and an empty value. Columns 2 and 3
                                ' stay unset, so the name lookups never find them, and
                                ' UpdateStruct skips them.
                                header_rows_list.Insert(Utilities.increase(m_intRowIndexForHeader), Local_Total_Row)
                                dg_table(Local_Total_Row, 0, -1) = Language("AlarmSetParametersHeader_" & m_objAlarmSettingParameters.Type.ToString)
                                dg_table(Local_Total_Row, 1, -1) = ""


                            Case EnumAlarmSettingTableVer6.AlarmSetCombo

                                Select Case m_objAlarmSettingParameters.Type

                                    Case EnumAlarmSettingTableVer6_Layers.SensorsWorkConditions
                                        dg_table.AddRow()
                                        dg_table(Local_Total_Row, 0, -1) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                        ' Value is cast to the WeekDays enum, so the cell text
                                        ' matches one of the items PrepareGridForDisplay builds
                                        ' from the same keys.
                                        dg_table(Local_Total_Row, 1, -1) = Language("WeekDays_" & CType(m_objAlarmSettingParameters.Value, WeekDays).ToString)
                                        dg_table(Local_Total_Row, 2, -1) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                        dg_table(Local_Total_Row, 3, -1) = Local_Total_Row
                                        ' Registers the row as a "WeekDays" combo;
                                        ' PrepareGridForDisplay dispatches on that name when
                                        ' filling the items.
                                        Utilities.define_grid_cell_combo(Local_Total_Row, 7, "WeekDays", combo_rows, Nothing, Nothing)

                                    Case EnumAlarmSettingTableVer6_Layers.DefroEnableAlarm,
                                                                             EnumAlarmSettingTableVer6_Layers.EnviorStopSCHelp,
                                                                             EnumAlarmSettingTableVer6_Layers.DefroDependOnFanSpeed


                                        dg_table.AddRow()
                                        dg_table(Local_Total_Row, 0, -1) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                        ' The cell text uses the same "PP_Related" key plus the
                                        ' index that PrepareGridForDisplay uses for the items.
                                        dg_table(Local_Total_Row, 1, -1) = Language("PP_Related" & m_objAlarmSettingParameters.Value)
                                        dg_table(Local_Total_Row, 2, -1) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                        dg_table(Local_Total_Row, 3, -1) = Local_Total_Row
                                        Utilities.define_grid_cell_combo(Local_Total_Row, 2, "Related", combo_rows, Nothing, Nothing)

                                    Case EnumAlarmSettingTableVer6_Layers.HeadErrorLegC,
                                           EnumAlarmSettingTableVer6_Layers.HeadErrorActuatorControl,
                                           EnumAlarmSettingTableVer6_Layers.SuctErrOpenDoor,
                                           EnumAlarmSettingTableVer6_Layers.SuctErrTempLinkage,
                                           EnumAlarmSettingTableVer6_Layers.LowPressureScrollValve


                                        dg_table.AddRow()
                                        dg_table(Local_Total_Row, 0, -1) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                        dg_table(Local_Total_Row, 1, -1) = Language("PP_Yes_No" & m_objAlarmSettingParameters.Value)
                                        dg_table(Local_Total_Row, 2, -1) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                        dg_table(Local_Total_Row, 3, -1) = Local_Total_Row
                                        ' Yes/No rows are registered under "COMBO_NO_YES", which
                                        ' PrepareGridForDisplay maps to the "PP_Yes_No" keys.
                                        Utilities.define_grid_cell_combo(Local_Total_Row, 1, "COMBO_NO_YES", combo_rows, Nothing, Nothing)

                                    Case EnumAlarmSettingTableVer6_Layers.DefroEndPerMinOrHour
                                        dg_table.AddRow()
                                        dg_table(Local_Total_Row, 0, -1) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                        dg_table(Local_Total_Row, 1, -1) = Language("PP_PerMinOrHour" & m_objAlarmSettingParameters.Value)
                                        dg_table(Local_Total_Row, 2, -1) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                        dg_table(Local_Total_Row, 3, -1) = Local_Total_Row
                                        Utilities.define_grid_cell_combo(Local_Total_Row, 1, "PerMinOrHour", combo_rows, Nothing, Nothing)

                                End Select

                            Case EnumAlarmSettingTableVer6.AlarmSetTimer
                                Select Case m_objAlarmSettingParameters.Type


                                    Case EnumAlarmSettingTableVer6_Layers.AlarmTempControlPIDTime,
                                         EnumAlarmSettingTableVer6_Layers.AlarmPresControlPIDTime

                                        ' On any other controller type no row is added, so these
                                        ' two timers stay hidden and keep their received values.
                                        Select Case m_enumPlatinumType
                                            Case ControllerType.PLATINUM_R32
                                                dg_table.AddRow()
                                                dg_table(Local_Total_Row, 0, -1) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                                ' The stored number is shown as time text;
                                                ' UpdateStruct turns the edited text back with
                                                ' Utilities.FromTimeToNum.
                                                dg_table(Local_Total_Row, 1, -1) = Utilities.FromNumToTime(m_listStructAlarmSetting(Entry).Value)
                                                dg_table(Local_Total_Row, 2, -1) = ("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                                dg_table(Local_Total_Row, 3, -1) = Local_Total_Row
                                        End Select

                                    Case Else
                                        dg_table.AddRow()
                                        dg_table(Local_Total_Row, 0, -1) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                        dg_table(Local_Total_Row, 1, -1) = Utilities.FromNumToTime(m_listStructAlarmSetting(Entry).Value)
                                        dg_table(Local_Total_Row, 2, -1) = ("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                        dg_table(Local_Total_Row, 3, -1) = Local_Total_Row

                                End Select

                            Case EnumAlarmSettingTableVer6.AlarmSetTemperature

                                dg_table.AddRow()
                                dg_table(Local_Total_Row, 0, -1) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                ' Temperatures are converted for display by TempToView and shown
                                ' with one decimal place.
                                dg_table(Local_Total_Row, 1, -1) = TempToView(m_listStructAlarmSetting(Entry).Value, True)
                                dg_table(Local_Total_Row, 2, -1) = ("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                Decimal_rows.Insert(Utilities.increase(intIncreaseDecimalRows), Local_Total_Row)
                                dg_table(Local_Total_Row, 3, -1) = Local_Total_Row

                            Case EnumAlarmSettingTableVer6.AlarmSetDifferential

                                dg_table.AddRow()
                                dg_table(Local_Total_Row, 0, -1) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                ' Differentials go through DiffToView; UpdateStruct reverses this
                                ' with DiffToTransmit.
                                dg_table(Local_Total_Row, 1, -1) = DiffToView(m_listStructAlarmSetting(Entry).Value)
                                dg_table(Local_Total_Row, 2, -1) = ("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                Decimal_rows.Insert(Utilities.increase(intIncreaseDecimalRows), Local_Total_Row)
                                dg_table(Local_Total_Row, 3, -1) = Local_Total_Row

                        End Select

                        ' AlarmSetting_Struct is a value type, so row is set on a copy, and the
                        ' next line must store the copy back or the grid position is lost. row is
                        ' a Byte: grid row 256 or higher overflows and ends in the catch below.
                        ' The counter advances once for each row added, headers included.
                        If dg_table.GetDataTable.Rows.Count > Local_Total_Row Then
                            ' When a case added no row (a PID timer on another controller, an
                            ' unlisted combo type or an unknown Title), Rows.Count equals the
                            ' counter. The record then keeps its old row, and the next row added
                            ' reuses this index.
                            m_objAlarmSettingParameters.row = Local_Total_Row  'real row in the grid of this structure 
                            m_listStructAlarmSetting(Entry) = m_objAlarmSettingParameters
                            Local_Total_Row += 1
                        End If

                    End If

                Next
            End With

            ' The total counts every added row, header rows included.
            m_intTableTotalRows = Local_Total_Row

            ' Runs only after all rows exist, so it sees the final grid.
            UpdateHelpArray(dg_table)

        Catch ex As Exception
            ' On any error the grid is left with the rows built so far, and the details go to the
            ' error file.
            Utilities.WriteErrorToFile("NewAlaramSetting", "ConvertDataFromStructureToDataTable", m_intControllerID, 0, ex.ToString, 0, False, "", False)
        End Try

    End Sub

    ''' <summary>
    ''' Compares a value with Utilities.SearchedValue. Strings are compared without regard to case,
    ''' combo definitions by grid_row, and anything else with late-bound equality. The untyped
    ''' parameter makes s an Object.
    ''' </summary>
    Private Function FindValueIndexInArray(ByVal s) As Boolean

        Select Case s.GetType.Name

            Case "String"
                If s.ToLower = Utilities.SearchedValue.ToLower Then
                    Return True
                End If


            ' This matches any type named combo_def by name but casts to
            ' DalnoMex.combo_def.
            Case "combo_def"

                With CType(s, DalnoMex.combo_def)
                    If .grid_row = Utilities.SearchedValue Then
                        Return True
                    End If
                End With

            Case Else
                If (s = Utilities.SearchedValue) Then Return True

        End Select

        Return False

    End Function

    Private Function GetValueFromGridByName(ByVal dg_table As datagridTable, ByVal param_name As String, Optional ByVal param_index As Integer = 0, Optional ByRef param_row_number As Integer = 0) As Object

        Dim toreturn As Object = Nothing

        ' Selects rows whose Column3 equals the name. Single quotes are doubled so a name
        ' containing an apostrophe stays a valid filter literal.
        Dim result() As DataRow = dg_table.GetDataTable.Select("Column3='" & Replace(param_name, "'", "''") & "'")

        ' param_index picks the nth match; it throws when fewer matches exist, because there is no
        ' empty check. Column 1 is the value and column 3 is the grid row number.
        toreturn = result(param_index)(1)
        param_row_number = result(param_index)(3)
        Return toreturn

    End Function

    ''' <summary>
    ''' Same lookup as GetValueFromGridByName, but it returns only the stored row number.
    ''' </summary>
    Private Function GetRowNumFromGridByName(ByVal dg_table As datagridTable, ByVal param_name As String, Optional ByVal param_index As Integer = 0) As Object

        Dim toreturn As Object = Nothing

        Dim result() As DataRow = dg_table.GetDataTable.Select("Column3='" & Replace(param_name, "'", "''") & "'")

        toreturn = result(param_index)(3)

        Return toreturn

    End Function

    ''' <summary>
    ''' Reverses the conversion. For each displayed record it reads column 1 of the row stored in
    ''' the record and applies the inverse of the display conversion. Hidden and header records keep
    ''' their values. The conversion must have run first, or the stored rows do not match the grid.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Try

            With dg_table

                For Entry As Short = 0 To m_listStructAlarmSetting.Count - 1

                    m_objAlarmSettingParameters = m_listStructAlarmSetting(Entry)
                    If m_listStructAlarmSetting(Entry).IsDisplay = 1 Then

                        Select Case m_objAlarmSettingParameters.Title

                            Case EnumAlarmSettingTableVer6.AlarmSetParameters

                                Select Case m_listStructAlarmSetting(Entry).Type
                                    Case EnumAlarmSettingTableVer6_Layers.MaxQlitTemp,
                                        EnumAlarmSettingTableVer6_Layers.MinQlitTemp

                                        ' Both temperature-limit types are shown through
                                        ' WeightToView and so are read back with WeightToTransmit.
                                        m_objAlarmSettingParameters.Value = WeightToTransmit(dg_table(m_objAlarmSettingParameters.row, 1, -1))

                                    Case EnumAlarmSettingTableVer6_Layers.MAXPressure,
                                        EnumAlarmSettingTableVer6_Layers.LowPressure,
                                        EnumAlarmSettingTableVer6_Layers.LLP

                                        ' Undoes PsiToView, so the stored value is in the unit
                                        ' that PsiToView expects.
                                        m_objAlarmSettingParameters.Value = PsiToTransmit(dg_table(m_objAlarmSettingParameters.row, 1, -1))

                                    Case Else
                                        ' Rows shown without a unit conversion take the cell value
                                        ' back as it is, converted to Single by the assignment.
                                        m_objAlarmSettingParameters.Value = dg_table(m_objAlarmSettingParameters.row, 1, -1)

                                End Select


                            Case EnumAlarmSettingTableVer6.AlarmSetParametersHeader


                            Case EnumAlarmSettingTableVer6.AlarmSetCombo

                                ' Combo values come from the display grid, not from the data
                                ' table.
                                m_objAlarmSettingParameters.Value = dg_display(m_objAlarmSettingParameters.row, 1)


                            Case EnumAlarmSettingTableVer6.AlarmSetTimer
                                Select Case m_objAlarmSettingParameters.Type

                                    Case EnumAlarmSettingTableVer6_Layers.AlarmTempControlPIDTime,
                                         EnumAlarmSettingTableVer6_Layers.AlarmPresControlPIDTime

                                        ' Only PLATINUM_R32 shows these rows.
                                        If m_enumPlatinumType = ControllerType.PLATINUM_R32 Then m_objAlarmSettingParameters.Value = Utilities.FromTimeToNum(dg_table(m_objAlarmSettingParameters.row, 1, -1))

                                    Case Else

                                        ' Time text is turned back into the stored number, the
                                        ' reverse of Utilities.FromNumToTime.
                                        m_objAlarmSettingParameters.Value = Utilities.FromTimeToNum(dg_table(m_objAlarmSettingParameters.row, 1, -1))

                                End Select

                            Case EnumAlarmSettingTableVer6.AlarmSetTemperature

                                ' Undoes TempToView for one-decimal temperature rows.
                                m_objAlarmSettingParameters.Value = TempToTransmit(dg_table(m_objAlarmSettingParameters.row, 1, -1))


                            Case EnumAlarmSettingTableVer6.AlarmSetDifferential
                                m_objAlarmSettingParameters.Value = DiffToTransmit(dg_table(m_objAlarmSettingParameters.row, 1, -1))

                        End Select
                    End If

                    ' Runs for every record, shown or not, storing the copy back because the
                    ' structure is a value type.
                    m_listStructAlarmSetting(Entry) = m_objAlarmSettingParameters

                Next

            End With

        Catch ex As Exception
            ' The message names the method, so entries from the two grid methods can be told
            ' apart.
            Utilities.WriteErrorToFile("NewAlaramSetting", "UpdateStruct", m_intControllerID, 0, ex.ToString, 0, False, "", False)
        End Try

    End Sub


    ''' <summary>
    ''' One record: Type selects the parameter, Num is a zero-based index, Value holds the setting,
    ''' Title is compared with EnumAlarmSettingTableVer6 to pick the category, and only IsDisplay =
    ''' 1 is shown.
    ''' </summary>
    Public Structure AlarmSetting_Struct

        Public Type As EnumAlarmSettingTableVer6_Layers
        Public Num As Integer
        Public Value As Single
        Public Title As Short
        Public IsDisplay As Short
        ''' <summary>
        ''' Grid row of the record, set during the conversion and held as a Byte. It is neither
        ''' received nor transmitted.
        ''' </summary>
        Public row As Byte

    End Structure

    ''' <summary>
    ''' Has the same field names as DalnoMex.combo_def, which is the type the entries of combo_rows
    ''' are cast to.
    ''' </summary>
    Private Structure combo_def
        Dim grid_row As Integer
        Dim nof_combo_rows As Integer
        Dim type As String
        Dim name As String
    End Structure


End Class
