''' <summary>
''' Enums whose numeric values index offset arrays and image lists elsewhere.
''' </summary>
Public Enum SHIFT_CONTROLS
    SHIFT_RIGHT = 0
    SHIFT_LEFT = 1
End Enum
Public Enum SWITCH_STATE
    SwitchUp = 0
    SwitchCenter = 1
    SwitchDown = 2
End Enum
Public Enum Style
    Standard = 0
    Popup = 1
End Enum
