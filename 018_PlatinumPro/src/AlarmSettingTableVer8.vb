' Holds a controller's alarm-setting table as a list of fixed-size records and moves it between
' the raw conversion buffer, an editable two-column grid and back again. The TableSize setter
' turns the controller's reported byte size into a record count once InitializeTable has fixed the
' record size. CopyDataForReceive then decodes that many records from conv_buf, and
' CopyDataForTransmit encodes the whole list in the same field order.
' ConvertDataFromStructureToDataTableAll builds one grid row per shown record, stores each
' record's grid line in the record, and collects header, combo and decimal rows for
' PrepareGridForDisplay to apply. UpdateStruct reads edited cells back through those stored lines,
' so it depends on the conversion having run first. IsRowSkipped is the shared rule both use to
' leave out some types on some controller models.
Imports DalnoMex

Public Class AlarmSettingTableVer8
    Inherits cPlatinumProTable

#Region "Structures"

    ''' <summary>
    ''' One controller record. Type, Num, Value, Title and IsDisplay are converted to and from the
    ''' buffer in this order. row is never converted and only carries the grid line between the
    ''' conversion and UpdateStruct.
    ''' </summary>
    Public Structure AlarmSetting_Struct
        Dim Type As EnumAlarmSettingTableVer8
        ''' <summary>
        ''' Zero-based. Labels and keys show it plus one, so a Num of 0 appears as 1.
        ''' </summary>
        Dim Num As Integer
        Dim Value As Single
        ''' <summary>
        ''' Selects the row kind in both grid directions: 0 a number (weight and pressure types
        ''' converted), 1 a header, 2 a choice list, 3 a time, 4 a temperature, 5 a temperature
        ''' difference.
        ''' </summary>
        Dim Title As Short
        ''' <summary>
        ''' Only a value of 1 gives the record a grid row. Records with any other value still pass
        ''' through UpdateStruct unchanged and are transmitted as received.
        ''' </summary>
        Dim IsDisplay As Short
        ''' <summary>
        ''' Set by ConvertDataFromStructureToDataTableAll to the grid line the record was written
        ''' to, and read by UpdateStruct to find the edited cell.
        ''' </summary>
        Dim row As Byte
    End Structure

    ''' <summary>
    ''' This holds every record, in controller order. It is the source for both the
    ''' grid and the transmit buffer.
    ''' </summary>
    Protected m_listStructAlarmSetting As New List(Of AlarmSetting_Struct)
#End Region

    Private m_objSysAlarmSetting As Sys_Alarm_Setting
    Private m_objAlarmSettingParameters As AlarmSetting_Struct
    Private header_rows As Byte()
    ''' <summary>
    ''' Grid lines to be styled as headers. Title 1 records add them during conversion, and
    ''' PrepareGridForDisplay applies them.
    ''' </summary>
    Private header_rows_list As New List(Of Integer)

    ''' <summary>
    ''' Each entry is a boxed DalnoMex.combo_def, added by define_grid_cell_combo during
    ''' conversion.
    ''' </summary>
    Private combo_rows As New List(Of Object)
    ''' <summary>
    ''' Grid lines whose value shows one decimal place ({0:0.0}). LongDecimal_rows below holds lines
    ''' shown with two places. The conversion fills both, and PrepareGridForDisplay reads them as
    ''' boxed Integers.
    ''' </summary>
    Private Decimal_rows As New List(Of Object)
    Private LongDecimal_rows As New List(Of Object)

    Dim m_intRowIndexForCombo As Integer = 0
    Dim m_intRowIndexForHeader As Integer = 0
    Dim m_intRowIndexForDecimal As Integer = 0

    Private Structure combo_def
        Dim grid_row As Integer
        Dim nof_combo_rows As Integer
        Dim type As String
        Dim name As String
    End Structure

    Private m_listIntTypesCount As New List(Of EnumAlarmSettingTableVer8)
    Private m_intMaxAlarmsParameter As Integer ' Holds the total number of Alarm parameters as read from the controller
    Private Local_Total_Row As Integer

    ''' <summary>
    ''' Setting m_boolReadTableSizeFromController makes the TableSize setter derive
    ''' m_intMaxAlarmsParameter from the byte size the controller reports.
    ''' </summary>
    Public Sub New()
        m_intTableCommandID = 59
        _ShowColumnsHeader = False
        enable_send_to = True
        m_boolReadTableSizeFromController = True
    End Sub

#Region "Initial Functions"
    ''' <summary>
    ''' Read table size from controller - to know size of table so when table is read in chunk of data- we can count the rows.
    ''' </summary>
    Public Overrides Property TableSize() As Integer
        Get
            Return MyBase.TableSize
        End Get
        Set(ByVal value As Integer)
            m_intTotalTableDataSize = value

            ' The count is derived from the byte size. For example, 1100 bytes with a record size
            ' of 11 gives 100 records. VB "\" truncates, so a partial trailing record is not
            ' counted. Before InitializeTable sets the record size, the count keeps its old value.
            If m_boolReadTableSizeFromController = True And m_intRecordSize > 0 Then m_intMaxAlarmsParameter = m_intTotalTableDataSize \ m_intRecordSize
        End Set
    End Property

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        Call MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        m_objAlarmSettingParameters = New AlarmSetting_Struct
        ' The one subtracted here matches the trailing Byte row field, which neither copy routine
        ' converts, so it is kept out of the size used to count records.
        m_intRecordSize = Utilities.sizeof(m_objAlarmSettingParameters) - 1
    End Sub

#End Region

#Region "Copy Raw Data"
    ''' <summary>
    ''' Decodes m_intMaxAlarmsParameter records from conv_buf, starting at index 1, and appends each
    ''' one to the list. The five fields are read through one running index, so their order here is
    ''' the buffer layout and must stay identical to CopyDataForTransmit. row is not read and stays
    ''' zero until the grid is built.
    ''' </summary>
    Protected Overrides Sub CopyDataForReceive()
        Dim t_index As Integer = 1
        Try
            ' With a count of zero, as before the record size is known, the loop does not run and
            ' the list is left untouched.
            For j As Integer = 0 To m_intMaxAlarmsParameter - 1
                m_objAlarmSettingParameters = New AlarmSetting_Struct

                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Type, DataDirection.Receive, t_index)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Num, DataDirection.Receive, t_index)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Value, DataDirection.Receive, t_index)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Title, DataDirection.Receive, t_index)
                ' add IsDisplay
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.IsDisplay, DataDirection.Receive, t_index)

                ' Every record is kept, so CopyDataForTransmit writes all of them back.
                m_listStructAlarmSetting.Add(m_objAlarmSettingParameters)
            Next
            t_index = 71
        Catch ex As Exception
            ' A partly read buffer is not kept, so an incomplete record list is never used.
            m_listStructAlarmSetting.Clear()
            Call WriteErrorToFile("NewAlaramSetting", "CopyDataForReceive", m_intControllerID, 0, ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Encodes every record in the list back into conv_buf from index 1, in the field order
    ''' CopyDataForReceive reads. This includes records that are not displayed or are skipped for
    ''' the controller model. The number written is the list length, not m_intMaxAlarmsParameter.
    ''' </summary>
    Protected Overrides Sub CopyDataForTransmit()
        Dim t_index As Integer = 1
        Dim t_Decimal_row As Byte = 0

        Try
            For j As Integer = 0 To m_listStructAlarmSetting.Count - 1

                ' Values written here are whatever UpdateStruct last stored. Records it did not
                ' read from the grid keep the values received.
                m_objAlarmSettingParameters = m_listStructAlarmSetting.Item(j)

                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Type, DataDirection.Transmit, t_index)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Num, DataDirection.Transmit, t_index)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Value, DataDirection.Transmit, t_index)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Title, DataDirection.Transmit, t_index)
                ' add IsDisplay
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.IsDisplay, DataDirection.Transmit, t_index)

            Next
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "Display"

    ''' <summary>
    ''' Applies the presentation gathered by ConvertDataFromStructureToDataTableAll to the display
    ''' grid: combo cells and their item lists, header rows, and one- or two-decimal formats. Every
    ''' list it reads is filled by that conversion, so it must run after it. It returns True in all
    ''' cases.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        ' Column 0 holds the translated label and column 1 the value. These are the two displayed
        ' columns.
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

        ' define read only column
        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        Dim t_index As Integer
        Dim t_cd As DalnoMex.combo_def

        ' The first pass only turns each registered row's value cell into a combo cell, so every
        ' combo row has its cell type before the second pass adds items.
        For t_index = 0 To combo_rows.Count - 1
            t_cd = CType(combo_rows(t_index), DalnoMex.combo_def)

            dg_display.CellPresentation(t_cd.grid_row, 1) = New DataGridViewComboBoxCell
        Next

        Dim t_j As Integer
        Dim t_x As Integer

        For t_index = 0 To combo_rows.Count - 1
            t_cd = CType(combo_rows(t_index), DalnoMex.combo_def)

            t_x = 0
            ' The upper bound is inclusive, so nof_combo_rows of 1 gives items 0 and 1. Item j
            ' uses the same text key the conversion writes for a stored Value of j. For example,
            ' COMBO_NO_YES item 1 is PP_Yes_No1, the text shown for a Value of 1.
            For t_j = 0 To t_cd.nof_combo_rows
                If t_cd.name = "WeekDays" Then
                    ' Week-day items are keyed by the WeekDays member name for j, matching the
                    ' cast of Value to WeekDays in the conversion.
                    dg_display.ComboCellList(t_cd.grid_row, 1) = Language.Item(t_cd.name & "_" & CType(t_j, WeekDays).ToString())
                ElseIf t_cd.name = "COMBO_NO_YES" Then
                    dg_display.ComboCellList(t_cd.grid_row, 1) = Language.Item("PP_Yes_No" & t_j)
                ElseIf t_cd.name = "Related" Then
                    dg_display.ComboCellList(t_cd.grid_row, 1) = Language.Item("PP_Related" & t_j)
                ElseIf t_cd.name = "PerMinOrHour" Then
                    dg_display.ComboCellList(t_cd.grid_row, 1) = Language.Item("PP_PerMinOrHour" & t_j)
                Else
                    ' Any other combo name is used as the key prefix itself, followed by the item
                    ' number.
                    dg_display.ComboCellList(t_cd.grid_row, 1) = Language.Item(t_cd.name & t_j)
                End If
            Next
        Next

        ' Each line recorded by a Title 1 record is styled as a header, starting from column 0.
        For t_index = 0 To header_rows_list.Count - 1
            dg_display.SetRowAsHeader(header_rows_list(t_index), 0)
        Next

        For t_index = 0 To Decimal_rows.Count - 1
            ' The list stores row numbers as Object, so each is cast back to Integer to address
            ' the value cell in column 1.
            dg_display.CellFormat(CType(Decimal_rows(t_index), Integer), 1) = "{0:0.0}"
        Next

        For t_index = 0 To LongDecimal_rows.Count - 1
            dg_display.CellFormat(CType(LongDecimal_rows(t_index), Integer), 1) = "{0:0.00}"
        Next

        Return True

    End Function

#End Region

#Region "Set Grid Params"

    ''' <summary>
    ''' The conversion writes columns 0 to 3: label, value, untranslated key and row number. Only
    ''' the first two are displayed. The name lookups search the key and read the row number.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 5
        m_intNumberOFColumnsToDisplay = 2
    End Sub

