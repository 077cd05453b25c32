''' <summary>
''' Two ventilation modes: MinimumVent as 0 and Tunnel as 1.
''' </summary>
Public Enum Vent_Mode
    MinimumVent
    Tunnel
End Enum
