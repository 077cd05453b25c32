''' <summary>
''' Enumerations for controller models, signature and version parts, IO kinds, weekdays, fan, vent
''' and heat modes and vision item numbers, among others. A member with no initializer takes the
''' previous member's value plus one, so in most of these types the order of the lines fixes the
''' numbers. Many members are aliases of another member's value: parsing either name gives the same
''' number, and once stored the two cannot be told apart. The Byte-backed types must keep every
''' value within 0 to 255.
''' </summary>
Public Enum ValidationLevel As Integer
    ContainsAtLeastOneTable
    ContainsSepecificTable
End Enum


''' <summary>
''' Numbering starts at 1, so the default value 0 has no name here.
''' </summary>
Public Enum SkinFolders As Integer
    Velvono = 1
    Jalbera = 2
    CommonIcons = 3
    CommonImages = 4
    CommonAudio = 5
    CommonCursors = 6
End Enum

''' <summary>
''' No member is 0 or 1, so a default SmartType has no name. NONE takes 255, the top of the Byte
''' range.
''' </summary>
Public Enum SmartType As Byte
    Controller_Smart_4C = 2
    Controller_Smart_4CV = 3
    Controller_Smart_6C = 4
    Controller_Smart_6CV = 5
    Controller_Smart_8C = 6
    Controller_Smart_8CV = 7
    Controller_Smart_10D = 8
    Controller_Smart_10DV = 9
    NONE = 255
    ''' <summary>
    ''' The explicit 10 restarts the count after NONE, since 256 would not fit a Byte. The members
    ''' that follow run from 11 up to Smart288Bat at 47.
    ''' </summary>
    _300 = 10
    _3TriacNewFW
    _4Before30NoOilLevelFW
    Basic
    ClassicSmart
    Default_Ori_CO2
    Default_Ori_NoPID
    Default_Ori_NoPID_Without_CO2
    Default_Ori_Standart_
    Eco_0_10_VOLT_HRV
    ECONOMIZER
    Elleren_Quavovel_Generator
    EVAPORATIVE_COOLING
    eVERTICAL_APOLLO7_SINGLE_TRIAC
    eVERTICAL_IMPULSE_3ANALOG
    eVERTICAL_SUPRA
    Hexadron2
    Hexadron2_Industry
    Humidity
    IPM_NATURAL
    Irrigation
    Irrigation_2_Green_houses
    Irrigation_C1
    Irrigation_Truss
    MIXED_VENT
    P_1S_MV
    P_311
    P_321
    Semi_Traditional_
    Semi_Traditional_New
    Semi_Traditional_NewWithoutTriac
    Semi_Traditional_Old
    Semi_Traditional_OldWithoutTriac
    Smart128
    Smart128TriFan
    Smart256
    Smart256TriX
    Smart288Bat
    ''' <summary>
    ''' Smart4 and Smart4G5 reuse the controller values 2 and 6 instead of continuing from 47.
    ''' </summary>
    Smart4 = Controller_Smart_4C
    Smart4G5 = Controller_Smart_8C
    ''' <summary>
    ''' Without the explicit 50, this member would follow Smart4G5's 6 to 7, which is already
    ''' Controller_Smart_8CV. Values 48 and 49 stay unnamed, and Smart4PLC becomes 51.
    ''' </summary>
    Smart4G5S4 = 50
    Smart4PLC
    Smart4S4 = Controller_Smart_10D
    ''' <summary>
    ''' In the same way, 53 keeps Smart5 from following Smart4S4's 8 to 9, which is
    ''' Controller_Smart_10DV. Value 52 stays unnamed, and the run goes on from Smart64 at 54 to
    ''' VISTA_TRIO at 78.
    ''' </summary>
    Smart5 = 53
    Smart64
    Smart64Bat
    Smart64Plus
    Smart64Torino
    Smart64TriX
    Smart64TriXv
    Smart64Tunnel
    Smart64x
    Smart_4
    Smart_8
    SmartEdul
    SmartEvo
    traditional
    TRIPLE_VENT
    tunnel
    tunnel_1_5
    tunnel_with_Drill
    VENTILATION
    VISTA_CWH
    VISTA_DGV
    VISTA_EWH
    VISTA_EWH_FS
    VISTA_FRV
    VISTA_HRV
    VISTA_TRIO
    SmartCool = Controller_Smart_4C
    SmartCool_V = Controller_Smart_4CV
    SmartDX = Controller_Smart_6C
    SmartDX_V = Controller_Smart_6CV
    SmartViewA = Controller_Smart_8C
    SmartViewA_V = Controller_Smart_8CV
    VSDV = Controller_Smart_10D
    VSDV_V = Controller_Smart_10DV
End Enum

Public Enum VersionPart As Integer
    ControllerMajor
    ControllerMinor
    ControllerRevision
    CommunicationMajor
    CommunicationMinor
    CommunicationRevision
End Enum

Public Enum SignatureType As Integer
    System
    Program
    ''' <summary>
    ''' Setting MasterDB to 0 restarts the count. MasterDB and TableDB therefore share 0 and 1 with
    ''' System and Program, DeviceMap is 2, NONE is 3 and All follows at 4.
    ''' </summary>
    MasterDB = 0
    TableDB = 1
    DeviceMap = 2
    NONE = 3
    All
    MASER = MasterDB
    TABLE = Program
    ''' <summary>
    ''' The controller's signature table holds three signatures in this order (cSignature): the
    ''' hardware (System), the program and the IO map (DeviceMap). The names below are those three.
    ''' </summary>
    HardwareMapSignature = System
    Type1Signature = System
    PlatinumPro = Program
    Type2Signature = Program
    IOMAP = DeviceMap
    IOMapSignature = DeviceMap
    VersionNumber = DeviceMap
End Enum

Public Enum Time_Part As Integer
    Hour
    Minute
    Seconds
End Enum

Public Enum WeatherStationStatus As Byte
    TRANSMIT
    TRANMIT_IN_PROCESS
    TRANSMIT_DONE
End Enum


''' <summary>
''' Values run in declaration order from Input at 0 to Virtual at 29 and TYPE_OUTPUT at 30. The
''' aliases below add no new numbers.
''' </summary>
Public Enum TypeOfIO As Byte
    Input
    Output
    NONE
    AirOutput
    ALL_TYPES_OF_IO
    Analog
    AnalogInput
    BIN_VALUE
    DeviceOutput
    Digital
    Digital_Output
    Digital_Outputs
    DigitalOutput
    DOutType
    GetInputs
    IN_OUT
    LEVEL_DEVICE
    NC
    Read
    Regular
    RelativeControl
    Relay_card
    Relays
    Relays_Power
    SENSOR
    T_AI
    T_AO
    T_DI
    T_DO
    Virtual
    ''' <summary>
    ''' The Temperature group of Temp Definition's sensor columns (TempDefinitionBase): a name of its
    ''' own, which the devices groups manager looks up among all groups, as SENSOR.
    ''' </summary>
    TYPE_OUTPUT
    ''' <summary>
    ''' IN is a reserved word in Visual Basic, so the name needs brackets; its value is Input's 0.
    ''' </summary>
    [IN] = Input
    InputOnly = Input
    OUT = Output
    OUTPUT_TYPE = Output
    Outputs = Output
    OutputDevices = Output
    NotAssigned = NONE
    ''' <summary>
    ''' AllIO shares 5 with Analog, not 4 with ALL_TYPES_OF_IO, so a value of 5 reads as either
    ''' Analog or AllIO.
    ''' </summary>
    AllIO = Analog
    Relay = Output
