' Rebuilds the main-screen metadata for one controller and then, when allowed, uploads it through
' the shared g_objSensorsDBManager. UploadMainScreenMetaData clears the metadata table and adds
' one entry per main-screen value. Fixed values come first with an installed count of 1, followed
' by per-device values whose number and counts come from GetMaxDevicesForGroup and
' GetTotalInstalledDevicesForGroup. It calls the manager's upload only if
' CheckTimeFromLastMainScreenUpload returns True. Every entry is stamped with the same controller
' number, type, date, screen and flock fields, so those members must be set before the call, and
' the clear, add and upload steps must run in that order.
Option Explicit On

Imports DeviceManager
Imports DalnoMex
Imports System.Runtime.CompilerServices
Imports System.Threading.Thread

Partial Public MustInherit Class cController

    ''' <summary>
    ''' Returns False in two cases, after writing each to the error file: if building the entries
    ''' throws, in which case the upload is never attempted, or if the upload itself throws. It
    ''' returns True when both stages finish, including when the time check declined the upload and
    ''' nothing was sent. Being Protected Overridable, a derived controller can replace the whole
    ''' list of entries.
    ''' </summary>
    Protected Overridable Function UploadMainScreenMetaData() As Boolean
        ' This first Try covers only the building of entries; an exception from any Add call stops
        ' the list partway, leaving in the table only the entries added before the failure.
        Try

            ' Called before any Add, so whatever it clears cannot include the entries built in
            ' this pass; moving it below the Add calls would change that.
            g_objSensorsDBManager.ClearMetaDataTable()
            'Inside Temperature Parameters 
            g_objSensorsDBManager.AddMainScreenSensorMetaData(m_intControllerNumber, m_enumControllerType, m_objControllerDate, MainScreen.Time, MainScreenParametersKeys.OutSideTemp.ToString, m_intFlockNumber,
                                                                         1, MDT_DeviceType.OutSideTemp, MDT_UnitTypes.ACTemp, 0)
            ' Each fixed entry passes 1 as the installed count and 0 as the last argument, while
            ' only the device-group entries further down pass a computed count. The key string is
            ' the enum member's name, so renaming a MainScreenParametersKeys member changes the
            ' stored key.
            g_objSensorsDBManager.AddMainScreenSensorMetaData(m_intControllerNumber, m_enumControllerType, m_objControllerDate, MainScreen.Time, MainScreenParametersKeys.SetPoint.ToString, m_intFlockNumber,
                                                                         1, MDT_DeviceType.SetPoint, MDT_UnitTypes.ACTemp, 0)
            ' Heating setpoint and heating deadband are both filed under the SetPoint device type;
            ' only the unit type (ACTemp versus DeadBand) tells them apart.
            g_objSensorsDBManager.AddMainScreenSensorMetaData(m_intControllerNumber, m_enumControllerType, m_objControllerDate, MainScreen.Time, MainScreenParametersKeys.HeatingSetpoint.ToString, m_intFlockNumber,
                                                                         1, MDT_DeviceType.SetPoint, MDT_UnitTypes.ACTemp, 0)
            ' Same pattern as the chill-pad deadband below: a SetPoint device type with the
            ' DeadBand unit.
            g_objSensorsDBManager.AddMainScreenSensorMetaData(m_intControllerNumber, m_enumControllerType, m_objControllerDate, MainScreen.Time, MainScreenParametersKeys.HeatingDeadband.ToString, m_intFlockNumber,
                             1, MDT_DeviceType.SetPoint, MDT_UnitTypes.DeadBand, 0)
            g_objSensorsDBManager.AddMainScreenSensorMetaData(m_intControllerNumber, m_enumControllerType, m_objControllerDate, MainScreen.Time, MainScreenParametersKeys.ActualInsidetemp.ToString, m_intFlockNumber,
                                                                         1, MDT_DeviceType.InSideTemp, MDT_UnitTypes.ACTemp, 0)
            'Inside Humidity Parameters
            g_objSensorsDBManager.AddMainScreenSensorMetaData(m_intControllerNumber, m_enumControllerType, m_objControllerDate, MainScreen.Time, MainScreenParametersKeys.Insidehumidity.ToString, m_intFlockNumber,
                                                                         1, MDT_DeviceType.InSideRLHum, MDT_UnitTypes.Hum, 0)
            ' Dew point shares the InSideRLHum device type with humidity but carries the ACTemp
            ' unit, so for this entry the device type and the unit type do not point to the same
            ' group.
            g_objSensorsDBManager.AddMainScreenSensorMetaData(m_intControllerNumber, m_enumControllerType, m_objControllerDate, MainScreen.Time, MainScreenParametersKeys.DewPoint.ToString, m_intFlockNumber,
                                                                         1, MDT_DeviceType.InSideRLHum, MDT_UnitTypes.ACTemp, 0)
            ' The chill-pad setpoint is tagged with the Hum unit, unlike the temperature setpoints
            ' above that use ACTemp.
            g_objSensorsDBManager.AddMainScreenSensorMetaData(m_intControllerNumber, m_enumControllerType, m_objControllerDate, MainScreen.Time, MainScreenParametersKeys.ChillPadsSetpoint.ToString, m_intFlockNumber,
                                                                         1, MDT_DeviceType.SetPoint, MDT_UnitTypes.Hum, 0)
            g_objSensorsDBManager.AddMainScreenSensorMetaData(m_intControllerNumber, m_enumControllerType, m_objControllerDate, MainScreen.Time, MainScreenParametersKeys.ChillPadsDeadBand.ToString, m_intFlockNumber,
                                                                         1, MDT_DeviceType.SetPoint, MDT_UnitTypes.DeadBand, 0)
            ' These four keys are literal strings rather than enum names, so renaming
            ' MainScreenParametersKeys members does not affect them, and a misspelling here would
            ' not be caught by the compiler.
            g_objSensorsDBManager.AddMainScreenSensorMetaData(m_intControllerNumber, m_enumControllerType, m_objControllerDate, MainScreen.Time, "CFM", m_intFlockNumber,
                                                                         1, MDT_DeviceType.SetPoint, MDT_UnitTypes.ACTemp, 0)
            g_objSensorsDBManager.AddMainScreenSensorMetaData(m_intControllerNumber, m_enumControllerType, m_objControllerDate, MainScreen.Time, "CFMPercentage", m_intFlockNumber,
                                                                         1, MDT_DeviceType.SetPoint, MDT_UnitTypes.ACTemp, 0)
            g_objSensorsDBManager.AddMainScreenSensorMetaData(m_intControllerNumber, m_enumControllerType, m_objControllerDate, MainScreen.Time, "CycleStatus", m_intFlockNumber,
                                                                         1, MDT_DeviceType.SetPoint, MDT_UnitTypes.ACTemp, 0)
            g_objSensorsDBManager.AddMainScreenSensorMetaData(m_intControllerNumber, m_enumControllerType, m_objControllerDate, MainScreen.Time, "CycleTime", m_intFlockNumber,
                                                                         1, MDT_DeviceType.SetPoint, MDT_UnitTypes.ACTemp, 0)

            'Fans
            g_objSensorsDBManager.AddMainScreenSensorMetaData(m_intControllerNumber, m_enumControllerType, m_objControllerDate, MainScreen.Time, MainScreenParametersKeys.VentMinPositionSetPoint.ToString, m_intFlockNumber,
                                                                         1, MDT_DeviceType.SetPoint, MDT_UnitTypes.None, 0)
            ' The vent min and max position setpoints use the None unit, while the output-related
            ' setpoints further down use OutputValue.
            g_objSensorsDBManager.AddMainScreenSensorMetaData(m_intControllerNumber, m_enumControllerType, m_objControllerDate, MainScreen.Time, MainScreenParametersKeys.VentMaxPositionSetPoint.ToString, m_intFlockNumber,
                                             1, MDT_DeviceType.SetPoint, MDT_UnitTypes.None, 0)

             ' Position and timing values each get their own device type. The five timing entries
             ' (cycle, on, off, last on, last off) all use the Time unit, and the positions use
             ' None.
             g_objSensorsDBManager.AddMainScreenSensorMetaData(m_intControllerNumber, m_enumControllerType, m_objControllerDate, MainScreen.Time, MainScreenParametersKeys.MinPosition.ToString, m_intFlockNumber,
                                                                         1, MDT_DeviceType.MinimumPosition, MDT_UnitTypes.None, 0)
            g_objSensorsDBManager.AddMainScreenSensorMetaData(m_intControllerNumber, m_enumControllerType, m_objControllerDate, MainScreen.Time, MainScreenParametersKeys.MaxPosition.ToString, m_intFlockNumber,
                                                                         1, MDT_DeviceType.MaximumPosition, MDT_UnitTypes.None, 0)
            ' The key produced here is the enum name, so it is built independently of the literal
            ' "CycleTime" string added above.
            g_objSensorsDBManager.AddMainScreenSensorMetaData(m_intControllerNumber, m_enumControllerType, m_objControllerDate, MainScreen.Time, MainScreenParametersKeys.CycleTime.ToString, m_intFlockNumber,
                                                                         1, MDT_DeviceType.Cycletime, MDT_UnitTypes.Time, 0)
            g_objSensorsDBManager.AddMainScreenSensorMetaData(m_intControllerNumber, m_enumControllerType, m_objControllerDate, MainScreen.Time, MainScreenParametersKeys.OnTime.ToString, m_intFlockNumber,
                                                                         1, MDT_DeviceType.OnTime, MDT_UnitTypes.Time, 0)
            g_objSensorsDBManager.AddMainScreenSensorMetaData(m_intControllerNumber, m_enumControllerType, m_objControllerDate, MainScreen.Time, MainScreenParametersKeys.OffTime.ToString, m_intFlockNumber,
                                                                         1, MDT_DeviceType.OffTime, MDT_UnitTypes.Time, 0)
            g_objSensorsDBManager.AddMainScreenSensorMetaData(m_intControllerNumber, m_enumControllerType, m_objControllerDate, MainScreen.Time, MainScreenParametersKeys.LastCycleOnTime.ToString, m_intFlockNumber,
                                                                         1, MDT_DeviceType.LastCycleOnTime, MDT_UnitTypes.Time, 0)
            g_objSensorsDBManager.AddMainScreenSensorMetaData(m_intControllerNumber, m_enumControllerType, m_objControllerDate, MainScreen.Time, MainScreenParametersKeys.LastCycleOffTime.ToString, m_intFlockNumber,
                                                                         1, MDT_DeviceType.LastCycleOffTime, MDT_UnitTypes.Time, 0)

            'Radiant
            g_objSensorsDBManager.AddMainScreenSensorMetaData(m_intControllerNumber, m_enumControllerType, m_objControllerDate, MainScreen.Time, MainScreenParametersKeys.RadiantLevel.ToString, m_intFlockNumber,
                                                                         1, MDT_DeviceType.RadiantLevel, MDT_UnitTypes.None, 0)
            ' These four output setpoints are tagged OutputValue, which separates them from the
            ' VentMin/MaxPositionSetPoint entries above that carry the None unit.
            g_objSensorsDBManager.AddMainScreenSensorMetaData(m_intControllerNumber, m_enumControllerType, m_objControllerDate, MainScreen.Time, MainScreenParametersKeys.VentMinOutput.ToString, m_intFlockNumber,
                                                                         1, MDT_DeviceType.SetPoint, MDT_UnitTypes.OutputValue, 0)
            g_objSensorsDBManager.AddMainScreenSensorMetaData(m_intControllerNumber, m_enumControllerType, m_objControllerDate, MainScreen.Time, MainScreenParametersKeys.VentMaxOutput.ToString, m_intFlockNumber,
                                                                         1, MDT_DeviceType.SetPoint, MDT_UnitTypes.OutputValue, 0)
            g_objSensorsDBManager.AddMainScreenSensorMetaData(m_intControllerNumber, m_enumControllerType, m_objControllerDate, MainScreen.Time, MainScreenParametersKeys.MinPositionSetPoint.ToString, m_intFlockNumber,
                                                                        1, MDT_DeviceType.SetPoint, MDT_UnitTypes.OutputValue, 0)
            ' MaxPositionSetPoint completes the min/max pair; both keys are distinct enum members
            ' from MinPosition and MaxPosition above.
            g_objSensorsDBManager.AddMainScreenSensorMetaData(m_intControllerNumber, m_enumControllerType, m_objControllerDate, MainScreen.Time, MainScreenParametersKeys.MaxPositionSetPoint.ToString, m_intFlockNumber,
                                                             1, MDT_DeviceType.SetPoint, MDT_UnitTypes.OutputValue, 0)
            'How Many Units Are On Status
            g_objSensorsDBManager.AddMainScreenSensorMetaData(m_intControllerNumber, m_enumControllerType, m_objControllerDate, MainScreen.Time, MainScreenParametersKeys.LowLoadActualCount.ToString, m_intFlockNumber,
                                                                         1, MDT_DeviceType.SetPoint, MDT_UnitTypes.ACTemp, 0)
            ' The two low-load counts are filed as SetPoint, while the high-load count in the next
            ' call has its own HighLoad device type; all three use ACTemp.
            g_objSensorsDBManager.AddMainScreenSensorMetaData(m_intControllerNumber, m_enumControllerType, m_objControllerDate, MainScreen.Time, MainScreenParametersKeys.LowLoad2ActualCount.ToString, m_intFlockNumber,
                                                             1, MDT_DeviceType.SetPoint, MDT_UnitTypes.ACTemp, 0)
            g_objSensorsDBManager.AddMainScreenSensorMetaData(m_intControllerNumber, m_enumControllerType, m_objControllerDate, MainScreen.Time, MainScreenParametersKeys.HighLoadActualCount.ToString, m_intFlockNumber,
                                                                         1, MDT_DeviceType.HighLoad, MDT_UnitTypes.ACTemp, 0)

            ' The stir-fan low and high counts follow the same SetPoint/ACTemp tagging as the
            ' low-load counts.
            g_objSensorsDBManager.AddMainScreenSensorMetaData(m_intControllerNumber, m_enumControllerType, m_objControllerDate, MainScreen.Time, MainScreenParametersKeys.StirFanLowactualCount.ToString, m_intFlockNumber,
                                                                         1, MDT_DeviceType.SetPoint, MDT_UnitTypes.ACTemp, 0)
            g_objSensorsDBManager.AddMainScreenSensorMetaData(m_intControllerNumber, m_enumControllerType, m_objControllerDate, MainScreen.Time, MainScreenParametersKeys.StirFanHighActualCount.ToString, m_intFlockNumber,
                                                                         1, MDT_DeviceType.SetPoint, MDT_UnitTypes.ACTemp, 0)


            'Tunnel Open
            g_objSensorsDBManager.AddMainScreenSensorMetaData(m_intControllerNumber, m_enumControllerType, m_objControllerDate, MainScreen.Time, MainScreenParametersKeys.InletOpenCurrentPosition.ToString, m_intFlockNumber,
                                                                         1, MDT_DeviceType.EmergencyMinPosition, MDT_UnitTypes.None, 0)
            ' Open and closed positions of both inlet and curtain all use the EmergencyMinPosition
            ' device type, so only the key string separates these four entries.
            g_objSensorsDBManager.AddMainScreenSensorMetaData(m_intControllerNumber, m_enumControllerType, m_objControllerDate, MainScreen.Time, MainScreenParametersKeys.InletClosedCurrentPosition.ToString, m_intFlockNumber,
                                                                        1, MDT_DeviceType.EmergencyMinPosition, MDT_UnitTypes.None, 0)
            'Tunnel Close
            g_objSensorsDBManager.AddMainScreenSensorMetaData(m_intControllerNumber, m_enumControllerType, m_objControllerDate, MainScreen.Time, MainScreenParametersKeys.CurtainOpenCurrentPosition.ToString, m_intFlockNumber,
                                                                         1, MDT_DeviceType.EmergencyMinPosition, MDT_UnitTypes.None, 0)
            ' The curtain-closed position mirrors the inlet-closed entry above, with the same
            ' device type and unit.
            g_objSensorsDBManager.AddMainScreenSensorMetaData(m_intControllerNumber, m_enumControllerType, m_objControllerDate, MainScreen.Time, MainScreenParametersKeys.CurtainClosedCurrentPosition.ToString, m_intFlockNumber,
                                                                        1, MDT_DeviceType.EmergencyMinPosition, MDT_UnitTypes.None, 0)

            ' The CO level has its own CoLevel device type with no unit; the CO2 entry further
            ' down follows the same shape.
            g_objSensorsDBManager.AddMainScreenSensorMetaData(m_intControllerNumber, m_enumControllerType, m_objControllerDate, MainScreen.Time, MainScreenParametersKeys.COLevel.ToString, m_intFlockNumber,
                                                                         1, MDT_DeviceType.CoLevel, MDT_UnitTypes.None, 0)
            ' The five light-control entries share the LightControl device type and the None unit
            ' and differ only by key.
            g_objSensorsDBManager.AddMainScreenSensorMetaData(m_intControllerNumber, m_enumControllerType, m_objControllerDate, MainScreen.Time, MainScreenParametersKeys.LightControl.ToString, m_intFlockNumber,
                                                                         1, MDT_DeviceType.LightControl, MDT_UnitTypes.None, 0)
            g_objSensorsDBManager.AddMainScreenSensorMetaData(m_intControllerNumber, m_enumControllerType, m_objControllerDate, MainScreen.Time, MainScreenParametersKeys.LightControlNextSoftUpDown.ToString, m_intFlockNumber,
                                                                         1, MDT_DeviceType.LightControl, MDT_UnitTypes.None, 0)
            g_objSensorsDBManager.AddMainScreenSensorMetaData(m_intControllerNumber, m_enumControllerType, m_objControllerDate, MainScreen.Time, MainScreenParametersKeys.SoftUpDownNextLightControl.ToString, m_intFlockNumber,
                                                                         1, MDT_DeviceType.LightControl, MDT_UnitTypes.None, 0)
            g_objSensorsDBManager.AddMainScreenSensorMetaData(m_intControllerNumber, m_enumControllerType, m_objControllerDate, MainScreen.Time, MainScreenParametersKeys.SoftTransitionPeriod.ToString, m_intFlockNumber,
                                                                             1, MDT_DeviceType.LightControl, MDT_UnitTypes.None, 0)
            g_objSensorsDBManager.AddMainScreenSensorMetaData(m_intControllerNumber, m_enumControllerType, m_objControllerDate, MainScreen.Time, MainScreenParametersKeys.LightControlStages.ToString, m_intFlockNumber,
                                                             1, MDT_DeviceType.LightControl, MDT_UnitTypes.None, 0)
            ' CO2 uses the Co2Level device type, separate from the CO entry above.
            g_objSensorsDBManager.AddMainScreenSensorMetaData(m_intControllerNumber, m_enumControllerType, m_objControllerDate, MainScreen.Time, MainScreenParametersKeys.CO2Level.ToString, m_intFlockNumber,
                                             1, MDT_DeviceType.Co2Level, MDT_UnitTypes.None, 0)

            'Mixing
            g_objSensorsDBManager.AddMainScreenSensorMetaData(m_intControllerNumber, m_enumControllerType, m_objControllerDate, MainScreen.Time, MainScreenParametersKeys.Speed.ToString, m_intFlockNumber,
                                                                         1, MDT_DeviceType.Speed, MDT_UnitTypes.None, 0)


            'Temperature Sensors
            Dim MaxDevices As Integer = GetMaxDevicesForGroup("Temperature", TypeOfIO.T_AI)
            ' Computed once and passed to every temperature entry, so each entry carries the group
            ' total rather than its own position. For example, with 4 installed out of 8 possible,
            ' all 8 entries record 4.
            Dim TotalInstalledDevices As Integer = GetTotalInstalledDevicesForGroup("Temperature", TypeOfIO.T_AI)
            ' The loop variable is the enum itself, so keys run over consecutive values starting
            ' at TemparatureSensor1; with MaxDevices = 3 it visits TemparatureSensor1, +1 and +2
            ' and stores each name. A value with no defined member would make ToString return its
            ' number instead of a name. With MaxDevices = 0 the end is one below the start, so no
            ' entries are added.
            For i As MainScreenParametersKeys = MainScreenParametersKeys.TemparatureSensor1 To MainScreenParametersKeys.TemparatureSensor1 + MaxDevices - 1
                g_objSensorsDBManager.AddMainScreenSensorMetaData(m_intControllerNumber, m_enumControllerType, m_objControllerDate, MainScreen.Time, i.ToString, m_intFlockNumber,
                                 TotalInstalledDevices, MDT_DeviceType.Temperature, MDT_UnitTypes.None, 0)
            Next

            'Silo
            Dim maxDevices2 As Integer = GetMaxDevicesForGroup("Silo", TypeOfIO.T_DI)
            ' Walks the consecutive enum values from Silo1 in the same way, but over the
            ' digital-input Silo group, and tags each entry with the Percentages unit.
            For i As MainScreenParametersKeys = MainScreenParametersKeys.Silo1 To MainScreenParametersKeys.Silo1 + maxDevices2 - 1

                ' The installed count is requested again on each pass with the same arguments
                ' instead of being stored once as in the temperature loop.
                g_objSensorsDBManager.AddMainScreenSensorMetaData(m_intControllerNumber, m_enumControllerType, m_objControllerDate, MainScreen.Time, i.ToString, m_intFlockNumber,
                                 GetTotalInstalledDevicesForGroup("Silo", TypeOfIO.T_DI), MDT_DeviceType.Silo, MDT_UnitTypes.Percentages, 0)
            Next

            'Heat
            g_objSensorsDBManager.AddMainScreenSensorMetaData(m_intControllerNumber, m_enumControllerType, m_objControllerDate, MainScreen.Time, MainScreenParametersKeys.HeatStagesStatus.ToString, m_intFlockNumber,
                                             GetTotalInstalledDevicesForGroup("Heat", TypeOfIO.T_DO), MDT_DeviceType.Heat, MDT_UnitTypes.None, 0)
            'Radiant
            g_objSensorsDBManager.AddMainScreenSensorMetaData(m_intControllerNumber, m_enumControllerType, m_objControllerDate, MainScreen.Time, MainScreenParametersKeys.LowRadiantStatus.ToString, m_intFlockNumber,
                                             GetTotalInstalledDevicesForGroup("RadiantLow", TypeOfIO.T_DO), MDT_DeviceType.RadiantLow, MDT_UnitTypes.None, 0)
            ' From here on the count argument is the installed total of a named output group, so
            ' each entry records how many of that kind are configured rather than a fixed 1. The
            ' group string ("RadiantHigh") and the key (HighRadiantStatus) are separate names and
            ' must each be kept in step.
            g_objSensorsDBManager.AddMainScreenSensorMetaData(m_intControllerNumber, m_enumControllerType, m_objControllerDate, MainScreen.Time, MainScreenParametersKeys.HighRadiantStatus.ToString, m_intFlockNumber,
                                             GetTotalInstalledDevicesForGroup("RadiantHigh", TypeOfIO.T_DO), MDT_DeviceType.RadiantHigh, MDT_UnitTypes.None, 0)

            'Fans
            g_objSensorsDBManager.AddMainScreenSensorMetaData(m_intControllerNumber, m_enumControllerType, m_objControllerDate, MainScreen.Time, MainScreenParametersKeys.TunnelFanStatus.ToString, m_intFlockNumber,
                                             GetTotalInstalledDevicesForGroup("TunnelFan", TypeOfIO.T_DO), MDT_DeviceType.TunnelFan, MDT_UnitTypes.ACTemp, 0)
            ' The fan status entries use the ACTemp unit, as the cooling, cool-pad and fogger
            ' entries that follow also do.
            g_objSensorsDBManager.AddMainScreenSensorMetaData(m_intControllerNumber, m_enumControllerType, m_objControllerDate, MainScreen.Time, MainScreenParametersKeys.ExhaustFanStatus.ToString, m_intFlockNumber,
                                              GetTotalInstalledDevicesForGroup("ExhaustFan", TypeOfIO.T_DO), MDT_DeviceType.ExhaustFan, MDT_UnitTypes.ACTemp, 0)
            g_objSensorsDBManager.AddMainScreenSensorMetaData(m_intControllerNumber, m_enumControllerType, m_objControllerDate, MainScreen.Time, MainScreenParametersKeys.StirFanStatus.ToString, m_intFlockNumber,
                                             GetTotalInstalledDevicesForGroup("StirFan", TypeOfIO.T_DO), MDT_DeviceType.StirFan, MDT_UnitTypes.ACTemp, 0)
            ' The group name "Cool" differs from the key CoolingStatus; only the group name drives
            ' the count.
            g_objSensorsDBManager.AddMainScreenSensorMetaData(m_intControllerNumber, m_enumControllerType, m_objControllerDate, MainScreen.Time, MainScreenParametersKeys.CoolingStatus.ToString, m_intFlockNumber,
                                                                               GetTotalInstalledDevicesForGroup("Cool", TypeOfIO.T_DO), MDT_DeviceType.Cool, MDT_UnitTypes.ACTemp, 0)
            ' Cool pads are counted from their own "CoolPad" output group, separately from the
            ' "Cool" group above.
            g_objSensorsDBManager.AddMainScreenSensorMetaData(m_intControllerNumber, m_enumControllerType, m_objControllerDate, MainScreen.Time, MainScreenParametersKeys.CoolPadStatus.ToString, m_intFlockNumber,
                                                                         GetTotalInstalledDevicesForGroup("CoolPad", TypeOfIO.T_DO), MDT_DeviceType.CoolPad, MDT_UnitTypes.ACTemp, 0)


            ' Fogger is a single status entry whose count is the installed total of the "Fogger"
            ' output group.
            g_objSensorsDBManager.AddMainScreenSensorMetaData(m_intControllerNumber, m_enumControllerType, m_objControllerDate, MainScreen.Time, MainScreenParametersKeys.Fogger.ToString, m_intFlockNumber,
                                             GetTotalInstalledDevicesForGroup("Fogger", TypeOfIO.T_DO), MDT_DeviceType.Fogger, MDT_UnitTypes.ACTemp, 0)

            'Ventilation
            Dim TotalTunnelOpenDevices As Integer = GetTotalInstalledDevicesForGroup("TunnelOpen", TypeOfIO.T_DO)
            ' DeviceParameter walks the enum the same way as the For loops above, but with an
            ' Integer counter. After each entry it is converted to Int32, increased by 1 and
            ' converted back.
            Dim DeviceParameter As MainScreenParametersKeys = MainScreenParametersKeys.TunnelOpenStatus
            Dim MaxTunnelDevices As Integer = GetMaxDevicesForGroup("TunnelOpen", TypeOfIO.T_DO)
            ' With MaxTunnelDevices = 2 the keys are TunnelOpenStatus and the member after it; a
            ' value of 0 skips the group. Every entry carries the same TotalTunnelOpenDevices.
            For i As Integer = 1 To MaxTunnelDevices
                g_objSensorsDBManager.AddMainScreenSensorMetaData(m_intControllerNumber, m_enumControllerType, m_objControllerDate, MainScreen.Time, DeviceParameter.ToString, m_intFlockNumber,
                                                           TotalTunnelOpenDevices, MDT_DeviceType.TunnelOpen, MDT_UnitTypes.None, 0)
                ' Advanced after the Add, so the first entry uses the starting member. When the
                ' loop ends, DeviceParameter is one past the last key used, which is why each
                ' later group resets it.
                DeviceParameter = CType(CType(DeviceParameter, Int32) + 1, MainScreenParametersKeys)
            Next
            Dim TotalCurtainOpenDevices As Integer = GetTotalInstalledDevicesForGroup("CurtainOpen", TypeOfIO.T_DO)
            ' Reset to the curtain start; without this line the curtain keys would continue from
            ' where the tunnel loop stopped.
            DeviceParameter = MainScreenParametersKeys.CurtainOpenStatus
            Dim MaxCurtainDevices As Integer = GetMaxDevicesForGroup("CurtainOpen", TypeOfIO.T_DO)
            ' Same pattern as the tunnel loop: MaxCurtainDevices entries, each carrying
            ' TotalCurtainOpenDevices.
            For i As Integer = 1 To MaxCurtainDevices
                g_objSensorsDBManager.AddMainScreenSensorMetaData(m_intControllerNumber, m_enumControllerType, m_objControllerDate, MainScreen.Time, DeviceParameter.ToString, m_intFlockNumber,
                                                           TotalCurtainOpenDevices, MDT_DeviceType.CurtainOpen, MDT_UnitTypes.None, 0)
                DeviceParameter = CType(CType(DeviceParameter, Int32) + 1, MainScreenParametersKeys)
            Next


            Dim TotalInletOpenDevices As Integer = GetTotalInstalledDevicesForGroup("InletOpen", TypeOfIO.T_DO)
            ' Reset again for the inlet group before its loop.
            DeviceParameter = MainScreenParametersKeys.InletOpenStatus
            Dim MaxInletDevices As Integer = GetMaxDevicesForGroup("InletOpen", TypeOfIO.T_DO)
            ' Adds one entry per possible inlet, each carrying TotalInletOpenDevices and keyed
            ' from InletOpenStatus onward.
            For i As Integer = 1 To MaxInletDevices
                g_objSensorsDBManager.AddMainScreenSensorMetaData(m_intControllerNumber, m_enumControllerType, m_objControllerDate, MainScreen.Time, DeviceParameter.ToString, m_intFlockNumber,
                                                           TotalInletOpenDevices, MDT_DeviceType.InletOpen, MDT_UnitTypes.None, 0)
                DeviceParameter = CType(CType(DeviceParameter, Int32) + 1, MainScreenParametersKeys)
            Next
            ' The attic is a single entry rather than a per-device loop, counted from the
            ' "AtticOpen" output group.
            g_objSensorsDBManager.AddMainScreenSensorMetaData(m_intControllerNumber, m_enumControllerType, m_objControllerDate, MainScreen.Time, MainScreenParametersKeys.AtticStatus.ToString, m_intFlockNumber,
                                                                         GetTotalInstalledDevicesForGroup("AtticOpen", TypeOfIO.T_DO), MDT_DeviceType.AtticOpen, MDT_UnitTypes.None, 0)

            'ZoneInletOpen'
            Dim TotalZoneInletDevices As Integer = GetTotalInstalledDevicesForGroup("ZoneInletOpen", TypeOfIO.T_DO)
            ' Zone inlet keys start at ZoneInlet1OpenStatus and are numbered by the same
            ' increment-after-Add pattern.
            DeviceParameter = MainScreenParametersKeys.ZoneInlet1OpenStatus
            Dim MaxZoneInletDevices As Integer = GetMaxDevicesForGroup("ZoneInletOpen", TypeOfIO.T_DO)
            ' Adds MaxZoneInletDevices entries, each carrying the zone-inlet group total.
            For i As Integer = 1 To MaxZoneInletDevices
                g_objSensorsDBManager.AddMainScreenSensorMetaData(m_intControllerNumber, m_enumControllerType, m_objControllerDate, MainScreen.Time, DeviceParameter.ToString, m_intFlockNumber,
                                                           TotalZoneInletDevices, MDT_DeviceType.ZoneInletOpen, MDT_UnitTypes.None, 0)
                DeviceParameter = CType(CType(DeviceParameter, Int32) + 1, MainScreenParametersKeys)
            Next


            'Extra System
            Dim TotalExtraSystemDevices As Integer = GetTotalInstalledDevicesForGroup("ExtraSystem", TypeOfIO.T_DO)
            ' Extra-system keys start at ExtraSystemOutput1 and advance one member per possible
            ' output.
            DeviceParameter = MainScreenParametersKeys.ExtraSystemOutput1
            Dim MaxExtraSystemDevices As Integer = GetMaxDevicesForGroup("ExtraSystem", TypeOfIO.T_DO)
            ' As in the other loops, a group maximum of 0 adds no extra-system entries.
            For i As Integer = 1 To MaxExtraSystemDevices
                g_objSensorsDBManager.AddMainScreenSensorMetaData(m_intControllerNumber, m_enumControllerType, m_objControllerDate, MainScreen.Time, DeviceParameter.ToString, m_intFlockNumber,
                                                           TotalExtraSystemDevices, MDT_DeviceType.ExtraSystem, MDT_UnitTypes.None, 0)
                DeviceParameter = CType(CType(DeviceParameter, Int32) + 1, MainScreenParametersKeys)
            Next
            'Water
            g_objSensorsDBManager.AddMainScreenSensorMetaData(m_intControllerNumber, m_enumControllerType, m_objControllerDate, MainScreen.Time, MainScreenParametersKeys.WaterStatus.ToString, m_intFlockNumber,
                                                                         GetTotalInstalledDevicesForGroup("Water", TypeOfIO.T_DO), MDT_DeviceType.Water, MDT_UnitTypes.None, 0)
            'Feed
            g_objSensorsDBManager.AddMainScreenSensorMetaData(m_intControllerNumber, m_enumControllerType, m_objControllerDate, MainScreen.Time, MainScreenParametersKeys.FeedStatus.ToString, m_intFlockNumber,
                                                                         GetTotalInstalledDevicesForGroup("Feed", TypeOfIO.T_DO), MDT_DeviceType.Feed, MDT_UnitTypes.None, 0)
            'Auger
            g_objSensorsDBManager.AddMainScreenSensorMetaData(m_intControllerNumber, m_enumControllerType, m_objControllerDate, MainScreen.Time, MainScreenParametersKeys.AugerStatus.ToString, m_intFlockNumber,
                                                             GetTotalInstalledDevicesForGroup("Auger", TypeOfIO.T_DO), MDT_DeviceType.Auger, MDT_UnitTypes.None, 0)

            ' The water entries each read their own output group, so "WaterMain", "WaterBypass",
            ' "WaterLine" and "WaterOnDemand" are counted independently.
            g_objSensorsDBManager.AddMainScreenSensorMetaData(m_intControllerNumber, m_enumControllerType, m_objControllerDate, MainScreen.Time, MainScreenParametersKeys.WaterMainStatus.ToString, m_intFlockNumber,
                                                                        GetTotalInstalledDevicesForGroup("WaterMain", TypeOfIO.T_DO), MDT_DeviceType.WaterMain, MDT_UnitTypes.None, 0)
            g_objSensorsDBManager.AddMainScreenSensorMetaData(m_intControllerNumber, m_enumControllerType, m_objControllerDate, MainScreen.Time, MainScreenParametersKeys.WaterByPassStatus.ToString, m_intFlockNumber,
                                                            GetTotalInstalledDevicesForGroup("WaterBypass", TypeOfIO.T_DO), MDT_DeviceType.WaterByPass, MDT_UnitTypes.None, 0)
            ' The key member is named WaterLineStstus and is used as it stands; its name becomes
            ' the stored key.
            g_objSensorsDBManager.AddMainScreenSensorMetaData(m_intControllerNumber, m_enumControllerType, m_objControllerDate, MainScreen.Time, MainScreenParametersKeys.WaterLineStstus.ToString, m_intFlockNumber,
                                                                        GetTotalInstalledDevicesForGroup("WaterLine", TypeOfIO.T_DO), MDT_DeviceType.WaterLine, MDT_UnitTypes.None, 0)
            g_objSensorsDBManager.AddMainScreenSensorMetaData(m_intControllerNumber, m_enumControllerType, m_objControllerDate, MainScreen.Time, MainScreenParametersKeys.WaterOnDemandStatus.ToString, m_intFlockNumber,
                                                                        GetTotalInstalledDevicesForGroup("WaterOnDemand", TypeOfIO.T_DO), MDT_DeviceType.WaterOnDemand, MDT_UnitTypes.None, 0)
            ' FeederOut is registered only for Leopard controllers; every other entry in this
            ' method is added regardless of controller type.
            If (m_enumControllerType = ControllerType.Leopard) Then
                g_objSensorsDBManager.AddMainScreenSensorMetaData(m_intControllerNumber, m_enumControllerType, m_objControllerDate, MainScreen.Time, MainScreenParametersKeys.FeederOutStatus.ToString, m_intFlockNumber,
                                                                            GetTotalInstalledDevicesForGroup("FeederOut", TypeOfIO.T_DO), MDT_DeviceType.FeederOut, MDT_UnitTypes.None, 0)
            End If

            'Light
            Dim TotalLightDevices As Integer
            ' Light keys start at Light1Open and advance one enum member per light, like the
            ' ventilation groups.
            DeviceParameter = MainScreenParametersKeys.Light1Open
            Dim LightMaxDevices As Integer = GetMaxDevicesForGroup("Light", TypeOfIO.T_DO)
            For i As Integer = 1 To LightMaxDevices
                ' Unlike the other groups, the installed count is looked up per light by appending
                ' the index, for example "Light;2" for the second light, so each light entry can
                ' carry its own count.
                TotalLightDevices = GetTotalInstalledDevicesForGroup("Light;" & i, TypeOfIO.T_DO)
                g_objSensorsDBManager.AddMainScreenSensorMetaData(m_intControllerNumber, m_enumControllerType, m_objControllerDate, MainScreen.Time, DeviceParameter.ToString, m_intFlockNumber,
                                                                           TotalLightDevices, MDT_DeviceType.Light, MDT_UnitTypes.None, 0)
                DeviceParameter = CType(CType(DeviceParameter, Int32) + 1, MainScreenParametersKeys)
            Next
            ' Dimmers are counted over the analog-output group, unlike the digital-output light
            ' group above.
            Dim LightDimmerMaxDevices As Integer = GetMaxDevicesForGroup("LightDimmer", TypeOfIO.T_AO)
            For i As Integer = 1 To LightDimmerMaxDevices
                ' Looked up per dimmer with the index appended, as for the lights, for example
                ' "LightDimmer;1".
                TotalLightDevices = GetTotalInstalledDevicesForGroup("LightDimmer;" & i, TypeOfIO.T_AO)
                ' The dimmer key is built by string concatenation, so i = 3 gives "LightDimmer3",
                ' independent of MainScreenParametersKeys.
                g_objSensorsDBManager.AddMainScreenSensorMetaData(m_intControllerNumber, m_enumControllerType, m_objControllerDate, MainScreen.Time, "LightDimmer" & i, m_intFlockNumber,
TotalLightDevices, MDT_DeviceType.LightDimmer, MDT_UnitTypes.None, 0)

            Next
        Catch ex As Exception
            ' Logs the exception text with the method name and controller number, then returns
            ' False before the second Try, so a failed build never reaches the upload.
            Utilities.WriteErrorToFile("cController", "UploadMainScreenMetaData", m_intControllerNumber, 0, "While Applying Metadata: " & vbCrLf & ex.ToString, 0, False, "", False)
            Return False
        End Try
        ' A separate Try, so an upload failure is logged with its own message and can be told
        ' apart from a build failure.
        Try

            ' When this check returns False the upload is skipped and the method still reaches
            ' Return True, so a True result does not mean data was sent.
            If CheckTimeFromLastMainScreenUpload() Then
                ' The controller number is converted with CInt and the controller type to Short to
                ' fit the manager's parameters; the second argument is always 0 here.
                g_objSensorsDBManager.UploadMainScreenMetaData(CInt(m_intControllerNumber), 0, CType(m_enumControllerType, Short), m_intFlockNumber)
            End If
        Catch ex As Exception
            ' Logs the upload exception under the same method name but with a different prefix,
            ' then reports failure.
            Utilities.WriteErrorToFile("cController", "UploadMainScreenMetaData", m_intControllerNumber, 0, "While trying to upload Metadata: " & vbCrLf & ex.ToString, 0, False, "", False)
            Return False
        End Try
        ' Reached only when neither Try caught an exception.
        Return True
    End Function

End Class
