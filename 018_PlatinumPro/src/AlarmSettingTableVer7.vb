' Decodes a controller's alarm-settings table into fixed-layout records, turns the displayable
' ones into grid rows, and encodes the edited values back. CopyDataForReceive fills
' m_listStructAlarmSetting from conv_buf. ConvertDataFromStructureToDataTableAll then adds one row
' per shown record, stores that row number in the record, and lists rows for PrepareGridForDisplay
' to style as headers, combos and decimals. UpdateStruct reads each edited value back through the
' stored row, and CopyDataForTransmit writes the records out in list order. HasGridRow uses the
' same rules as the row numbering, so the read-back only visits records that were given a row.
Imports System.Windows.Forms
Imports DalnoMex

''' <summary>
''' Alarm-settings table. It decodes controller records, shows the ones marked for display, gives
''' each one grid row, and writes the edited values back in the same order.
''' </summary>
Public Class AlarmSettingTableVer7
    Inherits cPlatinumProTable

#Region "Structures"

    ''' <summary>
    ''' Every decoded record in buffer order. A record's list position is its position in the table,
    ''' so writing the list back in order rebuilds the same layout.
    ''' </summary>
    Protected m_listStructAlarmSetting As New List(Of AlarmSetting_Struct)
    Private m_objSysAlarmSetting As Sys_Alarm_Setting
    ''' <summary>
    ''' Working copy shared by the receive, display and update loops. AlarmSetting_Struct is a value
    ''' type, so each loop edits this copy and then stores it back into the list.
    ''' </summary>
    Private m_objAlarmSettingParameters As AlarmSetting_Struct
    Dim header_rows() As Byte
    ''' <summary>
    ''' Grid rows to draw as headers. ConvertDataFromStructureToDataTableAll fills this list and
    ''' PrepareGridForDisplay reads it, so conversion has to run first.
    ''' </summary>
    Private header_rows_list As New List(Of Integer)
    ''' <summary>
    ''' Rows registered through define_grid_cell_combo. PrepareGridForDisplay reads each entry as a
    ''' DalnoMex.combo_def.
    ''' </summary>
    Private combo_rows As New List(Of Object)
    ''' <summary>
    ''' Row numbers whose value cell PrepareGridForDisplay formats with one decimal place.
    ''' </summary>
    Private Decimal_rows As New List(Of Object)
    ''' <summary>
    ''' Row numbers whose value cell PrepareGridForDisplay formats with two decimal places.
    ''' </summary>
    Private LongDecimal_rows As New List(Of Object)
    Private m_intRowIndexForCombo As Integer = 0
    ''' <summary>
    ''' Insert position into header_rows_list, passed to Utilities.increase each time a header row
    ''' is added.
    ''' </summary>
    Private m_intRowIndexForHeader As Integer = 0
    Private m_intRowIndexForDecimal As Integer = 0
    Private m_listIntTypesCount As New List(Of EnumAlarmSettingTableVer7)
    ''' <summary>
    ''' Number of records CopyDataForReceive decodes. Only the TableSize setter assigns it.
    ''' </summary>
    Private m_intMaxAlarmsParameter As Integer
    Private Local_Total_Row As Integer

#End Region

    ''' <summary>
    ''' Sets the command ID, hides the column headers and allows sending. It also turns on the
    ''' branch in TableSize that derives the record count from the size the controller reports.
    ''' </summary>
    Public Sub New()
        m_intTableCommandID = 59
        _ShowColumnsHeader = False
        enable_send_to = True
        m_boolReadTableSizeFromController = True
    End Sub

    Public Overrides Property TableSize As Integer
        Get
            Return MyBase.TableSize
        End Get
        Set(value As Integer)
            m_intTotalTableDataSize = value
            ' The count is derived only when m_intRecordSize is already positive. TableSize
            ' therefore has to be set after InitializeTable; otherwise the count keeps its
            ' previous value, which is zero on a new instance.
            If m_boolReadTableSizeFromController And m_intRecordSize > 0 Then
                ' "\" truncates, so a partial trailing record is not counted. For example, 1500
                ' bytes / 15 gives 100 records, and 1514 / 15 also gives 100.
                m_intMaxAlarmsParameter = m_intTotalTableDataSize \ m_intRecordSize
            End If
        End Set
    End Property

    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects) '; We want to call the base class
        m_objAlarmSettingParameters = New AlarmSetting_Struct
        ' Subtracting one leaves out the one-byte row field. That field only tracks the grid row,
        ' and neither the receive loop nor the transmit loop converts it.
        m_intRecordSize = Utilities.sizeof(m_objAlarmSettingParameters) - 1
    End Sub

    ''' <summary>
    ''' Layout of one controller record; fields are converted in the order Type, Num, Value, Title,
    ''' IsDisplay. Title picks how Value is shown: 1 header, 2 combo, 3 time, 4 temperature, 5
    ''' difference, and 0 a number chosen by Type. row holds the grid row given during display.
    ''' </summary>
    Structure AlarmSetting_Struct
        Dim Type As EnumAlarmSettingTableVer7
        Dim Num As Integer '4
        Dim Value As Single '4
        Dim Title As Short '2
        Dim IsDisplay As Short '2
        Dim row As Byte '1
    End Structure

