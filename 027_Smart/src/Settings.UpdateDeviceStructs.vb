' Copies edited values from the settings grid back into the m_structSettings record, with one
' method for each device section. Each field is read by its grid key through
' GetValueFromGridByName, with the field's current value passed as the last argument, and the
' result is assigned back to that field. Temperature-difference fields pass through
' DiffToTransmit, and timer times pass through FromTimeToNum. Variable heat, floor heat, room heat
' and cooling are updated only when the matching output function or device group is present, while
' the fan and timer sections always run. None of these methods reads or sets AbortTransmit.
Option Strict Off

Imports System.Runtime.InteropServices

Imports DalnoMex
Imports DalnoMex.Utilities

Partial Public Class Settings
    Inherits cSmartTable

    ''' <summary>
    ''' Runs only when VAR_HEATER is among the configured analog output functions. Diff_On, Diff_Off
    ''' and Band_Width are converted by DiffToTransmit, while min, max and the two voltage limits
    ''' are stored as read.
    ''' </summary>
    Private Sub UpdateVarHeatStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If m_listEnumAnalogOutputsFunctions.Contains(Analog_Outputs.VAR_HEATER) Then

            m_structSettings.VariableHeatsetting.Diff_On = DiffToTransmit(GetValueFromGridByName(dg_table, "VariableHeatsetting.Diff_On", , , m_structSettings.VariableHeatsetting.Diff_On))
            m_structSettings.VariableHeatsetting.Diff_Off = DiffToTransmit(GetValueFromGridByName(dg_table, "VariableHeatsetting.Diff_Off", , , m_structSettings.VariableHeatsetting.Diff_Off))
            m_structSettings.VariableHeatsetting.Band_Width = DiffToTransmit(GetValueFromGridByName(dg_table, "VariableHeatsetting.Band_Width", , , m_structSettings.VariableHeatsetting.Band_Width))
            m_structSettings.VariableHeatsetting.min = GetValueFromGridByName(dg_table, "VariableHeatsetting.min", , , m_structSettings.VariableHeatsetting.min)
            m_structSettings.VariableHeatsetting.max = GetValueFromGridByName(dg_table, "VariableHeatsetting.max", , , m_structSettings.VariableHeatsetting.max)
            ' Sensor has no current-value argument. Its row is found in dg_table by key, and the
            ' value is read from column 1 of dg_display at that same row number, so both grids
            ' must list rows in the same order.
            m_structSettings.VariableHeatsetting.Sensor = dg_display.Item(GetRowNumFromGridByName(dg_table, "VariableHeatsetting.Sensor"), 1)

            m_structSettings.VariableHeatsetting.Volt_Min = GetValueFromGridByName(dg_table, "VariableHeatsetting.Volt_Min", , , m_structSettings.VariableHeatsetting.Volt_Min)
            m_structSettings.VariableHeatsetting.Volt_Max = GetValueFromGridByName(dg_table, "VariableHeatsetting.Volt_Max", , , m_structSettings.VariableHeatsetting.Volt_Max)

        End If
    End Sub

    Private Sub UpdateFloorHeatStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        ' Floor heat fields are updated only when the FLOOR_HEAT device group exists.
        If m_objDeviceManager.DeviceGroupExist(DevicesGroups.FLOOR_HEAT, -1) Then
            m_structSettings.FloorHeatSetting.Temp_On = DiffToTransmit(GetValueFromGridByName(dg_table, "FloorHeatSetting.Temp_On", , , m_structSettings.FloorHeatSetting.Temp_On))
            m_structSettings.FloorHeatSetting.Temp_Off = DiffToTransmit(GetValueFromGridByName(dg_table, "FloorHeatSetting.Temp_Off", , , m_structSettings.FloorHeatSetting.Temp_Off))
            ' The floor sensor is read the same way as the variable heater sensor: the row is
            ' found by key in dg_table and the value comes from column 1 of dg_display.
            m_structSettings.FloorHeatSetting.Sensor = dg_display.Item(GetRowNumFromGridByName(dg_table, "Floor_Heat.Sensor"), 1)
        End If
    End Sub

    Private Sub UpdateRoomHeatStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If m_objDeviceManager.DeviceGroupExist(DevicesGroups.ROOM_HEAT, -1) Then
            ' Room heat rows are looked up under the Room_Heat prefix rather than the record's
            ' field path, so the grid keys must use that spelling.
            m_structSettings.RoomHeatSetting.Temp_On = DiffToTransmit(GetValueFromGridByName(dg_table, "Room_Heat.Temp_On", , , m_structSettings.RoomHeatSetting.Temp_On))
            m_structSettings.RoomHeatSetting.Temp_Off = DiffToTransmit(GetValueFromGridByName(dg_table, "Room_Heat.Temp_Off", , , m_structSettings.RoomHeatSetting.Temp_Off))
        End If
    End Sub

    Private Sub UpdateMVFanStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        ' In VB, + binds tighter than &, so the key suffix is the enum value plus one. If Fan1 is
        ' 0, the first pass reads "MvFanSetting.TemperatureOn#1".
        For idx_id As MV_FAN = MV_FAN.Fan1 To MV_FAN.Fan2
            m_structSettings.MvFanSetting(idx_id).TemperatureOn = DiffToTransmit(GetValueFromGridByName(dg_table, "MvFanSetting.TemperatureOn#" & idx_id + 1, , , m_structSettings.MvFanSetting(idx_id).TemperatureOn))
            m_structSettings.MvFanSetting(idx_id).TemperatureOff = DiffToTransmit(GetValueFromGridByName(dg_table, "MvFanSetting.TemperatureOff#" & idx_id + 1, , , m_structSettings.MvFanSetting(idx_id).TemperatureOff))
            ' MV_Off is converted by DiffToTransmit like the two temperature fields, while FromDay
            ' on the next line is stored as read.
            m_structSettings.MvFanSetting(idx_id).MV_Off = DiffToTransmit(GetValueFromGridByName(dg_table, "MvFanSetting.MV_Off#" & idx_id + 1, , , m_structSettings.MvFanSetting(idx_id).MV_Off))
            m_structSettings.MvFanSetting(idx_id).FromDay = GetValueFromGridByName(dg_table, "MvFanSetting.FromDay#" & idx_id + 1, , , m_structSettings.MvFanSetting(idx_id).FromDay)
        Next
    End Sub

    Private Sub UpdateTimerStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        ' Covers Timer1 through Timer3, with each key suffix being the enum value plus one, as in
        ' the fan loop above.
        For idx_id As Timers = Timers.Timer1 To Timers.Timer3
            ' The stored number is turned into a time by FromNumToTime so it matches the grid's
            ' format, and the value read back is turned into a number again by FromTimeToNum
            ' before it is stored.
            m_structSettings.TimerSetting(idx_id).FromTime = FromTimeToNum(GetValueFromGridByName(dg_table, "TimerSetting.FromTime#" & idx_id + 1, , , FromNumToTime(m_structSettings.TimerSetting(idx_id).FromTime)))
            m_structSettings.TimerSetting(idx_id).ToTime = FromTimeToNum(GetValueFromGridByName(dg_table, "TimerSetting.ToTime#" & idx_id + 1, , , FromNumToTime(m_structSettings.TimerSetting(idx_id).ToTime)))
            ' TimeOn and TimeOff skip any conversion and are stored exactly as the grid returns
            ' them.
            m_structSettings.TimerSetting(idx_id).TimeOn = GetValueFromGridByName(dg_table, "TimerSetting.TimeOn#" & idx_id + 1, , , m_structSettings.TimerSetting(idx_id).TimeOn)
            m_structSettings.TimerSetting(idx_id).TimeOff = GetValueFromGridByName(dg_table, "TimerSetting.TimeOff#" & idx_id + 1, , , m_structSettings.TimerSetting(idx_id).TimeOff)
        Next
    End Sub

    Private Sub UpdateCoolingStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        ' Skipped entirely unless the COOL device group exists, which leaves the earlier cooling
        ' values in the record.
        If m_objDeviceManager.DeviceGroupExist(DevicesGroups.COOL, -1) Then
            ' Only the two temperatures go through DiffToTransmit. To_Hum, On_Sec and Off_Sec are
            ' stored as read.
            m_structSettings.CoolingSetting.Temp_On = DiffToTransmit(GetValueFromGridByName(dg_table, "CoolingSetting.Temp_On", , , m_structSettings.CoolingSetting.Temp_On))
            m_structSettings.CoolingSetting.Temp_Off = DiffToTransmit(GetValueFromGridByName(dg_table, "CoolingSetting.Temp_Off", , , m_structSettings.CoolingSetting.Temp_Off))
            m_structSettings.CoolingSetting.To_Hum = GetValueFromGridByName(dg_table, "CoolingSetting.To_Hum", , , m_structSettings.CoolingSetting.To_Hum)
            m_structSettings.CoolingSetting.On_Sec = GetValueFromGridByName(dg_table, "CoolingSetting.On_Sec", , , m_structSettings.CoolingSetting.On_Sec)
            m_structSettings.CoolingSetting.Off_Sec = GetValueFromGridByName(dg_table, "CoolingSetting.Off_Sec", , , m_structSettings.CoolingSetting.Off_Sec)
        End If
    End Sub

    Private Sub UpdateOnOffFavStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        ' Covers Fan3 through Fan9. Unlike the MV fan loop, the key suffix is the enum value
        ' itself with nothing added.
        For index As ON_OFF_FAN = ON_OFF_FAN.Fan3 To ON_OFF_FAN.Fan9
            m_structSettings.OnOffFanSetting(index).Temp_On = DiffToTransmit(GetValueFromGridByName(dg_table, "OnOffFanSetting.Temp_On#" & index, , , m_structSettings.OnOffFanSetting(index).Temp_On))
            m_structSettings.OnOffFanSetting(index).Temp_Off = DiffToTransmit(GetValueFromGridByName(dg_table, "OnOffFanSetting.Temp_Off#" & index, , , m_structSettings.OnOffFanSetting(index).Temp_Off))

        Next
    End Sub

End Class
