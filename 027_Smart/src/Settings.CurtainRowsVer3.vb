' Builds one curtain's block of a settings grid: a header row, then one row per adjustable
' minimum-vent value. Each row holds a translated label, the current value from
' m_structSettings.CurtainSetting, a key of the form "CurtainSetting.<name>#<curtain+1>", and a
' row index. Which rows appear depends on the device groups m_objDeviceManager reports,
' m_enumSmartType, and the configured analog output functions. Every row writer shares
' m_intRowIndex, so rows land in call order.
Imports DalnoMex

Partial Public Class Settings

    Inherits cSmartTable

#Region "Curtains"

    ''' <summary>
    ''' Adds nothing when the curtain has no CURTAIN_OPEN device group. In that case no header is
    ''' written and both counters are left as they were.
    ''' </summary>
    Private Sub AddCurtainsSettingVer3(ByRef dg_table As datagridTable, ByVal CurtainNumber As Curtains)

        If m_objDeviceManager.DeviceGroupExist(DevicesGroups.CURTAIN_OPEN, CurtainNumber) Then

            dg_table.AddRow()
            ' Records the header row's grid index in header_rows_list. The position comes from
            ' m_intHeaderRowIndex, which is read and advanced by the same call.
            header_rows_list.Insert(increase(m_intHeaderRowIndex), m_intRowIndex)
            ' The header fills only column 0, with no value, key or index, and advances
            ' m_intRowIndex itself. For a curtain whose enum value is 0, the label reads "CURTAIN
            ' 1".
            dg_table(increase(m_intRowIndex), 0) = String.Concat(Language("SM_Curtain").ToString.ToUpper, " ", CStr(CurtainNumber + 1))

            dg_table.AddRow()
            ' Every value row below follows the same pattern. Column 0 is the label, column 1 is
            ' the current value, column 2 is the key, and column 3 stores the row index through
            ' increase. That last call is the only step that moves m_intRowIndex, so without it
            ' the next row would be written over this one.
            dg_table(m_intRowIndex, 0) = Language("SM_Minimum") & " " & Language("SM_Position")
            dg_table(m_intRowIndex, 1) = m_structSettings.CurtainSetting(CurtainNumber).Min_Vent_Pos1
            dg_table(m_intRowIndex, 2) = "CurtainSetting.MinVentPos#" & CurtainNumber + 1
            dg_table(m_intRowIndex, 3) = increase(m_intRowIndex)

            ' Min_Vent_Pos2 to Min_Vent_Pos5 mean different things per branch. For these three
            ' types they are variable fan 1 and 2 ranges. For other types they are a triac range
            ' and a variable-fan range, with different keys.
            Select Case m_enumSmartType

                Case SmartType.P_1S_MV, SmartType.P_311, SmartType.P_321

                    ' For these types the check is by position: output slot 1 drives speed 1 and
                    ' slot 2 drives speed 2. A VAR_FAN in any other slot adds no rows.
                    If m_listEnumAnalogOutputsFunctions(1) = Analog_Outputs.VAR_FAN Then
                        dg_table.AddRow()
                        dg_table(m_intRowIndex, 0) = Language("SM_Variable") & " " & Language("SM_Speed") & " " & "1" & " " & Language("SM_From")
                        dg_table(m_intRowIndex, 1) = m_structSettings.CurtainSetting(CurtainNumber).Min_Vent_Pos2
                        dg_table(m_intRowIndex, 2) = "CurtainSetting.VarFanVar1SpeedFrom#" & CurtainNumber + 1
                        dg_table(m_intRowIndex, 3) = increase(m_intRowIndex)

                        dg_table.AddRow()
                        dg_table(m_intRowIndex, 0) = Language("SM_Variable") & " " & Language("SM_Speed") & " " & "1" & " " & Language("SM_To")
                        dg_table(m_intRowIndex, 1) = m_structSettings.CurtainSetting(CurtainNumber).Min_Vent_Pos3
                        dg_table(m_intRowIndex, 2) = "CurtainSetting.VarFanVar1SpeedTo#" & CurtainNumber + 1
                        dg_table(m_intRowIndex, 3) = increase(m_intRowIndex)
                    End If

                    If m_listEnumAnalogOutputsFunctions(2) = Analog_Outputs.VAR_FAN Then
                        dg_table.AddRow()
                        dg_table(m_intRowIndex, 0) = Language("SM_Variable") & " " & Language("SM_Speed") & " " & "2" & " " & Language("SM_From")
                        dg_table(m_intRowIndex, 1) = m_structSettings.CurtainSetting(CurtainNumber).Min_Vent_Pos4
                        dg_table(m_intRowIndex, 2) = "CurtainSetting.VarFanVar2SpeedFrom#" & CurtainNumber + 1
                        dg_table(m_intRowIndex, 3) = increase(m_intRowIndex)

                        dg_table.AddRow()
                        dg_table(m_intRowIndex, 0) = Language("SM_Variable") & " " & Language("SM_Speed") & " " & "2" & " " & Language("SM_To")
                        dg_table(m_intRowIndex, 1) = m_structSettings.CurtainSetting(CurtainNumber).Min_Vent_Pos5
                        dg_table(m_intRowIndex, 2) = "CurtainSetting.VarFanVar2SpeedTo#" & CurtainNumber + 1
                        dg_table(m_intRowIndex, 3) = increase(m_intRowIndex)
                    End If

                Case Else

                    ' Here the check is by presence anywhere in the list. A TRIAC output gives the
                    ' speed-1 pair and a VAR_FAN output gives the speed-2 pair, each at most once,
                    ' however many outputs share that function.
                    If m_listEnumAnalogOutputsFunctions.Contains(Analog_Outputs.TRIAC) Then
                        dg_table.AddRow()
                        dg_table(m_intRowIndex, 0) = Language("SM_Variable") & " " & Language("SM_Speed") & " " & "1" & " " & Language("SM_From")
                        dg_table(m_intRowIndex, 1) = m_structSettings.CurtainSetting(CurtainNumber).Min_Vent_Pos2
                        dg_table(m_intRowIndex, 2) = "CurtainSetting.TriacVarSpeedFrom#" & CurtainNumber + 1
                        dg_table(m_intRowIndex, 3) = increase(m_intRowIndex)

                        dg_table.AddRow()
                        dg_table(m_intRowIndex, 0) = Language("SM_Variable") & " " & Language("SM_Speed") & " " & "1" & " " & Language("SM_To")
                        dg_table(m_intRowIndex, 1) = m_structSettings.CurtainSetting(CurtainNumber).Min_Vent_Pos3
                        dg_table(m_intRowIndex, 2) = "CurtainSetting.TriacVarSpeedTo#" & CurtainNumber + 1
                        dg_table(m_intRowIndex, 3) = increase(m_intRowIndex)
                    End If

                    If m_listEnumAnalogOutputsFunctions.Contains(Analog_Outputs.VAR_FAN) Then
                        dg_table.AddRow()
                        dg_table(m_intRowIndex, 0) = Language("SM_Variable") & " " & Language("SM_Speed") & " " & "2" & " " & Language("SM_From")
                        dg_table(m_intRowIndex, 1) = m_structSettings.CurtainSetting(CurtainNumber).Min_Vent_Pos4
                        dg_table(m_intRowIndex, 2) = "CurtainSetting.VarFanVarSpeedFrom#" & CurtainNumber + 1
                        dg_table(m_intRowIndex, 3) = increase(m_intRowIndex)

                        dg_table.AddRow()
                        dg_table(m_intRowIndex, 0) = Language("SM_Variable") & " " & Language("SM_Speed") & " " & "2" & " " & Language("SM_To")
                        dg_table(m_intRowIndex, 1) = m_structSettings.CurtainSetting(CurtainNumber).Min_Vent_Pos5
                        dg_table(m_intRowIndex, 2) = "CurtainSetting.VarFanVarSpeedTo#" & CurtainNumber + 1
                        dg_table(m_intRowIndex, 3) = increase(m_intRowIndex)
                    End If

            End Select

            ' Each MV fan row is added only if that fan's device group exists. The label number
            ' comes from the enum name, so "Fan1" with "Fan" removed gives "1".
            If m_objDeviceManager.DeviceGroupExist(DevicesGroups.MV_FAN, MV_FAN.Fan1) Then
                dg_table.AddRow()
                dg_table(m_intRowIndex, 0) = Language("SM_Minimum") & " " & Language("SM_Vent") & " " & Language("SM_Fan") & " " & MV_FAN.Fan1.ToString.Replace("Fan", "")
                dg_table(m_intRowIndex, 1) = m_structSettings.CurtainSetting(CurtainNumber).Min_Vent_Pos6
                dg_table(m_intRowIndex, 2) = "CurtainSetting.MinVentPosMVFan1#" & CurtainNumber + 1
                dg_table(m_intRowIndex, 3) = increase(m_intRowIndex)
            End If

            If m_objDeviceManager.DeviceGroupExist(DevicesGroups.MV_FAN, MV_FAN.Fan2) Then
                dg_table.AddRow()
                dg_table(m_intRowIndex, 0) = Language("SM_Minimum") & " " & Language("SM_Vent") & " " & Language("SM_Fan") & " " & MV_FAN.Fan2.ToString.Replace("Fan", "")
                dg_table(m_intRowIndex, 1) = m_structSettings.CurtainSetting(CurtainNumber).Min_Vent_Pos7
                dg_table(m_intRowIndex, 2) = "CurtainSetting.MinVentPosMVFan2#" & CurtainNumber + 1
                dg_table(m_intRowIndex, 3) = increase(m_intRowIndex)
            End If

            ' Fans 3 and 4 are offered only under curtain 1, and fans 6 and 7 only under curtain
            ' 2. Fan 5 is offered for every curtain.
            If CurtainNumber = Curtains.Curtain1 Then

                AddCurtainsOnOffFanSetting(dg_table, CurtainNumber, ON_OFF_FAN.Fan3)
                AddCurtainsOnOffFanSetting(dg_table, CurtainNumber, ON_OFF_FAN.Fan4)
                ' When the relay count stored for this smart type is 10, fans 8 and 9 are offered
                ' under both curtain 1 and curtain 2.
                If m_listIntNOFRelayForType.Item(m_enumSmartType) = 10 Then
                    AddCurtainsOnOffFanSetting(dg_table, CurtainNumber, ON_OFF_FAN.Fan8)
                    AddCurtainsOnOffFanSetting(dg_table, CurtainNumber, ON_OFF_FAN.Fan9)
                End If
            End If

            AddCurtainsOnOffFanSetting(dg_table, CurtainNumber, ON_OFF_FAN.Fan5)

            If CurtainNumber = Curtains.Curtain2 Then
                AddCurtainsOnOffFanSetting(dg_table, CurtainNumber, ON_OFF_FAN.Fan6)
                AddCurtainsOnOffFanSetting(dg_table, CurtainNumber, ON_OFF_FAN.Fan7)
                If m_listIntNOFRelayForType.Item(m_enumSmartType) = 10 Then
                    AddCurtainsOnOffFanSetting(dg_table, CurtainNumber, ON_OFF_FAN.Fan8)
                    AddCurtainsOnOffFanSetting(dg_table, CurtainNumber, ON_OFF_FAN.Fan9)
                End If
            End If

            ' Natural ventilation rows are appended last, so within the curtain block they follow
            ' all fan rows.
            AddCurtainsNaturalSetting(dg_table, CurtainNumber)

        End If

    End Sub

