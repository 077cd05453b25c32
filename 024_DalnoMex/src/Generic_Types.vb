Option Explicit On
Option Strict On
''' <summary>
''' Serializable covers all four fields, since Dim members of a Structure are Public.
''' </summary>
<Serializable()> _
Public Structure Internet_Account
    Dim Account_Name As String
    Dim Login_Name As String
    Dim Login_Password As String
    Dim In_use As Boolean
End Structure

''' <summary>
''' The three fields overlap. SWGroupID spans offsets 0 and 1, ah shares offset 0 and IOType shares
''' offset 1. Writing SWGroupID replaces both bytes, and writing ah or IOType changes SWGroupID.
''' Which of the two bytes is the numeric high part of SWGroupID depends on the machine's byte
''' order.
''' </summary>
<System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Explicit)> _
   Public Structure GroupID
    <System.Runtime.InteropServices.FieldOffset(0)> Public ah As Byte         'High byte in word
    <System.Runtime.InteropServices.FieldOffset(1)> Public IOType As DeviceIOType
    <System.Runtime.InteropServices.FieldOffset(0)> Public SWGroupID As Short   'First byte is high byte in word
End Structure

''' <summary>
''' Unlike Internet_Account, this structure has no Serializable attribute. Its string fields are
''' Nothing in a default instance.
''' </summary>
Public Structure HistoryErrorObject
    Dim ErrorCode As Integer
    Dim ErrorDescription As String
    Dim Table As String
    Dim HouseID As Integer
    Dim HouseName As String
    Dim CollectState As String
End Structure

''' <summary>
''' Member values are fixed positions. Each later version inserts members, which shifts every value
''' after the insertion by one. A value taken under one version must be matched by name, not by
''' number, when used with another version.
''' </summary>
Public Enum EnumAlarmSettingTableVer6
    'Version 6 alarm settings
    NONE = 0
    GLOBAL_DELAY = 1   'last value
    ALARM_REMINDER = 2 'last value
    HEADEAR_SENSOR_ALARM = 3
    SENS_LOW_TEMP_LIMIT = 4
    SENS_HIGH_TEMP_LIMIT = 5
    SENS_LOW_ALARM_DIFF = 6
    SENS_HIGH_ALARM_DIFF = 7
    HEADER_ALARM = 8
    ALARM_TEST_BEGIN = 9    'last value p.o. alarms
    ALARM_TEST_DAY = 10     'last value p.o. alarms
    ALARM_TEST_SEC = 11     'last value p.o. alarms
    HEADER_AUGER_OVERTIME_ALARM = 12
    FEED_OVERFLOW_DELAY_MIN = 13
    FEED_OVERFLOW_RELAY = 14
    HEADER_FEEDER_OVERTIME_ALARM = 15
    FEEDER_OVERTIME_DELAY = 16
    FEEDER_OF_DURING_OVERTIME = 17
    HEADER_AUGER_EMPTY_ALARM = 18
    AUGER_EMPTY_COND_DETECTION_DELAY = 19
    AUGER_EMPTY_ALARM_THRESHOLD = 20
    HEADER_FEED_ALARMS = 21
    LOW_FEED_BEGIN = 22
    LOW_FEED_END = 23
    LOW_FEED = 24
    HIGH_FEED = 25
    HEADER_WATER_OVERFLOW_ALARM = 26
    OVERFLOW_LIGHT = 27
    FIRST_DAY_CURVE = 28
    OVERFLOW_AT_FIRST = 29
    LAST_DAY_CURVE = 30
    OVERFLOW_AT_LAST = 31
    OVERFLOW_AT_NIGHT = 32
    OVERFLOW_DELAY = 33
    OVERFLOW_EX_DELAY = 34
    FOGGER_OVERFLOW = 35
    HEADER_WATER_SHORTAGE_ALARM = 36
    SHORTAGE_BEGIN = 37 'p.o water
    SHORTAGE_END = 38 'p.o water
    SHORTAGE_LIGHT_OFF = 39 'p.o water
    SHORTAGE = 40 'p.o water
    SHORTAGE_PERIOD = 41 'p.o water
    SHORTAGE_DELAY = 42 'last water
    HEADER_BIRD_SCALE_ALARM = 43
    SCALES_ALARM_FROM = 44
    SCALES_ALARM_TO = 45
    HEADER_AUX_ALARMS = 46
    DRY_ALARM_RELAY = 47
    DRY_ALARM_DELAY = 48
    HEADER_CIRCUIT_BREAKER_ALARM = 49 '->Circuit temp
    CIRCUIT_TEMP = 50
    HEADER_CO2_SENSOR_ALARM = 51
    CO2_SENSOR_ALARM = 52
    HEADER_HUMIDITY_SENSOR_ALARM = 53
    HUM_SENSOR_ALARM = 54
    HEADER_WOD_ALARM = 55 'P.O humidity row
    WOD_ALARM_LIMIT = 56
    WOD_ALARM_SHUTDOWN = 57
    ''' <summary>
    ''' Ver6 leaves 58 to 62 unused, while Ver6_Layers puts the egg counter members there. Both keep
    ''' HEADER_AMONIA_SENSOR_ALARM at 63, so every value from here on agrees between the two.
    ''' </summary>
    HEADER_AMONIA_SENSOR_ALARM = 63
    AMMONIA_SENSOR_HIGH = 64 '0=Immediate Temp change
    HEADER_SECONDARY_ALARMS = 65
    ENABLE_SECONDARY_ALARM = 66
    ''' <summary>
    ''' ENDLIST is one past the highest member, not a member count. Because 58 to 62 are unused,
    ''' only 62 members lie below it.
    ''' </summary>
    ENDLIST = 67
    AlarmSetCombo
    AlarmSetDifferential
    AlarmSetParameters
    AlarmSetParametersHeader
    AlarmSetTemperature
    AlarmSetTimer
    BSPDueUnit
    ConstToWeekSchedule
    Discharge_Cut_In_PSI
    Discharge_Cut_In_TEMP
    Fan0_Arrests_Count
    Fan0_INT
    FanExist_F4_1_CSC2
    FanExist_F5_3_CSC2
    FreezeProtection_Temp_F4_1_CSC2
    FreezeProtection_Temp_F4_2_CSC2
    FreezeProtection_Temp_F5_3_CSC2
    FreezeProtection_Temp_F5_4_CSC2
    HeatNotConnectedOverride_Enable
    HighPressureDrop
    Liquid_TEMP
    Low_Pressure_Drop1_IN
    Low_Pressure_Drop2_IN
    Low_Pressure_Drop3_IN
    Low_Pressure_Ratio1_IN
    Low_Pressure_Ratio2_IN
    Low_Uniformity_Delta_TEMP
    P115_dP_Gen18
    Pump0_INT
    PumpRST_INT
    RelayOut4_StartTime_SD
    RelayOut5_StartTime_SD
    SectionX_INT
    Suction_Cut_Out_PSI
    Suction_Cut_Out_TEMP
