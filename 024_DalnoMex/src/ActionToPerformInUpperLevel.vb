''' <summary>
''' None is 0, so an unset field of this type means no action.
''' </summary>
Public Enum ActionToPerformInUpperLevel
    None
    ShowCalender
    UpdateGrid
End Enum
