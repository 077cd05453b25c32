' Moves the controller's alarm-setting table between a raw buffer and a two-column grid of labels
' and values. CopyDataForReceive decodes fixed-size records into m_listStructAlarmSetting.
' ConvertDataFromStructureToDataTableLayers turns each displayed record into a grid row, picking
' label, unit conversion and cell kind from Title and Type, and stores the row index back in the
' record. PrepareGridForDisplay then applies the combos, header rows and decimal formats collected
' during that conversion. UpdateStruct reads edited cells back through the stored rows into
' controller units, and CopyDataForTransmit writes every record back in list order.
' InitializeTable must set the record size before TableSize is assigned, and conversion must run
' before PrepareGridForDisplay and UpdateStruct.
Imports DalnoMex
Imports System.Windows.Forms

Partial Public Class AlarmSettingTableVer5Layers
    Inherits cPlatinumProTable

    ''' <summary>
    ''' One controller record. Title picks how it is shown and read back: 0 number (plain or
    ''' unit-converted), 1 header row, 2 combo list, 3 time through FromNumToTime, 4 TempToView, 5
    ''' DiffToView; any other Title gets no row.
    ''' </summary>
    Structure AlarmSetting_Struct
        ''' <summary>
        ''' Type, Num, Value, Title and IsDisplay are converted in this declared order by both copy
        ''' routines, so that order is the wire layout.
        ''' </summary>
        Dim Type As EnumAlarmSettingTableVer5_Layers
        Dim Num As Int32
        Dim Value As Single
        Dim Title As Short
        Dim IsDisplay As Short
        ''' <summary>
        ''' Set only by ConvertDataFromStructureToDataTableLayers to the record's grid row;
        ''' UpdateStruct reads each displayed record's cell at this index.
        ''' </summary>
        Dim row As Byte
    End Structure

    ''' <summary>
    ''' Holds every record in controller order; only those with IsDisplay = 1 are shown. A list
    ''' index is not a grid row; each record's row field links the two.
    ''' </summary>
    Protected m_listStructAlarmSetting As New List(Of AlarmSetting_Struct)

    Dim m_objSysAlarmSetting As Sys_Alarm_Setting

    Private Structure combo_def
        Dim grid_row As Integer
        Dim nof_combo_rows As Integer
        Dim type As String
        Dim name As String
    End Structure

    ''' <summary>
    ''' Scratch copy shared by every method: each loop loads a list element into it, edits it and
    ''' stores it back, so no value in it outlives a single loop pass.
    ''' </summary>
    Private m_objAlarmSettingParameters As AlarmSetting_Struct

    Dim header_rows() As Byte ' holds row number
    ''' <summary>
    ''' These four lists collect grid row indexes during conversion and are read only by
    ''' PrepareGridForDisplay to add headers, combos and formats.
    ''' </summary>
    Dim header_rows_list As New List(Of Integer)
    Dim combo_rows As New List(Of Object)
    Dim Decimal_rows As New List(Of Object)
    Dim LongDecimal_rows As New List(Of Object)
    Dim m_intRowIndexForCombo As Integer = 0
    Dim m_intRowIndexForHeader As Integer = 0
    Dim m_intRowIndexForDecimal As Integer = 0
    Dim m_listIntTypesCount As New List(Of EnumAlarmSettingTableVer5_Layers)
    ''' <summary>
    ''' Record count worked out in the TableSize setter; it bounds the receive loop.
    ''' </summary>
    Dim m_intMaxAlarmsParameter As Integer
    Dim Local_Total_Row As Integer

    Public Sub New()
        ' The constructor sets the table command and turns on reading the size from the
        ' controller, which is what lets the TableSize setter compute the record count.
        m_intTableCommandID = 59
        _ShowColumnsHeader = False
        enable_send_to = True
        m_boolReadTableSizeFromController = True
    End Sub


    <CLSCompliant(False)>
    Public Overrides Property TableSize() As Integer
        Set(ByVal value As Integer)
            ' The setter stores the byte size even when no record count can be derived from it.
            m_intTotalTableDataSize = value

            If m_boolReadTableSizeFromController And m_intRecordSize > 0 Then
                ' \ truncates, so a partial record at the end is not counted. For example, 100
                ' bytes with 15-byte records gives 6. Without a record size the count stays 0 and
                ' CopyDataForReceive reads nothing.
                m_intMaxAlarmsParameter = m_intTotalTableDataSize \ m_intRecordSize
            End If

        End Set
        Get
            Return MyBase.TableSize
        End Get
    End Property

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        m_objAlarmSettingParameters = New AlarmSetting_Struct
        ' One less than what Utilities.sizeof reports for the structure. row is a Byte and the
        ' only field the copy routines never convert.
        m_intRecordSize = Utilities.sizeof(m_objAlarmSettingParameters) - 1
    End Sub

    ''' <summary>
    ''' This sub runs over all table data and put it in its structure, based on the protocol
    ''' </summary>
    ''' <remarks></remarks>
    <CLSCompliant(False)>
    Protected Overrides Sub CopyDataForReceive()
        ' i is the buffer position passed to every ElementConverterA call. The loop never changes
        ' it, so moving from field to field and record to record depends on the converter
        ' advancing it.
        Dim i As Integer = 1

        Try
            For JJ = 0 To m_intMaxAlarmsParameter - 1
                ' Resetting to Nothing gives all fields their default values, so row starts at 0
                ' and nothing carries over from the previous record.
                m_objAlarmSettingParameters = Nothing

                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Type, DataDirection.FromControllerToObject, i)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Num, DataDirection.FromControllerToObject, i)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Value, DataDirection.FromControllerToObject, i)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Title, DataDirection.FromControllerToObject, i)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.IsDisplay, DataDirection.FromControllerToObject, i)

                ' Every record is kept so CopyDataForTransmit writes all of them back; records
                ' whose IsDisplay is not 1 get no grid row.
                m_listStructAlarmSetting.Add(m_objAlarmSettingParameters)
            Next
            i = 64

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' This sub runs over table structure and put the data in his element in the controller
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub CopyDataForTransmit()
        ' Starts at the same position 1 used by CopyDataForReceive, so records land where they
        ' were read from.
        Dim i As Integer = 1
        Dim x As Byte = 0
        Try
            ' All records kept at receive time are written, in list order, using the same
            ' field order as CopyDataForReceive. row is not sent.
            For J As Integer = 0 To m_listStructAlarmSetting.Count - 1
                m_objAlarmSettingParameters = m_listStructAlarmSetting(J)

                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Type, DataDirection.FromObjectToController, i)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Num, DataDirection.FromObjectToController, i)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Value, DataDirection.FromObjectToController, i)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Title, DataDirection.FromObjectToController, i)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.IsDisplay, DataDirection.FromObjectToController, i)

            Next
        Catch ex As Exception
        End Try
        ' These two calls append two zero bytes after the last record. They sit outside the Try,
        ' so they are written even if the loop throws.
        Utilities.ElementConverterA(conv_buf, x, DataDirection.FromObjectToController, i)
        Utilities.ElementConverterA(conv_buf, x, DataDirection.FromObjectToController, i)
    End Sub


    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Dim i As Integer
        Dim rx As DalnoMex.combo_def
        Dim v As Integer
        Dim s As Integer

        ' Column 0 holds the label and column 1 the editable value. Only those two are shown,
        ' matching m_intNumberOFColumnsToDisplay.
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

        ' Combo cells, header rows and formats below come from lists filled during conversion.
        ' Before that the lists are empty and only alignment and the read-only label column take
        ' effect.
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        ' first create all the needed combos

        For i = 0 To combo_rows.Count - 1
            ' combo_rows must hold boxed DalnoMex.combo_def values; any other item fails
            ' the unboxing here.
            rx = combo_rows(i)
            dg_display.CellPresentation(rx.grid_row, 1) = New DataGridViewComboBoxCell
        Next
        ' second set each combo with diffrent data
        For i = 0 To combo_rows.Count - 1
            rx = combo_rows(i)
            ' Items run from 0 to nof_combo_rows inclusive. A value of 1 adds two entries, for
            ' example PP_Yes_No0 and PP_Yes_No1, so item position v matches the integer the record
            ' stores.
            For v = 0 To rx.nof_combo_rows
                If rx.name = "WeekDays" Then
                    ' Builds the same WeekDays_ key that conversion uses for the cell's current
                    ' text, so the shown value matches one of the items.
                    Dim dayName = "WeekDays_" & CType(v, WeekDays).ToString()
                    dg_display.ComboCellList(rx.grid_row, 1) = Language(dayName)
                ElseIf rx.name = "COMBO_NO_YES" Then
                    dg_display.ComboCellList(rx.grid_row, 1) = Language("PP_Yes_No" & v)
                ElseIf rx.name = "Related" Then
                    dg_display.ComboCellList(rx.grid_row, 1) = Language("PP_Related" & v)
                ElseIf rx.name = "PerMinOrHour" Then
                    dg_display.ComboCellList(rx.grid_row, 1) = Language("PP_PerMinOrHour" & v)
                Else
                    ' Any other combo name falls back to its name followed by the item number as
                    ' the resource key.
                    dg_display.ComboCellList(rx.grid_row, 1) = Language(rx.name & v)
                End If
            Next
        Next


        For i = 0 To header_rows_list.Count - 1
            ' Header rows get the header style on column 0; their value cell was set to an empty
            ' string during conversion.
            dg_display.SetRowAsHeader(header_rows_list(i), 0)

        Next

        For i = 0 To Decimal_rows.Count - 1
            ' One decimal place for the rows collected in Decimal_rows (suction valve, temperature
            ' and difference values).
            dg_display.CellFormat(Decimal_rows(i), 1) = "{0:0.0}"
        Next

        For i = 0 To LongDecimal_rows.Count - 1
            ' Two decimal places for the pressure rows converted with PsiToView.
            dg_display.CellFormat(LongDecimal_rows(i), 1) = "{0:0.00}"
        Next


        Return True

    End Function

    Public Overrides Sub SetRowsAndColsNum()
        ' Column 0 is the label, 1 the value, 2 the resource key used for lookups by name, and 3
        ' the row's own index.
        m_intTableTotalColumns = 5
        m_intNumberOFColumnsToDisplay = 2
    End Sub

    <CLSCompliant(False)>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        ConvertDataFromStructureToDataTableLayers(dg_table)
    End Sub

    ''' <summary>
    ''' this sub is used to insert the data in the table structure into the grid control
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ConvertDataFromStructureToDataTableLayers(ByRef dg_table As datagridTable)
        ' i is the next grid row to fill. Since it rises only when a row was added, it ends equal
        ' to the number of rows.
        Dim i As Integer = 0
        Dim mList_i As Integer = 0
        Dim mList_j As Integer = 0
        Dim mList_k As Integer = 0

        Try
            With dg_table
                For J As Int16 = 0 To m_listStructAlarmSetting.Count - 1
                    m_objAlarmSettingParameters = m_listStructAlarmSetting(J)
                    ' Records whose IsDisplay is not 1 are skipped and keep row 0 from receive.
                    If m_listStructAlarmSetting(J).IsDisplay = 1 Then
                        Select Case m_objAlarmSettingParameters.Title

                            Case 0
                                Select Case m_listStructAlarmSetting(J).Type
                                    Case EnumAlarmSettingTableVer5_Layers.AlarmLayerAlarmTemperatureParameter, _
                                        EnumAlarmSettingTableVer5_Layers.AlarmLayerCOsensorParameter, _
                                        EnumAlarmSettingTableVer5_Layers.AlarmLayerPDifferentialParameter, _
                                        EnumAlarmSettingTableVer5_Layers.AlarmLayerSpeedLimitationParameter, _
                                        EnumAlarmSettingTableVer5_Layers.AlarmLayerPpOrErlStillOpenParameter, _
                                        EnumAlarmSettingTableVer5_Layers.AlarmLayerSpeedParameter

                                        dg_table.AddRow()
                                        ' Num is shown one-based. A record with Num 2 is labelled
                                        ' with its translated type name followed by " 3".
                                        dg_table(i, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString()) & " " & CType(m_objAlarmSettingParameters.Num + 1, String)


                                        dg_table(i, 1) = String.Format(m_listStructAlarmSetting(J).Value, "0:0.0")
                                        dg_table(i, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString()
                                        m_listIntTypesCount.Insert(increase(mList_i), i)
                                        dg_table(i, 3) = i

                                    Case EnumAlarmSettingTableVer5_Layers.AlarmLayerTimeInPpOrErlParameter
                                        dg_table.AddRow()
                                        ' This label gets a trailing space but no number.
                                        dg_table(i, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString()) & " "

                                        ' The value is shown through WeightToView, and
                                        ' UpdateStruct converts it back with WeightToTransmit.
                                        dg_table(i, 1) = WeightToView(m_listStructAlarmSetting(J).Value)
                                        dg_table(i, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString()
                                        dg_table(i, 3) = i


                                    Case EnumAlarmSettingTableVer5_Layers.AlarmLayerSuctionValveExParameter
                                        dg_table.AddRow()
                                        dg_table(i, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString())

                                        dg_table(i, 1) = String.Format(m_listStructAlarmSetting(J).Value, "0:0.0")

                                        dg_table(i, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString()

                                        ' Only this Title 0 type is added to Decimal_rows, so only
                                        ' it gets the one-decimal format in PrepareGridForDisplay.
                                        Decimal_rows.Insert(increase(m_intRowIndexForDecimal), i) ' add the cell to put decimal format

                                        dg_table(i, 3) = i

                                    Case EnumAlarmSettingTableVer5_Layers.AlarmLayerOutputVaccumParameter, _
                                         EnumAlarmSettingTableVer5_Layers.AlarmLayerCOInputParameter, _
                                        EnumAlarmSettingTableVer5_Layers.AlarmLayerCOsensorZeroForZeroDPParameter, _
                                        EnumAlarmSettingTableVer5_Layers.AlarmLayerOutputVaccumZeroForZeroDPParameter


                                        dg_table.AddRow()
                                        ' The label suffix follows length_unit: " (PSI)" for PSI,
                                        ' otherwise " (BAR)". The value goes through PsiToView,
                                        ' and UpdateStruct undoes it with PsiToTransmit.
                                        Dim newtext As String = " (BAR)"
                                        If Me.length_unit = LengthUnits.PSI Then
                                            newtext = " (PSI)"
                                        End If
                                        dg_table(i, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString()) & newtext

                                        dg_table(i, 1) = PsiToView(m_listStructAlarmSetting(J).Value)
                                        dg_table(i, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString()
                                        LongDecimal_rows.Insert(increase(mList_k), i) ' add the cell to put decimal format
                                        dg_table(i, 3) = i

                                    Case Else
                                        dg_table.AddRow()
                                        dg_table(i, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString())


                                        ' Other Title 0 types are shown unconverted, and
                                        ' UpdateStruct stores the cell back as is.
                                        dg_table(i, 1) = String.Format(m_listStructAlarmSetting(J).Value, "0")
                                        dg_table(i, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString()
                                        dg_table(i, 3) = i

                                End Select


                            Case 1
                                dg_table.AddRow()
                                ' Header rows get no key in column 2 and no index in column 3, so
                                ' GetValueFromGridByName and GetRowNumFromGridByName never find
                                ' them.
                                header_rows_list.Insert(increase(m_intRowIndexForHeader), i)
                                dg_table(i, 0) = Language("AlarmSetParametersHeader_" & m_objAlarmSettingParameters.Type.ToString())
                                dg_table(i, 1) = ""

                            Case 2 ' combo and manual options
                                Select Case m_objAlarmSettingParameters.Type
                                    Case EnumAlarmSettingTableVer5_Layers.AlarmLayerDisableOrEnableLinkPtoSpParameter, _
                                    EnumAlarmSettingTableVer5_Layers.AlarmLayerWorkOrStopInLowpressureParemeter
                                        dg_table.AddRow()
                                        dg_table(i, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString())
                                        ' Converting the Single to Integer rounds to the nearest
                                        ' whole number. A stored 0 shows PP_Yes_No0, the first
                                        ' combo item.
                                        dg_table(i, 1) = Language("PP_Yes_No" & CType(m_objAlarmSettingParameters.Value, Integer))
                                        dg_table(i, 2) = "AlarmSetParameters_" & CType(m_objAlarmSettingParameters.Type, String)

                                        dg_table(i, 3) = i
                                        ' Records the row in combo_rows so PrepareGridForDisplay
                                        ' turns its value cell into a combo with the
                                        ' "COMBO_NO_YES" items.
                                        define_grid_cell_combo(i, 1, "COMBO_NO_YES", combo_rows)
                                    Case EnumAlarmSettingTableVer5_Layers.AlarmLayerWeekDayParemeter

                                        dg_table.AddRow()
                                        dg_table(i, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString())

                                        ' Value is cast to the WeekDays enum and its member name
                                        ' completes the key, the same form PrepareGridForDisplay
                                        ' uses to fill the list.
                                        dg_table(i, 1) = Language("WeekDays_" & CType(m_objAlarmSettingParameters.Value, WeekDays).ToString())
                                        dg_table(i, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString()
                                        dg_table(i, 3) = i
                                        define_grid_cell_combo(i, 7, "WeekDays", combo_rows)

                                    Case EnumAlarmSettingTableVer5_Layers.AlarmLayerHotWaterParemeter, _
                                        EnumAlarmSettingTableVer5_Layers.AlarmLayerHeatingParameter, _
                                        EnumAlarmSettingTableVer5_Layers.AlarmLayerCoolingParameter
                                        dg_table.AddRow()
                                        dg_table(i, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString())
                                        ' "Related" combos use PP_Related plus the integer value,
                                        ' matching the item keys built in PrepareGridForDisplay.
                                        dg_table(i, 1) = Language("PP_Related" & CType(m_objAlarmSettingParameters.Value, Integer).ToString())
                                        dg_table(i, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString()

                                        dg_table(i, 3) = i
                                        define_grid_cell_combo(i, 2, "Related", combo_rows)

                                    Case EnumAlarmSettingTableVer5_Layers.AlarmLayerTimeInPpOrErlTypeParemeter
                                        dg_table.AddRow()

                                        dg_table(i, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString())

                                        dg_table(i, 1) = Language("PP_PerMinOrHour" & CType(m_objAlarmSettingParameters.Value, Integer).ToString())
                                        dg_table(i, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString()

                                        dg_table(i, 3) = i
                                        define_grid_cell_combo(i, 1, "PerMinOrHour", combo_rows)
                                End Select


                            Case 3
                                Select Case m_objAlarmSettingParameters.Type
                                    Case EnumAlarmSettingTableVer5_Layers.AlarmLayerMemorizeOutputAirVaccumParameter, EnumAlarmSettingTableVer5_Layers.AlarmLayerMemorizeInputAirVaccumParameter
                                        ' A row is added only when m_enumPlatinumType equals
                                        ' Aquatemp_LT and differs from IcePro. Otherwise nothing
                                        ' is added, and i does not advance below.
                                        If ((m_enumPlatinumType <> ControllerType.Aquatemp_LT) Or (m_enumPlatinumType = ControllerType.IcePro)) Then
                                        Else
                                            dg_table.AddRow()
                                            dg_table(i, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString())
                                            ' Time values are shown through FromNumToTime;
                                            ' UpdateStruct reverses them with FromTimeToNum.
                                            dg_table(i, 1) = FromNumToTime(m_listStructAlarmSetting(J).Value)
                                            dg_table(i, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString()
                                            dg_table(i, 3) = i
                                        End If
                                    Case Else
                                        dg_table.AddRow()
                                        dg_table(i, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString())
                                        dg_table(i, 1) = FromNumToTime(m_listStructAlarmSetting(J).Value)
                                        dg_table(i, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString()
                                        dg_table(i, 3) = i
                                End Select

                            Case 4
                                dg_table.AddRow()
                                dg_table(i, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString())


                                ' Titles 4 and 5 both add their row to Decimal_rows for one
                                ' decimal place and share the mList_j counter.
                                dg_table(i, 1) = TempToView(m_listStructAlarmSetting(J).Value)
                                dg_table(i, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString()
                                Decimal_rows.Insert(increase(mList_j), i) ' add the cell to put decimal format
                                dg_table(i, 3) = i
                            Case 5
                                dg_table.AddRow()
                                dg_table(i, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString())


                                dg_table(i, 1) = DiffToView(m_listStructAlarmSetting(J).Value)
                                dg_table(i, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString()
                                Decimal_rows.Insert(increase(mList_j), i) ' add the cell to put decimal format
                                dg_table(i, 3) = i

                            Case Else
                                ' do nothing
                        End Select

                        ' i advances only when a branch above added a row, and it is the row
                        ' index for the next AddRow.
                        If dg_table.GetDataTable.Rows.Count > i Then
                            m_objAlarmSettingParameters.row = i
                            ' A List(Of structure) returns a copy, so the updated row must be
                            ' stored back or it is lost.
                            m_listStructAlarmSetting(J) = m_objAlarmSettingParameters
                            i = i + 1
                        End If
                    End If
                Next
            End With

            ' The row count is the number of rows actually added, not the number of records.
            m_intTableTotalRows = i
            MyBase.UpdateHelpArray(dg_table)
        Catch ex As Exception
            ' Rows added before an exception stay in the grid, and records after it keep their old
            ' row values.
            WriteErrorToFile("NewAlaramSetting", "ConvertDataFromStructureToDataTable", m_intControllerID, 0, ex.ToString)
        End Try
    End Sub

    Private Function FindValueIndexInArray(ByVal s As Object) As Boolean
        ' GetType().Name carries no namespace, so any structure named combo_def lands in the
        ' second case. The cast there accepts only DalnoMex.combo_def.
        Select Case s.GetType().Name ' handle each type of array different way
            Case "String"
                ' Strings are compared without regard to case.
                If s.ToLower = SearchedValue.ToLower Then Return True
            Case "combo_def"
                ' For combo entries the search value is matched against grid_row, the grid row the
                ' combo was set on.
                If CType(s, DalnoMex.combo_def).grid_row = SearchedValue Then Return True
            Case Else ' byte, integer, word, dword, single
                ' Other types are compared with late-bound equality against SearchedValue.
                If s = SearchedValue Then Return True
        End Select

        Return False

    End Function

    ''' <summary>
    ''' This function returns the fild value in a datagride, the user should pass the table object, the name of the parameter and the relative order of condition accurence
    ''' </summary>
    ''' <param name="dg_table">The table object where to search</param>
    ''' <param name="param_name">The name of the parameter which value is needed</param>
    ''' <param name="param_index">Passing optional argument, the default value will be 0</param>
    ''' <returns>the true value of the searched parameter or nothing if the value wasn't found</returns>
    ''' <remarks></remarks>
    Private Function GetValueFromGridByName(ByVal dg_table As datagridTable, ByVal param_name As String, _
                                            Optional ByVal param_index As Integer = 0, _
                                            Optional ByRef param_row_number As Integer = 0) As Object
        Dim result As Object = Nothing
        ' Single quotes in the name are doubled so they cannot end the string literal in the
        ' DataTable.Select filter.
        Dim searchResult() As DataRow = dg_table.GetDataTable().Select("Column3='" & Replace(param_name, "'", "''") & "'")
        ' param_index picks among rows sharing the key, in the order Select returns them. If fewer
        ' than param_index + 1 rows match, the indexing throws.
        result = searchResult(param_index).Item(1)
        ' Column 3 holds the grid index each row was given during conversion.
        param_row_number = CInt(searchResult(param_index).Item(3))

        Return result
    End Function


    Private Function GetRowNumFromGridByName(ByVal dg_table As datagridTable, ByVal param_name As String, _
                                         Optional ByVal param_index As Integer = 0) As Object
        Dim result As Object = Nothing
        Dim searchResult() As DataRow = dg_table.GetDataTable().Select("Column3='" & Replace(param_name, "'", "''") & "'")
        ' Returns column 3, the stored row index, as an Object.
        result = searchResult(param_index).Item(3)

        Return result
    End Function

    ''' <summary>
    ''' This sub updates the table object which will serve as data source for all data services, like database updte and transmition to the controller. all the data conversion functions should be called from this sub.
    ''' </summary>
    ''' <remarks></remarks>
    <CLSCompliant(False)>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        ' Pressure cells are first converted into this Single before PsiToTransmit.
        Dim dummy As Single

        Try
            With dg_table
                For i As Int16 = 0 To m_listStructAlarmSetting.Count - 1

                    m_objAlarmSettingParameters = m_listStructAlarmSetting(i)
                    ' Records that are not displayed skip the branches and are written back
                    ' unchanged at the end of the loop.
                    If m_listStructAlarmSetting(i).IsDisplay = 1 Then
                        Select Case m_objAlarmSettingParameters.Title

                            Case 0
                                Select Case m_listStructAlarmSetting(i).Type
                                    Case EnumAlarmSettingTableVer5_Layers.AlarmLayerOutputVaccumZeroForZeroDPParameter, _
                                    EnumAlarmSettingTableVer5_Layers.AlarmLayerCOsensorZeroForZeroDPParameter
                                        ' Reads through the row stored during conversion, so
                                        ' UpdateStruct is correct only after
                                        ' ConvertDataFromStructureToDataTableLayers has run for
                                        ' the current grid.
                                        dummy = dg_table(m_objAlarmSettingParameters.row, 1)

                                        m_objAlarmSettingParameters.Value = PsiToTransmit(dummy)
                                    Case EnumAlarmSettingTableVer5_Layers.AlarmLayerOutputVaccumParameter, _
                                        EnumAlarmSettingTableVer5_Layers.AlarmLayerCOInputParameter
                                        dummy = dg_table(m_objAlarmSettingParameters.row, 1)

                                        m_objAlarmSettingParameters.Value = PsiToTransmit(dummy)

                                    Case EnumAlarmSettingTableVer5_Layers.AlarmLayerTimeInPpOrErlParameter
                                        ' Reverses the WeightToView conversion applied when the
                                        ' row was built.
                                        m_objAlarmSettingParameters.Value = WeightToTransmit(dg_table(m_objAlarmSettingParameters.row, 1))

                                    Case Else

                                        ' The cell is converted straight to Single; a non-numeric
                                        ' cell raises an exception, which ends the loop and is
                                        ' logged below.
                                        m_objAlarmSettingParameters.Value = dg_table(m_objAlarmSettingParameters.row, 1)
                                End Select


                            ' Header rows carry no value back to the controller.
                            Case 1
                                ' do nothing

                            Case 2 ' combo and manual options
                                Select Case m_objAlarmSettingParameters.Type
                                    Case EnumAlarmSettingTableVer5_Layers.AlarmLayerDisableOrEnableLinkPtoSpParameter, _
                                    EnumAlarmSettingTableVer5_Layers.AlarmLayerWorkOrStopInLowpressureParemeter, _
                                    EnumAlarmSettingTableVer5_Layers.AlarmLayerWeekDayParemeter, _
                                    EnumAlarmSettingTableVer5_Layers.AlarmLayerHotWaterParemeter, _
                                    EnumAlarmSettingTableVer5_Layers.AlarmLayerHeatingParameter, _
                                    EnumAlarmSettingTableVer5_Layers.AlarmLayerTimeInPpOrErlTypeParemeter, _
                                    EnumAlarmSettingTableVer5_Layers.AlarmLayerCoolingParameter

                                        ' Combo values are read from the display grid rather than
                                        ' dg_table. Titles 2 types missing from this list got no
                                        ' row and are left unchanged.
                                        m_objAlarmSettingParameters.Value = dg_display.Item(m_objAlarmSettingParameters.row, 1)

                                End Select

                            Case 3
                                ' These two types got no row on other controllers and still hold
                                ' row 0 from receive, so without the type check they would take
                                ' another parameter's cell.
                                Select Case m_objAlarmSettingParameters.Type
                                    Case EnumAlarmSettingTableVer5_Layers.AlarmLayerMemorizeOutputAirVaccumParameter, _
                                    EnumAlarmSettingTableVer5_Layers.AlarmLayerMemorizeInputAirVaccumParameter

                                        ' Only Aquatemp_LT shows these rows.
                                        If m_enumPlatinumType = ControllerType.Aquatemp_LT Then m_objAlarmSettingParameters.Value = FromTimeToNum(dg_table(m_objAlarmSettingParameters.row, 1))

                                    Case Else
                                        m_objAlarmSettingParameters.Value = FromTimeToNum(dg_table(m_objAlarmSettingParameters.row, 1))

                                End Select
                            Case 4
                                ' Reverses TempToView; Title 5 below reverses DiffToView in the
                                ' same way.
                                m_objAlarmSettingParameters.Value = TempToTransmit(dg_table(m_objAlarmSettingParameters.row, 1))
                            Case 5
                                m_objAlarmSettingParameters.Value = DiffToTransmit(dg_table(m_objAlarmSettingParameters.row, 1))

                            Case Else
                                ' do nothing
                        End Select
                    End If

                    ' Every record is stored back, displayed or not, so CopyDataForTransmit sends
                    ' the full list.
                    m_listStructAlarmSetting(i) = m_objAlarmSettingParameters
                Next
            End With
        Catch ex As Exception
            ' Records after the failing one keep their previous values, while earlier ones are
            ' already updated.
            WriteErrorToFile("NewAlaramSetting", "UpdateStruct", m_intControllerID, 0, ex.ToString)
        End Try
    End Sub

End Class
