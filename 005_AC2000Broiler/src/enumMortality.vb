''' <summary>
''' Mortality, Culled and Total as 0, 1 and 2; MortalityTypesNew repeats them.
''' </summary>
Public Enum MortalityTypes
    Mortality
    Culled
    Total
End Enum
Public Enum MortalityTypesNew
    Mortality
    Culled
    Total
End Enum
