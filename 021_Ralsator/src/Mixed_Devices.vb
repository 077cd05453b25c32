''' <summary>
''' Numbered 0 to 4, with Average last at 4.
''' </summary>
Public Enum Mixed_Devices
    Female_1
    Male_1
    Female_2
    Male_2
    Average
    ''' <summary>
    ''' The fifth device, the last one ScaleHistory reads.
    ''' </summary>
    Mixed_5 = Average
End Enum
