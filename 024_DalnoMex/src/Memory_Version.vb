''' <summary>
''' Each value equals the number in its name, 1 to 30; NONE is a zeroed Memory_Version.
''' </summary>
Public Enum Memory_Version As Integer
    NONE = 0
    VER1 = 1
    VER2
    VER3
    VER4
    VER5
    VER6
    VER7
    VER8
    VER9
    VER10
    VER11
    VER12
    VER13
    VER14
    VER15
    VER16
    VER17
    VER18
    VER19
    VER20
    VER21
    VER22
    VER23
    VER24
    VER25
    VER26
    VER27
    VER28
    VER29
    VER30
    ''' <summary>
    ''' Names from here on count up from 31 (cBelow230) to 49 (V3_22), so their values don't match
    ''' the digits in their names; for example, V1_18 is 45, not 18.
    ''' </summary>
    cBelow230
    Celera_B1
    Celera_B6
    Celera_B7_To_Current
    connon
    Core_2016
    eAC2000_Platinum_3_18
    eAC2000_Platinum_3_19
    eAC2000_Platinum_3_20
    eAC2000_Platinum_3_21
    Maxi_V18
    memory_version_mr_144_electra_vent_131012
    memory_version_mr_159_electra_vent_cloce
    SMART_8_Non_Standard_Fans
    V1_18
    V3_12
    V3_13
    V3_15
    V3_22
    ''' <summary>
    ''' Each MEMORY_VERSION_n name and V19 equals VERn, so it compares equal to its number;
    ''' Memory_Version_22_0 is also 22.
    ''' </summary>
    MEMORY_VERSION_0 = NONE
    MEMORY_VERSION_3 = VER3
    MEMORY_VERSION_4 = VER4
    MEMORY_VERSION_5 = VER5
    MEMORY_VERSION_6 = VER6
    MEMORY_VERSION_7 = VER7
    MEMORY_VERSION_8 = VER8
    MEMORY_VERSION_11 = VER11
    MEMORY_VERSION_15 = VER15
    MEMORY_VERSION_16 = VER16
    MEMORY_VERSION_17 = VER17
    MEMORY_VERSION_18 = VER18
    MEMORY_VERSION_19 = VER19
    V19 = VER19
    MEMORY_VERSION_20 = VER20
    MEMORY_VERSION_21 = VER21
    MEMORY_VERSION_22 = VER22
    Memory_Version_22_0 = VER22
    MEMORY_VERSION_23 = VER23
End Enum
