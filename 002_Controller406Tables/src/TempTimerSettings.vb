' Shows the controller's temperature stages as a four-column grid (device, on, off, timer) and
' writes edits back. SetRowsAndColsNumVer3 collects enabled stages from timer_set, plus tunnel,
' natural-vent and set-temperature rows, turns their stored offsets into absolute temperatures and
' sorts them by on temperature. ConvertDataFromStructureToDataTable runs next; it fills Stage()
' and m_intSetTemperature, which later steps read. PrepareGridForDisplay then locks cells by
' stage, and ValueValidation checks each edit against help_array. UpdateStruct subtracts the set
' temperature again and stores the differences in _STD.STDData and timer_set.
Option Strict Off
Option Explicit On

Imports System.Drawing
Imports System.Windows.Forms
Imports DalnoMex
Imports Controller_405_Tables.modConsts

Public Class TempTimerSettings
    Inherits Controller_405_Tables.TempTimerSettings
    Sub New()
    End Sub
    ''' <summary>
    ''' Grid row i is treated as P_Set(i), which is the order ConvertDataFromStructureToDataTable
    ''' wrote the rows in. The set-temperature row is fully read-only, and only stages outside the
    ''' fixed groups get an editable timer choice.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        With dg_display
            .TheDataGrid.Columns(0).HeaderText = Language("PP_Device")
            .TheDataGrid.Columns(1).HeaderText = Language("PP_ONN")
            .TheDataGrid.Columns(2).HeaderText = Language("PP_OFF")
            .TheDataGrid.Columns(3).HeaderText = Language("PP_Timer")

            .ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
            .ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
            .ColumnAlignment(2) = DataGridViewContentAlignment.MiddleCenter
            .ColumnAlignment(3) = DataGridViewContentAlignment.MiddleCenter

            .TheDataGrid.Columns(0).ReadOnly = True

            .ColumnFormat(1) = "{0:0.0}"
            .ColumnFormat(2) = "{0:0.0}"

            .ColumnSpecialPresentation(1, "XXXX") = Column_Special_Presentation.SetMin
            .ColumnSpecialPresentation(2, "XXXX") = Column_Special_Presentation.SetMin


            For i As Integer = 0 To (m_intTableTotalRows - 1)
                Select Case P_Set(i).Stage
                    Case Relays.SET_TEMPERATURE
                        .TheDataGrid.Rows(i).Cells(1).ReadOnly = True
                        .TheDataGrid.Rows(i).Cells(2).ReadOnly = True
                        .TheDataGrid.Rows(i).Cells(3).ReadOnly = True
                        .TheDataGrid.Rows(i).Cells(2).Style.BackColor = Color.LightGray
                        .TheDataGrid.Rows(i).Cells(3).Style.BackColor = Color.LightGray
                    ' These stages have on/off values but no timer, so only their timer cell is
                    ' locked and greyed.
                    Case Relays.LIGHT1 To Relays.END_FEED, Relays.TUNNEL, Relays.NATURAL, Relays.CIRC_TIMER_ON_OFF, Relays.VENT_FLAP To Relays.CIRC_PAD
                        .TheDataGrid.Rows(i).Cells(3).ReadOnly = True
                        .TheDataGrid.Rows(i).Cells(3).Style.BackColor = Color.LightGray
                    Case Else
                        ' Entries are added in order PP_Timers0 to PP_Timers5, the same keys
                        ' ConvertDataFromStructureToDataTable uses for Timer values 0 to 5.
                        .CellPresentation(i, 3) = New DataGridViewComboBoxCell
                        .ComboCellList(i, 3) = Language("PP_Timers0")
                        .ComboCellList(i, 3) = Language("PP_Timers1")
                        .ComboCellList(i, 3) = Language("PP_Timers2")
                        .ComboCellList(i, 3) = Language("PP_Timers3")
                        .ComboCellList(i, 3) = Language("PP_Timers4")
                        .ComboCellList(i, 3) = Language("PP_Timers5")
                End Select
            Next i

            ' PP_Timers0 is the text written for Timer = 0, so any cell holding it is shown empty
            ' instead.
            For j As Integer = 0 To (m_intTableTotalRows - 1)
                For i As Integer = 0 To (m_intTableTotalColumns - 1)
                    If .Item(j, i).ToString = Language("PP_Timers0") Then .Item(j, i) = ""
                Next i
            Next j

        End With
        Return True
    End Function
    ''' <summary>
    ''' Index j-1 is always the next free P_Set row, so after the loops j equals the number of real
    ''' rows.
    ''' </summary>
    Protected Overrides Sub SetRowsAndColsNumVer3()

        Dim i As Integer
        Dim j As Integer = 1
        Dim Sw_Flag As Boolean
        Dim Stage() As Relays

        m_intTableTotalColumns = 4

        ' Each of the 136 timer_set entries whose Stage flag is 1 becomes a row, and its index is
        ' kept as the relay stage. The stored On/Off values are offsets: Set_Temperature 25.0 with
        ' offset 2.0 gives 27.0.
        For i = 0 To 135
            If (timer_set(i).Stage = 1) Then
                ReDim Preserve Stage(j - 1)
                P_Set(j - 1).Stage = i
                Stage(j - 1) = P_Set(j - 1).Stage
                P_Set(j - 1).P_On = _STD.STDData.Set_Temperature + timer_set(i).P_On
                P_Set(j - 1).Off = _STD.STDData.Set_Temperature + timer_set(i).Off
                P_Set(j - 1).Timer = timer_set(i).Timer
                j = j + 1
            End If
        Next i

        ' Tunnel and natural-vent rows come from STDData rather than timer_set. They are added
        ' only when enabled in _Setup and carry no Timer.
        If _Setup.Tunnel = 1 Then
            P_Set(j - 1).Stage = CShort(Val(Relays.TUNNEL))
            P_Set(j - 1).P_On = _STD.STDData.Set_Temperature + _STD.STDData.Tunnel_On
            P_Set(j - 1).Off = _STD.STDData.Set_Temperature + _STD.STDData.Tunnel_Off

            j = j + 1
        End If

        If _Setup.NaturalVent = 1 Then
            P_Set(j - 1).Stage = CShort(Val(Relays.NATURAL))
            P_Set(j - 1).P_On = _STD.STDData.Set_Temperature + _STD.STDData.Natural_On
            P_Set(j - 1).Off = _STD.STDData.Set_Temperature + _STD.STDData.Natural_Off

            j = j + 1
        End If
        P_Set(j - 1).Stage = CShort(Val(Relays.SET_TEMPERATURE))
        ' The extra 0.01 places this row above any stage whose on temperature equals the set
        ' temperature exactly, so 25.01 sorts before 25.0. ConvertDataFromStructureToDataTable
        ' shows the true value.
        P_Set(j - 1).P_On = _STD.STDData.Set_Temperature + 0.01

        ' Writes a NONE row with P_On 0 just past the last real row; it lies outside both
        ' m_intTableTotalRows and the sort below.
        If (j + 1) < 106 Then
            P_Set(j).Stage = Relays.NONE
            P_Set(j).P_On = 0

        End If
        ' Bubble sort, descending by P_On, repeating passes until one makes no swap. Ties keep
        ' their order, and a row with P_On 0 moves below any nonzero row but never above it. Sett
        ' is the swap buffer.
        Sw_Flag = True
        Do While Sw_Flag
            Sw_Flag = False
            For i = 1 To (j - 1)
                If P_Set(i - 1).P_On < P_Set(i).P_On Or P_Set(i - 1).P_On = 0 Then
                    If P_Set(i).P_On <> 0 Then
                        Sett = P_Set(i - 1)
                        P_Set(i - 1) = P_Set(i)
                        P_Set(i) = Sett
                        Sw_Flag = True
                    End If
                End If
            Next i
        Loop

        ' The count includes the set-temperature row but not the NONE row.
        m_intTableTotalRows = j

    End Sub
    ''' <summary>
    ''' Writes the name and on temperature for every row, then the off value and timer by stage.
    ''' Stage(i) keeps each row's stage for UpdateStruct.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        For i As Integer = 0 To (m_intTableTotalRows - 1)
            Stage(i) = P_Set(i).Stage
            dg_table.AddData(GetRelayLanguageString(Stage(i)), i, 0)
            dg_table.AddData(TempToView(P_Set(i).P_On, False), i, 1)

            ' Removes every " L" from the relay name before any suffix is appended.
            If dg_table(i, 0, -1).ToString.Contains(" L") Then dg_table(i, 0, -1) = dg_table(i, 0, -1).ToString.Replace(" L", "")

            Select Case P_Set(i).Stage

                Case Relays.SET_TEMPERATURE
                    ' Overwrites column 1 with the real set temperature, dropping the 0.01 sort
                    ' offset. That shown value becomes m_intSetTemperature, the upper limit
                    ' ValueValidation puts on on-temperatures in the NATURAL to CIRC_PAD range.
                    dg_table.AddData(TempToView(_STD.STDData.Set_Temperature, False), i, 1)
                    m_intSetTemperature = dg_table(i, 1, -1)
                    dg_table.AddData("", i, 2)
                    dg_table.AddData("", i, 3)

                Case Relays.NATURAL
                    dg_table(i, 0, -1) += " " & Language("Setting").ToString.ToUpper
                    dg_table.AddData(TempToView(P_Set(i).Off, False), i, 2)
                    dg_table.AddData("", i, 3)

                Case Relays.TUNNEL
                    dg_table(i, 0, -1) += " " & Language("Setting").ToString.ToUpper
                    dg_table.AddData(TempToView(P_Set(i).Off, False), i, 2)
                    dg_table.AddData("", i, 3)
                Case Relays.LIGHT1 To Relays.END_FEED
                    dg_table.AddData(TempToView(P_Set(i).Off, False), i, 2)
                    dg_table.AddData("", i, 3)
                Case Relays.CIRC_TIMER_ON_OFF
                    dg_table.AddData(TempToView(P_Set(i).Off, False), i, 2)
                    dg_table.AddData("", i, 3)
                Case Else
                    dg_table.AddData(TempToView(P_Set(i).Off, False), i, 2)
                    ' Timer n is shown as the PP_Timers n text, so 3 gives PP_Timers3. A value of
                    ' 0 gives PP_Timers0, which PrepareGridForDisplay later shows blank.
                    If P_Set(i).Timer <> 0 Then
                        dg_table.AddData(Language("PP_Timers" & CStr(P_Set(i).Timer)), i, 3)
                    Else
                        dg_table.AddData(Language("PP_Timers0"), i, 3)
                    End If

            End Select
        Next i

        ' Runs only after every cell is written, because ValueValidation restores rejected edits
        ' from help_array.
        UpdateHelpArray(dg_table)


    End Sub
    ''' <summary>
    ''' Turns each edited row back into a difference from the edited set temperature. With set 25.0
    ''' and tunnel on 28.5, DiffToTransmit(3.5) is stored.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        Dim SetTemp As Single
        Dim j As Integer = 1

        Dim STD As Controller_405_Tables.STD_Struct = _STD.STDData

        ' The set temperature is read first so every difference uses the new value; with no
        ' SET_TEMPERATURE row, SetTemp stays 0.
        For i As Integer = 0 To (m_intTableTotalRows - 1)
            If Stage(i) = Relays.SET_TEMPERATURE Then
                SetTemp = dg_table(i, 1, -1)
                Exit For
            End If
        Next i

        For i As Integer = 0 To (m_intTableTotalRows - 1)
            Try
                Select Case Stage(i)
                    Case Relays.NATURAL
                        STD.Natural_On = DiffToTransmit(dg_table(i, 1, -1) - SetTemp)
                        STD.Natural_Off = DiffToTransmit(dg_table(i, 2, -1) - SetTemp)
                    Case Relays.TUNNEL
                        STD.Tunnel_On = DiffToTransmit(dg_table(i, 1, -1) - SetTemp)
                        STD.Tunnel_Off = DiffToTransmit(dg_table(i, 2, -1) - SetTemp)
                    Case Relays.SET_TEMPERATURE
                        STD.Set_Temperature = TempToTransmit(dg_table(i, 1, -1))
                    ' Fixed-group rows have no timer choice, so their Timer is cleared, while rows
                    ' in Case Else take theirs from column 3 of the display grid.
                    Case Relays.LIGHT1 To Relays.END_FEED, Relays.CIRC_TIMER_ON_OFF, Relays.VENT_FLAP To Relays.CIRC_PAD
                        If Stage(i) <> Relays.NONE Then
                            timer_set(Stage(i)).Stage = 1
                        Else
                            timer_set(Stage(i)).Stage = 0
                        End If
                        timer_set(Stage(i)).P_On = DiffToTransmit(dg_table(i, 1, -1) - SetTemp)
                        timer_set(Stage(i)).Off = DiffToTransmit(dg_table(i, 2, -1) - SetTemp)
                        timer_set(Stage(i)).Timer = 0
                    Case Else
                        If Stage(i) <> Relays.NONE Then
                            timer_set(Stage(i)).Stage = 1
                        Else
                            timer_set(Stage(i)).Stage = 0
                        End If
                        timer_set(Stage(i)).P_On = DiffToTransmit(dg_table(i, 1, -1) - SetTemp)
                        timer_set(Stage(i)).Off = DiffToTransmit(dg_table(i, 2, -1) - SetTemp)
                        timer_set(Stage(i)).Timer = dg_display(i, 3)
                End Select
            Catch ex As Exception
                ' Logs with the controller ID and table command, then rethrows, which stops the
                ' loop before _STD.STDData is assigned. timer_set entries written for earlier rows
                ' stay changed.
                WriteErrorToFile("TempAndTimerSetting", "UpdateStruct", m_intControllerID, TableCmd, ex.ToString, 0, False, "", False)
                Throw
            End Try
        Next i


        _STD.STDData = STD

    End Sub
    ''' <summary>
    ''' Checks one edited cell. Any rejection writes the previous value from help_array back, and
    ''' every accepted value, including an off value pushed by an on edit, is saved in help_array.
    ''' </summary>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

        Dim Mn_valTemp As Object = 0
        Dim Mx_valTemp As Object = 0
        Dim NewValue As Object = dg_table(row_num, col_num, -1)

        ' Empty input restores the last accepted value, and the timer column skips all range
        ' checks.
        If NewValue.ToString = "" Then
            dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
            Exit Sub
        End If

        If col_num = 3 Then Exit Sub

        If Not CheckMinus(NewValue) Or Not IsNumeric(NewValue) Then
            dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
        Else

            ' The lower limit is 32.9 when temp_unit is 1 and TempToView(0) otherwise. The upper
            ' limit is TempToView(50), and the required on/off gap is DiffToView(0.3).
            If temp_unit = 1 Then
                Mn_valTemp = 32.9
            Else
                Mn_valTemp = TempToView(0, False)
            End If

            Mx_valTemp = TempToView(50, False)

            Dim Min_dif As Single = DiffToView(0.3)

            Select Case P_Set(row_num).stage

                ' In the NATURAL to CIRC_PAD range, off must be at least one gap above on and on
                ' may not exceed the set temperature. Other stages need off at least one gap below
                ' on.
                Case Relays.NATURAL To Relays.CIRC_PAD

                    Select Case col_num
                        Case 2
                            Mx_valTemp = TempToView(50, False)
                            Mn_valTemp = dg_table(row_num, col_num - 1, -1) + Min_dif
                        Case 1
                            Mx_valTemp = String.Format("{0:0.0}", m_intSetTemperature)
                            Mn_valTemp = TempToView(0.5, False)
                    End Select

                Case Else

                    Select Case col_num
                        Case 2
                            Mx_valTemp = dg_table(row_num, col_num - 1, -1) - Min_dif
                            Mn_valTemp = TempToView(0.5, False)
                        Case 1
                            Mx_valTemp = TempToView(50, False)
                            Mn_valTemp = TempToView(0.5, False)
                    End Select
            End Select

            If CheckMinMaxValue(NewValue, Mn_valTemp, Mx_valTemp) Then

                Select Case P_Set(row_num).stage

                    Case Relays.NATURAL To Relays.CIRC_PAD

                        Select Case col_num
                            Case 1
                                If Val(dg_table(row_num, col_num, -1)) > m_intSetTemperature Then
                                    dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
                                    MessageBox.Show(Language("PB_Message1"))
                                    Exit Sub
                                End If
                                ' Example with set 25.0, on 24.0, off 24.2 and a gap of 0.3: 24.0
                                ' is not above 25.0, but 24.0 >= 23.9, so off is raised to 24.3
                                ' and both cells are saved.
                                If Val(dg_table(row_num, col_num, -1)) >= Val(dg_table(row_num, 2, -1)) - Min_dif Then
                                    dg_table(row_num, 2, -1) = String.Format("{0:0.0}", Val(dg_table(row_num, col_num, -1)) + Min_dif)
                                    help_array(row_num, 2) = Val(dg_table(row_num, 2, -1))
                                    help_array(row_num, col_num) = dg_table(row_num, col_num, -1)
                                    Exit Sub
                                End If
                            Case 2
                                If Val(dg_table(row_num, col_num, -1)) < Val(dg_table(row_num, 1, -1)) + Min_dif Then
                                    dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
                                    Exit Sub
                                End If
                        End Select
                    Case Else
                        Select Case col_num
                            Case 1
                                ' Mirror case: an on value too close to off pushes off down to on
                                ' minus the gap, so on 20.0 with gap 0.3 sets off to 19.7. An off
                                ' edit that breaks the gap is simply reverted.
                                If Val(dg_table(row_num, col_num, -1)) <= Val(dg_table(row_num, 2, -1)) + Min_dif Then
                                    dg_table(row_num, 2, -1) = Val(dg_table(row_num, col_num, -1)) - Min_dif
                                    help_array(row_num, 2) = Val(dg_table(row_num, 2, -1))
                                    help_array(row_num, col_num) = dg_table(row_num, col_num, -1)
                                    Exit Sub
                                End If
                            Case 2
                                If Val(dg_table(row_num, col_num, -1)) > Val(dg_table(row_num, 1, -1)) - Min_dif Then
                                    dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
                                    Exit Sub
                                End If
                        End Select
                End Select

                help_array(row_num, col_num) = dg_table(row_num, col_num, -1)
                Exit Sub
            End If

            ' For a value outside the limits, shows the message with both limits and restores the
            ' previous value.
            ShowMinMaxMsg(Language("PB_Message5"), Mn_valTemp, Mx_valTemp)
            dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
        End If

    End Sub
End Class
