''' <summary>
''' Names connection states and consumer-facing events; the first four events share TransportEvents'
''' numbering, 0 to 3.
''' </summary>
Public Enum CommunicationStatus
    Connecting
    Connected
    Receiving
    Tansmiting
    Disconnecting
    Disconnected
    Idle
End Enum

Public Enum CommunicationEvents
    ConnectionProcessComplete
    DisonnectionProcessComplete
    RequestToDisconnectCommunication
    CennectionShutDown
    InvalidConnectionSetup
End Enum
