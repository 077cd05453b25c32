''' <summary>
''' Collect Db Resolution in which we collect all the eggs data loggers
''' </summary>
Public Enum COLLECT_RESULOTION As Byte
    ''' <summary>
    ''' Values start at 1, so the default 0 names no member. Numbers differ from
    ''' CONTROLLER_HISTORY_RESULOTION (Ten_Minutes is 3 here and 2 there), so convert by name.
    ''' </summary>
    One_Minute = 1
    Five_Minutes = 2
    Ten_Minutes = 3
    Fifteen_Minutes = 4
    Thirty_Minutes = 5
    One_Hour = 6
    Two_Hours = 7
    Four_Hours = 8
    Eight_Hours = 9
    Ten_Hours = 10
    Twelve_Hours = 11
    OnceADay = 12
End Enum

Public Enum COLLECT_RESULOTION_TIME_FORMAT
    InMiliSecoconds
    InSecoconds
    InHour
    InTime
End Enum

Public Enum CONTROLLER_HISTORY_RESULOTION As Byte
    ''' <summary>
    ''' Ten_Hours has no match here, and Three_Hours and Six_Hours have none in COLLECT_RESULOTION.
    ''' The same name often carries another number.
    ''' </summary>
    One_Minute = 0
    Five_Minutes
    Ten_Minutes
    Fifteen_Minutes
    Thirty_Minutes
    One_Hour
    Two_Hours
    Three_Hours
    Four_Hours
    Six_Hours
    Eight_Hours
    Twelve_Hours
    OnceADay
End Enum

Public Enum BREED_TYPE As Integer
    Cobb500 = 0
    Ross308 = 1
    Ross708 = 2
    Cobb700 = 3
End Enum

Public Enum CollectErrorsType
    ''' <summary>
    ''' Collect_Errors_None is last, at 16, so an unset field of this type reads Collect_Errors, not
    ''' Collect_Errors_None.
    ''' </summary>
    Collect_Errors
    Collect_Err_General
    Collect_Err_Create_Database
    Collect_Err_General_Table
    Collect_Err_Read_Table
    Collect_Err_Save_Exception
    Collect_Err_Save_Files
    Collect_Err_GrowthDay
    Collect_Err_CopyData
    Collect_Err_Update_Database
    Collect_Info_Messages
    Collect_Info_No_Table_Selected_For_Files
    Collect_Err_Update_Indexes
    Collect_Err_Load_DB_To_Table
    Collect_Err_LoadDataToFastDataTable
    Collect_Err_LoadCollectDataToDatabase
    Collect_Errors_None
End Enum


''' <summary>
''' Control Types to support
''' </summary>
''' <remarks></remarks>
Public Enum ControllerType As Integer
    ''' <summary>
    ''' Implicit members take the previous value plus one. Inserting a member inside a run renumbers
    ''' every later member up to the next explicit value.
    ''' </summary>
    NONE = 0
    AC2000_PIG = 1
    AC2000_BROILER = 2
    AC2000_BREEDER = 3
    AC2000_HP_BROILER = 8
    AC2000_PLUS_BREEDER = 30
    AC2000_PLUS_BROILER = 31
    AC2000_PLUS_PIG = 32

    PLATINUM_PRO = 20
    PLATINUM_PLUS = 23
    PLATINUM_2_82 = 28
    PLATINUM_PIGS = 46

    RSW2 = 4

    ''' <summary>
    ''' These are 401 to 403, below VIRTUAL_CONTROLS_TYPES_START, so a range test on the virtual
    ''' markers leaves them out.
    ''' </summary>
    VIRTUAL_RSW2_GP = 401
    VIRTUAL_RSW2_BRO = 402
    VIRTUAL_RSW2_BRE = 403
    SMART = 61
    RFS6 = 5
    RSC2_BRO = 10
    RSC2_BRE = 11

    COMMUNICATOR_TYPE = 127


    '///////////////////////////////////////////////////////////
    ' VIRTUAL CONTROLS RANGE
    '///////////////////////////////////////////////////////////
    VIRTUAL_CONTROLS_TYPES_START = 1000

    '///////////////////////////////////////////////////////////
    ' VIRTUAL PLATINUM CONTROLS RANGE
    '///////////////////////////////////////////////////////////
    VIRTUAL_PLATINUM_CONTROLS_START = 1100
    ''' <summary>
    ''' Counts on from 1100: this is 1101, and the next two are 1102 and 1103.
    ''' </summary>
    PLATINUM_PLUS_BROILER_PRECISION
    PLATINUM_PLUS_BREEDER_PRECISION
    PLATINUM_PLUS_AC2000_3G_PRECISION
    PLATINUM_PLUS_PRO_PRECISION
    PLATINUM_PLUS_PRO_TOUCH_PRECISION = 1104
    ''' <summary>
    ''' Members after this count on from 1106: LAYERS_PRECISION 1107, BROILER_STANDARD 1108,
    ''' BREEDER_STANDARD 1109, AC2000_3G_STANDARD 1110.
    ''' </summary>
    PLATINUM_PLUS_PIGS_PRECISION = 1106
    PLATINUM_PLUS_LAYERS_PRECISION


    PLATINUM_PLUS_BROILER_STANDARD
    PLATINUM_PLUS_BREEDER_STANDARD
    PLATINUM_PLUS_AC2000_3G_STANDARD
    PLATINUM_PLUS_PRO_STANDARD
    PLATINUM_PLUS_PRO_TOUCH_STANDARD = 1111
    ''' <summary>
    ''' Members after this count on: PIGS_STANDARD is 1114, PRO_PIGS_STANDARD 1120 and
    ''' VIRTUAL_PLATINUM_CONTROLS_END 1121.
    ''' </summary>
    PLATINUM_PLUS_PRO_BREEDER_STANDARD = 1113
    PLATINUM_PLUS_PIGS_STANDARD

    PLATINUM_PLUS_PRO_LAYER_PRECISION
    PLATINUM_PLUS_PRO_BREEDER_PRECISION
    PLATINUM_PLUS_PRO_PIGS_PRECISION

    PLATINUM_PLUS_LAYERS_STANDARD
    PLATINUM_PLUS_PRO_LAYERS_STANDARD
    PLATINUM_PLUS_PRO_PIGS_STANDARD


    VIRTUAL_PLATINUM_CONTROLS_END

    '///////////////////////////////////////////////////////////
    ' VIRTUAL RFS6 CONTROLS RANGE
    '///////////////////////////////////////////////////////////

    VIRTUAL_RFS6_CONTROLS_START
    ''' <summary>
    ''' VIRTUAL_RFS6_CONTROLS_START is 1122, so these are 1123 and 1124, and the end marker is 1125.
    ''' </summary>
    RFS6_SINGLE_LINE
    RFS6_MULTI_LINE
    VIRTUAL_RFS6_CONTROLS_END

    '///////////////////////////////////////////////////////////
    ' VIRTUAL CONTROLS RANGE
    '///////////////////////////////////////////////////////////

    VIRTUAL_CONTROLS_TYPES_END


    ''' <summary>
    ''' ALL is 1127, one above VIRTUAL_CONTROLS_TYPES_END at 1126, so it falls outside every range
    ''' above.
    ''' </summary>
    ALL
End Enum
''' <summary>
''' No member is 0, so the default value of this type names no point.
''' </summary>
Public Enum CurvePoint As Byte
    CURVEPOINT_2 = 2
    CURVEPOINT_3 = 3