End Enum

''' <summary>
''' Same values as EnumAlarmSettingTableVer6, except that 58 to 62 hold the egg counter members.
''' </summary>
Public Enum EnumAlarmSettingTableVer6_Layers
    'Version 6 alarm settings
    NONE = 0
    GLOBAL_DELAY = 1   'last value
    ALARM_REMINDER = 2 'last value
    HEADEAR_SENSOR_ALARM = 3
    SENS_LOW_TEMP_LIMIT = 4
    SENS_HIGH_TEMP_LIMIT = 5
    SENS_LOW_ALARM_DIFF = 6
    SENS_HIGH_ALARM_DIFF = 7
    HEADER_ALARM = 8
    ALARM_TEST_BEGIN = 9    'last value p.o. alarms
    ALARM_TEST_DAY = 10     'last value p.o. alarms
    ALARM_TEST_SEC = 11     'last value p.o. alarms
    HEADER_AUGER_OVERTIME_ALARM = 12
    FEED_OVERFLOW_DELAY_MIN = 13
    FEED_OVERFLOW_RELAY = 14
    HEADER_FEEDER_OVERTIME_ALARM = 15
    FEEDER_OVERTIME_DELAY = 16
    FEEDER_OF_DURING_OVERTIME = 17
    HEADER_AUGER_EMPTY_ALARM = 18
    AUGER_EMPTY_COND_DETECTION_DELAY = 19
    AUGER_EMPTY_ALARM_THRESHOLD = 20
    HEADER_FEED_ALARMS = 21
    LOW_FEED_BEGIN = 22
    LOW_FEED_END = 23
    LOW_FEED = 24
    HIGH_FEED = 25
    HEADER_WATER_OVERFLOW_ALARM = 26
    OVERFLOW_LIGHT = 27
    FIRST_DAY_CURVE = 28
    OVERFLOW_AT_FIRST = 29
    LAST_DAY_CURVE = 30
    OVERFLOW_AT_LAST = 31
    OVERFLOW_AT_NIGHT = 32
    OVERFLOW_DELAY = 33
    OVERFLOW_EX_DELAY = 34
    FOGGER_OVERFLOW = 35
    HEADER_WATER_SHORTAGE_ALARM = 36
    SHORTAGE_BEGIN = 37 'p.o water
    SHORTAGE_END = 38 'p.o water
    SHORTAGE_LIGHT_OFF = 39 'p.o water
    SHORTAGE = 40 'p.o water
    SHORTAGE_PERIOD = 41 'p.o water
    SHORTAGE_DELAY = 42 'last water
    HEADER_BIRD_SCALE_ALARM = 43
    SCALES_ALARM_FROM = 44
    SCALES_ALARM_TO = 45
    HEADER_AUX_ALARMS = 46
    DRY_ALARM_RELAY = 47
    DRY_ALARM_DELAY = 48
    HEADER_CIRCUIT_BREAKER_ALARM = 49 '->Circuit temp
    CIRCUIT_TEMP = 50
    HEADER_CO2_SENSOR_ALARM = 51
    CO2_SENSOR_ALARM = 52
    HEADER_HUMIDITY_SENSOR_ALARM = 53
    HUM_SENSOR_ALARM = 54
    HEADER_WOD_ALARM = 55 'P.O humidity row
    WOD_ALARM_LIMIT = 56
    WOD_ALARM_SHUTDOWN = 57
    HEADER_EGG_COUNTER_ALARM = 58
    COUNTER_START = 59
    COUNTER_END = 60
    COUNTER_MIN_EGGS = 61
    COUNTER_DELAY = 62
    HEADER_AMONIA_SENSOR_ALARM = 63
    AMMONIA_SENSOR_HIGH = 64 '0=Immediate Temp change
    HEADER_SECONDARY_ALARMS = 65
    ENABLE_SECONDARY_ALARM = 66
    ''' <summary>
    ''' Here ENDLIST, at 67, does equal the number of members before it, 0 to 66.
    ''' </summary>
    ENDLIST = 67
    AlarmInvertProtectionTimeResetShowHasImportant
    AlarmPresControlPIDTime
    AlarmTempControlPIDTime
    ComprErrorDelaySD
    ComprErrorWaitSD
    DefroDependOnFanSpeed
    DefroEnableAlarm
    DefroEndPerMinOrHour
    EnviorStopDelaySeconds
    EnviorStopSCHelp
    EnviorStopWaitingSeconds
    HeadErrorActuatorControl
    HeadErrorLegC
    LLP
    LowPressure
    LowPressureScrollValve
    MAXPressure
    MaxQlitTemp
    MinQlitTemp
    SensorsWorkConditions
    SuctErrOpenDoor
    SuctErrTempLinkage
End Enum


