''' <summary>
''' Sequential options 0 to 8 rather than flags: DenySendToAll and NONE are 0, SendToAll and ALL are
''' 4, and TRANSMIT_ALL_BUT_SETUP is 8.
''' </summary>
Public Enum SendToAllOptions As Integer
    DenySendToAll = 0
    CheckSetup = 1
    CheckRelays = 2
    CheckProcesor = 3
    SendToAll = 4
    PressureRange
    TransferTable
    TRANSMIT_ALL_BUT_RELAYS
    TRANSMIT_ALL_BUT_SETUP
    ALL = SendToAll
    SendToAllUnit = SendToAll
    NONE = DenySendToAll
    Relays = CheckRelays
    TABLE_RELAYS = CheckRelays
    Setups = CheckSetup
    TABLE_SETUP = CheckSetup
End Enum