#End Region

    ''' <summary>
    ''' Adds one on/off fan row for the curtain, but only when that fan's device group exists. It
    ''' takes the value from Min_Vent_Pos_ForFan indexed by the fan and advances the same shared row
    ''' counter.
    ''' </summary>
    Private Sub AddCurtainsOnOffFanSetting(ByRef dg_table As datagridTable, ByVal CurtainNumber As Curtains, ByVal OnOffFan As ON_OFF_FAN)

        If m_objDeviceManager.DeviceGroupExist(DevicesGroups.ON_OFF_FAN, OnOffFan) Then
            dg_table.AddRow()
            dg_table(m_intRowIndex, 0) = Language("SM_Fan") & " " & OnOffFan.ToString.Replace("Fan", "")
            dg_table(m_intRowIndex, 1) = m_structSettings.CurtainSetting(CurtainNumber).Min_Vent_Pos_ForFan(OnOffFan)
            ' Concatenating the enum with & inserts its numeric value, not its name, while the
            ' label in column 0 uses the name with "Fan" removed. The key also reuses the
            ' "MinVentPosMVFan" prefix of the MV fan rows.
            dg_table(m_intRowIndex, 2) = "CurtainSetting.MinVentPosMVFan" & OnOffFan & "#" & CurtainNumber + 1
            dg_table(m_intRowIndex, 3) = increase(m_intRowIndex)
        End If

    End Sub

End Class
