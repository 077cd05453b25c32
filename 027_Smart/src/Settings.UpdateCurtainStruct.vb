' Copies the curtain settings shown in a settings grid back into m_structSettings.CurtainSetting
' for Curtain1 and Curtain2. Each field is read with GetValueFromGridByName, using a row name made
' of a field key, "#", and the curtain enum value plus one, and passing the field's current value
' as the last argument. Which fields are read depends on the configuration: the analog output
' functions in use, which minimum-ventilation fan groups exist, the relay count for the smart
' type, and whether natural ventilation is allowed.
Imports DalnoMex
Imports DalnoMex.NewGlobals
Imports DalnoMex.Utilities

Partial Public Class Settings

    Inherits cSmartTable

    ''' <summary>
    ''' Fields that a branch skips keep the values they already had in the structure.
    ''' </summary>
    Private Sub UpdateCurtainStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        'goes through the grid
        For I As Curtains = Curtains.Curtain1 To Curtains.Curtain2

            ' With on the array element writes straight into the stored structure, so the
            ' assignments persist after End With.
            With m_structSettings.CurtainSetting(I)

                .Min_Vent_Pos1 = GetValueFromGridByName(dg_table, "CurtainSetting.MinVentPos#" & (I + 1), 0, 0, .Min_Vent_Pos1)

                ' Min_Vent_Pos2 and Min_Vent_Pos3 hold the TRIAC variable-speed range, but only
                ' when a TRIAC analog output function is configured.
                If m_listEnumAnalogOutputsFunctions.Contains(Analog_Outputs.TRIAC) Then

                    .Min_Vent_Pos2 = GetValueFromGridByName(dg_table, "CurtainSetting.TriacVarSpeedFrom#" & (I + 1), 0, 0, .Min_Vent_Pos2)
                    .Min_Vent_Pos3 = GetValueFromGridByName(dg_table, "CurtainSetting.TriacVarSpeedTo#" & (I + 1), 0, 0, .Min_Vent_Pos3)

                End If

                ' Min_Vent_Pos4 and Min_Vent_Pos5 hold the variable-fan speed range in the same
                ' way.
                If m_listEnumAnalogOutputsFunctions.Contains(Analog_Outputs.VAR_FAN) Then

                    .Min_Vent_Pos4 = GetValueFromGridByName(dg_table, "CurtainSetting.VarFanVarSpeedFrom#" & (I + 1), 0, 0, .Min_Vent_Pos4)
                    .Min_Vent_Pos5 = GetValueFromGridByName(dg_table, "CurtainSetting.VarFanVarSpeedTo#" & (I + 1), 0, 0, .Min_Vent_Pos5)

                End If

                ' Min_Vent_Pos6 and Min_Vent_Pos7 are read only when minimum ventilation fan 0 or 1
                ' exists.
                If m_objDeviceManager.DeviceGroupExist(DevicesGroups.MV_FAN, 0) Then .Min_Vent_Pos6 = GetValueFromGridByName(dg_table, "CurtainSetting.MinVentPosMVFan1#" & (I + 1), 0, 0, .Min_Vent_Pos6)
                If m_objDeviceManager.DeviceGroupExist(DevicesGroups.MV_FAN, 1) Then .Min_Vent_Pos7 = GetValueFromGridByName(dg_table, "CurtainSetting.MinVentPosMVFan2#" & (I + 1), 0, 0, .Min_Vent_Pos7)

                ' The per-fan positions are split between the curtains. Curtain1 reads indices 0
                ' and 1, both curtains read index 2, and Curtain2 reads 3 and 4. With 10 relays,
                ' both curtains also read indices 5 and 6, each into its own structure.
                If I = Curtains.Curtain1 Then

                    .Min_Vent_Pos_ForFan(0) = GetValueFromGridByName(dg_table, "CurtainSetting.MinVentPosMVFan" & 0 & "#" & (I + 1), 0, 0, .Min_Vent_Pos_ForFan(0))
                    .Min_Vent_Pos_ForFan(1) = GetValueFromGridByName(dg_table, "CurtainSetting.MinVentPosMVFan" & 1 & "#" & (I + 1), 0, 0, .Min_Vent_Pos_ForFan(1))

                    If m_listIntNOFRelayForType(m_enumSmartType) = 10 Then

                        .Min_Vent_Pos_ForFan(5) = GetValueFromGridByName(dg_table, "CurtainSetting.MinVentPosMVFan" & 5 & "#" & (I + 1), 0, 0, .Min_Vent_Pos_ForFan(5))
                        .Min_Vent_Pos_ForFan(6) = GetValueFromGridByName(dg_table, "CurtainSetting.MinVentPosMVFan" & 6 & "#" & (I + 1), 0, 0, .Min_Vent_Pos_ForFan(6))

                    End If

                End If

                .Min_Vent_Pos_ForFan(2) = GetValueFromGridByName(dg_table, "CurtainSetting.MinVentPosMVFan" & 2 & "#" & (I + 1), 0, 0, .Min_Vent_Pos_ForFan(2))

                If I = Curtains.Curtain2 Then

                    .Min_Vent_Pos_ForFan(3) = GetValueFromGridByName(dg_table, "CurtainSetting.MinVentPosMVFan" & 3 & "#" & (I + 1), 0, 0, .Min_Vent_Pos_ForFan(3))
                    .Min_Vent_Pos_ForFan(4) = GetValueFromGridByName(dg_table, "CurtainSetting.MinVentPosMVFan" & 4 & "#" & (I + 1), 0, 0, .Min_Vent_Pos_ForFan(4))

                    If m_listIntNOFRelayForType(m_enumSmartType) = 10 Then

                        .Min_Vent_Pos_ForFan(5) = GetValueFromGridByName(dg_table, "CurtainSetting.MinVentPosMVFan" & 5 & "#" & (I + 1), 0, 0, .Min_Vent_Pos_ForFan(5))
                        .Min_Vent_Pos_ForFan(6) = GetValueFromGridByName(dg_table, "CurtainSetting.MinVentPosMVFan" & 6 & "#" & (I + 1), 0, 0, .Min_Vent_Pos_ForFan(6))

                    End If

                End If

                ' The natural-ventilation fields are read only when natural ventilation is
                ' allowed.
                If m_enumAllowNatural = YES_NO.YES Then
                    ' The grid values for the open and close differentials are converted to Single
                    ' and passed through DiffToTransmit before they are stored.
                    .OpenDiff = MyBase.DiffToTransmit(CSng(GetValueFromGridByName(dg_table, "CurtainSetting.OpenDiff#" & (I + 1), 0, 0, .OpenDiff)))
                    .CloseDiff = MyBase.DiffToTransmit(CSng(GetValueFromGridByName(dg_table, "CurtainSetting.CloseDiff#" & (I + 1), 0, 0, .CloseDiff)))
                    .delay = GetValueFromGridByName(dg_table, "CurtainSetting.delay#" & (I + 1), 0, 0, .delay)

                    .MinOpen = GetValueFromGridByName(dg_table, "CurtainSetting.MinOpen#" & (I + 1), 0, 0, .MinOpen)
                    .MaxOpen = GetValueFromGridByName(dg_table, "CurtainSetting.MaxOpen#" & (I + 1), 0, 0, .MaxOpen)

                    .Step_Size = GetValueFromGridByName(dg_table, "CurtainSetting.Step_Size#" & (I + 1), 0, 0, .Step_Size)

                    ' The wind direction range is stored as a from/to pair.
                    .WindDirFrom = GetValueFromGridByName(dg_table, "CurtainSetting.WindDirFrom#" & (I + 1), 0, 0, .WindDirFrom)
                    .WindDirTo = GetValueFromGridByName(dg_table, "CurtainSetting.WindDirTo#" & (I + 1), 0, 0, .WindDirTo)

                    ' The closing wind speed and the two minimum-open wind speeds, inside and
                    ' outside, are read last for each curtain.
                    .CloseWindSpeed = GetValueFromGridByName(dg_table, "CurtainSetting.CloseWindSpeed#" & (I + 1), 0, 0, .CloseWindSpeed)
                    .MinOpenWindSpeedIn = GetValueFromGridByName(dg_table, "CurtainSetting.MinOpenWindSpeedIn#" & (I + 1), 0, 0, .MinOpenWindSpeedIn)
                    .MinOpenWindSpeedOut = GetValueFromGridByName(dg_table, "CurtainSetting.MinOpenWindSpeedOut#" & (I + 1), 0, 0, .MinOpenWindSpeedOut)

                End If

            End With

        Next

    End Sub

End Class
