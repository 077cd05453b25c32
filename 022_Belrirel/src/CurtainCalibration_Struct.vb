''' <summary>
''' Plain value record of two Int16 fields, open then close, nothing more.
''' </summary>
Structure CurtainCalibration_Struct
    Dim open As Int16
    Dim close As Int16
End Structure
