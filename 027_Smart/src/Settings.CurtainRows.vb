' Builds the curtain section of the settings grid. For each curtain whose open device group
' exists, it adds a header row and then one row per applicable setting. Rows are written in order
' through the shared counters m_intRowIndex and m_intHeaderRowIndex, so calls must happen in the
' same order the rows should appear. Optional rows depend on the analog output functions in use,
' on which MV fans are present, and on the relay count for the current Smart type.
Imports System.Collections.Generic
Imports DalnoMex
Imports Velvono.MyFlag
Imports System.Runtime.CompilerServices
Partial Public Class Settings
    Inherits cSmartTable

    ''' <summary>
    ''' dg_table is extended in place. Nothing is added unless the CURTAIN_OPEN group exists for
    ''' CurtainNumber, so absent curtains leave the grid and both counters unchanged.
    ''' </summary>
    Private Sub AddCurtainsSetting(ByRef dg_table As datagridTable, ByVal CurtainNumber As Curtains)
        Dim b_found As Boolean = m_objDeviceManager.DeviceGroupExist(DevicesGroups.CURTAIN_OPEN, CurtainNumber)
        If b_found Then
            dg_table.AddRow()
            ' Records the header's row position at the next header slot, so header rows can later
            ' be told apart from value rows.
            header_rows_list.Insert(increase(m_intHeaderRowIndex), m_intRowIndex)

            ' The + binds tighter than the &, so the curtain number is shown 1-based. For example,
            ' an enum value of 0 is shown as 1.
            dg_table(increase(m_intRowIndex), 0) = Language.Item("SM_Curtain").ToString.ToUpper & " " & CurtainNumber + 1
            dg_table.AddRow()

            dg_table(m_intRowIndex, 0) = Language.Item("SM_Minimum") & " " & Language.Item("SM_Position")
            dg_table(m_intRowIndex, 1) = m_structSettings.CurtainSetting(CurtainNumber).Min_Vent_Pos1
            ' Each value row fills four columns: label, current value, a key of the form
            ' "CurtainSetting.Name#n" with n being the 1-based curtain, and the row index. The
            ' pattern relies on increase yielding the current row and moving the counter on.
            dg_table(m_intRowIndex, 2) = "CurtainSetting.MinVentPos#" & CurtainNumber + 1
            dg_table(m_intRowIndex, 3) = increase(m_intRowIndex)

            ' The TRIAC speed range rows appear only when that analog output function is
            ' configured.
            If m_listEnumAnalogOutputsFunctions.Contains(Analog_Outputs.TRIAC) Then
                dg_table.AddRow()
                dg_table(m_intRowIndex, 0) = Language.Item("SM_Variable") & " " & Language.Item("SM_Speed") & " " & 1 & " " & Language.Item("SM_From")
                dg_table(m_intRowIndex, 1) = m_structSettings.CurtainSetting(CurtainNumber).Min_Vent_Pos2
                dg_table(m_intRowIndex, 2) = "CurtainSetting.TriacVarSpeedFrom#" & CurtainNumber + 1
                dg_table(m_intRowIndex, 3) = increase(m_intRowIndex)

                dg_table.AddRow()
                dg_table(m_intRowIndex, 0) = Language.Item("SM_Variable") & " " & Language.Item("SM_Speed") & " " & 1 & " " & Language.Item("SM_To")
                dg_table(m_intRowIndex, 1) = m_structSettings.CurtainSetting(CurtainNumber).Min_Vent_Pos3
                dg_table(m_intRowIndex, 2) = "CurtainSetting.TriacVarSpeedTo#" & CurtainNumber + 1
                dg_table(m_intRowIndex, 3) = increase(m_intRowIndex)
            End If

            ' The variable-fan speed range rows appear only when the VAR_FAN analog output
            ' function is configured.
            If m_listEnumAnalogOutputsFunctions.Contains(Analog_Outputs.VAR_FAN) Then
                dg_table.AddRow()
                dg_table(m_intRowIndex, 0) = Language.Item("SM_Variable") & " " & Language.Item("SM_Speed") & " " & 2 & " " & Language.Item("SM_From")
                dg_table(m_intRowIndex, 1) = m_structSettings.CurtainSetting(CurtainNumber).Min_Vent_Pos4
                dg_table(m_intRowIndex, 2) = "CurtainSetting.VarFanVarSpeedFrom#" & CurtainNumber + 1
                dg_table(m_intRowIndex, 3) = increase(m_intRowIndex)

                dg_table.AddRow()
                dg_table(m_intRowIndex, 0) = Language.Item("SM_Variable") & " " & Language.Item("SM_Speed") & " " & 2 & " " & Language.Item("SM_To")
                dg_table(m_intRowIndex, 1) = m_structSettings.CurtainSetting(CurtainNumber).Min_Vent_Pos5
                dg_table(m_intRowIndex, 2) = "CurtainSetting.VarFanVarSpeedTo#" & CurtainNumber + 1
                dg_table(m_intRowIndex, 3) = increase(m_intRowIndex)
            End If

            ' The MV fan groups are checked at index 0 and index 1, independent of the curtain
            ' number.
            If m_objDeviceManager.DeviceGroupExist(DevicesGroups.MV_FAN, 0) Then
                dg_table.AddRow()
                ' Replace strips "Fan" from the enum name, so Fan1 becomes "1".
                dg_table(m_intRowIndex, 0) = Language.Item("SM_Minimum") & " " & Language.Item("SM_Vent") & " " & Language.Item("SM_Fan") & " " & MV_FAN.Fan1.ToString.Replace("Fan", "")
                dg_table(m_intRowIndex, 1) = m_structSettings.CurtainSetting(CurtainNumber).Min_Vent_Pos6
                dg_table(m_intRowIndex, 2) = "CurtainSetting.MinVentPosMVFan1#" & CurtainNumber + 1
                dg_table(m_intRowIndex, 3) = increase(m_intRowIndex)
            End If

            If m_objDeviceManager.DeviceGroupExist(DevicesGroups.MV_FAN, 1) Then
                dg_table.AddRow()
                dg_table(m_intRowIndex, 0) = Language.Item("SM_Minimum") & " " & Language.Item("SM_Vent") & " " & Language.Item("SM_Fan") & " " & MV_FAN.Fan2.ToString.Replace("Fan", "")
                dg_table(m_intRowIndex, 1) = m_structSettings.CurtainSetting(CurtainNumber).Min_Vent_Pos7
                dg_table(m_intRowIndex, 2) = "CurtainSetting.MinVentPosMVFan2#" & CurtainNumber + 1
                dg_table(m_intRowIndex, 3) = increase(m_intRowIndex)
            End If

            ' The on/off fans are split between the curtains. With a relay count of 10, Curtain1
            ' gets rows for Fan3, Fan4, Fan8, Fan9 and then Fan5.
            If CurtainNumber = Curtains.Curtain1 Then
                AddCurtainsOnOffFanSetting(dg_table, CurtainNumber, ON_OFF_FAN.Fan3)
                AddCurtainsOnOffFanSetting(dg_table, CurtainNumber, ON_OFF_FAN.Fan4)

                If m_listIntNOFRelayForType(m_enumSmartType) = 10 Then
                    AddCurtainsOnOffFanSetting(dg_table, CurtainNumber, ON_OFF_FAN.Fan8)
                    AddCurtainsOnOffFanSetting(dg_table, CurtainNumber, ON_OFF_FAN.Fan9)
                End If
            End If

            ' Fan5 is added for every curtain that exists.
            AddCurtainsOnOffFanSetting(dg_table, CurtainNumber, ON_OFF_FAN.Fan5)

            ' For Curtain2 with a relay count of 10, the order after Fan5 is Fan6, Fan7, Fan8 and
            ' Fan9.
            If CurtainNumber = Curtains.Curtain2 Then
                AddCurtainsOnOffFanSetting(dg_table, CurtainNumber, ON_OFF_FAN.Fan6)
                AddCurtainsOnOffFanSetting(dg_table, CurtainNumber, ON_OFF_FAN.Fan7)

                If m_listIntNOFRelayForType(m_enumSmartType) = 10 Then
                    AddCurtainsOnOffFanSetting(dg_table, CurtainNumber, ON_OFF_FAN.Fan8)
                    AddCurtainsOnOffFanSetting(dg_table, CurtainNumber, ON_OFF_FAN.Fan9)
                End If

            End If
            ' The natural-ventilation rows come last in each curtain's block.
            AddCurtainsNaturalSetting(dg_table, CurtainNumber)

        End If
    End Sub

End Class