End Enum


Public Enum CurveSelector As Byte
    BROILER = 0
    TURKEY
    BREEDER
End Enum
Public Enum CurveSelectorBre As Byte
    ViewOnlyFemaleViewOnlyMale
    ViewOnlyFemaleEditNale
    EditFemaleViewOnlyMale
    EditFemaleEditMale
    Auto
End Enum


Public Enum DOWNLOAD_UPLOAD_SETTING_MESSAGES
    ''' <summary>
    ''' None is -1, so the next member starts at 0. The first six members match
    ''' DOWNLOAD_UPLOAD_ERRORS by number, but later names differ: File_Not_Found is 7 here and 6
    ''' there.
    ''' </summary>
    None = -1
    Controller_Ver_Mismatch
    Table_Ver_Mismatch
    TempDefinition_Table
    Failed_To_Read_Table_Settings
    Failed_To_Transmit_Table_Settings
    Uplaod_Failed
    Load_Controller_Setting
    File_Not_Found
    Create_Target_Tables_List
    Controller_Type_Mismatch
    General_Error
    Table_Not_Found
    Create_SettingFile
    Add_Data_To_SettingFile
    Failed_To_Copy_Table_Data
    Failed_To_Read_Table_Data
    Downloading
    Uploading
    Finish_Download
    Finish_Upload
    DownloadDataFromTable
    DownloadAbortByUser
    UploadAbortByUser
    ReadHouseSettingFromFile
    ReadTableDataFromSettingsFile
    Uplaod_Table
End Enum

Public Enum DOWNLOAD_UPLOAD_ERRORS
    ''' <summary>
    ''' Every member here has a namesake in DOWNLOAD_UPLOAD_SETTING_MESSAGES, but numbers agree only
    ''' through Uplaod_Failed, 5. Later members must be converted by name.
    ''' </summary>
    None = -1
    Controller_Ver_Mismatch
    Table_Ver_Mismatch
    TempDefinition_Table
    Failed_To_Read_Table_Settings
    Failed_To_Transmit_Table_Settings
    Uplaod_Failed
    File_Not_Found
    Controller_Type_Mismatch
    General_Error
    Table_Not_Found
    Failed_To_Copy_Table_Data
    Failed_To_Read_Table_Data
End Enum

Public Enum CapcityUnits As Byte
    M3H
    CFM
End Enum
Public Enum Date_Part
    Time_Only
    Time_Without_Seconds
    Date_only
    Day_Only
    Day_Time
    Day_Time_Without_Seconds
    Year
    Year_Month
    Month
    Day
    All
End Enum
Public Enum BelowMinOrOverMax
    ''' <summary>
    ''' InRange is 0, the value an unset field holds.
    ''' </summary>
    InRange
    BelowMin
    OverMax