''' <summary>
''' Compared with Ver6_Layers, SHORTAGE_DAY is inserted at 43, so every member from
''' HEADER_BIRD_SCALE_ALARM onward is one higher. For example, HUM_SENSOR_ALARM moves from 54 to 55
''' and ENDLIST from 67 to 68. This version has no gap.
''' </summary>
Public Enum EnumAlarmSettingTableVer7
    'Version 7 alarm settings
    NONE = 0
    GLOBAL_DELAY = 1   'last value
    ALARM_REMINDER = 2 'last value
    HEADEAR_SENSOR_ALARM = 3
    SENS_LOW_TEMP_LIMIT = 4
    SENS_HIGH_TEMP_LIMIT = 5
    SENS_LOW_ALARM_DIFF = 6
    SENS_HIGH_ALARM_DIFF = 7
    HEADER_ALARM = 8
    ALARM_TEST_BEGIN = 9    'last value p.o. alarms
    ALARM_TEST_DAY = 10     'last value p.o. alarms
    ALARM_TEST_SEC = 11     'last value p.o. alarms
    HEADER_AUGER_OVERTIME_ALARM = 12
    FEED_OVERFLOW_DELAY_MIN = 13
    FEED_OVERFLOW_RELAY = 14
    HEADER_FEEDER_OVERTIME_ALARM = 15
    FEEDER_OVERTIME_DELAY = 16
    FEEDER_OF_DURING_OVERTIME = 17
    HEADER_AUGER_EMPTY_ALARM = 18
    AUGER_EMPTY_COND_DETECTION_DELAY = 19
    AUGER_EMPTY_ALARM_THRESHOLD = 20
    HEADER_FEED_ALARMS = 21
    LOW_FEED_BEGIN = 22
    LOW_FEED_END = 23
    LOW_FEED = 24
    HIGH_FEED = 25
    HEADER_WATER_OVERFLOW_ALARM = 26
    OVERFLOW_LIGHT = 27
    FIRST_DAY_CURVE = 28
    OVERFLOW_AT_FIRST = 29
    LAST_DAY_CURVE = 30
    OVERFLOW_AT_LAST = 31
    OVERFLOW_AT_NIGHT = 32
    OVERFLOW_DELAY = 33
    OVERFLOW_EX_DELAY = 34
    FOGGER_OVERFLOW = 35
    HEADER_WATER_SHORTAGE_ALARM = 36
    SHORTAGE_BEGIN = 37 'p.o water
    SHORTAGE_END = 38 'p.o water
    SHORTAGE_LIGHT_OFF = 39 'p.o water
    SHORTAGE = 40 'p.o water
    SHORTAGE_PERIOD = 41 'p.o water
    SHORTAGE_DELAY = 42 'last water
    SHORTAGE_DAY = 43
    HEADER_BIRD_SCALE_ALARM = 44
    SCALES_ALARM_FROM = 45
    SCALES_ALARM_TO = 46
    HEADER_AUX_ALARMS = 47
    DRY_ALARM_RELAY = 48
    DRY_ALARM_DELAY = 49
    HEADER_CIRCUIT_BREAKER_ALARM = 50 '->Circuit temp
    CIRCUIT_TEMP = 51
    HEADER_CO2_SENSOR_ALARM = 52
    CO2_SENSOR_ALARM = 53
    HEADER_HUMIDITY_SENSOR_ALARM = 54
    HUM_SENSOR_ALARM = 55
    HEADER_WOD_ALARM = 56 'P.O humidity row
    WOD_ALARM_LIMIT = 57
    WOD_ALARM_SHUTDOWN = 58
    HEADER_EGG_COUNTER_ALARM = 59
    COUNTER_START = 60
    COUNTER_END = 61
    COUNTER_MIN_EGGS = 62
    COUNTER_DELAY = 63
    HEADER_AMONIA_SENSOR_ALARM = 64
    AMMONIA_SENSOR_HIGH = 65 '0=Immediate Temp change
    HEADER_SECONDARY_ALARMS = 66
    ENABLE_SECONDARY_ALARM = 67
    ENDLIST = 68
End Enum

''' <summary>
''' Same values as EnumAlarmSettingTableVer7, member for member.
''' </summary>
Public Enum EnumAlarmSettingTableVer7_Layers
    'Version 7 alarm settings
    NONE = 0
    GLOBAL_DELAY = 1   'last value
    ALARM_REMINDER = 2 'last value
    HEADEAR_SENSOR_ALARM = 3
    SENS_LOW_TEMP_LIMIT = 4
    SENS_HIGH_TEMP_LIMIT = 5
    SENS_LOW_ALARM_DIFF = 6
    SENS_HIGH_ALARM_DIFF = 7
    HEADER_ALARM = 8
    ALARM_TEST_BEGIN = 9    'last value p.o. alarms
    ALARM_TEST_DAY = 10     'last value p.o. alarms
    ALARM_TEST_SEC = 11     'last value p.o. alarms
    HEADER_AUGER_OVERTIME_ALARM = 12
    FEED_OVERFLOW_DELAY_MIN = 13
    FEED_OVERFLOW_RELAY = 14
    HEADER_FEEDER_OVERTIME_ALARM = 15
    FEEDER_OVERTIME_DELAY = 16
    FEEDER_OF_DURING_OVERTIME = 17
    HEADER_AUGER_EMPTY_ALARM = 18
    AUGER_EMPTY_COND_DETECTION_DELAY = 19
    AUGER_EMPTY_ALARM_THRESHOLD = 20
    HEADER_FEED_ALARMS = 21
    LOW_FEED_BEGIN = 22
    LOW_FEED_END = 23
    LOW_FEED = 24
    HIGH_FEED = 25
    HEADER_WATER_OVERFLOW_ALARM = 26
    OVERFLOW_LIGHT = 27
    FIRST_DAY_CURVE = 28
    OVERFLOW_AT_FIRST = 29
    LAST_DAY_CURVE = 30
    OVERFLOW_AT_LAST = 31
    OVERFLOW_AT_NIGHT = 32
    OVERFLOW_DELAY = 33
    OVERFLOW_EX_DELAY = 34
    FOGGER_OVERFLOW = 35
    HEADER_WATER_SHORTAGE_ALARM = 36
    SHORTAGE_BEGIN = 37 'p.o water
    SHORTAGE_END = 38 'p.o water
    SHORTAGE_LIGHT_OFF = 39 'p.o water
    SHORTAGE = 40 'p.o water
    SHORTAGE_PERIOD = 41 'p.o water
    SHORTAGE_DELAY = 42 'last water
    SHORTAGE_DAY = 43
    HEADER_BIRD_SCALE_ALARM = 44
    SCALES_ALARM_FROM = 45
    SCALES_ALARM_TO = 46
    HEADER_AUX_ALARMS = 47
    DRY_ALARM_RELAY = 48
    DRY_ALARM_DELAY = 49
    HEADER_CIRCUIT_BREAKER_ALARM = 50 '->Circuit temp
    CIRCUIT_TEMP = 51
    HEADER_CO2_SENSOR_ALARM = 52
    CO2_SENSOR_ALARM = 53
    HEADER_HUMIDITY_SENSOR_ALARM = 54
    HUM_SENSOR_ALARM = 55
    HEADER_WOD_ALARM = 56 'P.O humidity row
    WOD_ALARM_LIMIT = 57
    WOD_ALARM_SHUTDOWN = 58
    HEADER_EGG_COUNTER_ALARM = 59
    COUNTER_START = 60
    COUNTER_END = 61
    COUNTER_MIN_EGGS = 62
    COUNTER_DELAY = 63
    HEADER_AMONIA_SENSOR_ALARM = 64
    AMMONIA_SENSOR_HIGH = 65 '0=Immediate Temp change
    HEADER_SECONDARY_ALARMS = 66
    ENABLE_SECONDARY_ALARM = 67
    ENDLIST = 68
    AlarmCriticalProximity
    AlarmWarningProximity
    ASC_Group_Number
    ASC_RPM_Proximity
    DayStartTime
    FeedConsumptionDeviation
    GroupDisplayTitle
    GroupRelated_1
    GroupRelated_2
    Kw_Hours_TimeInterval
    L1HighHigh
    MaxCasesPerDay
    OnlyCritical
    PowerConsumptionDeviation
    Remote_Digital_Input_1
    Remote_Digital_Input_2
    SafetyValvePressureLimit
    SafetyValvePressureOfset
    SMS_Num_to_Text
    StillNotOperatedTime
    TemperatureInAscSilenceTime
    WaterConsumptionDeviation
