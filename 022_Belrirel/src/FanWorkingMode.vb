''' <summary>
''' Integer enum of four modes numbered 0 to 3, so a default value is None.
''' </summary>
Enum FanWorkingMode As Integer
    None        ' 16.04.07
    Continues
    Cycle
    Rotate
End Enum
