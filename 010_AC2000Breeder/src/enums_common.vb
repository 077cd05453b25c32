''' <summary>
''' Selector enums for eggs or hatches, bird sex, and daily versus total.
''' </summary>
Public Enum EggOrHatch

    Eggs = 0
    Hatches = 1

End Enum
Public Enum BirdSex As Integer

    Male = 0
    Female = 1

End Enum
Public Enum DailyOrTotal

    TOTAL = 0
    DAILY = 1

End Enum
