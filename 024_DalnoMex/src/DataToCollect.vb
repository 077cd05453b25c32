''' <summary>
''' Three collect targets; an unset value is 0, MainScreen, because None is 2.
''' </summary>
Public Enum DataToCollect
    MainScreen
    SiloEvents
    None
End Enum
