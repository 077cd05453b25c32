' Plain value structures that group setup values: wind calibration, the temperature curve,
' standard curtains, radiant heaters, foggers, minimum ventilation, light and tunnel targets. No
' structure has methods. Each one is a set of typed fields that other code fills and reads.
Option Explicit On

''' <summary>
''' Friend, so only code in this assembly can see it. Most of the structures below are Public.
''' </summary>
Friend Structure WindCalibration_Struct
    Dim DeviceID As Integer
    Dim Direction As Single
    Dim Factor As Single
End Structure

Public Structure Sys_TempCurve_Struct
    Dim Min_Tun_Fan_On As Byte
    Dim Min_Heater As Byte
    Dim Temp_Comp_Percent As Byte
    ''' <summary>
    ''' Four Byte fields come before the Single fields, and Dummy is the fourth Byte of that group.
    ''' </summary>
    Dim Dummy As Byte
    Dim Offset As Single
    Dim Reminder As Single
    Dim Target_Hyst As Single
    Dim Heater_Hyst As Single
    Dim Fast_Cool_respond As Single
    Dim Non_Brood_diff As Single
End Structure

Public Structure Sys_STD_Curtain_Struct
    Dim StepsDelay As Int16
    Dim MinPosition As Byte
    Dim StepSizePercent As Byte
End Structure

Public Structure Sys_RadiantHeaters_Struct
    Dim Ignition_Rad_Time As Byte
    Dim Dummy As Byte
    Dim Rad_Diff As Single
    Dim High_Rad_Diff As Single
End Structure

Public Structure Sys_Foggers_Struct_Ver2
    Dim Foog_Temp_Hyst As Single
    Dim Foog_Hum_Hyst As Single
    Dim Fogg_Diff As Single
    Dim FoggMinLevel As Byte
    Dim FoggMaxLevel As Byte
    Dim EnableRotation As Byte
End Structure

Public Structure Sys_MinVent_Struct
    Dim Curtain As Byte
End Structure

Public Structure Sys_Light_Struct
    Dim Sunrise As Byte
    Dim Sunset As Byte
    Dim SpikeAdd As Byte
    Dim Signal As Byte
    Dim Sensor As Byte

    ''' <summary>
    ''' The fields from here on are Short, so they hold values past the 0 to 255 range of the Byte
    ''' fields above.
    ''' </summary>
    Dim SignalBefore As Short
    Dim SignalDuring As Short
    Dim SpikeDay As Short
    Dim SpikeCycle As Short
    Dim SpikeTime As Short
End Structure

Friend Structure Tunnel_Struct
    Dim LowTarget As Single
    Dim HighTarget As Single
    Dim LowAlarm As Single
    Dim HighAlarm As Single
End Structure