End Enum

Public Enum EnumAlarmSetting
    ''' <summary>
    ''' Members are numbered in order from NONE at 0, and each HEADER_ member takes a value too.
    ''' SHORTAGE_DELAY is 37 here, 38 in Ver3 and 41 in Ver4 and Ver5, so tables of different
    ''' versions must be matched by name. ENDLIST is 53.
    ''' </summary>
    NONE '- Not in use and May not use for Alarm settings
    '- Global Alarm Variable
    GLOBAL_DELAY
    ALARM_REMINDER
    '------------------------------------------
    '-Sensor Limit
    HEADEAR_SENSOR_ALARM
    SENS_LOW_TEMP_LIMIT
    SENS_HIGH_TEMP_LIMIT
    '-Sensor Different (average vs Sensor)
    SENS_LOW_ALARM_DIFF
    SENS_HIGH_ALARM_DIFF
    '-------------------------------------------
    '-Auger
    HEADER_ALARM
    ALARM_TEST_BEGIN
    ALARM_TEST_DAY
    ALARM_TEST_SEC

    'Auger Overtime
    HEADER_AUGER_OVERTIME_ALARM
    FEED_OVERFLOW_DELAY_MIN
    FEED_OVERFLOW_RELAY

    '-------------------------------------------
    'Auger Empty
    HEADER_AUGER_EMPTY_ALARM
    AUGER_EMPTY_COND_DETECTION_DELAY
    AUGER_EMPTY_ALARM_THRESHOLD
    '-------------------------------------------
    'Feed-------------------------------------- (Live Collect "SHORTAGE_DELAY" name can not be changed
    HEADER_FEED_ALARMS
    LOW_FEED_BEGIN
    LOW_FEED_END
    LOW_FEED

    'Water
    'Overflow-----------------------------------------
    HEADER_WATER_OVERFLOW_ALARM
    OVERFLOW_LIGHT
    FIRST_DAY_CURVE
    OVERFLOW_AT_FIRST
    LAST_DAY_CURVE
    OVERFLOW_AT_LAST
    OVERFLOW_AT_NIGHT
    OVERFLOW_DELAY
    OVERFLOW_EX_DELAY
    FOGGER_OVERFLOW
    'Shortage--------------------------------------
    HEADER_WATER_SHORTAGE_ALARM
    SHORTAGE_BEGIN
    SHORTAGE_END
    SHORTAGE_LIGHT_OFF
    SHORTAGE
    SHORTAGE_DELAY
    '-------------------------------------------
    'Scale Alarm
    HEADER_BIRD_SCALE_ALARM
    SCALES_ALARM_FROM
    SCALES_ALARM_TO
    '-------------------------------------------
    'Aux Alarms
    HEADER_AUX_ALARMS
    DRY_ALARM_RELAY
    DRY_ALARM_DELAY
    'Circuit-Breaker
    HEADER_CIRCUIT_BREAKER_ALARM
    CIRCUIT_TEMP
    'CO2 Sensor
    HEADER_CO2_SENSOR_ALARM
    CO2_SENSOR_ALARM
    HEADER_HUMIDITY_SENSOR_ALARM
    HUM_SENSOR_ALARM
    'WOD
    HEADER_WOD_ALARM
    WOD_ALARM_LIMIT
    WOD_ALARM_SHUTDOWN
    ENDLIST
End Enum

Public Enum EnumAlarmSettingTableVer3
    NONE '- Not in use and May not use for Alarm settings
    '- Global Alarm Variable
    GLOBAL_DELAY
    ALARM_REMINDER
    '------------------------------------------
    '-Sensor Limit
    HEADEAR_SENSOR_ALARM
    SENS_LOW_TEMP_LIMIT
    SENS_HIGH_TEMP_LIMIT
    '-Sensor Different (average vs Sensor)
    SENS_LOW_ALARM_DIFF
    SENS_HIGH_ALARM_DIFF
    '-------------------------------------------
    '-Auger
    HEADER_ALARM
    ALARM_TEST_BEGIN
    ALARM_TEST_DAY
    ALARM_TEST_SEC

    'Auger Overtime
    HEADER_AUGER_OVERTIME_ALARM
    FEED_OVERFLOW_DELAY_MIN
    FEED_OVERFLOW_RELAY

    '-------------------------------------------
    'Auger Empty
    HEADER_AUGER_EMPTY_ALARM
    AUGER_EMPTY_COND_DETECTION_DELAY
    AUGER_EMPTY_ALARM_THRESHOLD
    '-------------------------------------------
    'Feed-------------------------------------- (Live Collect "SHORTAGE_DELAY" name can not be changed
    HEADER_FEED_ALARMS
    LOW_FEED_BEGIN
    LOW_FEED_END
    LOW_FEED

    'Water
    'Overflow-----------------------------------------
    HEADER_WATER_OVERFLOW_ALARM
    OVERFLOW_LIGHT
    FIRST_DAY_CURVE
    OVERFLOW_AT_FIRST
    LAST_DAY_CURVE
    OVERFLOW_AT_LAST
    OVERFLOW_AT_NIGHT
    OVERFLOW_DELAY
    OVERFLOW_EX_DELAY
    FOGGER_OVERFLOW
    'Shortage--------------------------------------
    HEADER_WATER_SHORTAGE_ALARM
    SHORTAGE_BEGIN
    SHORTAGE_END
    SHORTAGE_LIGHT_OFF
    SHORTAGE
    ''' <summary>
    ''' New compared with EnumAlarmSetting. It pushes SHORTAGE_DELAY and every later member up by
    ''' one, to ENDLIST at 54.
    ''' </summary>
    SHORTAGE_PERIOD
    SHORTAGE_DELAY
    '-------------------------------------------
    'Scale Alarm
    HEADER_BIRD_SCALE_ALARM
    SCALES_ALARM_FROM
    SCALES_ALARM_TO
    '-------------------------------------------
    'Aux Alarms
    HEADER_AUX_ALARMS
    DRY_ALARM_RELAY
    DRY_ALARM_DELAY
    'Circuit-Breaker
    HEADER_CIRCUIT_BREAKER_ALARM
    CIRCUIT_TEMP
    'CO2 Sensor
    HEADER_CO2_SENSOR_ALARM
    CO2_SENSOR_ALARM
    HEADER_HUMIDITY_SENSOR_ALARM
    HUM_SENSOR_ALARM
    'WOD
    HEADER_WOD_ALARM
    WOD_ALARM_LIMIT
    WOD_ALARM_SHUTDOWN
    ENDLIST
End Enum
Public Enum EnumAlarmSettingTableVer4
    NONE '- Not in use and May not use for Alarm settings
    '- Global Alarm Variable
    GLOBAL_DELAY
    ALARM_REMINDER
    '------------------------------------------
    '-Sensor Limit
    HEADEAR_SENSOR_ALARM
    SENS_LOW_TEMP_LIMIT
    SENS_HIGH_TEMP_LIMIT
    '-Sensor Different (average vs Sensor)
    SENS_LOW_ALARM_DIFF
    SENS_HIGH_ALARM_DIFF
    '-------------------------------------------
    '-Auger
    HEADER_ALARM
    ALARM_TEST_BEGIN
    ALARM_TEST_DAY
    ALARM_TEST_SEC

    'Auger Overtime
    HEADER_AUGER_OVERTIME_ALARM
    FEED_OVERFLOW_DELAY_MIN
    FEED_OVERFLOW_RELAY

    'Feeder Overtime
    HEADER_FEEDER_OVERTIME_ALARM
    ''' <summary>
    ''' This group, new against Ver3, adds three values. Members from HEADER_AUGER_EMPTY_ALARM on
    ''' sit three higher: WOD_ALARM_SHUTDOWN is 56 and ENDLIST is 57.
    ''' </summary>
    FEEDER_OVERTIME_DELAY
    FEEDER_OF_DURING_OVERTIME

    '-------------------------------------------
    'Auger Empty
    HEADER_AUGER_EMPTY_ALARM
    AUGER_EMPTY_COND_DETECTION_DELAY
    AUGER_EMPTY_ALARM_THRESHOLD
    '-------------------------------------------
    'Feed-------------------------------------- (Live Collect "SHORTAGE_DELAY" name can not be changed
    HEADER_FEED_ALARMS
    LOW_FEED_BEGIN
    LOW_FEED_END
    LOW_FEED

    'Water
    'Overflow-----------------------------------------
    HEADER_WATER_OVERFLOW_ALARM
    OVERFLOW_LIGHT
    FIRST_DAY_CURVE
    OVERFLOW_AT_FIRST
    LAST_DAY_CURVE
    OVERFLOW_AT_LAST
    OVERFLOW_AT_NIGHT
    OVERFLOW_DELAY
    OVERFLOW_EX_DELAY
    FOGGER_OVERFLOW
    'Shortage--------------------------------------
    HEADER_WATER_SHORTAGE_ALARM
    SHORTAGE_BEGIN
    SHORTAGE_END
    SHORTAGE_LIGHT_OFF
    SHORTAGE
    SHORTAGE_PERIOD
    SHORTAGE_DELAY
    '-------------------------------------------
    'Scale Alarm
    HEADER_BIRD_SCALE_ALARM
    SCALES_ALARM_FROM
    SCALES_ALARM_TO
    '-------------------------------------------
    'Aux Alarms
    HEADER_AUX_ALARMS
    DRY_ALARM_RELAY
    DRY_ALARM_DELAY
    'Circuit-Breaker
    HEADER_CIRCUIT_BREAKER_ALARM
    CIRCUIT_TEMP
    'CO2 Sensor
    HEADER_CO2_SENSOR_ALARM
    CO2_SENSOR_ALARM
    HEADER_HUMIDITY_SENSOR_ALARM
    HUM_SENSOR_ALARM
    'WOD
    HEADER_WOD_ALARM
    WOD_ALARM_LIMIT
    WOD_ALARM_SHUTDOWN
    ENDLIST
End Enum
Public Enum EnumAlarmSettingTableVer5
    ''' <summary>
    ''' Same numbers as Ver4 through WOD_ALARM_SHUTDOWN, at 56.
    ''' </summary>
    NONE '- Not in use and May not use for Alarm settings
    '- Global Alarm Variable
    GLOBAL_DELAY
    ALARM_REMINDER
    '------------------------------------------
    '-Sensor Limit
    HEADEAR_SENSOR_ALARM
    SENS_LOW_TEMP_LIMIT
    SENS_HIGH_TEMP_LIMIT
    '-Sensor Different (average vs Sensor)
    SENS_LOW_ALARM_DIFF
    SENS_HIGH_ALARM_DIFF
    '-------------------------------------------
    '-Auger
    HEADER_ALARM
    ALARM_TEST_BEGIN
    ALARM_TEST_DAY
    ALARM_TEST_SEC

    'Auger Overtime
    HEADER_AUGER_OVERTIME_ALARM
    FEED_OVERFLOW_DELAY_MIN
    FEED_OVERFLOW_RELAY

    'Feeder Overtime
    HEADER_FEEDER_OVERTIME_ALARM
    FEEDER_OVERTIME_DELAY
    FEEDER_OF_DURING_OVERTIME

    '-------------------------------------------
    'Auger Empty
    HEADER_AUGER_EMPTY_ALARM
    AUGER_EMPTY_COND_DETECTION_DELAY
    AUGER_EMPTY_ALARM_THRESHOLD
    '-------------------------------------------
    'Feed-------------------------------------- (Live Collect "SHORTAGE_DELAY" name can not be changed
    HEADER_FEED_ALARMS
    LOW_FEED_BEGIN
    LOW_FEED_END
    LOW_FEED

    'Water
    'Overflow-----------------------------------------
    HEADER_WATER_OVERFLOW_ALARM
    OVERFLOW_LIGHT
    FIRST_DAY_CURVE
    OVERFLOW_AT_FIRST
    LAST_DAY_CURVE
    OVERFLOW_AT_LAST
    OVERFLOW_AT_NIGHT
    OVERFLOW_DELAY
    OVERFLOW_EX_DELAY
    FOGGER_OVERFLOW
    'Shortage--------------------------------------
    HEADER_WATER_SHORTAGE_ALARM
    SHORTAGE_BEGIN
    SHORTAGE_END
    SHORTAGE_LIGHT_OFF
    SHORTAGE
    SHORTAGE_PERIOD
    SHORTAGE_DELAY
    '-------------------------------------------
    'Scale Alarm
    HEADER_BIRD_SCALE_ALARM
    SCALES_ALARM_FROM
    SCALES_ALARM_TO
    '-------------------------------------------
    'Aux Alarms
    HEADER_AUX_ALARMS
    DRY_ALARM_RELAY
    DRY_ALARM_DELAY
    'Circuit-Breaker
    HEADER_CIRCUIT_BREAKER_ALARM
    CIRCUIT_TEMP
    'CO2 Sensor
    HEADER_CO2_SENSOR_ALARM
    CO2_SENSOR_ALARM
    HEADER_HUMIDITY_SENSOR_ALARM
    HUM_SENSOR_ALARM
    'WOD
    HEADER_WOD_ALARM
    WOD_ALARM_LIMIT
    WOD_ALARM_SHUTDOWN
    'Ammonia
    HEADER_AMONIA_SENSOR_ALARM = 62
    ''' <summary>
    ''' The header above is pinned at 62, which leaves 57 to 61 empty. In the Layers enum the egg
    ''' counter members fill exactly those values, so both enums put the ammonia header at 62,
    ''' AMMONIA_SENSOR_HIGH at 63 and ENDLIST at 64.
    ''' </summary>
    AMMONIA_SENSOR_HIGH

    ''' <summary>
    ''' ENDLIST is 64, one above the last member. It is not a member count, because 57 to 61 have no
    ''' member.
    ''' </summary>
    ENDLIST
End Enum

Public Enum EnumAlarmSettingTableVer5_Layers 'Special For Layers (Egg Counter Alarms)
    ''' <summary>
    ''' Same numbers as EnumAlarmSettingTableVer5 through WOD_ALARM_SHUTDOWN, at 56.
    ''' </summary>
    NONE '- Not in use and May not use for Alarm settings
    '- Global Alarm Variable
    GLOBAL_DELAY
    ALARM_REMINDER
    '------------------------------------------
    '-Sensor Limit
    HEADEAR_SENSOR_ALARM
    SENS_LOW_TEMP_LIMIT
    SENS_HIGH_TEMP_LIMIT
    '-Sensor Different (average vs Sensor)
    SENS_LOW_ALARM_DIFF
    SENS_HIGH_ALARM_DIFF
    '-------------------------------------------
    '-Auger
    HEADER_ALARM
    ALARM_TEST_BEGIN
    ALARM_TEST_DAY
    ALARM_TEST_SEC

    'Auger Overtime
    HEADER_AUGER_OVERTIME_ALARM
    FEED_OVERFLOW_DELAY_MIN
    FEED_OVERFLOW_RELAY

    'Feeder Overtime
    HEADER_FEEDER_OVERTIME_ALARM
    FEEDER_OVERTIME_DELAY
    FEEDER_OF_DURING_OVERTIME

    '-------------------------------------------
    'Auger Empty
    HEADER_AUGER_EMPTY_ALARM
    AUGER_EMPTY_COND_DETECTION_DELAY
    AUGER_EMPTY_ALARM_THRESHOLD
    '-------------------------------------------
    'Feed-------------------------------------- (Live Collect "SHORTAGE_DELAY" name can not be changed
    HEADER_FEED_ALARMS
    LOW_FEED_BEGIN
    LOW_FEED_END
    LOW_FEED

    'Water
    'Overflow-----------------------------------------
    HEADER_WATER_OVERFLOW_ALARM
    OVERFLOW_LIGHT
    FIRST_DAY_CURVE
    OVERFLOW_AT_FIRST
    LAST_DAY_CURVE
    OVERFLOW_AT_LAST
    OVERFLOW_AT_NIGHT
    OVERFLOW_DELAY
    OVERFLOW_EX_DELAY
    FOGGER_OVERFLOW
    'Shortage--------------------------------------
    HEADER_WATER_SHORTAGE_ALARM
    SHORTAGE_BEGIN
    SHORTAGE_END
    SHORTAGE_LIGHT_OFF
    SHORTAGE
    SHORTAGE_PERIOD
    SHORTAGE_DELAY
    '-------------------------------------------
    'Scale Alarm
    HEADER_BIRD_SCALE_ALARM
    SCALES_ALARM_FROM
    SCALES_ALARM_TO
    '-------------------------------------------
    'Aux Alarms
    HEADER_AUX_ALARMS
    DRY_ALARM_RELAY
    DRY_ALARM_DELAY
    'Circuit-Breaker
    HEADER_CIRCUIT_BREAKER_ALARM
    CIRCUIT_TEMP
    'CO2 Sensor
    HEADER_CO2_SENSOR_ALARM
    CO2_SENSOR_ALARM
    HEADER_HUMIDITY_SENSOR_ALARM
    HUM_SENSOR_ALARM
    'WOD
    HEADER_WOD_ALARM
    WOD_ALARM_LIMIT
    WOD_ALARM_SHUTDOWN
    'Egg Counter Alarms
    HEADER_EGG_COUNTER_ALARM
    ''' <summary>
    ''' The egg counter header is 57 and its members take 58 to 61, which puts the implicit ammonia
    ''' header at 62, as in EnumAlarmSettingTableVer5.
    ''' </summary>
    COUNTER_START
    COUNTER_END
    COUNTER_MIN_EGGS
    COUNTER_DELAY
    'Ammonia
    HEADER_AMONIA_SENSOR_ALARM
    AMMONIA_SENSOR_HIGH

    ENDLIST
