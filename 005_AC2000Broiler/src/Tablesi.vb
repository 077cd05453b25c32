''' <summary>
''' Command numbers of the AC2000 tables. The numbers the table classes set themselves are listed
''' under their names; Control_Temperature and Control_MinMaxLevel fill the gaps of the control
''' tables (12 humidity, 13 cooling, 14 light, 16 growth day, 17 feeding); the tables that FarmNet
''' opens and no class numbered take free numbers of the same ranges (calibration beside 27/28/33,
''' histories beside 62/63/75).
''' </summary>
Public Enum Tablesi As Short
    Version = 1
    CommSetting = 2
    ManagementAlarmReset = 3
    Control_Temperature = 11
    Control_Humidity = 12
    Control_Cooling = 13
    Control_Lighting = 14
    Control_MinMaxLevel = 15
    ManagementGrowthDay = 16
    Control_Feeding = 17
    Configuration = 18
    InstVentLevels = 19
    InstCurtainLevel = 20
    InstRelayLayout = 21
    InstSensorLayout = 22
    InstSystemVariables = 23
    InitiatePoultry = 24
    ManagementFlockNumber = 25
    Control_Pressure = 26
    CalibrationWaterPulseRatio = 27
    CalibrationFeedPulseRatio = 28
    CurveFemale = 29
    Calibration_Temperature = 30
    ManagementAlarmTest = 31
    CurveMale = 32
    CalibrationScalesFactor = 33
    Calibration_Humidity = 34
    Calibration_CO2 = 35
    Control_ExtraSystems = 36
    Control_Foggers = 38
    WindChill = 39
    History_Temperature = 40
    History_Humidity = 41
    History_HumidityCO2 = 42
    History_Water = 43
    History_Feed = 44
    History_Heater1 = 45
    History_Heater2 = 46
    History_Heater3 = 47
    History_Heater4 = 48
    History_Heater5 = 49
    MainScreen = 50
    CalibrationScalesRef = 51
    ManagementTime = 52
    ManagementNewFlock = 53
    ManagementFeedInventory = 54
    TestTemperature = 55
    RelaysStatus = 56
    History_Heater6 = 57
    History_Scale = 58
    WaterPulse = 59
    TestPulse = 60
    History_Alarm = 62
    History_Last24 = 63
    TestAnalogInput = 64
    TestDigitalInput = 65
    History_Mortality = 68
    Vision = 70
    TestScales = 74
    History_ScaleVer8_13 = 75
    Last100Weights = 76
    WeightPointer = 78
End Enum

''' <summary>
''' AC2000 controller types the tables tell apart by number (the ControllerType preference):
''' ACB4 (2) and ACB5 (8, the HP board), as InstSensorLayout tests them.
''' </summary>
Public Enum ControllerTypeEnum As Short
    ACB4 = 2
    ACB5 = 8
End Enum
