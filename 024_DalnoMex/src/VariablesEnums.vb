Public Enum ValidationLevel As Integer
    ContainsAtLeastOneTable
    ContainsSepecificTable
End Enum


''' <summary>
''' Starts at 1, so a default 0 value names no folder.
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
''' Only 2 to 9 and 255 are named; each V model is the odd value after its base model.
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
End Enum

Public Enum VersionPart As Integer
    ControllerMajor
    ControllerMinor
    ControllerRevision
    CommunicationMajor
    CommunicationMinor
    CommunicationRevision
End Enum

''' <summary>
''' System and MasterDB are both 0, and Program and TableDB are both 1, so turning 0 or 1 into a
''' name may give either.
''' </summary>
Public Enum SignatureType As Integer
    System
    Program
    MasterDB = 0
    TableDB = 1
    DeviceMap = 2
    NONE = 3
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


Public Enum TypeOfIO As Byte
    Input
    Output
    NONE
End Enum

''' <summary>
''' Daily takes 0, so Sunday is 1, unlike DayOfWeek where Sunday is 0.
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
End Enum

Public Enum VentMode As Byte
    PRECISION
    STANDARD
End Enum

Public Enum ZoneInletOperationMode As Byte
    PRESSURE
    POSITION
End Enum

Public Enum VarHeatMode As Byte
    PROPORTIONAL
    LINEAR
End Enum

''' <summary>
''' Numbered from 0 by position, e.g. ExsFan1 = 20, Heat1 = 41, Flush = 105; inserting a member
''' shifts every later value.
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
End Enum
