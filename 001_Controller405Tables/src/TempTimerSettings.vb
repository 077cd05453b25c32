Imports System.Drawing
Imports System.Windows.Forms
Imports DalnoMex
Imports SolnoLio
Imports Ralsator
Imports Controller_403_Tables

Public Class TempTimerSettings
	Inherits cPlatinumTable

    ''' <summary>
    ''' One controller record, 2+2+4+4 = 12 bytes, one per relay index. Stage is 1 when that relay
    ''' is listed in the table. P_On and Off are offsets from the set temperature in transmit units,
    ''' not absolute temperatures. Timer holds the value written back from display column 3.
    ''' </summary>
    Structure TempTimerSettings_Struct
        Dim Stage As Short
        Dim Timer As Short
        Dim P_On As Single
        Dim Off As Single
    End Structure

    ''' <summary>
    ''' Raw records indexed by relay number, elements 0 to 138. CopyData fills them in buffer order.
    ''' UpdateStruct writes each grid row back to the element whose index equals that row's relay
    ''' value.
    ''' </summary>
    Protected timer_set(138) As TempTimerSettings_Struct

    ''' <summary>
    ''' One grid row after conversion: the relay it belongs to, and absolute On and Off temperatures
    ''' made by adding the set temperature to the stored offsets.
    ''' </summary>
    Protected Structure TempTimerSettingsForDisplay_Struct
        Dim Stage As Relays
        Dim Timer As Short
        Dim P_On As Single
        Dim Off As Single
    End Structure

    ''' <summary>
    ''' Rows in display order, built and sorted by SetRowsAndColsNumVer3. PrepareGridForDisplay,
    ''' ConvertDataFromStructureToDataTable and ValueValidation all look up a row's relay here.
    ''' </summary>
    Protected P_Set(137) As TempTimerSettingsForDisplay_Struct

    ''' <summary>
    ''' Swap holder for the bubble sort in SetRowsAndColsNumVer3.
    ''' </summary>
    Protected Sett As TempTimerSettingsForDisplay_Struct

    ''' <summary>
    ''' Row-to-relay map filled by ConvertDataFromStructureToDataTable and read by UpdateStruct, so
    ''' the grid must be converted before its edits are written back.
    ''' </summary>
    Protected Stage(139) As Relays
    Private set_temp As Single


    Protected _STD As STD
    Protected _Setup As Controller_403_Tables.Setup

    Public Sub New()
        MyBase.New()
        m_intTableCommandID = 27
        _ShowColumnsHeader = True
        enable_send_to = True
        ' The record size comes from the structure itself, 12 bytes. CopyData steps through the
        ' buffer by the same amount.
        m_intRecordSize = Len(timer_set(0))
    End Sub
    ReadOnly Property RowsNumber As Integer
        Get
            ' Matches the capacity of P_Set, elements 0 to 137.
            Return 138
        End Get
    End Property
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)

        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        Dim i As Integer
        Dim objName As String
        ' Related objects are matched by runtime type name. Any type other than Setup or STD is
        ' ignored, and if a type appears twice the later one wins. SetRowsAndColsNumVer3 and
        ' UpdateStruct dereference both directly, so both must be present before rows are built.
        For i = 0 To _RelatedObjects.Count - 1
            objName = _RelatedObjects(i).GetType.Name
            Select Case objName

                Case "Setup"
                    _Setup = _RelatedObjects(i)

                Case "STD" : _STD = _RelatedObjects(i)


            End Select
        Next


    End Sub


    Overrides Function TransmitData(ByVal Primery As Byte, ByVal offset As UShort) As Boolean
        Dim ret As Boolean
        ' This table's records go first. When an STD table is linked, its five values are packed
        ' into its own buffer and sent next at offset 0, and that second result replaces the first
        ' as the return value.
        ret = MyBase.TransmitData(Primery, offset)
        If Not _STD Is Nothing Then
            _STD.CopyData(DataDirection.WriteToStructure)
            ret = _STD.TransmitData(Primery, 0)
        End If
        Return ret
    End Function


    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        Dim i As Integer
        Dim ind As Integer
        Dim n As Integer

        ind = 0 ' index within structure (to be transmitted)
        n = 1 ' index within array (to be displayed)

        ' go over all bytes (offset from beginning of data) - ready for multiple values in an array
        For i = 1 To m_intTotalTableDataSize Step Len(timer_set(0))
            ' n is the buffer position shared by all four calls and is not reset between records,
            ' so Stage, Timer, P_On, Off is the record layout. The loop runs once per 12-byte
            ' record: 1656 data bytes give 138 passes, with ind 0 to 137. ind stays inside
            ' timer_set only while the data holds at most 139 records.
            ElementConverterA(conv_buf, timer_set(ind).Stage, data_direction, n)
            ElementConverterA(conv_buf, timer_set(ind).Timer, data_direction, n)
            ElementConverterA(conv_buf, timer_set(ind).P_On, data_direction, n)
            ElementConverterA(conv_buf, timer_set(ind).Off, data_direction, n)
            ind = ind + 1

        Next i

    End Sub


    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        ' Column roles: 0 is the relay name, 1 the On temperature, 2 the Off temperature, 3 the
        ' timer. Only columns 1 and 2 get a one-decimal format.
        dg_display.TheDataGrid.Columns(0).HeaderText = Language("PP_Device")
        dg_display.TheDataGrid.Columns(1).HeaderText = Language("PP_ONN")
        dg_display.TheDataGrid.Columns(2).HeaderText = Language("PP_OFF")
        dg_display.TheDataGrid.Columns(3).HeaderText = Language("PP_Timer")


        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(2) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(3) = DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.ColumnFormat(1) = "{0:0.0}"
        dg_display.ColumnFormat(2) = "{0:0.0}"
        dg_display.ColumnSpecialPresentation(1) = "XXXX"
        dg_display.ColumnSpecialPresentation(2) = "XXXX"

        Dim i As Integer
        Dim j As Integer
        ' Editing is set per row from its relay. The set-temperature row keeps a read-only On
        ' value. Ventilation rows and the fixed relay ranges get a locked grey timer cell. Every
        ' other relay gets a combo box offering six timer texts.
        For i = 0 To m_intTableTotalRows - 1
            Select Case P_Set(i).Stage
                Case Relays.SET_TEMPERATURE
                    dg_display.TheDataGrid.Rows(i).Cells(1).ReadOnly = True
                    dg_display.TheDataGrid.Rows(i).Cells(2).ReadOnly = True
                    dg_display.TheDataGrid.Rows(i).Cells(3).ReadOnly = True


                    dg_display.TheDataGrid.Rows(i).Cells(2).Style.BackColor = Color.LightGray
                    dg_display.TheDataGrid.Rows(i).Cells(3).Style.BackColor = Color.LightGray
                Case Relays.TUNNEL, Relays.NATURAL, Relays.FAN_ON_ZERO To Relays.TANK, Relays.ON2 To Relays.HEATER6
                    dg_display.TheDataGrid.Rows(i).Cells(3).ReadOnly = True
                    dg_display.TheDataGrid.Rows(i).Cells(3).Style.BackColor = Color.LightGray
                Case Else
                    dg_display.CellPresentation(i, 3) = New DataGridViewComboBoxCell
                    dg_display.ComboCellList(i, 3) = CType(Language("PP_Timers0"), String)
                    dg_display.ComboCellList(i, 3) = CType(Language("PP_Timers1"), String)
                    dg_display.ComboCellList(i, 3) = CType(Language("PP_Timers2"), String)
                    dg_display.ComboCellList(i, 3) = CType(Language("PP_Timers3"), String)
                    dg_display.ComboCellList(i, 3) = CType(Language("PP_Timers4"), String)
                    dg_display.ComboCellList(i, 3) = CType(Language("PP_Timers5"), String)


            End Select
        Next

        ' Any cell holding the PP_Timers0 text is blanked, so a relay with timer 0 shows an empty
        ' timer cell rather than that text.
        For i = 0 To m_intTableTotalRows - 1
            For j = 0 To m_intTableTotalColumns - 1
                If dg_display.Item(i, j).ToString = CType(Language("PP_Timers0"), String) Then
                    dg_display.Item(i, j) = ""

                End If
            Next
        Next

        Return True
    End Function


    Public Overrides Sub SetRowsAndColsNum()

        ' Rows are built only for table version 3 and later. For earlier versions the row and
        ' column counts keep whatever values they already had.
        If Table_Version >= 3 Then
            SetRowsAndColsNumVer3()

        End If
    End Sub

    ''' <summary>
    ''' Builds P_Set. It adds one row for each enabled relay among indices 0 to 135, then tunnel and
    ''' natural rows when Setup turns them on, then the set-temperature row. It then sorts them by
    ''' On, highest first. l is always one past the row being filled, so l - 1 is the slot to write
    ''' and the final l is the row count.
    ''' </summary>
    Protected Overridable Sub SetRowsAndColsNumVer3()

        Dim Stage() As Relays
        m_intTableTotalColumns = 4
        Dim i As Integer
        Dim l As Integer = 1
        For i = 0 To 135
            ' A relay joins the table only when its record's Stage is 1. The row's relay value is
            ' the record index itself, and On and Off become absolute by adding the set
            ' temperature.
            If timer_set(i).Stage = 1 Then
                ReDim Preserve Stage(l - 1)

                P_Set(l - 1).Stage = i
                Stage(l - 1) = P_Set(l - 1).Stage
                P_Set(l - 1).P_On = _STD.STDData.Set_Temperature + timer_set(i).P_On
                P_Set(l - 1).Off = _STD.STDData.Set_Temperature + timer_set(i).Off
                P_Set(l - 1).Timer = timer_set(i).Timer
                l = l + 1
            End If

        Next
        ' Tunnel and natural rows take their offsets from STD rather than timer_set, and carry no
        ' timer.
        If _Setup.Tunnel = 1 Then
            P_Set(l - 1).Stage = Val(Relays.TUNNEL)
            P_Set(l - 1).P_On = _STD.STDData.Set_Temperature + _STD.STDData.Tunnel_On
            P_Set(l - 1).Off = _STD.STDData.Set_Temperature + _STD.STDData.Tunnel_Off
            l = l + 1
        End If

        If _Setup.NaturalVent = 1 Then
            P_Set(l - 1).Stage = Val(Relays.NATURAL)
            P_Set(l - 1).P_On = _STD.STDData.Set_Temperature + _STD.STDData.Natural_On
            P_Set(l - 1).Off = _STD.STDData.Set_Temperature + _STD.STDData.Natural_Off
            l = l + 1
        End If


        P_Set(l - 1).Stage = Val(Relays.SET_TEMPERATURE)
        ' The extra 0.01 puts the set-temperature row above any relay whose On equals the set
        ' temperature exactly, since the sort places higher On first. Example: set 20.0 gives
        ' 20.01, which sorts above a relay with offset 0 at 20.0.
        ' ConvertDataFromStructureToDataTable shows the real set temperature, not this value.
        P_Set(l - 1).P_On = _STD.STDData.Set_Temperature + 0.01
        ' A NONE row with On 0 is written just past the last row as an end marker. It is not
        ' counted in the row total.
        If (l + 1) < 106 Then
            P_Set(l).Stage = Relays.NONE
            P_Set(l).P_On = 0

        End If

        Dim finished As Boolean = False
        ' Bubble sort over rows 0 to l - 1, repeated until a pass makes no swap. A row moves up
        ' when the row above has a lower On or an On of 0, but never when its own On is 0, so zero
        ' rows end at the bottom. Example: On 18, 24, 20.01 becomes 24, 18, 20.01 and then 24,
        ' 20.01, 18.
        While finished = False
            finished = True
            For i = 1 To l - 1
                If (P_Set(i - 1).P_On < P_Set(i).P_On Or P_Set(i - 1).P_On = 0) Then
                    If P_Set(i).P_On <> 0 Then
                        Sett = P_Set(i - 1)
                        P_Set(i - 1) = P_Set(i)
                        P_Set(i) = Sett
                        finished = False
                    End If
                End If
            Next

        End While

        m_intTableTotalRows = l
    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim i As Integer


        For i = 0 To m_intTableTotalRows - 1
            ' Records each row's relay for UpdateStruct, which reads Stage instead of P_Set.
            Stage(i) = P_Set(i).Stage
            dg_table.AddData(Me.GetRelayLanguageString(Stage(i)), i, 0)
            dg_table.AddData(Me.TempToView(P_Set(i).P_On), i, 1)

            ' Every " L" in the relay name is removed from the name column.
            If dg_table(i, 0).ToString.Contains(" L") Then dg_table(i, 0) = dg_table(i, 0).ToString.Replace(" L", "")

            Select Case P_Set(i).Stage

                Case Relays.SET_TEMPERATURE
                    ' Column 1 is overwritten with the true set temperature, dropping the 0.01
                    ' added for sorting. The value also becomes m_intSetTemperature, which
                    ' ValueValidation uses as the upper bound for On in relays 1 to 63.
                    dg_table.AddData(Me.TempToView(_STD.STDData.Set_Temperature), i, 1)
                    m_intSetTemperature = dg_table(i, 1)
                    dg_table.AddData("", i, 2)
                    dg_table.AddData("", i, 3)

                Case Relays.NATURAL, Relays.TUNNEL
                    dg_table(i, 0) += " " & Language("Setting").ToString().ToUpper()
                    dg_table.AddData(Me.TempToView(P_Set(i).Off), i, 2)
                    dg_table.AddData("", i, 3)

                Case Relays.FAN_ON_ZERO To Relays.TANK, Relays.ON2 To Relays.HEATER6
                    dg_table.AddData(Me.TempToView(P_Set(i).Off), i, 2)
                    dg_table.AddData("", i, 3)
                Case Relays.LP
                    dg_table.AddData(Me.TempToView(P_Set(i).Off), i, 2)
                    dg_table.AddData("", i, 3)
                Case Else
                    dg_table.AddData(Me.TempToView(P_Set(i).Off), i, 2)
                    ' For a Short, Timer <> Nothing is a test against 0. Both branches therefore
                    ' give PP_Timers0 for timer 0, and PP_TimersN for any other N.
                    If P_Set(i).Timer <> Nothing Then
                        dg_table.AddData(Language("PP_Timers" & CStr(CInt(P_Set(i).Timer))), i, 3)
                    Else
                        dg_table.AddData(Language("PP_Timers0"), i, 3)

                    End If


            End Select

        Next

        ' Called after every row is filled. ValueValidation restores rejected entries from
        ' help_array.
        Me.UpdateHelpArray(dg_table)
    End Sub


    ''' <summary>
    ''' set_temp is found first because every other row is stored as an offset from it. It stays 0
    ''' if no set temperature row exists. STD changes go into the copy std_data and reach STDData
    ''' only after every row converts. A failing row is logged and rethrown, so STDData is left
    ''' unchanged.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        Dim i As Integer
        Dim j As Integer
        Dim set_temp As Single
        Dim std_data As STD_Struct

        std_data = _STD.STDData
        For i = 0 To m_intTableTotalRows - 1
            ' set_temp is read in view units from the grid, so each difference below is in view
            ' units until DiffToTransmit converts it.
            If Stage(i) = Relays.SET_TEMPERATURE Then
                set_temp = dg_table(i, 1)
                Exit For
            End If
        Next
        j = 1

        For i = 0 To m_intTableTotalRows - 1
            Try
                Select Case Stage(i)
                    Case Relays.NATURAL

                        std_data.Natural_On = DiffToTransmit(dg_table(i, 1) - set_temp)
                        std_data.Natural_Off = DiffToTransmit(dg_table(i, 2) - set_temp)
                    Case Relays.TUNNEL
                        std_data.Tunnel_On = DiffToTransmit(dg_table(i, 1) - set_temp)
                        std_data.Tunnel_Off = DiffToTransmit(dg_table(i, 2) - set_temp)
                    Case Relays.SET_TEMPERATURE
                        std_data.Set_Temperature = TempToTransmit(dg_table(i, 1))


                    Case Relays.FAN_ON_ZERO To Relays.TANK, Relays.ON2 To Relays.HEATER6
                        ' The relay value is tested as a Boolean. Any nonzero relay marks its
                        ' record enabled, and relay 0 writes Stage 0.
                        If Stage(i) Then
                            Me.timer_set(Stage(i)).Stage = 1
                        Else
                            Me.timer_set(Stage(i)).Stage = 0
                        End If
                        Me.timer_set(Stage(i)).P_On = DiffToTransmit(dg_table(i, 1) - set_temp)
                        Me.timer_set(Stage(i)).Off = DiffToTransmit(dg_table(i, 2) - set_temp)
                        ' Relays in these ranges never carry a timer, so any stored timer is
                        ' cleared.
                        Me.timer_set(Stage(i)).Timer = 0
                    Case Else 'Timer
                        If Stage(i) Then
                            Me.timer_set(Stage(i)).Stage = 1
                        Else
                            Me.timer_set(Stage(i)).Stage = 0
                        End If
                        Me.timer_set(Stage(i)).P_On = DiffToTransmit(dg_table(i, 1) - set_temp)
                        Me.timer_set(Stage(i)).Off = DiffToTransmit(dg_table(i, 2) - set_temp)
                        ' Timer comes from the display grid, not the data table. CByte throws on a
                        ' value that is not numeric or lies outside 0 to 255, and the catch logs
                        ' and rethrows. timer_set is written row by row, so records of rows before
                        ' a failing one keep their new values.
                        Me.timer_set(Stage(i)).Timer = CByte(dg_display.Item(i, 3))
                End Select
            Catch ex As Exception
                WriteErrorToFile("TempAndTimerSetting", "UpdateStruct", Me.m_intControllerID, TableCmd, ex.ToString)
                Throw
            End Try
        Next
        _STD.STDData = std_data
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim max_val As Object = 0
        Dim min_val As Object = 0
        Dim current_val As Object = dg_table(row_num, col_num)
        Dim diff As Single
        ' An emptied cell gets its last accepted value back from help_array. After this check the
        ' timer column is accepted as it is.
        If current_val.ToString = "" Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If
        If col_num = 3 Then Return

        ' A value that fails CheckMinus or is not numeric is also restored.
        If CheckMinus(current_val) = False Or Not IsNumeric(current_val) Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If


        ' Default bounds for any column: from 32.9 in Fahrenheit, or TempToView(0) otherwise, up
        ' to TempToView(50). diff is the smallest allowed On/Off gap, 0.3 degree converted to view
        ' units.
        If temp_unit = TempUnits.FahrenheitF Then min_val = 32.9 Else min_val = TempToView(0)
        max_val = TempToView(50)

        diff = DiffToView(0.3)
        Select Case P_Set(row_num).Stage
            ' Relays 1 to 63, except 40, must have Off of at least On + diff, and their On may not
            ' exceed the set temperature. All other rows are the reverse: Off may be at most On -
            ' diff.
            Case 1 To 8, 9 To 16, 17 To 39, 41 To 63
                Select Case col_num
                    Case 2
                        max_val = TempToView(50)
                        min_val = CSng(dg_table(row_num, col_num - 1)) + diff
                    Case 1
                        max_val = String.Format("{0:0.0}", m_intSetTemperature)
                        min_val = TempToView(0.5)

                End Select
            Case Else
                Select Case col_num
                    Case 2
                        max_val = CSng(dg_table(row_num, col_num - 1)) - diff
                        min_val = TempToView(0.5)
                    Case 1
                        max_val = TempToView(50)
                        min_val = TempToView(0.5)
                End Select

        End Select


        ' An entry within bounds is still checked against its partner column before it becomes the
        ' restore value.
        If CheckMinMaxValue(current_val, min_val, max_val) Then

            Select Case P_Set(row_num).Stage
                Case 1 To 8, 9 To 16, 17 To 39, 41 To 63
                    Select Case col_num
                        Case 1
                            ' This repeats the set-temperature limit with a message, in case
                            ' CheckMinMaxValue passed the value.
                            If Val(dg_table(row_num, col_num)) > m_intSetTemperature Then
                                dg_table(row_num, col_num) = help_array(row_num, col_num)
                                MessageBox.Show(Language("PB_Message1"))
                                Exit Sub
                            End If
                            ' An On too close to Off does not reject the entry; Off is pushed up
                            ' to On + diff. Example: On 22.0, Off 22.2, diff 0.3 gives Off 22.3.
                            ' The pushed Off and the On become their restore values.
                            If Val(dg_table(row_num, col_num)) >= Val(dg_table(row_num, 2)) - diff Then
                                dg_table(row_num, 2) = Val(dg_table(row_num, col_num)) + diff
                                help_array(row_num, 2) = Val(dg_table(row_num, 2))
                                help_array(row_num, col_num) = dg_table(row_num, col_num)
                                Exit Sub
                            End If


                        Case 2
                            If Val(dg_table(row_num, col_num)) < Val(dg_table(row_num, 1)) + diff Then
                                dg_table(row_num, col_num) = help_array(row_num, col_num)
                                Exit Sub
                            End If


                    End Select
                Case Else
                    Select Case col_num
                        Case 1
                            ' Reverse of the case above: an On that comes within diff of Off
                            ' pushes Off down to On - diff. Example: On 25.0, Off 24.9, diff 0.3
                            ' gives Off 24.7.
                            If Val(dg_table(row_num, col_num)) <= Val(dg_table(row_num, 2)) + diff Then
                                dg_table(row_num, 2) = Val(dg_table(row_num, col_num)) - diff
                                help_array(row_num, 2) = Val(dg_table(row_num, 2))
                                help_array(row_num, col_num) = dg_table(row_num, col_num)
                                Exit Sub
                            End If

                        Case 2
                            ' An Off edit that comes within diff of On is rejected rather than
                            ' adjusted.
                            If Val(dg_table(row_num, col_num)) > Val(dg_table(row_num, 1)) - diff Then
                                dg_table(row_num, col_num) = help_array(row_num, col_num)
                                Exit Sub
                            End If

                    End Select
            End Select
            ' Only an accepted value becomes the new restore value.
            help_array(row_num, col_num) = dg_table(row_num, col_num)
        Else
            ' Out-of-range entries show the bounds and are restored.
            ShowMinMaxMsg(Language("PB_Message5"), min_val, max_val)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        End If


    End Sub


