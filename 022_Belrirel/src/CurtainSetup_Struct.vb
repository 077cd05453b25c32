''' <summary>
''' Plain value record holding two Int16 fields and nothing else at all.
''' </summary>
Structure CurtainSetup_Struct
    Dim Curtain_Open As Int16
    Dim Curtain_Close As Int16

End Structure