End Enum



''' <summary>
''' Ver7 with the potentiometer members appended at 68 to 70. All earlier values are unchanged, and
''' ENDLIST moves from 68 to 71.
''' </summary>
Public Enum EnumAlarmSettingTableVer8
    'Version 8 alarm settings
    NONE = 0
    GLOBAL_DELAY = 1   'last value
    ALARM_REMINDER = 2 'last value
    HEADEAR_SENSOR_ALARM = 3
    SENS_LOW_TEMP_LIMIT = 4
    SENS_HIGH_TEMP_LIMIT = 5
    SENS_LOW_ALARM_DIFF = 6
    SENS_HIGH_ALARM_DIFF = 7
    HEADER_ALARM = 8
    ALARM_TEST_BEGIN = 9    'last value p.o. alarms
    ALARM_TEST_DAY = 10     'last value p.o. alarms
    ALARM_TEST_SEC = 11     'last value p.o. alarms
    HEADER_AUGER_OVERTIME_ALARM = 12
    FEED_OVERFLOW_DELAY_MIN = 13
    FEED_OVERFLOW_RELAY = 14
    HEADER_FEEDER_OVERTIME_ALARM = 15
    FEEDER_OVERTIME_DELAY = 16
    FEEDER_OF_DURING_OVERTIME = 17
    HEADER_AUGER_EMPTY_ALARM = 18
    AUGER_EMPTY_COND_DETECTION_DELAY = 19
    AUGER_EMPTY_ALARM_THRESHOLD = 20
    HEADER_FEED_ALARMS = 21
    LOW_FEED_BEGIN = 22
    LOW_FEED_END = 23
    LOW_FEED = 24
    HIGH_FEED = 25
    HEADER_WATER_OVERFLOW_ALARM = 26
    OVERFLOW_LIGHT = 27
    FIRST_DAY_CURVE = 28
    OVERFLOW_AT_FIRST = 29
    LAST_DAY_CURVE = 30
    OVERFLOW_AT_LAST = 31
    OVERFLOW_AT_NIGHT = 32
    OVERFLOW_DELAY = 33
    OVERFLOW_EX_DELAY = 34
    FOGGER_OVERFLOW = 35
    HEADER_WATER_SHORTAGE_ALARM = 36
    SHORTAGE_BEGIN = 37 'p.o water
    SHORTAGE_END = 38 'p.o water
    SHORTAGE_LIGHT_OFF = 39 'p.o water
    SHORTAGE = 40 'p.o water
    SHORTAGE_PERIOD = 41 'p.o water
    SHORTAGE_DELAY = 42 'last water
    SHORTAGE_DAY = 43
    HEADER_BIRD_SCALE_ALARM = 44
    SCALES_ALARM_FROM = 45
    SCALES_ALARM_TO = 46
    HEADER_AUX_ALARMS = 47
    DRY_ALARM_RELAY = 48
    DRY_ALARM_DELAY = 49
    HEADER_CIRCUIT_BREAKER_ALARM = 50 '->Circuit temp
    CIRCUIT_TEMP = 51
    HEADER_CO2_SENSOR_ALARM = 52
    CO2_SENSOR_ALARM = 53
    HEADER_HUMIDITY_SENSOR_ALARM = 54
    HUM_SENSOR_ALARM = 55
    HEADER_WOD_ALARM = 56 'P.O humidity row
    WOD_ALARM_LIMIT = 57
    WOD_ALARM_SHUTDOWN = 58
    HEADER_EGG_COUNTER_ALARM = 59
    COUNTER_START = 60
    COUNTER_END = 61
    COUNTER_MIN_EGGS = 62
    COUNTER_DELAY = 63
    HEADER_AMONIA_SENSOR_ALARM = 64
    AMMONIA_SENSOR_HIGH = 65 '0=Immediate Temp change
    HEADER_SECONDARY_ALARMS = 66
    ENABLE_SECONDARY_ALARM = 67
    HEADER_POTENTIOMETER_ALARM = 68
    POTENTIOMETER_ALARM_ALLOW_FROM_TIME = 69
    POTENTIOMETER_ALARM_ALLOW_TO_TIME = 70
    ENDLIST = 71
    AlarmCountCondensingTempValueLessThan
    AlarmCountEvaporatingTempValueLessThan
    AlarmCountEvaporatingTempValueMoreThan
    AlarmCountPressureStabilityValueLessThan
    AlarmCountPressureStabilityValueMoreThan
    AlarmCountPressureValueLessThan
    AlarmCountPressureValueMoreThan
    AlarmReturnWaterTempUpDownAsRelatedToSetPointOCH
    AlarmSupplyWaterTempUpDownAsRelatedToSetPointOCH
    CommandDefrostHot
    CommandDefrostWaterCooled
    CondenserFloodingActivated
    CondenserFloodingActivateWaitTime
    CondenserFloodingReActivateWaitTime
    DischargeTempMin
    EvaporatorFloodingActivated
    EvaporatorFloodingActivateWaitTime
    EvaporatorFloodingReActivateWaitTime
    HotWaterSuperHeat
    HotWaterSystemAlarmPerMinOrPerHour
    JumpWakeHot
    Num1ChangeCount
    Num2AccumulationTime
    RefrigerantLeakDetectionPresSampleTime
    RefrigerantLeakDetectionPresWaitTime
    SopClosePressureCommand
    SopPid
    SopTuningTime
    TeaxChillCnt
    TurbineAfterLoadPid
    TurbineNoLoadPid