End Enum

''' <summary>
''' Daily is 0 and Sunday to Saturday are 1 to 7, one above System.DayOfWeek, where Sunday is 0.
''' Converting from DayOfWeek needs plus 1, so DayOfWeek Monday (1) becomes 2 here.
''' </summary>
Public Enum WeekDays As Byte
    Daily
    Sunday
    Monday
    Tuesday
    Wednesday
    Thursday
    Friday
    Saturday

End Enum

Public Enum VAR_FAN_BY As Byte
    Cycle
    Speed
    BY_VENT_BAND
    Intake_By_Two_Points
    Var_Speed = Speed
End Enum

Public Enum VentMode As Byte
    PRECISION
    STANDARD
    Attic
    Auto
    Brood_Non_Brood
    CURTAIN
    CurtainMode
    eBiLevel
    eNaturalVent
    FanCycleVent
    FirstAndSecondVent
    Hybrid
    Linear
    Manual
    Minimum
    MINIMUM_VENTILATION
    MultiVent
    Natural_Vent
    Negative
    NEW_VENT
    No_Vent
    Normal
    On_Off_Only
    PCI
    Position
    Positive
    PRESSURE_MODE
    Relay
    Sealed
    Side_Vent
    SingleVent
    Summer
    Table_56
    Temperature_Compensated_Time
    TrueEnv
    TUNNELMODE
    TunnelVentMode
    vent_heater_cooler
    VENT_MODE_4_FANS
    Vent_Natural
    vent_only
    VentMode_tunnel
    Etanering
    wall
    PRECISION_VENT = PRECISION
    PrecisionMode = PRECISION
    PrecisionVentilation = PRECISION
    ''' <summary>
    ''' PRESSURE is 0, the same as PRECISION. PRESSURE_MODE is the separate value 26.
    ''' </summary>
    PRESSURE = PRECISION
    PUSH_PULL = PRECISION
    Standard_Mode = STANDARD
    Standard_Vent = STANDARD
    StandardMode = STANDARD
    STD_VENT = STANDARD
End Enum

Public Enum ZoneInletOperationMode As Byte
    PRESSURE
    POSITION
    Parallel
    UseZoneOperationMode
End Enum

Public Enum VarHeatMode As Byte
    PROPORTIONAL
    LINEAR
    FixOutputTemp
    Normal
    Output
    Speed
    Temperature_Diif
    Variable = PROPORTIONAL
End Enum

''' <summary>
''' The AC2000 vision's items. The loops fix each range's size: 15 fans from FREE_COOL_FAN, 14
''' heaters (6 heaters and 8 radiant) from HEATER_GAS1 to NOTUSED_51_46, 4 curtains from
''' RIGHT_CURTAIN_CLOSE_LEFT_CLOSE_FRONT_OPEN_REAR_CLOSE; the other numbers are placed around them.
''' </summary>
Public Enum AC_VISION_ITEMS As Integer
    ''' <summary>
    ''' Every member has an explicit value, so reordering the lines changes no number. Numbers 9 to
    ''' 22 have no names.
    ''' </summary>
    OUTSIDE_TEMP = 0
    OUTSIDE_HUM = 1
    STATIC_PRESSURE = 2
    DIFF_PRESSURE = 3
    CO2 = 4
    INSIDE_HUM = 5
    INSIDE_TEMP = 6
    WIND_CHILL = 7
    EXTRA_SYSTEM_ON = 8
    FREE_COOL_FAN = 23
    ''' <summary>
    ''' FLOOR_FAN_2 at 37 is the fifteenth value counted from 23, since 23 plus 14 is 37.
    ''' </summary>
    FLOOR_FAN_2 = 37
    HEATER_GAS1 = 38
    HEATER_ELC1 = 43
    NOTUSED_51_46 = 51
    RIGHT_CURTAIN_CLOSE_LEFT_CLOSE_FRONT_OPEN_REAR_CLOSE = 52
    ''' <summary>
    ''' CURTAIN_FRONT_REAR at 55 is the fourth value counted from 52, so 53 and 54 have no names.
    ''' </summary>
    CURTAIN_FRONT_REAR = 55
    CURTAIN_LEFT_FRONT = 56
    CURTAIN_RIGHT_FRONT = 57
    LIGHT_BULB_STATUS = 58
    SILO_INVENTORY = 59
    SPEED = 60
    ALARM_STATUS = 61
