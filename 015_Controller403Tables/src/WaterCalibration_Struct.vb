''' <summary>
''' Six Single calibration values: Water_1 to Water_4, Cool and Fogger.
''' </summary>
Structure WaterCalibration_Struct
    Public Water_1 As Single
    Public Water_2 As Single
    Public Water_3 As Single
    Public Water_4 As Single
    Public Cool As Single
    Public Fogger As Single
End Structure
