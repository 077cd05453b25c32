''' <summary>
''' Relays assigns a byte code to each relay function, grouped by device kind: heaters, fans,
''' cooling, curtains, water lines and others. AnalogOutput lists the analog output functions.
''' </summary>
Public Enum Relays As Byte

    NONE = 0

    HEAT1 = 1
    HEAT2 = 2
    HEAT3 = 3
    HEAT4 = 4
    HEAT5 = 5
    HEAT6 = 6

    TUN_FAN1 = 7
    TUN_FAN2 = 8
    TUN_FAN3 = 9
    TUN_FAN4 = 10
    TUN_FAN5 = 11
    TUN_FAN6 = 12
    TUN_FAN7 = 13
    TUN_FAN8 = 14

    EXH_FAN1 = 15
    EXH_FAN2 = 16
    EXH_FAN3 = 17
    EXH_FAN4 = 18
    EXH_FAN5 = 19
    EXH_FAN6 = 20
    EXH_FAN7 = 21
    EXH_FAN8 = 22
    EXH_FAN9 = 23
    EXH_FAN10 = 24

    STIRFAN1 = 25
    STIRFAN2 = 26
    STIRFAN3 = 27
    STIRFAN4 = 28
    STIRFAN5 = 29
    STIRFAN6 = 30
    STIRFAN7 = 31
    ' High Power Addition
    STIRFAN8 = 32
    STIRFAN9 = 33
    STIRFAN10 = 34
    STIRFAN11 = 35
    STIRFAN12 = 36
    STIRFAN13 = 37
    STIRFAN14 = 38
    STIRFAN15 = 39

    COOL1 = 40
    COOL2 = 41
    COOL3 = 42
    COOL4 = 43

    COOL_PAD1 = 44
    COOL_PAD2 = 45
    COOL_PAD3 = 46
    COOL_PAD4 = 47

    FOGGER1 = 48
    FOGGER2 = 49
    FOGGER3 = 50
    FOGGER4 = 51

    CURT1_Op = 52
    CURT1_Cl = 53
    CURT2_Op = 54
    CURT2_Cl = 55
    CURT3_Op = 56
    CURT3_CL = 57
    CURT4_OP = 58
    CURT4_CL = 59

    EXT_SYS1 = 60
    EXT_SYS2 = 61
    EXT_SYS3 = 62
    EXT_SYS4 = 63

    TUNNEL_OP = 64
    TUNNEL_CL = 65
    INLET_OP = 66
    INLET_CL = 67

    FEEDER = 68
    LIGHT = 69

    AUGER1 = 70
    AUGER2 = 71

    ALARM_NC = 72

    WATER_MAIN = 73
    WATER_BYPASS = 74
    WATER_LINE1 = 75
    WATER_LINE2 = 76
    WATER_LINE3 = 77
    WATER_LINE4 = 78
    WATER_LINE5 = 79
    WATER_LINE6 = 80
    WATER_LINE7 = 81
    WATER_LINE8 = 82
    WATER_LINE9 = 83
    WATER_LINE10 = 84

    ''' <summary>
    ''' Only the first and the fortieth AS relays are named here. The codes between 85 and 162 have
    ''' no named member and are reached by converting a Byte to Relays.
    ''' </summary>
    AS_RELAY_1 = 85
    AS_RELAY_40 = 162

End Enum

''' <summary>
''' Unlike Relays, this enum is stored as Integer, with 0 meaning that no function is assigned.
''' </summary>
Public Enum AnalogOutput As Integer

    None = 0

    VariableFan = 1
    Light = 2

End Enum