End Enum

''' <summary>
''' Same values as EnumAlarmSettingTableVer8, member for member.
''' </summary>
Public Enum EnumAlarmSettingTableVer8_Layers
    'Version 8 alarm settings
    NONE = 0
    GLOBAL_DELAY = 1   'last value
    ALARM_REMINDER = 2 'last value
    HEADEAR_SENSOR_ALARM = 3
    SENS_LOW_TEMP_LIMIT = 4
    SENS_HIGH_TEMP_LIMIT = 5
    SENS_LOW_ALARM_DIFF = 6
    SENS_HIGH_ALARM_DIFF = 7
    HEADER_ALARM = 8
    ALARM_TEST_BEGIN = 9    'last value p.o. alarms
    ALARM_TEST_DAY = 10     'last value p.o. alarms
    ALARM_TEST_SEC = 11     'last value p.o. alarms
    HEADER_AUGER_OVERTIME_ALARM = 12
    FEED_OVERFLOW_DELAY_MIN = 13
    FEED_OVERFLOW_RELAY = 14
    HEADER_FEEDER_OVERTIME_ALARM = 15
    FEEDER_OVERTIME_DELAY = 16
    FEEDER_OF_DURING_OVERTIME = 17
    HEADER_AUGER_EMPTY_ALARM = 18
    AUGER_EMPTY_COND_DETECTION_DELAY = 19
    AUGER_EMPTY_ALARM_THRESHOLD = 20
    HEADER_FEED_ALARMS = 21
    LOW_FEED_BEGIN = 22
    LOW_FEED_END = 23
    LOW_FEED = 24
    HIGH_FEED = 25
    HEADER_WATER_OVERFLOW_ALARM = 26
    OVERFLOW_LIGHT = 27
    FIRST_DAY_CURVE = 28
    OVERFLOW_AT_FIRST = 29
    LAST_DAY_CURVE = 30
    OVERFLOW_AT_LAST = 31
    OVERFLOW_AT_NIGHT = 32
    OVERFLOW_DELAY = 33
    OVERFLOW_EX_DELAY = 34
    FOGGER_OVERFLOW = 35
    HEADER_WATER_SHORTAGE_ALARM = 36
    SHORTAGE_BEGIN = 37 'p.o water
    SHORTAGE_END = 38 'p.o water
    SHORTAGE_LIGHT_OFF = 39 'p.o water
    SHORTAGE = 40 'p.o water
    SHORTAGE_PERIOD = 41 'p.o water
    SHORTAGE_DELAY = 42 'last water
    SHORTAGE_DAY = 43
    HEADER_BIRD_SCALE_ALARM = 44
    SCALES_ALARM_FROM = 45
    SCALES_ALARM_TO = 46
    HEADER_AUX_ALARMS = 47
    DRY_ALARM_RELAY = 48
    DRY_ALARM_DELAY = 49
    HEADER_CIRCUIT_BREAKER_ALARM = 50 '->Circuit temp
    CIRCUIT_TEMP = 51
    HEADER_CO2_SENSOR_ALARM = 52
    CO2_SENSOR_ALARM = 53
    HEADER_HUMIDITY_SENSOR_ALARM = 54
    HUM_SENSOR_ALARM = 55
    HEADER_WOD_ALARM = 56 'P.O humidity row
    WOD_ALARM_LIMIT = 57
    WOD_ALARM_SHUTDOWN = 58
    HEADER_EGG_COUNTER_ALARM = 59
    COUNTER_START = 60
    COUNTER_END = 61
    COUNTER_MIN_EGGS = 62
    COUNTER_DELAY = 63
    HEADER_AMONIA_SENSOR_ALARM = 64
    AMMONIA_SENSOR_HIGH = 65 '0=Immediate Temp change
    HEADER_SECONDARY_ALARMS = 66
    ENABLE_SECONDARY_ALARM = 67
    HEADER_POTENTIOMETER_ALARM = 68
    POTENTIOMETER_ALARM_ALLOW_FROM_TIME = 69
    POTENTIOMETER_ALARM_ALLOW_TO_TIME = 70
    ENDLIST = 71
    ANTI_FREEZE_RETURN_MAX_TEMPERATURE
    ANTI_FREEZE_RETURN_MIN_PB
    BACKUP_COMPRESSOR_SETTING
    BACKUP_FAN_SETTING
    COMPRESSOR_OIL_DIFF_TEMP_ALARM
    CONDENSER_OPENING_TIME
    Defrost_kW_Hours_Per_Min
    Defrost_Termination_Switch_Type
    Defrost_Termination_Tempreture_Type
    FAN_HIGH_TEMP_TIME
    FAN_HIGH_TEMP_TIME_AFTER_STAGE
    FREEZE_DEFROST_DAY_OFF_TIME
    INVERTER_PID_SETTING
    OIL_LOW_LEVEL_TIMER
    OIL_SEPARATOR_HIGH_TEMPERATURE
    OIL_SEPARATOR_KP_TIME
    OIL_TEMP_LOWER_THAN_TIMER
    SH_MASTER_PID_I_TIME
    SUCTION_SENSOR_DIFFERENTIAL_PRESSURE
    SUCTION_TEMPERATURE_DIFFERENCE
    SWING_COMPRESSOR_HIGH_PRESSURE
    UNIT_INVALIDATION
End Enum

''' <summary>
''' Compared with Ver8, HUM_SENSOR_IS_ENABLE_ALARM is inserted at 55, and every later member is one
''' higher. For example, HUM_SENSOR_ALARM moves from 55 to 56, POTENTIOMETER_ALARM_ALLOW_TO_TIME
''' from 70 to 71, and ENDLIST from 71 to 72.
''' </summary>
Public Enum EnumAlarmSettingTableVer9
    'Version 9 alarm settings
    NONE = 0
    GLOBAL_DELAY = 1   'last value
    ALARM_REMINDER = 2 'last value
    HEADEAR_SENSOR_ALARM = 3
    SENS_LOW_TEMP_LIMIT = 4
    SENS_HIGH_TEMP_LIMIT = 5
    SENS_LOW_ALARM_DIFF = 6
    SENS_HIGH_ALARM_DIFF = 7
    HEADER_ALARM = 8
    ALARM_TEST_BEGIN = 9    'last value p.o. alarms
    ALARM_TEST_DAY = 10     'last value p.o. alarms
    ALARM_TEST_SEC = 11     'last value p.o. alarms
    HEADER_AUGER_OVERTIME_ALARM = 12
    FEED_OVERFLOW_DELAY_MIN = 13
    FEED_OVERFLOW_RELAY = 14
    HEADER_FEEDER_OVERTIME_ALARM = 15
    FEEDER_OVERTIME_DELAY = 16
    FEEDER_OF_DURING_OVERTIME = 17
    HEADER_AUGER_EMPTY_ALARM = 18
    AUGER_EMPTY_COND_DETECTION_DELAY = 19
    AUGER_EMPTY_ALARM_THRESHOLD = 20
    HEADER_FEED_ALARMS = 21
    LOW_FEED_BEGIN = 22
    LOW_FEED_END = 23
    LOW_FEED = 24
    HIGH_FEED = 25
    HEADER_WATER_OVERFLOW_ALARM = 26
    OVERFLOW_LIGHT = 27
    FIRST_DAY_CURVE = 28
    OVERFLOW_AT_FIRST = 29
    LAST_DAY_CURVE = 30
    OVERFLOW_AT_LAST = 31
    OVERFLOW_AT_NIGHT = 32
    OVERFLOW_DELAY = 33
    OVERFLOW_EX_DELAY = 34
    FOGGER_OVERFLOW = 35
    HEADER_WATER_SHORTAGE_ALARM = 36
    SHORTAGE_BEGIN = 37 'p.o water
    SHORTAGE_END = 38 'p.o water
    SHORTAGE_LIGHT_OFF = 39 'p.o water
    SHORTAGE = 40 'p.o water
    SHORTAGE_PERIOD = 41 'p.o water
    SHORTAGE_DELAY = 42 'last water
    SHORTAGE_DAY = 43
    HEADER_BIRD_SCALE_ALARM = 44
    SCALES_ALARM_FROM = 45
    SCALES_ALARM_TO = 46
    HEADER_AUX_ALARMS = 47
    DRY_ALARM_RELAY = 48
    DRY_ALARM_DELAY = 49
    HEADER_CIRCUIT_BREAKER_ALARM = 50 '->Circuit temp
    CIRCUIT_TEMP = 51
    HEADER_CO2_SENSOR_ALARM = 52
    CO2_SENSOR_ALARM = 53
    HEADER_HUMIDITY_SENSOR_ALARM = 54 'Humidity sensors
    HUM_SENSOR_IS_ENABLE_ALARM = 55   'New for V9
    HUM_SENSOR_ALARM = 56 'last humidity sensors
    HEADER_WOD_ALARM = 57 'P.O humidity sensors row
    WOD_ALARM_LIMIT = 58
    WOD_ALARM_SHUTDOWN = 59
    HEADER_EGG_COUNTER_ALARM = 60
    COUNTER_START = 61
    COUNTER_END = 62
    COUNTER_MIN_EGGS = 63
    COUNTER_DELAY = 64
    HEADER_AMONIA_SENSOR_ALARM = 65
    AMMONIA_SENSOR_HIGH = 66 '0=Immediate Temp change
    HEADER_SECONDARY_ALARMS = 67
    ENABLE_SECONDARY_ALARM = 68
    HEADER_POTENTIOMETER_ALARM = 69
    POTENTIOMETER_ALARM_ALLOW_FROM_TIME = 70
    POTENTIOMETER_ALARM_ALLOW_TO_TIME = 71
    ENDLIST = 72
