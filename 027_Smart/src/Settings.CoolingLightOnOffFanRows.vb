' Builds the cooling, light and on/off-fan sections of the settings grid, and adds each section
' only when the device manager reports that device group present. Each section adds a title row
' and records its position in header_rows_list. It then adds one row per setting, holding a
' localized description, a display value, a parameter key that names the setting field, and a
' Change cell. The shared counters m_intRowIndex, m_intHeaderRowIndex and m_intDecimalRowIndex
' continue from wherever earlier sections left them, so the sections appear in the grid in the
' order these methods are called. Temperature rows are also listed in Decimal_rows.
Imports DalnoMex.Utilities

Partial Public Class Settings
    Inherits cSmartTable

#Region "Structs"
#End Region

#Region "Members"
#End Region

#Region "Functions"

#Region "Add Settings"
    ''' <summary>
    ''' Appends the cooling title row plus five setting rows: on temperature, off temperature,
    ''' humidity target, on seconds and off seconds.
    ''' </summary>
    Private Sub AddCoolingSetting(ByRef dg_table As DalnoMex.datagridTable)
        ' When no cooling device exists, nothing is added and none of the counters move, so the
        ' next section starts at the same row index.
        If m_objDeviceManager.DeviceGroupExist(DevicesGroups.COOL) Then
            dg_table.AddRow()
            ' Records the row just added as a header row, so it can be told apart from editable
            ' setting rows; the header counter advances by one per section.
            header_rows_list.Insert(increase(m_intHeaderRowIndex), m_intRowIndex)
            ' The row counter advances here, so the following setting rows are addressed after the
            ' title.
            dg_table.Item(increase(m_intRowIndex), SettingsHeaders.Description) = Language.Item("SM_Cooling").ToString.ToUpper

            dg_table.AddRow()
            dg_table.Item(m_intRowIndex, SettingsHeaders.Description) = Language.Item("SM_Cool") & " " & m_strTempOn & m_strDegree
            ' Temperatures pass through DiffToView before display, unlike the humidity and seconds
            ' values below, which are shown as stored.
            dg_table.Item(m_intRowIndex, SettingsHeaders.Value) = DiffToView(m_structSettings.CoolingSetting.Temp_On)
            ' The Parameter text is a key naming the field in m_structSettings that this row
            ' displays.
            dg_table.Item(m_intRowIndex, SettingsHeaders.Parameter) = "CoolingSetting.Temp_On"
            ' Only temperature rows are added to Decimal_rows, indexed by their own counter; the
            ' humidity and seconds rows are not.
            Decimal_rows.Insert(increase(m_intDecimalRowIndex), m_intRowIndex)

            ' The Change cell receives the value returned by increase(m_intRowIndex), and that
            ' same call moves the row counter to the next row. It must stay the last step for the
            ' row, because every earlier assignment addresses the current row through
            ' m_intRowIndex.
            dg_table.Item(m_intRowIndex, SettingsHeaders.Change) = increase(m_intRowIndex)

            dg_table.AddRow()
            dg_table.Item(m_intRowIndex, SettingsHeaders.Description) = Language.Item("SM_Cool") & " " & m_strTempOff & m_strDegree
            dg_table.Item(m_intRowIndex, SettingsHeaders.Value) = DiffToView(m_structSettings.CoolingSetting.Temp_Off)
            dg_table.Item(m_intRowIndex, SettingsHeaders.Parameter) = "CoolingSetting.Temp_Off"
            Decimal_rows.Insert(increase(m_intDecimalRowIndex), m_intRowIndex)
            dg_table.Item(m_intRowIndex, SettingsHeaders.Change) = increase(m_intRowIndex)

            dg_table.AddRow()
            ' The description joins three localized words with spaces and has no unit suffix,
            ' unlike the temperature and seconds rows.
            dg_table.Item(m_intRowIndex, SettingsHeaders.Description) = Language.Item("SM_Cool") & " " & Language.Item("SM_To") & " " & Language.Item("SM_Humidity")
            dg_table.Item(m_intRowIndex, SettingsHeaders.Value) = m_structSettings.CoolingSetting.To_Hum
            dg_table.Item(m_intRowIndex, SettingsHeaders.Parameter) = "CoolingSetting.To_Hum"
            dg_table.Item(m_intRowIndex, SettingsHeaders.Change) = increase(m_intRowIndex)

            dg_table.AddRow()
            ' m_strSec is appended with no space before it, so any spacing must come from that
            ' string itself.
            dg_table.Item(m_intRowIndex, SettingsHeaders.Description) = Language.Item("SM_Cool") & " " & Language.Item("SM_On") & m_strSec
            dg_table.Item(m_intRowIndex, SettingsHeaders.Value) = m_structSettings.CoolingSetting.On_Sec
            dg_table.Item(m_intRowIndex, SettingsHeaders.Parameter) = "CoolingSetting.On_Sec"
            dg_table.Item(m_intRowIndex, SettingsHeaders.Change) = increase(m_intRowIndex)

            dg_table.AddRow()
            dg_table.Item(m_intRowIndex, SettingsHeaders.Description) = Language.Item("SM_Cool") & " " & Language.Item("SM_Off") & m_strSec
            dg_table.Item(m_intRowIndex, SettingsHeaders.Value) = m_structSettings.CoolingSetting.Off_Sec
            dg_table.Item(m_intRowIndex, SettingsHeaders.Parameter) = "CoolingSetting.Off_Sec"
            dg_table.Item(m_intRowIndex, SettingsHeaders.Change) = increase(m_intRowIndex)
        End If


    End Sub
    ''' <summary>
    ''' Appends the light title row plus a from-time row and a to-time row for each of the five
    ''' light slots, Light1 through Light5.
    ''' </summary>
    Private Sub AddLightSetting(ByRef dg_table As DalnoMex.datagridTable)
        ' Unlike the fan check, this test takes no device number, so all five slots are shown
        ' whenever the light group exists.
        If m_objDeviceManager.DeviceGroupExist(DevicesGroups.LIGHT) Then
            dg_table.AddRow()
            header_rows_list.Insert(increase(m_intHeaderRowIndex), m_intRowIndex)
            dg_table.Item(increase(m_intRowIndex), SettingsHeaders.Description) = Language.Item("SM_Light").ToString.ToUpper
            dg_table.AddRow()
            dg_table.Item(m_intRowIndex, SettingsHeaders.Description) = "#1 " & Language.Item("SM_From") & " " & Language.Item("SM_Time")
            ' Stored times are converted to display text by FromNumToTime.
            dg_table.Item(m_intRowIndex, SettingsHeaders.Value) = FromNumToTime(m_structSettings.LightSetting(Lights.Light1).FromTime)
            ' The "#n" suffix on the key distinguishes the same field across light slots, so the
            ' five slots share field names but have distinct keys.
            dg_table.Item(m_intRowIndex, SettingsHeaders.Parameter) = "LightSetting.FromTime#1"
            dg_table.Item(m_intRowIndex, SettingsHeaders.Change) = increase(m_intRowIndex)

            dg_table.AddRow()
            dg_table.Item(m_intRowIndex, SettingsHeaders.Description) = "#1 " & Language.Item("SM_To") & " " & Language.Item("SM_Time")
            dg_table.Item(m_intRowIndex, SettingsHeaders.Value) = FromNumToTime(m_structSettings.LightSetting(Lights.Light1).ToTime)
            dg_table.Item(m_intRowIndex, SettingsHeaders.Parameter) = "LightSetting.ToTime#1"
            dg_table.Item(m_intRowIndex, SettingsHeaders.Change) = increase(m_intRowIndex)


            dg_table.AddRow()
            dg_table.Item(m_intRowIndex, SettingsHeaders.Description) = "#2 " & Language.Item("SM_From") & " " & Language.Item("SM_Time")
            dg_table.Item(m_intRowIndex, SettingsHeaders.Value) = FromNumToTime(m_structSettings.LightSetting(Lights.Light2).FromTime)
            dg_table.Item(m_intRowIndex, SettingsHeaders.Parameter) = "LightSetting.FromTime#2"
            dg_table.Item(m_intRowIndex, SettingsHeaders.Change) = increase(m_intRowIndex)

            dg_table.AddRow()
            dg_table.Item(m_intRowIndex, SettingsHeaders.Description) = "#2 " & Language.Item("SM_To") & " " & Language.Item("SM_Time")
            dg_table.Item(m_intRowIndex, SettingsHeaders.Value) = FromNumToTime(m_structSettings.LightSetting(Lights.Light2).ToTime)
            dg_table.Item(m_intRowIndex, SettingsHeaders.Parameter) = "LightSetting.ToTime#2"
            dg_table.Item(m_intRowIndex, SettingsHeaders.Change) = increase(m_intRowIndex)

            dg_table.AddRow()
            dg_table.Item(m_intRowIndex, SettingsHeaders.Description) = "#3 " & Language.Item("SM_From") & " " & Language.Item("SM_Time")
            dg_table.Item(m_intRowIndex, SettingsHeaders.Value) = FromNumToTime(m_structSettings.LightSetting(Lights.Light3).FromTime)
            dg_table.Item(m_intRowIndex, SettingsHeaders.Parameter) = "LightSetting.FromTime#3"
            dg_table.Item(m_intRowIndex, SettingsHeaders.Change) = increase(m_intRowIndex)

            dg_table.AddRow()
            dg_table.Item(m_intRowIndex, SettingsHeaders.Description) = "#3 " & Language.Item("SM_To") & " " & Language.Item("SM_Time")
            dg_table.Item(m_intRowIndex, SettingsHeaders.Value) = FromNumToTime(m_structSettings.LightSetting(Lights.Light3).ToTime)
            dg_table.Item(m_intRowIndex, SettingsHeaders.Parameter) = "LightSetting.ToTime#3"
            dg_table.Item(m_intRowIndex, SettingsHeaders.Change) = increase(m_intRowIndex)

            dg_table.AddRow()
            dg_table.Item(m_intRowIndex, SettingsHeaders.Description) = "#4 " & Language.Item("SM_From") & " " & Language.Item("SM_Time")
            dg_table.Item(m_intRowIndex, SettingsHeaders.Value) = FromNumToTime(m_structSettings.LightSetting(Lights.Light4).FromTime)
            dg_table.Item(m_intRowIndex, SettingsHeaders.Parameter) = "LightSetting.FromTime#4"
            dg_table.Item(m_intRowIndex, SettingsHeaders.Change) = increase(m_intRowIndex)

            dg_table.AddRow()
            dg_table.Item(m_intRowIndex, SettingsHeaders.Description) = "#4 " & Language.Item("SM_To") & " " & Language.Item("SM_Time")
            dg_table.Item(m_intRowIndex, SettingsHeaders.Value) = FromNumToTime(m_structSettings.LightSetting(Lights.Light4).ToTime)
            dg_table.Item(m_intRowIndex, SettingsHeaders.Parameter) = "LightSetting.ToTime#4"
            dg_table.Item(m_intRowIndex, SettingsHeaders.Change) = increase(m_intRowIndex)

            dg_table.AddRow()
            dg_table.Item(m_intRowIndex, SettingsHeaders.Description) = "#5 " & Language.Item("SM_From") & " " & Language.Item("SM_Time")
            dg_table.Item(m_intRowIndex, SettingsHeaders.Value) = FromNumToTime(m_structSettings.LightSetting(Lights.Light5).FromTime)
            dg_table.Item(m_intRowIndex, SettingsHeaders.Parameter) = "LightSetting.FromTime#5"
            dg_table.Item(m_intRowIndex, SettingsHeaders.Change) = increase(m_intRowIndex)

            ' This pair for slot 5 is the last of the section; a sixth slot would need another
            ' pair here and another Lights member.
            dg_table.AddRow()
            dg_table.Item(m_intRowIndex, SettingsHeaders.Description) = "#5 " & Language.Item("SM_To") & " " & Language.Item("SM_Time")
            dg_table.Item(m_intRowIndex, SettingsHeaders.Value) = FromNumToTime(m_structSettings.LightSetting(Lights.Light5).ToTime)
            dg_table.Item(m_intRowIndex, SettingsHeaders.Parameter) = "LightSetting.ToTime#5"
            dg_table.Item(m_intRowIndex, SettingsHeaders.Change) = increase(m_intRowIndex)

        End If

    End Sub
    ''' <summary>
    ''' Appends a title row and an on/off temperature pair for the single fan given by FanNumber;
    ''' this can be called once per fan, with each present fan getting its own section.
    ''' </summary>
    Private Sub AddOnOffFansSetting(ByRef dg_table As DalnoMex.datagridTable, FanNumber As ON_OFF_FAN)
        ' The existence check is per fan number, so a missing fan adds no rows and leaves all
        ' counters unchanged.
        If (m_objDeviceManager.DeviceGroupExist(DevicesGroups.ON_OFF_FAN, FanNumber)) Then
            dg_table.AddRow()
            header_rows_list.Insert(increase(m_intHeaderRowIndex), m_intRowIndex)
            ' The title is the localized fan word in upper case, a space, then the enum member's
            ' name with "Fan" removed; for example, a member named Fan3 gives a trailing "3".
            dg_table.Item(increase(m_intRowIndex), SettingsHeaders.Description) = Language.Item("SM_Fan").ToString.ToUpper & " " & FanNumber.ToString.Replace("Fan", "")

            dg_table.AddRow()
            ' Fan rows carry no device prefix in the description, because the title row already
            ' names the fan.
            dg_table.Item(m_intRowIndex, SettingsHeaders.Description) = m_strTempOn & m_strDegree
            dg_table.Item(m_intRowIndex, SettingsHeaders.Value) = DiffToView(m_structSettings.OnOffFanSetting(FanNumber).Temp_On)
            ' Concatenating the enum with & gives its numeric value rather than its name, so the
            ' key suffix is a number even though the title uses the name.
            dg_table.Item(m_intRowIndex, SettingsHeaders.Parameter) = "OnOffFanSetting.Temp_On#" & FanNumber
            Decimal_rows.Insert(increase(m_intDecimalRowIndex), m_intRowIndex)

            dg_table.Item(m_intRowIndex, SettingsHeaders.Change) = increase(m_intRowIndex)

            dg_table.AddRow()
            dg_table.Item(m_intRowIndex, SettingsHeaders.Description) = m_strTempOff & m_strDegree
            dg_table.Item(m_intRowIndex, SettingsHeaders.Value) = DiffToView(m_structSettings.OnOffFanSetting(FanNumber).Temp_Off)
            dg_table.Item(m_intRowIndex, SettingsHeaders.Parameter) = "OnOffFanSetting.Temp_Off#" & FanNumber
            ' The off-temperature row is registered as decimal just like the on row, which
            ' advances the decimal counter a second time for this fan.
            Decimal_rows.Insert(increase(m_intDecimalRowIndex), m_intRowIndex)
            ' After this, m_intRowIndex points past the fan section, ready for the next section's
            ' AddRow.
            dg_table.Item(m_intRowIndex, SettingsHeaders.Change) = increase(m_intRowIndex)

        End If

    End Sub

#End Region
#End Region
End Class
