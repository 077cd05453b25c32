' Copies curtain and natural-ventilation settings out of a settings grid into the shared
' m_structSettings record, one field at a time by grid row name. UpdateCurtainStructVer3 fills
' each curtain's record in turn. Which rows it reads depends on the controller type, the analog
' output functions, the fitted minimum ventilation fan groups, the relay count and whether natural
' ventilation is allowed. UpdateNaturalStruct fills the single NaturalSeeting record. Each read
' hands GetValueFromGridByName the field's current value as its last argument, and temperature
' differences pass through DiffToTransmit before they are stored.
Imports ZalviNoLibrary

Imports DalnoMex
Imports DalnoMex.eDeviceType
Imports DalnoMex.Utilities
Imports DalnoMex.Language



Partial Public Class Settings
    Inherits cSmartTable


#Region "private vars"

#End Region

#Region "private methods"


    ''' <summary>
    ''' Writes straight into m_structSettings.CurtainSetting, so fields whose rows are skipped by
    ''' the conditions below keep whatever the record held before the call; dg_display and
    ''' AbortTransmit are accepted but not read here.
    ''' </summary>
    Private Sub UpdateCurtainStructVer3(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        ' Row names get the suffix "#" followed by the curtain value plus one, because + binds
        ' tighter than &; if Curtain1 is 0, its rows end in "#1" and Curtain2's in "#2".
        For i As Curtains = Curtains.Curtain1 To Curtains.Curtain2

            With m_structSettings.CurtainSetting(i)

                ' Min_Vent_Pos1 is read for every curtain regardless of controller type or
                ' outputs.
                .Min_Vent_Pos1 = GetValueFromGridByName(dg_table, "CurtainSetting.MinVentPos#" & i + 1, , , m_structSettings.CurtainSetting(i).Min_Vent_Pos1)
                ' Min_Vent_Pos2 to Min_Vent_Pos5 mean different things per controller type:
                ' variable fan 1 and 2 speed ranges for these three types, triac and variable fan
                ' speed ranges for all others.
                Select Case m_enumSmartType

                    Case SmartType.TRIPLE_VENT, SmartType.MIXED_VENT, SmartType.IPM_NATURAL

                        ' Here only the function assigned to analog output slots 1 and 2 matters,
                        ' each checked on its own; slot 1 feeds Pos2/Pos3 and slot 2 feeds
                        ' Pos4/Pos5.
                        If m_listEnumAnalogOutputsFunctions(1) = Analog_Outputs.VAR_FAN Then

                            .Min_Vent_Pos2 = GetValueFromGridByName(dg_table, "CurtainSetting.VarFanVar1SpeedFrom#" & i + 1, , , m_structSettings.CurtainSetting(i).Min_Vent_Pos2)
                            .Min_Vent_Pos3 = GetValueFromGridByName(dg_table, "CurtainSetting.VarFanVar1SpeedTo#" & i + 1, , , m_structSettings.CurtainSetting(i).Min_Vent_Pos3)

                        End If

                        If m_listEnumAnalogOutputsFunctions(2) = Analog_Outputs.VAR_FAN Then

                            .Min_Vent_Pos4 = GetValueFromGridByName(dg_table, "CurtainSetting.VarFanVar2SpeedFrom#" & i + 1, , , m_structSettings.CurtainSetting(i).Min_Vent_Pos4)
                            .Min_Vent_Pos5 = GetValueFromGridByName(dg_table, "CurtainSetting.VarFanVar2SpeedTo#" & i + 1, , , m_structSettings.CurtainSetting(i).Min_Vent_Pos5)

                        End If

                    Case Else

                        ' For other types, any analog output set to TRIAC is enough to read the
                        ' triac range into Pos2/Pos3, whatever its slot.
                        If m_listEnumAnalogOutputsFunctions.Contains(Analog_Outputs.TRIAC) Then
                            .Min_Vent_Pos2 = GetValueFromGridByName(dg_table, "CurtainSetting.TriacVarSpeedFrom#" & i + 1, , , m_structSettings.CurtainSetting(i).Min_Vent_Pos2)
                            .Min_Vent_Pos3 = GetValueFromGridByName(dg_table, "CurtainSetting.TriacVarSpeedTo#" & i + 1, , , m_structSettings.CurtainSetting(i).Min_Vent_Pos3)
                        End If

                        ' Likewise, one VAR_FAN output anywhere in the list enables Pos4/Pos5.
                        If m_listEnumAnalogOutputsFunctions.Contains(Analog_Outputs.VAR_FAN) Then
                            .Min_Vent_Pos4 = GetValueFromGridByName(dg_table, "CurtainSetting.VarFanVarSpeedFrom#" & i + 1, , , m_structSettings.CurtainSetting(i).Min_Vent_Pos4)
                            .Min_Vent_Pos5 = GetValueFromGridByName(dg_table, "CurtainSetting.VarFanVarSpeedTo#" & i + 1, , , m_structSettings.CurtainSetting(i).Min_Vent_Pos5)

                        End If

                End Select


                ' Pos6 and Pos7 are read only when minimum ventilation fan 0 or 1 exists.
                ' Otherwise they keep what the record already held.
                If m_objDeviceManager.DeviceGroupExist(DevicesGroups.MV_FAN, 0) = True Then
                    ' This builds the same row name as Min_Vent_Pos_ForFan(1) below, so both
                    ' fields are read from one grid row; Pos7 likewise shares its row with
                    ' Min_Vent_Pos_ForFan(2).
                    .Min_Vent_Pos6 = GetValueFromGridByName(dg_table, "CurtainSetting.MinVentPosMVFan1#" & i + 1, , , m_structSettings.CurtainSetting(i).Min_Vent_Pos6)
                End If

                If m_objDeviceManager.DeviceGroupExist(DevicesGroups.MV_FAN, 1) = True Then
                    .Min_Vent_Pos7 = GetValueFromGridByName(dg_table, "CurtainSetting.MinVentPosMVFan2#" & i + 1, , , m_structSettings.CurtainSetting(i).Min_Vent_Pos7)
                End If


                ' The per-fan array is split between curtains: Curtain1 reads indices 0 and 1,
                ' both curtains read index 2, and Curtain2 reads 3 and 4; other indices are left
                ' untouched for that curtain.
                If i = Curtains.Curtain1 Then
                    ' The fan index is joined into the row name, giving for example
                    ' "CurtainSetting.MinVentPosMVFan0#1" when Curtain1 is 0.
                    .Min_Vent_Pos_ForFan(0) = GetValueFromGridByName(dg_table, "CurtainSetting.MinVentPosMVFan" & 0 & "#" & i + 1, , , m_structSettings.CurtainSetting(i).Min_Vent_Pos_ForFan(0))
                    .Min_Vent_Pos_ForFan(1) = GetValueFromGridByName(dg_table, "CurtainSetting.MinVentPosMVFan" & 1 & "#" & i + 1, , , m_structSettings.CurtainSetting(i).Min_Vent_Pos_ForFan(1))
                    ' When the relay count listed for this controller type is exactly 10, indices
                    ' 5 and 6 are also read; because this check repeats for Curtain2, each
                    ' curtain's own array gets them.
                    If m_listIntNOFRelayForType(m_enumSmartType) = 10 Then
                        .Min_Vent_Pos_ForFan(5) = GetValueFromGridByName(dg_table, "CurtainSetting.MinVentPosMVFan" & 5 & "#" & i + 1, , , m_structSettings.CurtainSetting(i).Min_Vent_Pos_ForFan(5))
                        .Min_Vent_Pos_ForFan(6) = GetValueFromGridByName(dg_table, "CurtainSetting.MinVentPosMVFan" & 6 & "#" & i + 1, , , m_structSettings.CurtainSetting(i).Min_Vent_Pos_ForFan(6))
                    End If
                End If

                ' Index 2 sits outside both curtain checks, so it is read on every pass of the
                ' loop.
                .Min_Vent_Pos_ForFan(2) = GetValueFromGridByName(dg_table, "CurtainSetting.MinVentPosMVFan" & 2 & "#" & i + 1, , , m_structSettings.CurtainSetting(i).Min_Vent_Pos_ForFan(2))
                If i = Curtains.Curtain2 Then
                    .Min_Vent_Pos_ForFan(3) = GetValueFromGridByName(dg_table, "CurtainSetting.MinVentPosMVFan" & 3 & "#" & i + 1, , , m_structSettings.CurtainSetting(i).Min_Vent_Pos_ForFan(3))
                    .Min_Vent_Pos_ForFan(4) = GetValueFromGridByName(dg_table, "CurtainSetting.MinVentPosMVFan" & 4 & "#" & i + 1, , , m_structSettings.CurtainSetting(i).Min_Vent_Pos_ForFan(4))
                    If m_listIntNOFRelayForType(m_enumSmartType) = 10 Then
                        .Min_Vent_Pos_ForFan(5) = GetValueFromGridByName(dg_table, "CurtainSetting.MinVentPosMVFan" & 5 & "#" & i + 1, , , m_structSettings.CurtainSetting(i).Min_Vent_Pos_ForFan(5))
                        .Min_Vent_Pos_ForFan(6) = GetValueFromGridByName(dg_table, "CurtainSetting.MinVentPosMVFan" & 6 & "#" & i + 1, , , m_structSettings.CurtainSetting(i).Min_Vent_Pos_ForFan(6))
                    End If
                End If

                ' Natural-ventilation fields are read only when natural ventilation is allowed;
                ' otherwise all of them keep their earlier values.
                If m_enumAllowNatural = YES_NO.YES Then

                    ' Open and close differences are converted by DiffToTransmit before storing,
                    ' while delay, opening limits, step size and wind values are stored as read.
                    .OpenDiff = DiffToTransmit(GetValueFromGridByName(dg_table, "CurtainSetting.OpenDiff#" & i + 1, , , m_structSettings.CurtainSetting(i).OpenDiff))
                    .CloseDiff = DiffToTransmit(GetValueFromGridByName(dg_table, "CurtainSetting.CloseDiff#" & i + 1, , , m_structSettings.CurtainSetting(i).CloseDiff))
                    .delay = GetValueFromGridByName(dg_table, "CurtainSetting.delay#" & i + 1, , , m_structSettings.CurtainSetting(i).delay)

                    .MinOpen = GetValueFromGridByName(dg_table, "CurtainSetting.MinOpen#" & i + 1, , , m_structSettings.CurtainSetting(i).MinOpen)
                    .MaxOpen = GetValueFromGridByName(dg_table, "CurtainSetting.MaxOpen#" & i + 1, , , m_structSettings.CurtainSetting(i).MaxOpen)
                    .Step_Size = GetValueFromGridByName(dg_table, "CurtainSetting.Step_Size#" & i + 1, , , m_structSettings.CurtainSetting(i).Step_Size)

                    .WindDirFrom = GetValueFromGridByName(dg_table, "CurtainSetting.WindDirFrom#" & i + 1, , , m_structSettings.CurtainSetting(i).WindDirFrom)
                    .WindDirTo = GetValueFromGridByName(dg_table, "CurtainSetting.WindDirTo#" & i + 1, , , m_structSettings.CurtainSetting(i).WindDirTo)

                    .CloseWindSpeed = GetValueFromGridByName(dg_table, "CurtainSetting.CloseWindSpeed#" & i + 1, , , m_structSettings.CurtainSetting(i).CloseWindSpeed)
                    .MinOpenWindSpeedIn = GetValueFromGridByName(dg_table, "CurtainSetting.MinOpenWindSpeedIn#" & i + 1, , , m_structSettings.CurtainSetting(i).MinOpenWindSpeedIn)
                    .MinOpenWindSpeedOut = GetValueFromGridByName(dg_table, "CurtainSetting.MinOpenWindSpeedOut#" & i + 1, , , m_structSettings.CurtainSetting(i).MinOpenWindSpeedOut)

                End If

            End With

        Next

    End Sub


    ''' <summary>
    ''' Fills the single NaturalSeeting record from rows without a curtain suffix; like the curtain
    ''' method it ignores dg_display and AbortTransmit.
    ''' </summary>
    Private Sub UpdateNaturalStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        With m_structSettings.NaturalSeeting

            .FromDay = GetValueFromGridByName(dg_table, "Natural.FromDay", , , m_structSettings.NaturalSeeting.FromDay)
            .ToDay = GetValueFromGridByName(dg_table, "Natural.ToDay", , , m_structSettings.NaturalSeeting.ToDay)
            ' Times are kept as numbers in the record, so the stored value goes through
            ' FromNumToTime before the read and the result through FromTimeToNum before storing.
            .FromTime = FromTimeToNum(GetValueFromGridByName(dg_table, "Natural.FromTime", , , FromNumToTime(m_structSettings.NaturalSeeting.FromTime)))
            .ToTime = FromTimeToNum(GetValueFromGridByName(dg_table, "Natural.ToTime", , , FromNumToTime(m_structSettings.NaturalSeeting.ToTime)))

            ' Every temperature difference and the temperature band pass through DiffToTransmit,
            ' but their current values are handed to the grid read unconverted.
            .LoTemperatureDiff = DiffToTransmit(GetValueFromGridByName(dg_table, "Natural.LoTemperatureDiff", , , m_structSettings.NaturalSeeting.LoTemperatureDiff))
            .HiTemperatureDiff = DiffToTransmit(GetValueFromGridByName(dg_table, "Natural.HiTemperatureDiff", , , m_structSettings.NaturalSeeting.HiTemperatureDiff))

            .LoOutTemperatureDiff = DiffToTransmit(GetValueFromGridByName(dg_table, "Natural.LoOutTemperatureDiff", , , m_structSettings.NaturalSeeting.LoOutTemperatureDiff))
            .HiOutTemperatureDiff = DiffToTransmit(GetValueFromGridByName(dg_table, "Natural.HiOutTemperatureDiff", , , m_structSettings.NaturalSeeting.HiOutTemperatureDiff))

            .TemperatureBand = DiffToTransmit(GetValueFromGridByName(dg_table, "Natural.TemperatureBand", , , m_structSettings.NaturalSeeting.TemperatureBand))

            ' Wind speed limits for entering and leaving natural mode are stored exactly as read,
            ' with no conversion.
            .MaxWindSpeedEnter = GetValueFromGridByName(dg_table, "Natural.MaxWindSpeedEnter", , , m_structSettings.NaturalSeeting.MaxWindSpeedEnter)
            .ExitWindSpeed = GetValueFromGridByName(dg_table, "Natural.ExitWindSpeed", , , m_structSettings.NaturalSeeting.ExitWindSpeed)

        End With

    End Sub
#End Region

End Class