End Enum

''' <summary>
''' Same values as EnumAlarmSettingTableVer9, member for member.
''' </summary>
Public Enum EnumAlarmSettingTableVer9_Layers
    'Version 9 alarm settings
    NONE = 0
    GLOBAL_DELAY = 1   'last value
    ALARM_REMINDER = 2 'last value
    HEADEAR_SENSOR_ALARM = 3
    SENS_LOW_TEMP_LIMIT = 4
    SENS_HIGH_TEMP_LIMIT = 5
    SENS_LOW_ALARM_DIFF = 6
    SENS_HIGH_ALARM_DIFF = 7
    HEADER_ALARM = 8
    ALARM_TEST_BEGIN = 9    'last value p.o. alarms
    ALARM_TEST_DAY = 10     'last value p.o. alarms
    ALARM_TEST_SEC = 11     'last value p.o. alarms
    HEADER_AUGER_OVERTIME_ALARM = 12
    FEED_OVERFLOW_DELAY_MIN = 13
    FEED_OVERFLOW_RELAY = 14
    HEADER_FEEDER_OVERTIME_ALARM = 15
    FEEDER_OVERTIME_DELAY = 16
    FEEDER_OF_DURING_OVERTIME = 17
    HEADER_AUGER_EMPTY_ALARM = 18
    AUGER_EMPTY_COND_DETECTION_DELAY = 19
    AUGER_EMPTY_ALARM_THRESHOLD = 20
    HEADER_FEED_ALARMS = 21
    LOW_FEED_BEGIN = 22
    LOW_FEED_END = 23
    LOW_FEED = 24
    HIGH_FEED = 25
    HEADER_WATER_OVERFLOW_ALARM = 26
    OVERFLOW_LIGHT = 27
    FIRST_DAY_CURVE = 28
    OVERFLOW_AT_FIRST = 29
    LAST_DAY_CURVE = 30
    OVERFLOW_AT_LAST = 31
    OVERFLOW_AT_NIGHT = 32
    OVERFLOW_DELAY = 33
    OVERFLOW_EX_DELAY = 34
    FOGGER_OVERFLOW = 35
    HEADER_WATER_SHORTAGE_ALARM = 36
    SHORTAGE_BEGIN = 37 'p.o water
    SHORTAGE_END = 38 'p.o water
    SHORTAGE_LIGHT_OFF = 39 'p.o water
    SHORTAGE = 40 'p.o water
    SHORTAGE_PERIOD = 41 'p.o water
    SHORTAGE_DELAY = 42 'last water
    SHORTAGE_DAY = 43
    HEADER_BIRD_SCALE_ALARM = 44
    SCALES_ALARM_FROM = 45
    SCALES_ALARM_TO = 46
    HEADER_AUX_ALARMS = 47
    DRY_ALARM_RELAY = 48
    DRY_ALARM_DELAY = 49
    HEADER_CIRCUIT_BREAKER_ALARM = 50 '->Circuit temp
    CIRCUIT_TEMP = 51
    HEADER_CO2_SENSOR_ALARM = 52
    CO2_SENSOR_ALARM = 53
    HEADER_HUMIDITY_SENSOR_ALARM = 54 'Humidity sensors
    HUM_SENSOR_IS_ENABLE_ALARM = 55   'New for V9
    HUM_SENSOR_ALARM = 56 'last humidity sensors
    HEADER_WOD_ALARM = 57 'P.O humidity sensors row
    WOD_ALARM_LIMIT = 58
    WOD_ALARM_SHUTDOWN = 59
    HEADER_EGG_COUNTER_ALARM = 60
    COUNTER_START = 61
    COUNTER_END = 62
    COUNTER_MIN_EGGS = 63
    COUNTER_DELAY = 64
    HEADER_AMONIA_SENSOR_ALARM = 65
    AMMONIA_SENSOR_HIGH = 66 '0=Immediate Temp change
    HEADER_SECONDARY_ALARMS = 67
    ENABLE_SECONDARY_ALARM = 68
    HEADER_POTENTIOMETER_ALARM = 69
    POTENTIOMETER_ALARM_ALLOW_FROM_TIME = 70
    POTENTIOMETER_ALARM_ALLOW_TO_TIME = 71
    ENDLIST = 72
    ALARM_DELAY_ACTIVATED_10
    AMAL
    AMAL_DATA_AUTO_ENABLE
    COMP_GROUP
    COMP_MIN_PRESSURE_RATIO
    COMP_RELATED_14
    COMP_TEMP_ACTIVE_27
    DEFROST_WEEK_ALERT
    DEFROST_WORK_TIME
    FANS_RELATED_17
    LL_MODE_DELAY_PERIOD_UNIT_TIME
    LOG_PP_POWER_ARCHIVE
    MANUAL_DEFROST_15min_STATISTIC
    NUM_OF_ACT_COMP
    NUM_OF_CONTR_COMP
    OIL_LEVEL_DELAY_PERIOD
    OIL_RISE_LL_CLOSED
    PRESSURE_RATIO
    PRESSURE_RATIO_LADDER_72
    PRESSURE_SWITCH_MIN_VALUE_101
    PUMP_DOWN_MODE_PERIOD
    REFRIGERANT_LEAK
    SEC_WHEN_PUMP_DOWN_END
End Enum


''' <summary>
''' Members count from 0 in declaration order, so a new or unset HotKeysStatus reads as IDLE.
''' </summary>
Public Enum HotKeysStatus
    IDLE
    READING
    READ_FAIL
    READ_DONE
    REFRESH_DONE
    REFRESH_FAIL