End Enum

''' <summary>
''' A relay item's status on the vision: on is 1, as the 2.23 controller class writes it.
''' </summary>
Public Enum VisionRelayStatusCode
    off = 0
    ''' <summary>
    ''' On is a reserved word in Visual Basic, hence the brackets.
    ''' </summary>
    [on] = 1
End Enum

''' <summary>
''' No member has an explicit value, so each member's value is its position counted from 0. TunFan1
''' to TunFan20 are 0 to 19, and ExsFan1 is 20, so ExsFanN is 19 plus N. Inserting a member
''' renumbers every later one.
''' </summary>
Public Enum VISION_ITEMS As Integer
    TunFan1
    TunFan2
    TunFan3
    TunFan4
    TunFan5
    TunFan6
    TunFan7
    TunFan8
    TunFan9
    TunFan10
    TunFan11
    TunFan12
    TunFan13
    TunFan14
    TunFan15
    TunFan16
    TunFan17
    TunFan18
    TunFan19
    TunFan20
    ExsFan1
    ExsFan2
    ExsFan3
    ExsFan4
    ExsFan5
    ExsFan6
    ExsFan7
    ExsFan8
    ExsFan9
    ExsFan10
    ExsFan11
    ExsFan12
    ExsFan13
    ExsFan14
    ExsFan15
    ExsFan16
    ExsFan17
    ExsFan18
    ExsFan19
    ExsFan20
    StirFan
    Heat1
    Heat2
    Heat3
    Heat4
    Heat5
    Heat6
    Heat7
    Heat8
    Heat9
    Heat10
    Heat11
    Heat12
    Heat13
    Heat14
    Heat15
    Heat16
    Fogger1
    Fogger2
    Fogger3
    Fogger4
    RadHeat1
    RadHeat2
    CoolPad1
    CoolPad2
    ''' <summary>
    ''' Curtain1 is 65, so CurtainN is 64 plus N, up to Curtain12 at 76.
    ''' </summary>
    Curtain1
    Curtain2
    Curtain3
    Curtain4
    Curtain5
    Curtain6
    Curtain7
    Curtain8
    Curtain9
    Curtain10
    Curtain11
    Curtain12
    TunCurtain1
    TunCurtain2
    Inlet1
    Inlet2
    Feed
    Water
    weight_f
    weight_m
    Silo1
    Silo2
    Silo3
    Alarm
    WindDir
    WindSpeed
    InTemp
    OutTemp
    InHum
    OutHum
    Press
    WindChill
    TargetPress
    TargetTemp
    Light1
    Light2
    Light3
    Light4
    Light5
    Light6
    Flush
    Active_Fan
    AnalogInputReading1
    AnalogInputReading2
    AnalogInputReading3
    AnalogInputReading4
    average_temp
    battery_1
    battery_2
    battery_3
    battery_4
    breeder_max_heat
    breeder_max_heat_15sec
    CO2_set_point
    CO2_value
    CO2Heat
    cooling_1
    DEFROST_STATUS_1_2
    DEFROST_STATUS_3_4
    Dehumidifier_run
    ErrorExists
    Fan1
    Fan21
    fan_1
    fan_1_run_time
    fan_1_speed
    heaters
    HouseReferenceTemperature
    HouseStatus
    humidity
    humidity_set_point
    HUMIDITY_STATUS_5_6
    Inlet
    Light1OnOffFlag
    light_1_status
    lights_relay_1
    max_air_temperature
    mini_air_temperature
    Natural1
    Natural2
    Natural3
    Natural4
    OtherAnalogReading1
    OtherAnalogReading2
    OtherAnalogReading3
    OtherAnalogReading5
    OtherAnalogReading6
    OtherPressureReference
    OtherWindDirection
    OtherWindSpeed
    out_side_humidity_sensor_1
    out_side_temp_sensor_1
    Outlet
    outside_avg
    outside_humidity
    OutsideTemperature
    PadCooling
    SensorsCurtainPressure1
    SensorsHumidity1
    SensorsHumidity2
    set_point_temp
    snow
    StirFanProgram
    Tunnel
    Tunnel1
    ventilation_active_opening_percent
    ventilation_differential_temperature
    ventilation_requested_opening_percent
    ventilation_timer_off
    ventilation_timer_on
    VentilationStatus
    window_control
End Enum