End Enum

Public Enum AC2000Type As Byte
    ''' <summary>
    ''' Value = 0
    ''' </summary>
    ''' <remarks></remarks>
    BROILER
    ''' <summary>
    ''' Value = 1
    ''' </summary>
    ''' <remarks></remarks>
    BREEDER
    ''' <summary>
    ''' Value = 2
    ''' </summary>
    ''' <remarks></remarks>
    PIGS
End Enum

Public Enum CheckValidErrorCodes As Integer
    ''' <summary>
    ''' Error codes are negative, apart from EC_NoError at 0. Inserting a member in the run
    ''' renumbers those after it and puts the value comments out of step.
    ''' </summary>
    EC_Start = -10000
    EC_EmptyCell '-9999
    EC_NotNumeric '-9998
    EC_NotInRange '-9997
    EC_Negative '-9996
    EC_NotInteger '-9995
    EC_DeviceAssigned '-9994
    EC_NotDefined '-9993
    EC_NoError = 0
End Enum


Public Enum ControllerTableFunctionalityType
    ''' <summary>
    ''' NONE is last, at 3, so an unset field of this type reads Calibration_Table, not NONE.
    ''' </summary>
    Calibration_Table
    Setting_Table
    Calibration_And_Setting
    NONE
End Enum

Public Enum CONFIG_SET
    Save_And_Load
    Main_Screen
    Main_Screen_Field
    Tables_Colors
    Sms
    Control
    Collect
    Collect_Tables
    Font
    Globals
    Columns_width
End Enum



Public Enum CONTROLLERS_MAIN_SCREEN_TYPES
    ''' <summary>
    ''' These numbers do not follow ControllerType: PLATINUM_PRO is 2 here and 20 there, so convert
    ''' by name.
    ''' </summary>
    AC2000
    PLATINUM_2_23
    PLATINUM_PRO
    PLATINUM_2_82
    PLATINUM_PIGS
    SMART
    RFS6
    RSC2BRE
    RSC2BRO
End Enum
Public Enum CARD_KIND As Byte
    ''' <summary>
    ''' This enum is Byte-sized, but CardID.CardKind is a Short, so a kind widens when stored there.
    ''' </summary>
    NONE_CARD = 0
    ANALOG_IN_CARD
    DIGITAL_IN_CARD
    ANALOG_OUT_CARD
    SCALE_CARD
    PRESSURE_CARD
    ALARM_CARD
    RELAY_CARD
    VIRTUAL_CARD
    RDT5_CARD
    RLED_CARD 'Velvono Lighting Driver
    ''' <summary>
    ''' END_OF_CARDS is 11, one above RLED_CARD, so real kinds run from 0 to 10 below it.
    ''' </summary>
    END_OF_CARDS
End Enum
Public Enum Column_Special_Presentation
    DateColumn
    TextColumn
End Enum
Public Enum EXIST_STATUS As Byte
    NOT_EXIST = 0
    EXIST = 1
End Enum


Public Enum DataGridViewEvents
    CellClick
    CellEnter
    CellEndEdit
End Enum
Public Enum CountdownEventsID
    NONE
    AutoCollectStart
    AutoCollectTurnOffFinishedMessage
    ApplicationShutdown
    ShowAlarms
    ShowReminder
    LoadMainScreen
    UpdateMainScreenGrid
    ShowUserMessage
    HideUserMessage
    UpdateMainScreenAlarm
    UpdateStatusBar
    UpdateCOMStatus
    EnterLostConnectionToSiteMode
    HouseLost
    LeaveLostConnectionToSiteMode
    OpenConnectionForm
    MainScreenBlinker
    UpdateMainScreenUIControls
    CollectSiloEvents
    CloseAlarmBotton
End Enum
Public Enum DataDirection
    DATA_TO_CONTROLLER
    DATA_TO_PC
End Enum

Public Enum ConnectionStatus
    ''' <summary>
    ''' NONE is last, at 3, so an unset field of this type reads OFFLINE, not NONE.
    ''' </summary>
    OFFLINE
    CONNECTED
    DISCONNECTED
    NONE
End Enum

Public Enum ActiveFeedBin As Byte
    ''' <summary>
    ''' ALL is 0, so F_BINn has the value n.
    ''' </summary>
    ALL
    F_BIN1
    F_BIN2
    F_BIN3
    F_BIN4
End Enum