End Enum
''' <summary>
''' Copying this Structure by assignment or ByVal copies only the references to its Lists and
''' DataTable, so all copies share the same lists and table. In a default instance ColumnsAlignment,
''' GridCellsDefinition, Data and MoreGridData are Nothing and must be created before use.
''' </summary>
Public Structure GridProperties
    Dim TotalRows As Integer
    Dim TotalColumns As Integer
    Dim ColumnsAlignment As List(Of System.Windows.Forms.DataGridViewContentAlignment)
    Dim GridCellsDefinition As List(Of GridCellDefinition)
    Dim Data As System.Data.DataTable
    Dim IsReadOnly As Boolean
    Dim EditedCellRow As Integer
    Dim EditedCellColumn As Integer
    Dim ShowColumnsHeaders As Boolean
    Dim ShowCaption As Boolean
    ''' <summary>
    ''' The structure can list instances of its own type here only because List is a reference type;
    ''' a Structure cannot contain itself directly.
    ''' </summary>
    Dim MoreGridData As List(Of GridProperties)
End Structure
''' <summary>
''' In a default instance CellType is TextBox, the zero member of GridCellType.
''' </summary>
Public Structure GridCellDefinition
    Dim CellRow As Integer
    Dim CellColumn As Integer
    Dim CellType As GridCellType
    Dim IsReadOnly As Boolean
