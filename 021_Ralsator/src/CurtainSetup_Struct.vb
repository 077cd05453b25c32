''' <summary>
''' Two Short fields, Curtain_Open and Curtain_Close, kept as one record.
''' </summary>
Friend Structure CurtainSetup_Struct
    Public Curtain_Open As Short
    Public Curtain_Close As Short
End Structure
