' Validates edits to curtain settings in a grid and declares a container for one set of device
' setting structures. ValidateCurtainSetting chooses the allowed range for the edited parameter by
' its name and stores it in m_intMinValue and m_intMaxValue. For paired parameters
' (MinOpen/MaxOpen, the From/To speeds, OpenDiff/CloseDiff) it also checks the new value
' m_intValue at once and pushes the paired row so the pair stays ordered. Out-of-range values are
' restored from help_array, which is kept equal to the grid's accepted values. structSettings
' sizes its nested arrays and initialises its by-speed members in its constructor.
Imports DalnoMex

Partial Public Class Settings
    Inherits cSmartTable

    ''' <summary>
    ''' The edited cell is at RowIndex, columnIndex, and its pair is read by the name structName
    ''' &amp; ".Param#" &amp; CurtainNumber. The pair is written back by position, so the grid must
    ''' place a To or Max row directly below its From or Min row, and OpenDiff directly above
    ''' CloseDiff.
    ''' </summary>
    Private Sub ValidateCurtainSetting(structName As String, ParameterName As String, CurtainNumber As Integer, RowIndex As Integer, columnIndex As Integer, ByRef dg_table As datagridTable)

        Select Case ParameterName

            Case "delay"
                ' Only the bounds are set for this and the other single-value cases; this method
                ' does not compare m_intValue with them.
                m_intMinValue = 10
                m_intMaxValue = 999

            Case "MinOpen"
                m_intMinValue = 0
                m_intMaxValue = 100
                ' When the value is in range and exceeds the current MaxOpen, the MaxOpen row
                ' below is set to the same value. For example, MinOpen 60 against MaxOpen 40 makes
                ' both 60.
                If Utilities.CheckMinMaxValue(m_intValue, m_intMinValue, m_intMaxValue) Then

                    If Val(m_intValue) > CInt(Utilities.GetValueFromGridByName(dg_table, structName & ".MaxOpen#" & CurtainNumber, 0, 0, Nothing)) Then
                        dg_table(RowIndex + 1, columnIndex) = dg_table(RowIndex, columnIndex)
                        ' help_array is updated with the grid so a later revert of the MaxOpen row
                        ' restores the pushed value, not the old one.
                        help_array(RowIndex + 1, columnIndex) = dg_table(RowIndex + 1, columnIndex)
                    End If

                Else
                    ' On an out-of-range value the range message is shown and the cell returns to
                    ' its last accepted value, ending the method.
                    Utilities.ShowMinMaxMsg(Language("Smart_Msg0"), m_intMinValue, m_intMaxValue)
                    dg_table(RowIndex, columnIndex) = help_array(RowIndex, columnIndex)
                    Exit Sub
                End If

            Case "MaxOpen"
                ' The current MinOpen becomes the floor, so MaxOpen cannot be set below MinOpen.
                ' With MinOpen 30 the range is 30 to 100.
                m_intMinValue = CInt(Utilities.GetValueFromGridByName(dg_table, structName & ".MinOpen#" & CurtainNumber, 0, 0, Nothing))
                m_intMaxValue = 100

            Case "Step_Size"
                m_intMinValue = 0
                m_intMaxValue = 100

            Case "MinVentPos"
                m_intMinValue = 0
                m_intMaxValue = 100

            Case "TriacVarSpeedFrom"
                m_intMinValue = 0
                m_intMaxValue = 100
                ' This uses the MinOpen pattern: an in-range From value above the To row is copied
                ' into the To row below.
                If Utilities.CheckMinMaxValue(m_intValue, m_intMinValue, m_intMaxValue) Then


                    If Val(m_intValue) > CInt(Utilities.GetValueFromGridByName(dg_table, structName & ".TriacVarSpeedTo#" & CurtainNumber, 0, 0, Nothing)) Then
                        dg_table(RowIndex + 1, columnIndex) = dg_table(RowIndex, columnIndex)
                        help_array(RowIndex + 1, columnIndex) = dg_table(RowIndex + 1, columnIndex)
                    End If

                Else
                    Utilities.ShowMinMaxMsg(Language("Smart_Msg0"), m_intMinValue, m_intMaxValue)
                    dg_table(RowIndex, columnIndex) = help_array(RowIndex, columnIndex)
                    Exit Sub
                End If

            Case "TriacVarSpeedTo"
                ' The From value is the floor for To, mirroring MaxOpen.
                m_intMinValue = CInt(Utilities.GetValueFromGridByName(dg_table, structName & ".TriacVarSpeedFrom#" & CurtainNumber, 0, 0, Nothing))
                m_intMaxValue = 100

            Case "VarFanVarSpeedFrom"
                m_intMinValue = 0
                m_intMaxValue = 100
                ' This uses the same From/To pattern for the variable fan speed pair.
                If Utilities.CheckMinMaxValue(m_intValue, m_intMinValue, m_intMaxValue) Then

                    If Val(m_intValue) > CInt(Utilities.GetValueFromGridByName(dg_table, structName & ".VarFanVarSpeedTo#" & CurtainNumber, 0, 0, Nothing)) Then
                        dg_table(RowIndex + 1, columnIndex) = dg_table(RowIndex, columnIndex)
                        help_array(RowIndex + 1, columnIndex) = dg_table(RowIndex + 1, columnIndex)
                    End If

                Else
                    Utilities.ShowMinMaxMsg(Language("Smart_Msg0"), m_intMinValue, m_intMaxValue)
                    dg_table(RowIndex, columnIndex) = help_array(RowIndex, columnIndex)
                    Exit Sub
                End If

            Case "VarFanVarSpeedTo"
                m_intMinValue = CInt(Utilities.GetValueFromGridByName(dg_table, structName & ".VarFanVarSpeedFrom#" & CurtainNumber, 0, 0, Nothing))
                m_intMaxValue = 100

            Case "VarFanVar1SpeedFrom"
                m_intMinValue = 0
                m_intMaxValue = 100
                ' This is the same pattern for the Var1 pair.
                If Utilities.CheckMinMaxValue(m_intValue, m_intMinValue, m_intMaxValue) Then

                    If Val(m_intValue) > CInt(Utilities.GetValueFromGridByName(dg_table, structName & ".VarFanVar1SpeedTo#" & CurtainNumber, 0, 0, Nothing)) Then
                        dg_table(RowIndex + 1, columnIndex) = dg_table(RowIndex, columnIndex)
                        help_array(RowIndex + 1, columnIndex) = dg_table(RowIndex + 1, columnIndex)
                    End If

                Else
                    Utilities.ShowMinMaxMsg(Language("Smart_Msg0"), m_intMinValue, m_intMaxValue)
                    dg_table(RowIndex, columnIndex) = help_array(RowIndex, columnIndex)
                    Exit Sub
                End If

            Case "VarFanVar1SpeedTo"
                m_intMinValue = CInt(Utilities.GetValueFromGridByName(dg_table, structName & ".VarFanVar1SpeedFrom#" & CurtainNumber, 0, 0, Nothing))
                m_intMaxValue = 100

            Case "VarFanVar2SpeedFrom"
                m_intMinValue = 0
                m_intMaxValue = 100
                ' This is the same pattern for the Var2 pair.
                If Utilities.CheckMinMaxValue(m_intValue, m_intMinValue, m_intMaxValue) Then

                    If Val(m_intValue) > CInt(Utilities.GetValueFromGridByName(dg_table, structName & ".VarFanVar2SpeedTo#" & CurtainNumber, 0, 0, Nothing)) Then
                        dg_table(RowIndex + 1, columnIndex) = dg_table(RowIndex, columnIndex)
                        help_array(RowIndex + 1, columnIndex) = dg_table(RowIndex + 1, columnIndex)
                    End If

                Else
                    Utilities.ShowMinMaxMsg(Language("Smart_Msg0"), m_intMinValue, m_intMaxValue)
                    dg_table(RowIndex, columnIndex) = help_array(RowIndex, columnIndex)
                    Exit Sub
                End If

            Case "VarFanVar2SpeedTo"
                m_intMinValue = CInt(Utilities.GetValueFromGridByName(dg_table, structName & ".VarFanVar2SpeedFrom#" & CurtainNumber, 0, 0, Nothing))
                m_intMaxValue = 100


            ' All eight fan-related minimum vent positions share the 0 to 100 range.
            Case "MinVentPosOnOffFan", "MinVentPosMVFan0", "MinVentPosMVFan1", "MinVentPosMVFan2", "MinVentPosMVFan3", "MinVentPosMVFan4", "MinVentPosMVFan5", "MinVentPosMVFan6"
                m_intMinValue = 0
                m_intMaxValue = 100


            ' The wind direction bounds run from 0 to 360.
            Case "WindDirFrom", "WindDirTo"
                m_intMinValue = 0
                m_intMaxValue = 360


            Case "MinOpenWindSpeedIn", "MinOpenWindSpeedOut"
                m_intMinValue = 0
                m_intMaxValue = 100

            Case "OpenDiff"
                ' The limits pass through DiffToView. The upper limit is half a step above
                ' CloseDiff's, so a 0.5 gap fits at either end.
                m_intMinValue = DiffToView(-19.5)
                m_intMaxValue = DiffToView(20)
                If Utilities.CheckMinMaxValue(m_intValue, m_intMinValue, m_intMaxValue) Then
                    ' OpenDiff must stay at least 0.5 above CloseDiff. When it does not, the
                    ' CloseDiff row below is lowered. For example, CloseDiff 2 with OpenDiff
                    ' edited to 1.8 gives 1.8 < 2.5, so CloseDiff becomes 1.3.
                    If Val(m_intValue) < Utilities.GetValueFromGridByName(dg_table, structName & ".CloseDiff#" & CurtainNumber, 0, 0, Nothing) + 0.5 Then
                        dg_table(RowIndex + 1, columnIndex) = dg_table(RowIndex, columnIndex) - 0.5
                        help_array(RowIndex + 1, columnIndex) = dg_table(RowIndex + 1, columnIndex)
                    End If
                Else
                    ' Unlike the other paired cases, this revert shows no message.
                    dg_table(RowIndex, columnIndex) = help_array(RowIndex, columnIndex)
                    Exit Sub
                End If

            Case "CloseDiff"
                ' The bounds mirror OpenDiff's, shifted down by 0.5.
                m_intMinValue = DiffToView(-20)
                m_intMaxValue = DiffToView(19.5)
                If Utilities.CheckMinMaxValue(m_intValue, m_intMinValue, m_intMaxValue) Then
                    ' CloseDiff's pair is the row above. For example, OpenDiff 3 with CloseDiff
                    ' edited to 2.8 gives 2.8 > 2.5, so OpenDiff becomes 3.3.
                    If Val(m_intValue) > Utilities.GetValueFromGridByName(dg_table, structName & ".OpenDiff#" & CurtainNumber, 0, 0, Nothing) - 0.5 Then
                        dg_table(RowIndex - 1, columnIndex) = dg_table(RowIndex, columnIndex) + 0.5
                        help_array(RowIndex - 1, columnIndex) = dg_table(RowIndex - 1, columnIndex)
                    End If
                Else
                    dg_table(RowIndex, columnIndex) = help_array(RowIndex, columnIndex)
                    Exit Sub
                End If

            Case "CloseWindSpeed"
                m_intMinValue = 0
                ' This wind speed limit stops at 99, not 100.
                m_intMaxValue = 99


        End Select
    End Sub

    ''' <summary>
    ''' The arrays are declared by upper bound, so (1) holds two elements, (2) three, (4) five and
    ''' (7) eight.
    ''' </summary>
    Private Class structSettings
        Public TriacSetting As SM_VAR_FAN
        Public VarFanSetting As SM_VAR_FAN
        Public TriacSettingBySpeed As SM_VAR_FAN_BY_SPEED
        Public VarFanSettingBySpeed As SM_VAR_FAN_BY_SPEED
        Public VarFan2SettingBySpeed As SM_VAR_FAN_BY_SPEED
        Public VariableHeatsetting As SM_VAR_HEAT
        Public MvFanSetting(1) As SM_MV_FAN
        Public OnOffFanSetting(7) As SM_ON_OFF_FAN
        Public CoolingSetting As SM_COOLING
        Public RoomHeatSetting As SM_ROOM_HEAT
        Public FloorHeatSetting As SM_FLOOR_HEAT
        Public CurtainSetting(1) As SM_SET_Curtain
        Public NaturalSeeting As SM_NATURAL_CON
        Public InletSetting As SM_INLET
        Public TimerSetting(2) As SM_TIMER
        Public LightSetting(4) As SM_LIGHT


        Public Sub New()
            For index As Integer = 0 To 1
                ' Each of the two curtain entries gets a Min_Vent_Pos_ForFan array with seven
                ' elements, indexes 0 to 6.
                ReDim CurtainSetting(index).Min_Vent_Pos_ForFan(6)
            Next
            ' Only the three by-speed members receive an initialize call; the other members are
            ' left as declared.
            TriacSettingBySpeed.initialize()
            VarFanSettingBySpeed.initialize()
            VarFan2SettingBySpeed.initialize()
        End Sub

    End Class

End Class
