''' <summary>
''' Skin ids 0 to 3: VELVONO_SKIN is 0, JALBERA_SKIN 1, FarmNet 2 and tablesUpgrade 3.
''' </summary>
Public Enum SKINS As Byte
    VELVONO_SKIN = 0
    JALBERA_SKIN = 1
    FarmNet
    tablesUpgrade
End Enum