End Structure
Public Enum GridCellType
    TextBox
    ComboBox
    CheckBox
    Label
    NumericTextBox
    CellCombo = ComboBox
    COMBO_CELL = ComboBox
    DataGridCombo = ComboBox
    [Default] = TextBox
    NormalCell = TextBox
    STRING_CELL = TextBox
End Enum
''' <summary>
''' Only Idle has an explicit value; the rest follow declaration order, so PreEmptyingInterHopper is
''' 1 and Done is 6. Inserting a state anywhere after Idle renumbers every later state.
''' </summary>
Public Enum FEED_DELIVERY_STATE As Byte
    Idle = 0                  'Feed is not being delivered
    PreEmptyingInterHopper    'This state will occur only if the user press
    ' PreEmptyingInterHoppper before stating EmptyingInterHopper .
    EmptyingInterHopper       'Feed is being delivered with in the house.
    'Deliverring the needed amount of feed by taking
    'works from the both buffers.
    PostEmptyingInterHopper   'The shuttle is empty and the required
    'amount of feed was not delivered.
    'This state will occur only if the shuttle didn't
    'get a chance to get filled right after the transfer
    'ahs been done complitely.
    DeliveringLastBatch       'The shuttle is being filled with the last needed
    ' amount of feed
    InsertingFeedGap          'The quntity of feed that a house will get a current
    'deliver is smaller than the size of a trip batch.
    'In such a case a delay will be intrduced in the feed
    'delivery in order to "swsrm" the small quantity of feed
    'that is about to be delivered.
    'This delay can be between 1 - 5 minutes.
    Done                      'Feed deliver was completed
    FLUSHING
    FREE_PASS_STAGE
    OPEN_SILO_AUGER_STATE
    PRE_INSERTING_FEED_GAP_T_STATE
    WAIT_FOR_INTER_HOPPER_EMPTYING_STATE
    WAIT_FOR_LOADERS_TO_STABIL_WEIGHT
    INSERTING_FEED_GAP_STATE = InsertingFeedGap
End Enum

''' <summary>
''' NO is 0 and YES is 1 by declaration order, so a default value reads as NO.
''' </summary>
Public Enum FeedScale As Byte
    NO
    YES
    Exist = YES
    FULL_RESOLUTION = YES
    NotExist = NO
End Enum
''' <summary>
''' Values count from 0 in declaration order, so eLAST_FAN_PRILE equals the number of profiles
''' before it, 6. New profiles must go above it to keep that count right.
''' </summary>
Public Enum FAN_PROFILE As Byte
    eHR_51                      'hd-R/50  Velvono Metal
    eHO_51                      'hd-O/50   Velvono Metal
    eHE_51                      'hd-E/50   Velvono Metal
    eHO_55                      'hd-R/60   Velvono Metal
    eHR_55                      'hd-R/60   Velvono Metal
    eHE_55                      'hd-R/60   Velvono Metal
    eLAST_FAN_PRILE             ' Should always be last
End Enum

''' <summary>
''' The stored value is the position 0 to 3, not the pressure itself. The pressure is carried in the
''' member name, e.g. e0_15 = 2 for 0.15 inches of water.
''' </summary>
Public Enum FAN_PRESSURE As Byte
    e0_05 = 0                'Inches of water - 7F on a vs213 with multy fan profile
    e0_10 = 1                'Inches of water - default value
    e0_15 = 2                'Inches of water - FF on a vs213 with multy fan profile
    e0_20 = 3                'Inches of water - not in use
End Enum
''' <summary>
''' The values are set explicitly, so reordering the members does not change them.
''' </summary>
Public Enum HouseDimention
    CenterHigh = 0
    SecondHigh = 1
    BaseLength = 2
    TotalArea = 3
End Enum
''' <summary>
''' NO is 0 and YES is 1 by declaration order, so a default value reads as NO.
''' </summary>
Public Enum IS_NATURAL As Byte
    NO
    YES
End Enum
''' <summary>
''' NONE is 0, the value of an unset field. The others follow declaration order: IS_DIGITAL_IN is 1,
''' IS_ANALOG_IN is 2 and IS_SCALE is 3.
''' </summary>
Public Enum InputDeviceTypeIs As Byte
    NONE
    IS_DIGITAL_IN
    IS_ANALOG_IN
    IS_SCALE
End Enum
''' <summary>
''' Version and Size are ByRef, so the callee returns its results by assigning them. If the callee
''' assigns neither, the caller's variables keep the values they had before the call.
''' </summary>
Public Delegate Sub FuncGetTableSizeAndVersion(ByVal CommandId As Short, ByRef Version As Integer, ByRef Size As Integer)
