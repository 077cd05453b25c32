' Builds, displays and saves a table of temperature stages for devices, tunnel and natural
' ventilation, and the set temperature. SetRowsAndColsNumVer3 gathers enabled timer_set entries,
' optional tunnel and natural rows and a set-temperature row into P_Set as absolute temperatures,
' sorted by on temperature from highest down. ConvertDataFromStructureToDataTable turns P_Set into
' grid text and records each row's relay in Stage, and PrepareGridForDisplay styles the grid by
' relay range. UpdateStruct writes edits back as offsets from the set temperature into timer_set
' and STDData, and finds each row's relay through Stage, so the table must be filled first.
Imports System.Windows.Forms
Imports System.Drawing
Imports DalnoMex

Imports Controller_405_Tables
Imports Controller_408_Tables

Public Class TempTimerSettings
    Inherits Controller_408_Tables.TempTimerSettings
    Sub New()


    End Sub
    ''' <summary>
    ''' Styles the filled grid: localized headers, one-decimal temperatures, and which cells each
    ''' row may edit, chosen by the relay in P_Set(row).Stage.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        dg_display.TheDataGrid.Columns(0).HeaderText = CStr(Language.Item("PP_Device"))
        dg_display.TheDataGrid.Columns(1).HeaderText = CStr(Language.Item("PP_ONN"))
        dg_display.TheDataGrid.Columns(2).HeaderText = CStr(Language.Item("PP_OFF"))
        dg_display.TheDataGrid.Columns(3).HeaderText = CStr(Language.Item("PP_Timer"))
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(2) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(3) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        dg_display.ColumnFormat(1) = "{0:0.0}"
        dg_display.ColumnFormat(2) = "{0:0.0}"
        dg_display.ColumnSpecialPresentation(1, "XXXX") = Column_Special_Presentation.BAD_VALUE_MISSING
        dg_display.ColumnSpecialPresentation(2, "XXXX") = Column_Special_Presentation.BAD_VALUE_MISSING

        Dim col As Integer
        For row = 0 To m_intTableTotalRows - 1
            Dim aRelay As Relays = Me.P_Set(row).Stage
            ' Every cell of the set-temperature row is read-only; its off and timer cells are
            ' greyed because the table leaves them empty.
            If aRelay = Relays.SET_TEMPERATURE Then
                dg_display.TheDataGrid.Rows(row).Cells(1).ReadOnly = True
                dg_display.TheDataGrid.Rows(row).Cells(2).ReadOnly = True
                dg_display.TheDataGrid.Rows(row).Cells(3).ReadOnly = True
                dg_display.TheDataGrid.Rows(row).Cells(2).Style.BackColor = Color.LightGray
                dg_display.TheDataGrid.Rows(row).Cells(3).Style.BackColor = Color.LightGray
            ElseIf (aRelay >= 1 AndAlso aRelay <= 16) OrElse _
               aRelay = CInt(Relays.TUNNEL) OrElse _
               aRelay = CInt(Relays.NATURAL) OrElse _
               (aRelay >= 17 AndAlso aRelay <= 63) OrElse _
               (aRelay >= 118 AndAlso aRelay <= 121) Then
                ' Relays 1 to 63, tunnel, natural and relays 118 to 121 have no timer, so only
                ' their on and off temperatures stay editable.
                dg_display.TheDataGrid.Rows(row).Cells(3).ReadOnly = True 'remove timer.
                dg_display.TheDataGrid.Rows(row).Cells(3).Style.BackColor = Color.LightGray 'remove timer.
            Else
                ' Other relays get a drop-down holding the texts PP_Timers0 to PP_Timers5, the
                ' keys that ConvertDataFromStructureToDataTable builds from Timer values 0 to 5.
                dg_display.CellPresentation(row, 3) = New DataGridViewComboBoxCell()
                dg_display.ComboCellList(row, 3) = Language.Item("PP_Timers0")
                dg_display.ComboCellList(row, 3) = Language.Item("PP_Timers1")
                dg_display.ComboCellList(row, 3) = Language.Item("PP_Timers2")
                dg_display.ComboCellList(row, 3) = Language.Item("PP_Timers3")
                dg_display.ComboCellList(row, 3) = Language.Item("PP_Timers4")
                dg_display.ComboCellList(row, 3) = Language.Item("PP_Timers5")
            End If
        Next row
        ' Any cell whose text equals the PP_Timers0 text is blanked, so a zero timer shows empty,
        ' including for relays 118 to 121.
        For row = 0 To m_intTableTotalRows - 1
            For col = 0 To m_intTableTotalColumns - 1
                If dg_display(row, col).ToString = Language.Item("PP_Timers0") Then
                    dg_display(row, col) = ""
                End If
            Next
        Next

        Return True
    End Function

    ''' <summary>
    ''' Each timer_set entry i with Stage = 1 becomes a row whose Stage is i and whose on and off
    ''' values are the set temperature plus the stored offsets.
    ''' </summary>
    Protected Overrides Sub SetRowsAndColsNumVer3()
        Dim i As Integer
        Dim stages() As modConsts.Relays
        Dim iStage As Integer

        m_intTableTotalColumns = 4
        iStage = 1

        For i = 0 To 135 '0...>135
            If Me.timer_set(i).Stage = 1 Then
                ReDim Preserve stages(iStage - 1)
                Me.P_Set(iStage - 1).Stage = i
                stages(iStage - 1) = Me.P_Set(iStage - 1).Stage
                Me.P_Set(iStage - 1).P_On = Me._STD.STDData.Set_Temperature + timer_set(i).P_On
                Me.P_Set(iStage - 1).Off = Me._STD.STDData.Set_Temperature + timer_set(i).Off
                Me.P_Set(iStage - 1).Timer = timer_set(i).Timer
                iStage += 1
            End If
        Next
        ' Tunnel and natural rows are added only when enabled in _Setup, after the device rows and
        ' before sorting.
        If Me._Setup.Tunnel = 1 Then
            Me.P_Set(iStage - 1).Stage = Val(modConsts.Relays.TUNNEL)
            Me.P_Set(iStage - 1).P_On = Me._STD.STDData.Set_Temperature + Me._STD.STDData.Tunnel_On
            Me.P_Set(iStage - 1).Off = Me._STD.STDData.Set_Temperature + Me._STD.STDData.Tunnel_Off
            iStage = iStage + 1
        End If
        If Me._Setup.NaturalVent = 1 Then
            Me.P_Set(iStage - 1).Stage = Val(modConsts.Relays.NATURAL)
            Me.P_Set(iStage - 1).P_On = Me._STD.STDData.Set_Temperature + Me._STD.STDData.Natural_On
            Me.P_Set(iStage - 1).Off = Me._STD.STDData.Set_Temperature + Me._STD.STDData.Natural_Off
            iStage = iStage + 1
        End If

        ' The set-temperature row is stored 0.01 above the set point so the descending sort puts
        ' it ahead of any device turning on exactly at the set point; a set point of 20 sorts as
        ' 20.01.
        Me.P_Set(iStage - 1).Stage = Val(modConsts.Relays.SET_TEMPERATURE)
        Me.P_Set(iStage - 1).P_On = CSng(Me._STD.STDData.Set_Temperature + 0.01)
        ' Zeroes the slot after the last row only while iStage is below 105; the sort does not
        ' reach that slot.
        If (iStage + 1) < 106 Then
            Me.P_Set(iStage).Stage = 0
            Me.P_Set(iStage).P_On = 0
        End If
        'sort
        Dim Changed As Boolean
        Dim iLoop As Integer
        Changed = True
        Dim sort_end = iStage - 1
        ' Bubble sort of rows 0 to iStage-1 into descending on temperature; a row with P_On 0
        ' counts as empty and moves behind non-zero rows, and equal values never swap. Example:
        ' 22, 24, 20.01 becomes 24, 22, 20.01 after one swap.
        While Changed

            Changed = False

            For iLoop = 1 To sort_end
                If Me.P_Set(iLoop - 1).P_On < Me.P_Set(iLoop).P_On Or Me.P_Set(iLoop - 1).P_On = 0 Then
                    If Me.P_Set(iLoop).P_On <> 0 Then
                        Me.Sett = Me.P_Set(iLoop - 1)
                        Me.P_Set(iLoop - 1) = Me.P_Set(iLoop)
                        Me.P_Set(iLoop) = Me.Sett
                        Changed = True
                    End If
                End If
            Next
        End While
        m_intTableTotalRows = iStage
    End Sub
    ''' <summary>
    ''' Column 0 gets the relay name with every " L" removed, column 1 the on temperature, column 2
    ''' off and column 3 the timer text. Stage(row) is filled here for UpdateStruct.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        For row = 0 To m_intTableTotalRows - 1
            Me.Stage(row) = Me.P_Set(row).Stage
            dg_table.AddData(Me.GetRelayLanguageString(CInt(Me.Stage(row))), row, 0) 'col
            dg_table.AddData(Me.TempToView(Me.P_Set(row).P_On), row, 1) 'col
            If dg_table(row, 0).ToString.Contains(" L") Then
                dg_table(row, 0) = dg_table(row, 0).ToString.Replace(" L", "")
            End If
            Dim aRelay As Relays = Me.P_Set(row).Stage
            ' The set-temperature row shows the exact set point, not the 0.01-higher sort key, and
            ' m_intSetTemperature is read back from that displayed text.
            If aRelay = Relays.SET_TEMPERATURE Then
                dg_table.AddData(Me.TempToView(Me._STD.STDData.Set_Temperature), row, 1)
                m_intSetTemperature = CSng(dg_table(row, 1))
                dg_table.AddData("", row, 2)
                dg_table.AddData("", row, 3)
            ElseIf aRelay = CInt(Relays.NATURAL) Then
                dg_table(row, 0) += " " & Language.Item("Setting").ToString.ToUpper
                dg_table.AddData(Me.TempToView(Me.P_Set(row).Off), row, 2)
                dg_table.AddData("", row, 3)
            ElseIf aRelay = CInt(Relays.TUNNEL) Then
                dg_table(row, 0) += " " & Language.Item("Setting").ToString.ToUpper
                dg_table.AddData(Me.TempToView(Me.P_Set(row).Off), row, 2)
                dg_table.AddData("", row, 3)
            ElseIf aRelay >= 1 AndAlso aRelay <= 16 Then
                dg_table.AddData(Me.TempToView(Me.P_Set(row).Off), row, 2)
                dg_table.AddData("", row, 3)
            ElseIf aRelay >= 17 AndAlso aRelay <= 63 Then
                dg_table.AddData(Me.TempToView(Me.P_Set(row).Off), row, 2)
                dg_table.AddData("", row, 3)
            Else
                ' Remaining relays, including 118 to 121, show the text for key PP_Timers plus the
                ' Timer value, so Timer 3 gives PP_Timers3.
                dg_table.AddData(Me.TempToView(Me.P_Set(row).Off), row, 2)
                If Me.P_Set(row).Timer <> 0 Then
                    dg_table.AddData(Language.Item("PP_Timers" & CStr(Me.P_Set(row).Timer)), row, 3)
                Else
                    dg_table.AddData(Language.Item("PP_Timers0"), row, 3)
                End If
            End If
        Next row

        UpdateHelpArray(dg_table)
    End Sub
    ''' <summary>
    ''' Natural and tunnel limits go into std_data, the set point through TempToTransmit, and device
    ''' rows into timer_set at the index in Stage(row). Example: set point 20.0 with a device on at
    ''' 22.5 and off at 21.0 passes offsets 2.5 and 1.0 to DiffToTransmit.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Dim set_temp As Single
        Dim row As Integer
        Dim std_data As STD_Struct = Me._STD.STDData

        ' Offsets are taken against the set temperature as edited in the grid. Moving the set
        ' point and a device by the same amount keeps that device's stored offset. If no set
        ' temperature row exists, set_temp stays 0.
        For row = 0 To m_intTableTotalRows - 1
            If Me.Stage(row) = Relays.SET_TEMPERATURE Then
                set_temp = CSng(dg_table(row, 1))
                Exit For
            End If
        Next row

        For row = 0 To m_intTableTotalRows - 1
            Try
                Dim aRelay As Relays = Me.Stage(row)
                If aRelay = CInt(Relays.NATURAL) Then
                    std_data.Natural_On = DiffToTransmit(CSng(dg_table(row, 1)) - set_temp)
                    std_data.Natural_Off = DiffToTransmit(CSng(dg_table(row, 2)) - set_temp)
                ElseIf aRelay = CInt(Relays.TUNNEL) Then
                    std_data.Tunnel_On = DiffToTransmit(CSng(dg_table(row, 1)) - set_temp)
                    std_data.Tunnel_Off = DiffToTransmit(CSng(dg_table(row, 2)) - set_temp)
                ElseIf aRelay = CInt(Relays.SET_TEMPERATURE) Then
                    std_data.Set_Temperature = TempToTransmit((CSng(dg_table(row, 1))))
                ElseIf (aRelay >= 1 AndAlso aRelay <= 16) OrElse _
                    (aRelay >= 17 AndAlso aRelay <= 63) OrElse _
                    (aRelay >= 118 AndAlso aRelay <= 121) Then
                    ' Stage = 1 is the flag SetRowsAndColsNumVer3 tests to rebuild this row.
                    If Me.Stage(row) <> 0 Then
                        Me.timer_set(Me.Stage(row)).Stage = 1
                    Else
                        Me.timer_set(Me.Stage(row)).Stage = 0
                    End If
                    Me.timer_set(Me.Stage(row)).P_On = DiffToTransmit(CSng(dg_table(row, 1)) - set_temp)
                    Me.timer_set(Me.Stage(row)).Off = DiffToTransmit(CSng(dg_table(row, 2)) - set_temp)
                    Me.timer_set(Me.Stage(row)).Timer = 0
                Else
                    If Me.Stage(row) <> 0 Then
                        Me.timer_set(Me.Stage(row)).Stage = 1
                    Else
                        Me.timer_set(Me.Stage(row)).Stage = 0
                    End If
                    Me.timer_set(Me.Stage(row)).P_On = DiffToTransmit(CSng(dg_table(row, 1)) - set_temp)
                    Me.timer_set(Me.Stage(row)).Off = DiffToTransmit(CSng(dg_table(row, 2)) - set_temp)
                    ' The timer is read from the display grid, not dg_table, and must convert to a
                    ' Byte or this line throws.
                    Me.timer_set(Me.Stage(row)).Timer = CByte(dg_display(row, 3))
                End If
            Catch ex As Exception
                ' A failing row is logged and rethrown, which skips the write-back of std_data
                ' below while timer_set entries from earlier rows keep their new values.
                Utilities.WriteErrorToFile("TempAndTimerSetting", "UpdateStruct", m_intControllerID, TableCmd, ex.ToString)
                Throw
            End Try
        Next

        Me._STD.STDData = std_data

    End Sub
End Class
