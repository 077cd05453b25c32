''' <summary>
''' Shared counts, sentinel values, enums and plain settings structures used across the project's
''' tables. Most values are Const; TOTAL_DEVICES_GROUPS is the only assignable module field and
''' holds 0 until code sets it. The enums number fans, curtains, timers, lights, relays, sensors and
''' device groups, and the structures group Single and Short settings fields per device type.
''' </summary>
Public Module modConsts

    Public Const TOTAL_RELAYS As Short = 10
    ''' <summary>
    ''' Not a constant, so its value depends on whatever code assigns it at runtime.
    ''' </summary>
    Public TOTAL_DEVICES_GROUPS As Byte


    Public Const TOTAL_TEMP_SENSOR As Short = 3
    Public Const TOTAL_ANALOG_OUT As Short = 4

    Public Const SM_CUR_POS As Short = 2
    ''' <summary>
    ''' SM_NONE equals the 100 that the temperature grid treats as "N/A", although that grid
    ''' compares against the literal value.
    ''' </summary>
    Public Const SM_NONE As Short = 100
    Public Const SM_FAIL As Short = 101

    Public Const SM_HUM_FAIL As Short = -10
    Public Const SM_TOTAL_CURTAIN As Byte = 2

    Public Const SM_NUM_FANS As Short = 8

    Public Const SM_HIS_SIZE As Short = 50

    Public Const NOF_VAR_FANS_DEVICES As Byte = 2
    Public Const NOF_MV_FANS_DEVICES As Byte = 2
    Public Const NOF_ON_OFF_FANS_DEVICES As Byte = 8
    Public Const NOF_CURTAINS_DEVICES As Byte = 2
    Public Const NOF_TIMERS_DEVICES As Byte = 3
    Public Const NOF_LIGHTS_DEVICES As Byte = 5
    Public Const NOF_FLOOR_HEAT_DEVICES As Byte = 1
    Public Const NOF_ROOM_HEAT_DEVICES As Byte = 1
    Public Const NOF_CURTAIN_OPEN_DEVICES As Byte = 2
    Public Const NOF_CURTAIN_CLOSE_DEVICES As Byte = 2
    Public Const NOF_ALARM_DEVICES As Byte = 1
    Public Const NOF_COOL_DEVICES As Byte = 1

    Public Const NA As Integer = 1

    Public Const NOF_POINT_CURVE2 As Byte = 2
    Public Const NOF_POINT_CURVE4 As Byte = 4

    ''' <summary>
    ''' Relay numbering is 1-based from 1 to 10, matching Relay_1 through Relay_10 and TOTAL_RELAYS;
    ''' relay 0 is NONE_EXIST.
    ''' </summary>
    Public Const RelaysGroupStartIndex As Short = 1
    Public Const RelaysGroupEndIndex As Short = 10

End Module

Public Enum MV_FAN
    Fan1 = 0
    Fan2 = 1
End Enum

''' <summary>
''' Members start at 0 with Fan3, so the enum value is an index into the on/off fan group, not the
''' fan's number.
''' </summary>
Public Enum ON_OFF_FAN
    Fan3 = 0
    Fan4 = 1
    Fan5 = 2
    Fan6 = 3
    Fan7 = 4
    Fan8 = 5
    Fan9 = 6

End Enum

Public Enum Curtains
    Curtain1 = 0
    Curtain2 = 1


End Enum

Public Enum VAR_BY_FAN
    SPEED = 0
    CYCLE = 1
End Enum

Public Enum CycleStatus
    NoCycle = 0
    CycleOff = 1
    CycleOn = 2
End Enum


Public Enum Timers
    Timer1 = 0
    Timer2 = 1
    Timer3 = 2
End Enum

Public Enum Lights
    Light1 = 0
    Light2 = 1
    Light3 = 2
    Light4 = 3
    Light5 = 4
End Enum

Public Enum Analog_Outputs
    NONE = 0
    TRIAC = 1
    VAR_FAN = 2
    VAR_HEATER = 3
    INLET = 4
End Enum

Public Structure SM_COOLING
    Dim Temp_On As Single
    Dim Temp_Off As Single
    Dim To_Hum As Short
    Dim On_Sec As Short
    Dim Off_Sec As Short

End Structure

Public Structure SM_FLOOR_HEAT
    Dim Temp_On As Single
    Dim Temp_Off As Single
    Dim Sensor As Short
End Structure

Public Structure SM_INLET
    Dim Volt_Min As Single
    Dim Volt_Max As Single
    Dim Min_Open As Short
    Dim Max_Open As Short
    Dim Fan2_Pos As Short
End Structure


Public Structure SM_LIGHT
    Dim FromTime As Short
    Dim ToTime As Short
    Dim LightOn As Short
    Dim LightOff As Short

End Structure

Public Structure SM_MV_FAN
    Dim MV_Off As Single
    Dim TemperatureOn As Single
    Dim TemperatureOff As Single
    Dim FromDay As Short
End Structure

Public Structure SM_NATURAL_CON
    Dim TemperatureBand As Single
    Dim LoTemperatureDiff As Single
    Dim HiTemperatureDiff As Single
    Dim LoOutTemperatureDiff As Single
    Dim HiOutTemperatureDiff As Single
    Dim MaxWindSpeedEnter As Single
    Dim ExitWindSpeed As Single
    Dim FromDay As Short
    Dim ToDay As Short
    Dim FromTime As Short
    Dim ToTime As Short
End Structure

Public Structure SM_ON_OFF_FAN
    Dim Temp_On As Single
    Dim Temp_Off As Single

End Structure

Public Structure SM_ROOM_HEAT
    Dim Temp_On As Single
    Dim Temp_Off As Single
End Structure

Public Structure SM_SET_Curtain

    Dim OpenDiff As Single
    Dim CloseDiff As Single
    Dim CloseWindSpeed As Single

    Dim delay As Short
    Dim MinOpen As Short
    Dim MaxOpen As Short
    Dim Step_Size As Short
    Dim ActiveFans As Short ' Bit wise
    Dim WindDirFrom As Short
    Dim WindDirTo As Short

    Dim MinOpenWindSpeedIn As Short
    Dim MinOpenWindSpeedOut As Short

    Dim Min_Vent_Pos1 As Short
    Dim Min_Vent_Pos2 As Short
    Dim Min_Vent_Pos3 As Short
    Dim Min_Vent_Pos4 As Short
    Dim Min_Vent_Pos5 As Short
    Dim Min_Vent_Pos6 As Short
    Dim Min_Vent_Pos7 As Short
    ''' <summary>
    ''' This dynamic array is Nothing until it is ReDim'd, and copies of the structure share the
    ''' same array.
    ''' </summary>
    Dim Min_Vent_Pos_ForFan() As Short

End Structure

Public Structure SM_TIMER
    Dim FromTime As Short
    Dim ToTime As Short
    Dim TimeOn As Short
    Dim TimeOff As Short
End Structure

Public Structure SM_VAR_FAN
    Dim Diff As Single
    Dim Band_Width As Single
    Dim MV_Off As Single
    Dim Volt_Min As Single
    Dim Volt_Max As Single
    Dim min As Short
    Dim max As Short
    Dim MV_FromDay As Short
End Structure

Public Structure SM_VAR_HEAT
    Dim Diff_On As Single
    Dim Diff_Off As Single
    Dim Band_Width As Single
    Dim Volt_Min As Single
    Dim Volt_Max As Single
    Dim Sensor As Short
    Dim min As Short
    Dim max As Short
End Structure

''' <summary>
''' These members take the implicit values 0, 1 and 2 in declaration order, as do the other enums
''' without explicit values.
''' </summary>
Public Enum enumSmartVentMode

    MinimumVent
    Natural
    Tunnel

End Enum

Public Enum enumSmartCurve

    Curve_1
    Curve_2
    Curve_3

End Enum

Public Enum RelaysNames As Byte

    NONE_EXIST = 0
    Relay_1 = 1
    Relay_2 = 2
    Relay_3 = 3
    Relay_4 = 4
    Relay_5 = 5
    Relay_6 = 6
    Relay_7 = 7
    Relay_8 = 8
    Relay_9 = 9
    Relay_10 = 10
End Enum

Public Enum TemperatureSensor3Function

    AsTemperatureSensor3
    AsOutTemperatureSensor

End Enum

Public Enum TemeratureSensors

    TemeratureSensor1
    TemeratureSensor2
    TemeratureSensor3
    OutsideTemeratureSensor
    AverageTemerature
    TargetTemperature

End Enum

''' <summary>
''' After NONE = 0, the members number themselves 1 through 11, so inserting a member in the middle
''' shifts the values of all that follow.
''' </summary>
Public Enum DevicesGroups As Byte
    NONE = 0
    FLOOR_HEAT
    ROOM_HEAT
    MV_FAN
    ON_OFF_FAN
    CURTAIN_OPEN
    CURTAIN_CLOSE
    LIGHT
    ALARM
    COOL
    TIMER
    VAR_SPEED_FAN

End Enum