End Class

''' <summary>
''' Holds the set temperature and the tunnel and natural offsets, sent as table command 28.
''' TempTimerSettings reads and writes them through STDData.
''' </summary>
Public Class STD
	Inherits cPlatinumTable
	Friend m_structSTD As STD_Struct

	Public Overloads Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
		' Only version 2 packing is defined. For any other version the buffer is left as it is.
		If Table_Version = 2 Then CopyDataVer2(data_direction)

	End Sub
	Private Overloads Sub CopyDataVer2(ByVal data_direction As DalnoMex.DataDirection)
		Dim n As Integer
		n = 1
		' The buffer is created on first use, with upper bound m_intTotalTableDataSize.
		If Conv_Buf Is Nothing Then ReDim Conv_Buf(m_intTotalTableDataSize)

		' go over all bytes (offset from beginning of data) - ready for multiple values in an array
		ElementConverterA(conv_buf, m_structSTD.Set_Temperature, data_direction, n)
		' After Set_Temperature the layout is tunnel on and off, then natural on and off. These
		' four are offsets that TempTimerSettings adds to the set temperature.
		ElementConverterA(conv_buf, m_structSTD.Tunnel_On, data_direction, n)
		ElementConverterA(conv_buf, m_structSTD.Tunnel_Off, data_direction, n)
		ElementConverterA(conv_buf, m_structSTD.Natural_On, data_direction, n)
		ElementConverterA(conv_buf, m_structSTD.Natural_Off, data_direction, n)

	End Sub

	''' <summary>
	''' The setter copies the five fields one by one into m_structSTD.
	''' </summary>
	Public Property STDData() As STD_Struct
		Set(ByVal value As STD_Struct)
			m_structSTD.Natural_Off = value.Natural_Off
			m_structSTD.Natural_On = value.Natural_On
			m_structSTD.Set_Temperature = value.Set_Temperature
            m_structSTD.Tunnel_Off = value.Tunnel_Off
			m_structSTD.Tunnel_On = value.Tunnel_On
		End Set
		Get
			STDData = m_structSTD
		End Get
	End Property
	Sub New()
		m_intTableCommandID = 28

	End Sub

End Class