#End Region

#Region "Copy Structure to Grid"

    ''' <summary>
    ''' The base class calls this to fill the grid. All the work is done by
    ''' ConvertDataFromStructureToDataTableAll.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Call ConvertDataFromStructureToDataTableAll(dg_table)
    End Sub

#End Region

#Region "Copy Display to Structure"

    ''' <summary>
    ''' Walks the records in list order and adds one grid row for each record with IsDisplay = 1
    ''' whose type the current controller model shows. Title chooses the row kind. Each added row
    ''' gets the translated label, the value in view units, the untranslated key and its own row
    ''' number. The line number is stored back into the record for UpdateStruct. Header, combo and
    ''' decimal lines are collected for PrepareGridForDisplay.
    ''' </summary>
    Public Sub ConvertDataFromStructureToDataTableAll(ByRef dg_table As datagridTable)
        Dim row_index As Integer = 0
        Dim t_Decimal_row As Integer = 0
        Dim t_LongDecimal_row As Integer = 0

        Try
            With dg_table
                For t_index As Short = 0 To m_listStructAlarmSetting.Count - 1
                    m_objAlarmSettingParameters = m_listStructAlarmSetting.Item(t_index)

                    ''' Must be IsDisplay=1 to write to grid
                    If m_listStructAlarmSetting.Item(t_index).IsDisplay = 1 Then
                        ' Title picks the row kind. The Select on Type inside each case only
                        ' handles types that need a different label, conversion or model filter.
                        Select Case m_objAlarmSettingParameters.Title
                            Case 0
                                Select Case m_listStructAlarmSetting.Item(t_index).Type
                                    Case EnumAlarmSettingTableVer8.Num1ChangeCount
                                        dg_table.AddRow()
                                        ' Each # in the translated label becomes Num + 1, so Num 2
                                        ' shows 3. The key in column 2 gets the same number after
                                        ' a space, giving each Num its own key.
                                        .Item(row_index, 0) = Language.Item("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString).ToString.Replace("#", (m_objAlarmSettingParameters.Num + 1).ToString)
                                        ' The value passes through WeightToView here and
                                        ' WeightToTransmit in UpdateStruct, so the two must stay a
                                        ' matching pair for both weight types.
                                        .Item(row_index, 1) = WeightToView(m_listStructAlarmSetting.Item(t_index).Value)
                                        .Item(row_index, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString & " " & (m_objAlarmSettingParameters.Num + 1)
                                        .Item(row_index, 3) = row_index

                                    Case EnumAlarmSettingTableVer8.Num2AccumulationTime
                                        dg_table.AddRow()
                                        .Item(row_index, 0) = Language.Item("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                        .Item(row_index, 1) = WeightToView(m_listStructAlarmSetting.Item(t_index).Value)
                                        .Item(row_index, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                        .Item(row_index, 3) = row_index

                                    Case EnumAlarmSettingTableVer8.AlarmCountCondensingTempValueLessThan, EnumAlarmSettingTableVer8.AlarmCountEvaporatingTempValueMoreThan,
                                        EnumAlarmSettingTableVer8.AlarmCountEvaporatingTempValueLessThan, EnumAlarmSettingTableVer8.RefrigerantLeakDetectionPresSampleTime,
                                        EnumAlarmSettingTableVer8.HotWaterSuperHeat
                                        ' For Platinum_Fridge and Empty_Controller, the empty Case
                                        ' adds no row. IsRowSkipped lists these same types, so
                                        ' row_index does not advance either.
                                        Select Case m_enumPlatinumType
                                            Case ControllerType.Platinum_Fridge, ControllerType.Empty_Controller
                                            Case Else
                                                dg_table.AddRow()
                                                .Item(row_index, 0) = Language.Item("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                                .Item(row_index, 1) = String.Format(m_listStructAlarmSetting.Item(t_index).Value, "0")
                                                .Item(row_index, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                                .Item(row_index, 3) = row_index
                                        End Select
                                    Case EnumAlarmSettingTableVer8.AlarmCountPressureStabilityValueMoreThan, EnumAlarmSettingTableVer8.AlarmCountPressureStabilityValueLessThan,
                                        EnumAlarmSettingTableVer8.CommandDefrostHot, EnumAlarmSettingTableVer8.CommandDefrostWaterCooled,
                                        EnumAlarmSettingTableVer8.DischargeTempMin
                                        Select Case m_enumPlatinumType
                                            Case ControllerType.Platinum_Fridge, ControllerType.Empty_Controller
                                            Case Else

                                                dg_table.AddRow()
                                                .Item(row_index, 0) = Language.Item("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                                .Item(row_index, 1) = String.Format(m_listStructAlarmSetting.Item(t_index).Value, "0:0.0")
                                                .Item(row_index, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                                ' Putting the line into Decimal_rows makes
                                                ' PrepareGridForDisplay show this value with one
                                                ' decimal.
                                                Decimal_rows.Insert(increase(t_Decimal_row), row_index)
                                                .Item(row_index, 3) = row_index
                                        End Select

                                    Case EnumAlarmSettingTableVer8.TeaxChillCnt
                                        dg_table.AddRow()
                                        ' Unlike Num1ChangeCount, the number Num + 1 is appended
                                        ' after a space instead of replacing a # in the label.
                                        .Item(row_index, 0) = Language.Item("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString) & " " & (m_objAlarmSettingParameters.Num + 1)
                                        .Item(row_index, 1) = String.Format(m_listStructAlarmSetting.Item(t_index).Value, "0")
                                        .Item(row_index, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString & " " & (m_objAlarmSettingParameters.Num + 1)
                                        .Item(row_index, 3) = row_index

                                    Case EnumAlarmSettingTableVer8.AlarmCountPressureValueMoreThan, EnumAlarmSettingTableVer8.AlarmCountPressureValueLessThan
                                        dg_table.AddRow()
                                        ' The unit suffix follows length_unit: PSI for Imperial,
                                        ' BAR otherwise. The value itself is converted by
                                        ' PsiToView.
                                        Dim t_unit_text As String = " (BAR)"
                                        If length_unit = LengthUnits.Imperial Then
                                            t_unit_text = " (PSI)"
                                        End If
                                        .Item(row_index, 0) = Language.Item("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString) & t_unit_text
                                        ' PsiToTransmit in UpdateStruct reverses this. The line
                                        ' goes into LongDecimal_rows so pressure shows two
                                        ' decimals.
                                        .Item(row_index, 1) = PsiToView(m_listStructAlarmSetting.Item(t_index).Value)
                                        .Item(row_index, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                        LongDecimal_rows.Insert(increase(t_LongDecimal_row), row_index)
                                        .Item(row_index, 3) = row_index

                                    ' Any other Title 0 type is a plain number with no unit
                                    ' conversion. UpdateStruct reads it back as a Single
                                    ' unchanged.
                                    Case Else
                                        dg_table.AddRow()
                                        .Item(row_index, 0) = Language.Item("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                        .Item(row_index, 1) = String.Format(m_listStructAlarmSetting.Item(t_index).Value, "0")
                                        .Item(row_index, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                        .Item(row_index, 3) = row_index

                                End Select

                            ' Title 1 records become header lines with an empty value cell.
                            ' Columns 2 and 3 are not written, and UpdateStruct reads nothing back
                            ' from them, but the line is still counted and stored in the record.
                            Case 1
                                Select Case m_listStructAlarmSetting.Item(t_index).Type
                                    Case EnumAlarmSettingTableVer8.SopPid, EnumAlarmSettingTableVer8.TurbineAfterLoadPid, EnumAlarmSettingTableVer8.TurbineNoLoadPid
                                        Select Case m_enumPlatinumType
                                            Case ControllerType.Platinum_Fridge, ControllerType.Empty_Controller
                                            Case Else
                                                dg_table.AddRow()
                                                ' The line is recorded so that PrepareGridForDisplay
                                                ' styles it as a header.
                                                header_rows_list.Insert(increase(m_intRowIndexForHeader), row_index)
                                                .Item(row_index, 0) = Language.Item("AlarmSetParametersHeader_" & m_objAlarmSettingParameters.Type.ToString)
                                                .Item(row_index, 1) = ""
                                        End Select
                                    Case Else
                                        dg_table.AddRow()
                                        header_rows_list.Insert(increase(m_intRowIndexForHeader), row_index)
                                        .Item(row_index, 0) = Language.Item("AlarmSetParametersHeader_" & m_objAlarmSettingParameters.Type.ToString)
                                        .Item(row_index, 1) = ""
                                End Select
                            ' Title 2 shows the stored Value as the text of a choice.
                            ' define_grid_cell_combo registers the line in combo_rows under a name
                            ' that PrepareGridForDisplay uses to build the item list.
                            Case 2
                                Select Case m_objAlarmSettingParameters.Type
                                    Case EnumAlarmSettingTableVer8.JumpWakeHot
                                        dg_table.AddRow()
                                        .Item(row_index, 0) = Language.Item("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                        ' Value is cast to the WeekDays enum, and the text is
                                        ' looked up under WeekDays_ followed by that member's
                                        ' name.
                                        .Item(row_index, 1) = Language.Item("WeekDays_" & CType(m_objAlarmSettingParameters.Value, WeekDays).ToString)
                                        .Item(row_index, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                        .Item(row_index, 3) = row_index
                                        define_grid_cell_combo(row_index, 7, "WeekDays", combo_rows)
                                    Case EnumAlarmSettingTableVer8.AlarmSupplyWaterTempUpDownAsRelatedToSetPointOCH, EnumAlarmSettingTableVer8.AlarmReturnWaterTempUpDownAsRelatedToSetPointOCH
                                        dg_table.AddRow()
                                        .Item(row_index, 0) = Language.Item("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                        ' The key is PP_Related followed by the Value as text, so
                                        ' a Value of 1 shows PP_Related1.
                                        .Item(row_index, 1) = Language.Item("PP_Related" & m_objAlarmSettingParameters.Value)
                                        .Item(row_index, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                        .Item(row_index, 3) = row_index
                                        define_grid_cell_combo(row_index, 2, "Related", combo_rows)
                                    Case EnumAlarmSettingTableVer8.CondenserFloodingActivated, EnumAlarmSettingTableVer8.EvaporatorFloodingActivated
                                        Select Case m_enumPlatinumType
                                            Case ControllerType.Platinum_Fridge, ControllerType.Empty_Controller
                                            Case Else
                                                dg_table.AddRow()
                                                .Item(row_index, 0) = Language.Item("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                                ' Yes/No text is looked up as PP_Yes_No plus the
                                                ' Value, which lines up with the COMBO_NO_YES items
                                                ' built in PrepareGridForDisplay.
                                                .Item(row_index, 1) = Language.Item("PP_Yes_No" & m_objAlarmSettingParameters.Value)
                                                .Item(row_index, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                                .Item(row_index, 3) = row_index

                                                define_grid_cell_combo(row_index, 1, "COMBO_NO_YES", combo_rows)
                                        End Select
                                    Case EnumAlarmSettingTableVer8.HotWaterSystemAlarmPerMinOrPerHour
                                        Select Case m_enumPlatinumType
                                            Case ControllerType.Platinum_Fridge, ControllerType.Empty_Controller
                                            Case Else
                                                dg_table.AddRow()
                                                .Item(row_index, 0) = Language.Item("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                                ' PerMinOrHour items are keyed the same way,
                                                ' PP_PerMinOrHour plus the Value.
                                                .Item(row_index, 1) = Language.Item("PP_PerMinOrHour" & m_objAlarmSettingParameters.Value)
                                                .Item(row_index, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                                .Item(row_index, 3) = row_index

                                                define_grid_cell_combo(row_index, 1, "PerMinOrHour", combo_rows)
                                        End Select
                                    Case EnumAlarmSettingTableVer8.SopClosePressureCommand
                                        dg_table.AddRow()
                                        .Item(row_index, 0) = Language.Item("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                        .Item(row_index, 1) = Language.Item("PP_Yes_No" & m_objAlarmSettingParameters.Value)
                                        .Item(row_index, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                        .Item(row_index, 3) = row_index

                                        define_grid_cell_combo(row_index, 1, "COMBO_NO_YES", combo_rows)
                                End Select
                            ' Title 3 values are shown as time text by Utilities.FromNumToTime,
                            ' and UpdateStruct turns the edited text back with FromTimeToNum.
                            Case 3
                                Select Case m_listStructAlarmSetting.Item(t_index).Type
                                    Case EnumAlarmSettingTableVer8.CondenserFloodingActivateWaitTime, EnumAlarmSettingTableVer8.CondenserFloodingReActivateWaitTime,
                                        EnumAlarmSettingTableVer8.EvaporatorFloodingActivateWaitTime, EnumAlarmSettingTableVer8.EvaporatorFloodingReActivateWaitTime
                                        Select Case m_enumPlatinumType
                                            Case ControllerType.Platinum_Fridge, ControllerType.Empty_Controller
                                            Case Else
                                                dg_table.AddRow()
                                                .Item(row_index, 0) = Language.Item("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                                .Item(row_index, 1) = Utilities.FromNumToTime(m_listStructAlarmSetting.Item(t_index).Value)
                                                .Item(row_index, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                                .Item(row_index, 3) = row_index
                                        End Select

                                    ' These two types are shown only on Platinum_Fridge_1600 and
                                    ' Platinum_Fridge_64. For every other model the Select adds no
                                    ' row, which the second group in IsRowSkipped mirrors.
                                    Case EnumAlarmSettingTableVer8.RefrigerantLeakDetectionPresWaitTime, EnumAlarmSettingTableVer8.SopTuningTime
                                        Select Case m_enumPlatinumType
                                            Case ControllerType.Platinum_Fridge_1600, ControllerType.Platinum_Fridge_64
                                                dg_table.AddRow()
                                                .Item(row_index, 0) = Language.Item("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                                .Item(row_index, 1) = Utilities.FromNumToTime(m_listStructAlarmSetting.Item(t_index).Value)
                                                .Item(row_index, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                                .Item(row_index, 3) = row_index
                                        End Select
                                    Case Else
                                        dg_table.AddRow()
                                        .Item(row_index, 0) = Language.Item("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                        .Item(row_index, 1) = Utilities.FromNumToTime(m_listStructAlarmSetting.Item(t_index).Value)
                                        .Item(row_index, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                        .Item(row_index, 3) = row_index
                                End Select

                            ' Temperatures go through TempToView here and TempToTransmit in
                            ' UpdateStruct, and are formatted with one decimal.
                            Case 4
                                ' Temperature
                                dg_table.AddRow()
                                .Item(row_index, 0) = Language.Item("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)

                                .Item(row_index, 1) = TempToView(m_listStructAlarmSetting.Item(t_index).Value)
                                .Item(row_index, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                Decimal_rows.Insert(increase(t_Decimal_row), row_index)
                                .Item(row_index, 3) = row_index

                            ' Temperature differences use DiffToView and DiffToTransmit instead of
                            ' the absolute-temperature pair, again with one decimal.
                            Case 5
                                ' Diff Temperature
                                dg_table.AddRow()
                                .Item(row_index, 0) = Language.Item("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                .Item(row_index, 1) = DiffToView(m_listStructAlarmSetting.Item(t_index).Value)
                                .Item(row_index, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                Decimal_rows.Insert(increase(t_Decimal_row), row_index)
                                .Item(row_index, 3) = row_index

                        End Select

                        ' IsRowSkipped decides whether row_index advances, apart from the first
                        ' Select that adds the row. Its type list must match every type the first
                        ' Select skips for Platinum_Fridge and Empty_Controller. Otherwise
                        ' row_index drifts from the rows actually added, and every later row,
                        ' header and decimal index points at the wrong grid line.
                        If Not IsRowSkipped(m_listStructAlarmSetting.Item(t_index).Type) Then
                            ' The grid row is kept in the record so that UpdateStruct reads the edited value
                            ' back from this same line. Item on a List(Of Structure) returns a copy, so the
                            ' updated row only sticks once the copy is stored back into the list.
                            m_objAlarmSettingParameters.row = row_index
                            m_listStructAlarmSetting.Item(t_index) = m_objAlarmSettingParameters
                            row_index = row_index + 1
                        End If
                    End If
                Next
            End With

            ' The base table's row count is the counter's final value, which is the number of
            ' lines handed out to records.
            m_intTableTotalRows = row_index

            ' Called only after every row exists, so it sees the complete grid.
            Call UpdateHelpArray(dg_table)
        Catch ex As Exception
            Call WriteErrorToFile("NewAlaramSetting", "ConvertDataFromStructureToDataTable", m_intControllerID, 0, ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Match test against the inherited SearchedValue, chosen by the runtime type name of s.
    ''' Strings compare case-insensitively through ToLower. Boxed combo_def entries, as held in
    ''' combo_rows, match on grid_row. Anything else uses plain equality.
    ''' </summary>
    Private Function FindValueIndexInArray(ByVal s As Object) As Boolean
        Select Case s.GetType.Name
            Case "String"
                If s.ToLower = SearchedValue.ToLower Then
                    Return True
                Else
                    Return False
                End If
            Case "combo_def"
                Dim cd As DalnoMex.combo_def = CType(s, DalnoMex.combo_def)
                If cd.grid_row = SearchedValue Then
                    Return True
                Else
                    Return False
                End If
            Case Else
                If s = SearchedValue Then
                    Return True
                Else
                    Return False
                End If
        End Select
    End Function


    ''' <summary>
    ''' Finds grid rows whose key column equals param_name and returns the value cell of the
    ''' param_index-th match. It also hands back that row's stored row number through
    ''' param_row_number. param_index picks among rows sharing a key, in the order the filter
    ''' returns them.
    ''' </summary>
    Private Function GetValueFromGridByName(ByVal dg_table As datagridTable, ByVal param_name As String, Optional ByVal param_index As Integer = 0, Optional ByRef param_row_number As Integer = Nothing) As Object
        GetValueFromGridByName = Nothing

        ' Single quotes are doubled for the filter expression, so the name a'b becomes 'a''b' and
        ' does not end the literal early.
        Dim rows As DataRow() = dg_table.GetDataTable.Select("Column3='" & Replace(param_name, "'", "''") & "'")

        ' rows is indexed directly, so no match, or fewer matches than param_index + 1, raises an
        ' exception for the caller to handle.
        GetValueFromGridByName = rows(param_index)(1)
        param_row_number = rows(param_index)(3)
    End Function

    ''' <summary>
    ''' Same key lookup as GetValueFromGridByName, returning only the row number held in column 3 of
    ''' the param_index-th match.
    ''' </summary>
    Private Function GetRowNumFromGridByName(ByVal dg_table As datagridTable, ByVal param_name As String, Optional ByVal param_index As Integer = 0) As Object
        GetRowNumFromGridByName = Nothing

        Dim rows As DataRow() = dg_table.GetDataTable.Select("Column3='" & Replace(param_name, "'", "''") & "'")

        GetRowNumFromGridByName = rows(param_index)(3)
    End Function

    Private Function IsRowSkipped(ByVal t_type As EnumAlarmSettingTableVer8) As Boolean
        ' The types that ConvertDataFromStructureToDataTableAll gives no grid row; its row counter and UpdateStruct both ask here.
        Select Case t_type
            Case EnumAlarmSettingTableVer8.SopPid, EnumAlarmSettingTableVer8.CondenserFloodingActivated,
                EnumAlarmSettingTableVer8.AlarmCountCondensingTempValueLessThan, EnumAlarmSettingTableVer8.AlarmCountPressureStabilityValueMoreThan,
                EnumAlarmSettingTableVer8.AlarmCountEvaporatingTempValueMoreThan, EnumAlarmSettingTableVer8.AlarmCountPressureStabilityValueLessThan,
                EnumAlarmSettingTableVer8.CommandDefrostHot, EnumAlarmSettingTableVer8.AlarmCountEvaporatingTempValueLessThan,
                EnumAlarmSettingTableVer8.RefrigerantLeakDetectionPresSampleTime, EnumAlarmSettingTableVer8.CommandDefrostWaterCooled,
                EnumAlarmSettingTableVer8.TurbineAfterLoadPid, EnumAlarmSettingTableVer8.CondenserFloodingActivateWaitTime,
                EnumAlarmSettingTableVer8.CondenserFloodingReActivateWaitTime, EnumAlarmSettingTableVer8.EvaporatorFloodingActivated,
                EnumAlarmSettingTableVer8.DischargeTempMin, EnumAlarmSettingTableVer8.HotWaterSystemAlarmPerMinOrPerHour,
                EnumAlarmSettingTableVer8.HotWaterSuperHeat, EnumAlarmSettingTableVer8.TurbineNoLoadPid,
                EnumAlarmSettingTableVer8.EvaporatorFloodingActivateWaitTime, EnumAlarmSettingTableVer8.EvaporatorFloodingReActivateWaitTime
                ' The first group is hidden only on Platinum_Fridge and Empty_Controller, the same
                ' two models the conversion's empty Cases leave out.
                Return m_enumPlatinumType = ControllerType.Platinum_Fridge OrElse m_enumPlatinumType = ControllerType.Empty_Controller
            Case EnumAlarmSettingTableVer8.RefrigerantLeakDetectionPresWaitTime, EnumAlarmSettingTableVer8.SopTuningTime
                ' The second group is shown only on Platinum_Fridge_1600 and Platinum_Fridge_64,
                ' so it is skipped on every other model, Empty_Controller included.
                Return Not (m_enumPlatinumType = ControllerType.Platinum_Fridge_1600 OrElse m_enumPlatinumType = ControllerType.Platinum_Fridge_64)
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Copies edited grid values back into the records, converting each from view units to
    ''' controller units by the same Title and Type split the conversion used. Each record's stored
    ''' row field locates its cell, so ConvertDataFromStructureToDataTableAll must have built the
    ''' grid from this same list first.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay,
                                      Optional ByRef AbortTransmit As Boolean = False)
        Try
            With dg_table
                For index As Short = 0 To m_listStructAlarmSetting.Count - 1
                    m_objAlarmSettingParameters = m_listStructAlarmSetting.Item(index)

                    ' Applies the same two filters as the conversion, so only records that were
                    ' given a grid line are read. All other records keep their values.
                    If m_listStructAlarmSetting.Item(index).IsDisplay = 1 AndAlso Not IsRowSkipped(m_listStructAlarmSetting.Item(index).Type) Then
                        Select Case m_objAlarmSettingParameters.Title
                            Case 0
                                Select Case m_listStructAlarmSetting.Item(index).Type
                                    Case EnumAlarmSettingTableVer8.Num1ChangeCount, EnumAlarmSettingTableVer8.Num2AccumulationTime
                                        ' Both weight types are read from the value column of the
                                        ' record's line and converted with WeightToTransmit, the
                                        ' reverse of WeightToView.
                                        m_objAlarmSettingParameters.Value = WeightToTransmit(CType(dg_table.Item(m_objAlarmSettingParameters.row, 1, -1), Single))
                                    Case EnumAlarmSettingTableVer8.AlarmCountPressureValueMoreThan, EnumAlarmSettingTableVer8.AlarmCountPressureValueLessThan
                                        ' Pressures are converted back with PsiToTransmit, so the
                                        ' controller receives its own units whichever unit the
                                        ' grid shows.
                                        m_objAlarmSettingParameters.Value = PsiToTransmit(CType(dg_table.Item(m_objAlarmSettingParameters.row, 1, -1), Single))
                                    Case Else
                                        m_objAlarmSettingParameters.Value = CType(dg_table.Item(m_objAlarmSettingParameters.row, 1, -1), Single)

                                End Select
                            ' Header records hold no editable value, so nothing is read for them.
                            Case 1
                            Case 2
                                ' Choice values are read from the display grid rather than the
                                ' table, at the same line and value column, and converted with
                                ' CSng.
                                m_objAlarmSettingParameters.Value = CSng(dg_display(m_objAlarmSettingParameters.row, 1))
                            Case 3
                                ' The edited time text is turned back into the stored number, the
                                ' reverse of FromNumToTime in the conversion.
                                m_objAlarmSettingParameters.Value = Utilities.FromTimeToNum(CType(dg_table.Item(m_objAlarmSettingParameters.row, 1, -1), String))
                            Case 4
                                m_objAlarmSettingParameters.Value = TempToTransmit(CType(dg_table.Item(m_objAlarmSettingParameters.row, 1, -1), Single))
                            Case 5
                                m_objAlarmSettingParameters.Value = DiffToTransmit(CType(dg_table.Item(m_objAlarmSettingParameters.row, 1, -1), Single))

                        End Select
                    End If

                    ' Item on a List(Of Structure) returns a copy, so every record, changed or
                    ' not, is written back to keep the list in step with the copy just edited.
                    m_listStructAlarmSetting.Item(index) = m_objAlarmSettingParameters
                Next
            End With
        Catch ex As Exception
            ' An unconvertible cell ends the loop here. Records before it keep their new values,
            ' while that record and the ones after keep their old ones.
            WriteErrorToFile("NewAlaramSetting", "UpdateStruct", m_intControllerID, 0, ex.ToString())
        End Try

    End Sub

#End Region
End Class
