''' <summary>
''' All values are explicit, 0 to 4.
''' </summary>
Public Enum SendToAllOptions As Integer
    DenySendToAll = 0
    CheckSetup = 1
    CheckRelays = 2
    CheckProcesor = 3
    SendToAll = 4
End Enum