#Region "Receive And Transmit"


    Protected Overrides Sub CopyDataForReceive()
        ' Reading starts at offset 1 of conv_buf. Nothing in the loop advances addr, so moving
        ' from field to field and record to record is left to ElementConverterA.
        Dim addr As Integer = 1

        Try

            ' Runs m_intMaxAlarmsParameter times. With a count of zero no record is read and the
            ' list keeps whatever it held.
            For i = 0 To m_intMaxAlarmsParameter - 1
                ' A fresh structure for each record means row starts at zero and nothing from the
                ' previous record carries over.
                m_objAlarmSettingParameters = New AlarmSetting_Struct
                ' The field order here has to match CopyDataForTransmit exactly, or values would
                ' be written back into the wrong slots.
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Type, DataDirection.Receive, addr)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Num, DataDirection.Receive, addr)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Value, DataDirection.Receive, addr)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Title, DataDirection.Receive, addr)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.IsDisplay, DataDirection.Receive, addr)

                ' Every record is kept so that the whole table is sent back; only records with
                ' IsDisplay = 1 are shown.
                Me.m_listStructAlarmSetting.Add(m_objAlarmSettingParameters)

            Next


            addr = 68 '272 /4

        Catch ex As Exception
            ' The error is logged with the controller ID. Records decoded before the failure stay
            ' in the list.
            WriteErrorToFile("NewAlaramSetting", "CopyDataForReceive", m_intControllerID, , ex.ToString())
        End Try


    End Sub

    Protected Overrides Sub CopyDataForTransmit()
        ' Writing also starts at offset 1, matching the receive layout.
        Dim addr As Integer = 1
        Dim title As Byte = 0

        Try

            ' All records are written, in list order, so the transmitted buffer holds the whole
            ' table.
            For i = 0 To m_listStructAlarmSetting.Count - 1
                m_objAlarmSettingParameters = m_listStructAlarmSetting(i)
                ' Same field order as CopyDataForReceive, and the row byte is not written.
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Type, DataDirection.Transmit, addr)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Num, DataDirection.Transmit, addr)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Value, DataDirection.Transmit, addr)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.Title, DataDirection.Transmit, addr)
                Utilities.ElementConverterA(conv_buf, m_objAlarmSettingParameters.IsDisplay, DataDirection.Transmit, addr)

            Next

        Catch ex As Exception

        End Try

    End Sub


#End Region

