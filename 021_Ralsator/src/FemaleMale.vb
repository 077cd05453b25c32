''' <summary>
''' Two members with default numbering: Male is 0 and Female is 1.
''' </summary>
Public Enum FemaleMale
    Male
    Female

End Enum
