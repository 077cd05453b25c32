''' <summary>
''' Icon choices 0 to 5, with a zeroed value selecting Offline_icon.
''' </summary>
Public Enum NetworkStateIcons As Integer
    Offline_icon
    Transmiting_icon
    Error_icon
    Connected_icon
    Reciving_icon
    Disconnected_icon
End Enum