#Region "Display"


    ''' <summary>
    ''' Styles the grid from the row lists built during conversion, so
    ''' ConvertDataFromStructureToDataTableAll must run first. Column 0 holds read-only labels and
    ''' column 1 holds the values.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        'setup columns
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        Dim i As Integer
        ' This is the DalnoMex combo_def, not the private structure of the same name
        ' declared in this class.
        Dim r As DalnoMex.combo_def
        'set combos 
        For i = 0 To combo_rows.Count - 1
            r = combo_rows(i)
            ' Each listed row's value cell is turned into a combo cell before the next loop fills
            ' its item list.
            dg_display.CellPresentation(r.grid_row, 1) = New DataGridViewComboBoxCell
        Next

        For i = 0 To combo_rows.Count - 1
            r = combo_rows(i)
            ' The loop is inclusive. A nof_combo_rows of 1 gives two items, keys PP_Yes_No0 and
            ' PP_Yes_No1, and a value of 7 gives eight WeekDays items, 0 through 7.
            For m = 0 To r.nof_combo_rows
                If r.name = "WeekDays" Then
                    ' WeekDays items are keyed by the enum name of each index rather than the bare
                    ' number, matching how the cell text is built during conversion.
                    dg_display.ComboCellList(r.grid_row, 1) = Language(r.name + "_" + CType(m, WeekDays).ToString)
                ElseIf r.name = "COMBO_NO_YES" Then
                    dg_display.ComboCellList(r.grid_row, 1) = Language("PP_Yes_No" & m)
                ElseIf r.name = "Related" Then
                    dg_display.ComboCellList(r.grid_row, 1) = Language("PP_Related" & m)
                ElseIf r.name = "PerMinOrHour" Then
                    dg_display.ComboCellList(r.grid_row, 1) = Language("PP_PerMinOrHour" & m)
                Else
                    ' Any other combo name is used directly as the language-key prefix, with the
                    ' index appended.
                    dg_display.ComboCellList(r.grid_row, 1) = Language(r.name & m)
                End If
            Next
        Next

        ' setup row as header 
        For i = 0 To header_rows_list.Count - 1
            dg_display.SetRowAsHeader(header_rows_list.Item(i), 0)
        Next

        ' setup call format to show decimal
        For i = 0 To Decimal_rows.Count - 1
            ' One decimal place, for example 21.46 shows as 21.5; used for temperature, difference
            ' and some plain number rows.
            dg_display.CellFormat(Decimal_rows(i), 1) = "{0:0.0}"
        Next

        ' setup call format to show long decimal
        For i = 0 To LongDecimal_rows.Count - 1
            ' Two decimal places, for example 2.5 shows as 2.50; used for the pressure rows.
            dg_display.CellFormat(LongDecimal_rows(i), 1) = "{0:0.00}"
        Next

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        ' Five columns are kept in the table but only the first two, label and value, are shown.
        ' Conversion also writes the lookup key into column 2 and the row number into column 3.
        m_intTableTotalColumns = 5
        m_intNumberOFColumnsToDisplay = 2
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        ConvertDataFromStructureToDataTableAll(dg_table)
    End Sub

    ''' <summary>
    ''' Walks every record but adds grid rows only for those with IsDisplay = 1, choosing label,
    ''' value conversion and styling from Title and Type. The row counter is stored into each record
    ''' so UpdateStruct can read the edited value from the same row.
    ''' </summary>
    Public Sub ConvertDataFromStructureToDataTableAll(ByRef dg_table As datagridTable)
        Dim row As Integer = 0
        Dim decimal_counter As Integer = 0
        Dim longdecimal_counter As Integer = 0
        Try
            With dg_table
                For i As Short = 0 To Me.m_listStructAlarmSetting.Count - 1
                    m_objAlarmSettingParameters = Me.m_listStructAlarmSetting(i)
                    ' Records with IsDisplay other than 1 get no row, and the counter does not
                    ' advance for them.
                    If (Me.m_listStructAlarmSetting(i).IsDisplay = 1) Then
                        Select Case m_objAlarmSettingParameters.Title
                            Case 0
                                Select Case m_listStructAlarmSetting(i).Type
                                    Case 24
                                        dg_table.AddRow()
                                        ' In the label, # is replaced by Num + 1, so Num 2 shows
                                        ' as 3, and column 2 gets the type name, a space and 3.
                                        .Cell(row, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString).ToString.Replace("#", CType(m_objAlarmSettingParameters.Num + 1, String))
                                        ' Weight values pass through WeightToView here;
                                        ' UpdateStruct reverses this with WeightToTransmit for
                                        ' types 24 and 25.
                                        .Cell(row, 1) = WeightToView(Me.m_listStructAlarmSetting(i).Value)
                                        .Cell(row, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString & " " & m_objAlarmSettingParameters.Num + 1
                                        .Cell(row, 3) = row
                                    Case 25
                                        dg_table.AddRow()
                                        .Cell(row, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                        .Cell(row, 1) = WeightToView(Me.m_listStructAlarmSetting(i).Value)
                                        .Cell(row, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                        .Cell(row, 3) = row
                                    Case 28, 30, 33, 34, 42
                                        ' These types get no row on G3 and G4_TABLET controllers.
                                        ' The second Select below skips them the same way, so row
                                        ' numbering stays aligned.
                                        Select Case m_enumPlatinumType
                                            Case ControllerType.G3, ControllerType.G4_TABLET
                                            Case Else
                                                dg_table.AddRow()
                                                .Cell(row, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                                .Cell(row, 1) = String.Format(Me.m_listStructAlarmSetting(i).Value, "0")
                                                .Cell(row, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                                .Cell(row, 3) = row
                                        End Select

                                        Exit Select
                                    Case 29, 31, 32, 35, 40
                                        Select Case m_enumPlatinumType
                                            Case ControllerType.G3, ControllerType.G4_TABLET
                                            Case Else
                                                dg_table.AddRow()
                                                .Cell(row, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                                .Cell(row, 1) = String.Format(Me.m_listStructAlarmSetting(i).Value, "0:0.0")
                                                .Cell(row, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString 'row name
                                                ' Lists this row for one-decimal formatting in
                                                ' PrepareGridForDisplay.
                                                Decimal_rows.Insert(Utilities.increase(decimal_counter), row)
                                                .Cell(row, 3) = row
                                        End Select
                                    Case 48
                                        dg_table.AddRow()
                                        ' Num + 1 is computed before concatenation because + binds
                                        ' tighter than &, so Num 0 gives a label ending in 1.
                                        .Cell(row, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString) & " " & m_objAlarmSettingParameters.Num + 1
                                        .Cell(row, 1) = String.Format(Me.m_listStructAlarmSetting(i).Value, "0")
                                        .Cell(row, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString & " " & m_objAlarmSettingParameters.Num + 1
                                        .Cell(row, 3) = row
                                    Case 57, 58
                                        dg_table.AddRow()
                                        ' The unit in the label follows length_unit: psi gives
                                        ' (PSI), and anything else gives (BAR).
                                        Dim psi As String = " (BAR)"
                                        If length_unit = LengthUnits.psi Then
                                            psi = " (PSI)"
                                        End If

                                        .Cell(row, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString) & psi
                                        ' PsiToView converts the value for display, and
                                        ' UpdateStruct uses PsiToTransmit on the way back. The row
                                        ' is listed for two-decimal formatting.
                                        .Cell(row, 1) = PsiToView(Me.m_listStructAlarmSetting(i).Value)
                                        .Cell(row, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                        LongDecimal_rows.Insert(Utilities.increase(longdecimal_counter), row)
                                        .Cell(row, 3) = row
                                        Exit Select

                                    Case Else
                                        dg_table.AddRow()
                                        .Cell(row, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                        .Cell(row, 1) = String.Format(Me.m_listStructAlarmSetting(i).Value, "0")
                                        .Cell(row, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                        .Cell(row, 3) = row
                                End Select

                            Case 1
                                'STRUCTURE ( header )
                                Select Case m_listStructAlarmSetting(i).Type
                                    ' Header types 26, 36 and 44 are skipped on G3 and G4_TABLET,
                                    ' matching the row skip below.
                                    Case 26, 36, 44
                                        Select Case m_enumPlatinumType
                                            Case ControllerType.G3, ControllerType.G4_TABLET
                                            Case Else
                                                dg_table.AddRow()
                                                ' Header rows get only a label and an empty value.
                                                ' No key or row number goes into columns 2 and 3,
                                                ' and UpdateStruct leaves their Value as received.
                                                header_rows_list.Insert(Utilities.increase(m_intRowIndexForHeader), row)
                                                .Cell(row, 0) = Language("AlarmSetParametersHeader_" & m_objAlarmSettingParameters.Type.ToString)
                                                .Cell(row, 1) = ""
                                        End Select

                                    Case Else
                                        dg_table.AddRow()
                                        header_rows_list.Insert(Utilities.increase(m_intRowIndexForHeader), row)
                                        .Cell(row, 0) = Language("AlarmSetParametersHeader_" & m_objAlarmSettingParameters.Type.ToString)
                                        .Cell(row, 1) = ""
                                End Select


                            Case 2
                                ' Combo
                                Select Case m_objAlarmSettingParameters.Type
                                    Case 10
                                        dg_table.AddRow()
                                        .Cell(row, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                        ' The stored number is cast to WeekDays and its name used
                                        ' as the language key, so the shown text matches one of
                                        ' the combo items built in PrepareGridForDisplay.
                                        .Cell(row, 1) = Language("WeekDays_" & CType(m_objAlarmSettingParameters.Value, WeekDays).ToString)
                                        .Cell(row, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                        .Cell(row, 3) = row
                                        ' Registers this row and the combo name in combo_rows,
                                        ' which PrepareGridForDisplay later turns into a combo
                                        ' cell.
                                        define_grid_cell_combo(row, 7, "WeekDays", combo_rows)
                                    Case 14, 17
                                        dg_table.AddRow()
                                        .Cell(row, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                        .Cell(row, 1) = Language("PP_Related" & m_objAlarmSettingParameters.Value)
                                        .Cell(row, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                        .Cell(row, 3) = row
                                        define_grid_cell_combo(row, 2, "Related", combo_rows)
                                    Case 27, 39
                                        Select Case m_enumPlatinumType
                                            Case ControllerType.G3, ControllerType.G4_TABLET
                                            Case Else
                                                dg_table.AddRow()
                                                .Cell(row, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                                .Cell(row, 1) = Language("PP_Yes_No" & m_objAlarmSettingParameters.Value)
                                                ' Unlike most rows, the key here uses the type's
                                                ' numeric value rather than its name.
                                                .Cell(row, 2) = "AlarmSetParameters_" & CType(m_objAlarmSettingParameters.Type, Integer)
                                                .Cell(row, 3) = row
                                                define_grid_cell_combo(row, 1, "COMBO_NO_YES", combo_rows)
                                        End Select
                                    Case 41
                                        Select Case m_enumPlatinumType
                                            Case ControllerType.G3, ControllerType.G4_TABLET
                                            Case Else
                                                dg_table.AddRow()
                                                .Cell(row, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                                .Cell(row, 1) = Language("PP_PerMinOrHour" & m_objAlarmSettingParameters.Value)
                                                .Cell(row, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                                .Cell(row, 3) = row
                                                define_grid_cell_combo(row, 1, "PerMinOrHour", combo_rows)
                                        End Select
                                    ' Type 67 is shown on every controller type, unlike 27 and 39.
                                    Case 67

                                        dg_table.AddRow()
                                        .Cell(row, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                        .Cell(row, 1) = Language("PP_Yes_No" & m_objAlarmSettingParameters.Value)
                                        .Cell(row, 2) = "AlarmSetParameters_" & CType(m_objAlarmSettingParameters.Type, Integer)
                                        .Cell(row, 3) = row
                                        define_grid_cell_combo(row, 1, "COMBO_NO_YES", combo_rows)

                                End Select

                            Case 3 'Time
                                Select Case m_listStructAlarmSetting(i).Type
                                    Case 37, 38, 45, 46
                                        Select Case m_enumPlatinumType
                                            Case ControllerType.G3, ControllerType.G4_TABLET
                                            Case Else
                                                dg_table.AddRow()
                                                .Cell(row, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                                ' FromNumToTime turns the stored number into time
                                                ' text; UpdateStruct reverses it with FromTimeToNum.
                                                .Cell(row, 1) = FromNumToTime(Me.m_listStructAlarmSetting(i).Value)
                                                .Cell(row, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                                .Cell(row, 3) = row
                                        End Select

                                    Case 60, 61
                                        Select Case m_enumPlatinumType
                                            ' As time rows, types 60 and 61 appear only on G3E and
                                            ' G3H. HasGridRow applies the same test, so the row
                                            ' counter and the read-back stay in step.
                                            Case ControllerType.G3E, ControllerType.G3H
                                                dg_table.AddRow()
                                                .Cell(row, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                                .Cell(row, 1) = FromNumToTime(Me.m_listStructAlarmSetting(i).Value)
                                                .Cell(row, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                                .Cell(row, 3) = row
                                        End Select
                                    Case Else
                                        dg_table.AddRow()
                                        .Cell(row, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                        .Cell(row, 1) = FromNumToTime(Me.m_listStructAlarmSetting(i).Value)
                                        .Cell(row, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                        .Cell(row, 3) = row
                                End Select

                            Case 4 'Temperature
                                dg_table.AddRow()
                                .Cell(row, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                ' TempToView converts for display and the row gets one decimal
                                ' place; UpdateStruct reverses this with TempToTransmit.
                                .Cell(row, 1) = TempToView(Me.m_listStructAlarmSetting(i).Value)
                                .Cell(row, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                Decimal_rows.Insert(Utilities.increase(decimal_counter), row)
                                .Cell(row, 3) = row

                            Case 5 'Diff
                                dg_table.AddRow()
                                .Cell(row, 0) = Language("AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString)
                                ' DiffToView converts for display with one decimal place;
                                ' UpdateStruct reverses this with DiffToTransmit.
                                .Cell(row, 1) = DiffToView(Me.m_listStructAlarmSetting(i).Value)
                                .Cell(row, 2) = "AlarmSetParameters_" & m_objAlarmSettingParameters.Type.ToString
                                Decimal_rows.Insert(Utilities.increase(decimal_counter), row)
                                .Cell(row, 3) = row

                        End Select

                        ' This second Select only decides whether the row counter advances. It
                        ' must skip exactly the records the first Select skipped, or every later
                        ' record would point at the wrong grid row.
                        Select Case m_listStructAlarmSetting(i).Type 'NumOfAlarmTypeInDisplay
                            Case 26 To 42, 44 To 46
                                Select Case m_enumPlatinumType
                                    Case ControllerType.G3, ControllerType.G4_TABLET
                                    Case Else
                                        ' The copy is changed and then assigned back because
                                        ' reading a structure from the list yields a copy, not the
                                        ' stored item.
                                        m_objAlarmSettingParameters.row = row
                                        Me.m_listStructAlarmSetting(i) = m_objAlarmSettingParameters
                                        row += 1
                                End Select
                            Case 60, 61
                                ' Types 60 and 61 advance the counter only when HasGridRow agrees,
                                ' for example type 60 with Title 3 on a G3E controller.
                                If HasGridRow(m_objAlarmSettingParameters) Then
                                    m_objAlarmSettingParameters.row = row
                                    Me.m_listStructAlarmSetting(i) = m_objAlarmSettingParameters
                                    row += 1
                                End If
                            Case Else
                                m_objAlarmSettingParameters.row = row
                                Me.m_listStructAlarmSetting(i) = m_objAlarmSettingParameters
                                row += 1
                        End Select
                    End If

                Next

                ' The number of rows added becomes the table's total. For example, three displayed
                ' records with one skipped on a G3 give 2.
                m_intTableTotalRows = row
                UpdateHelpArray(dg_table)
            End With
        Catch ex As Exception
            ' The error is logged. Rows and record row numbers set before the failure remain in
            ' place.
            WriteErrorToFile("NewAlaramSetting", "ConvertDataFromStructureToDataTable", m_intControllerID, , ex.ToString())
        End Try
    End Sub

#End Region

    ' This function will check if a scalar value or a combo is equal to another scalar value
    Private Function FindValueIndexInArray(s As Object) As Boolean
        'check if we search combo code (usually string ) or combo value array index (short usually)
        Select Case s.GetType.Name

            ' Compares s with Utilities.SearchedValue. A string matches ignoring case, so Abc
            ' equals abc.
            Case "String" 'the search value is a string - STRING_MODE
                If s.ToLower = Utilities.SearchedValue.ToLower Then
                    Return True
                End If
            ' The match is by type name only. The cast below expects DalnoMex.combo_def,
            ' which is compared by its grid row.
            Case "combo_def"
                ' For a combo definition only grid_row is compared, so a searched value of 4
                ' matches the combo on grid row 4.
                With CType(s, DalnoMex.combo_def)
                    If .grid_row = Utilities.SearchedValue Then
                        Return True
                    End If
                End With

            Case Else 'the array hold uint (should add more else case) - UINT_MODE
                ' Any other type is compared with a late-bound =, so both values need to be
                ' comparable at run time.
                If s = Utilities.SearchedValue Then
                    Return True
                End If

        End Select
        ' False when nothing matched, including a string with different text.
        Return False
    End Function

    ''' <summary>Find the value at the column 1 in the grid, by the parameter name text at the column 2.</summary>
    Private Function GetValueFromGridByName(ByVal dg_table As datagridTable,
                                            ByVal param_name As String,
                                            Optional ByVal param_index As Integer = 0,
                                            Optional ByRef param_row_number As Integer = 0) As Object

        Dim ret_val As Object = Nothing
        Dim r() As DataRow
        ' Single quotes are doubled so the name stays a literal inside the filter, for example a'b
        ' becomes a''b. Several rows can share a name, so param_index picks among the matches.
        r = dg_table.GetDataTable.Select("Column3='" & Replace(param_name, "'", "''") & "'")
        ' With fewer matches than param_index + 1, indexing r throws, and the exception reaches
        ' the caller.
        ret_val = r(param_index).Item(1)
        ' The row number stored during conversion is returned through the ByRef argument as well.
        param_row_number = r(param_index).Item(3)

        Return ret_val
    End Function

    Private Function GetRowNumFromGridByName(ByVal dg_table As datagridTable,
                                        ByVal param_name As String,
                                        Optional ByVal param_index As Integer = 0) As Object
        Dim ret_val As Object = Nothing
        Dim r() As DataRow
        ' Same filter as GetValueFromGridByName, but only the stored row number is returned.
        r = dg_table.GetDataTable.Select("Column3='" & Replace(param_name, "'", "''") & "'")
        ret_val = r(param_index).Item(3)
        Return ret_val
    End Function

    ''' <summary>
    ''' Tells whether a record was given a grid row during conversion, using the same rules as the
    ''' row-advancing Select there. Type 60 with Title 3 gives False on G3 and True on G3E, and with
    ''' Title 0 it gives True on any controller.
    ''' </summary>
    Private Function HasGridRow(p As AlarmSetting_Struct) As Boolean
        Select Case p.Type
            Case 26 To 42, 44 To 46
                Select Case m_enumPlatinumType
                    Case ControllerType.G3, ControllerType.G4_TABLET
                        Return False
                End Select
            Case 60, 61
                If p.Title = 3 AndAlso m_enumPlatinumType <> ControllerType.G3E AndAlso m_enumPlatinumType <> ControllerType.G3H Then
                    Return False
                End If
        End Select
        Return True
    End Function

    Private Structure combo_def
        Dim grid_row As Integer
        Dim nof_combo_rows As Integer
        Dim type As String
        Dim name As String
    End Structure

    ''' <summary>
    ''' Copies edited grid values back into the records through each record's stored row. It relies
    ''' on a prior conversion with the same controller type, so the rows line up.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Try

            With dg_table

                For i As Short = 0 To Me.m_listStructAlarmSetting.Count - 1
                    m_objAlarmSettingParameters = Me.m_listStructAlarmSetting(i)
                    ' HasGridRow filters out records that were given no row, so their Value is
                    ' never overwritten from an unrelated grid row.
                    If Me.m_listStructAlarmSetting(i).IsDisplay = 1 AndAlso HasGridRow(m_objAlarmSettingParameters) Then
                        ' Title selects how the cell text is converted back. Combo records (Title
                        ' 2) are read from dg_display rather than dg_table, and headers (Title 1)
                        ' keep their received Value.
                        Select Case m_objAlarmSettingParameters.Title
                            Case 0
                                Select Case m_listStructAlarmSetting(i).Type
                                    Case 24, 25
                                        ' Weight types go back through WeightToTransmit, mirroring
                                        ' the WeightToView used for display.
                                        m_objAlarmSettingParameters.Value = WeightToTransmit(.Cell(m_objAlarmSettingParameters.row, 1))
                                    Case 57, 58
                                        ' Pressure types go back through PsiToTransmit, mirroring
                                        ' PsiToView.
                                        m_objAlarmSettingParameters.Value = PsiToTransmit(.Cell(m_objAlarmSettingParameters.row, 1))
                                    Case Else
                                        ' Other plain numbers are taken as the cell holds them.
                                        m_objAlarmSettingParameters.Value = .Cell(m_objAlarmSettingParameters.row, 1)

                                End Select


                            Case 1
                                'STRUCTURE ( header )

                            Case 2
                                ' Combo
                                m_objAlarmSettingParameters.Value = dg_display(m_objAlarmSettingParameters.row, 1)
                                Exit Select
                            ' Time text is turned back into a number with FromTimeToNum.
                            Case 3
                                ' Time
                                m_objAlarmSettingParameters.Value = FromTimeToNum(.Cell(m_objAlarmSettingParameters.row, 1))

                            ' Temperature cells go back through TempToTransmit, mirroring
                            ' TempToView.
                            Case 4
                                'Temperature
                                m_objAlarmSettingParameters.Value = TempToTransmit(.Cell(m_objAlarmSettingParameters.row, 1))
                            ' Difference cells go back through DiffToTransmit, mirroring
                            ' DiffToView.
                            Case 5
                                'Diff
                                m_objAlarmSettingParameters.Value = DiffToTransmit(.Cell(m_objAlarmSettingParameters.row, 1))
                        End Select
                    End If
                    ' Written back for every record, including hidden ones, which simply store
                    ' their unchanged copy.
                    Me.m_listStructAlarmSetting(i) = m_objAlarmSettingParameters
                Next
            End With
        Catch ex As Exception
            ' On an error the loop stops: earlier records keep the new values and later ones keep
            ' the old.
            WriteErrorToFile("NewAlaramSetting", "UpdateStruct", m_intControllerID, , ex.ToString())

        End Try

    End Sub
End Class
