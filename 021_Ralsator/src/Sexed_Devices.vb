''' <summary>
''' Three members numbered 0 to 2, with Average after the two scales.
''' </summary>
Public Enum Sexed_Devices
    Scale_1
    Scale_2
    Average
End Enum
