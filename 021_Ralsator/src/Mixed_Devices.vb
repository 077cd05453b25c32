''' <summary>
''' Numbered 0 to 4, with Average last at 4.
''' </summary>
Public Enum Mixed_Devices
    Female_1
    Male_1
    Female_2
    Male_2
    Average
End Enum
