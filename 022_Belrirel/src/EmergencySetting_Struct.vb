''' <summary>
''' Plain value record of two Int16 fields followed by one Single.
''' </summary>
Structure EmergencySetting_Struct
    Dim Day As Int16
    Dim Operation As Int16
    Dim Diff As Single
End Structure
