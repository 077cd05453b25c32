Imports System.IO
Imports System.IO.Ports
Imports Communication
Imports DalnoMex

''' <summary>
''' The table tests' connection: CommunicationManager over Internet to a started controller
''' stand-in on loopback, as clsSite creates and connects it.
''' </summary>
Public Module StandInConnection
    Public Function ConnectedToStandIn(standIn As ControllerStandIn.StandIn, eventManager As clsEventsManager, folder As String) As CommunicationManager
        Dim eErrorCode As CommunicationErrorCodes
        Dim communication As New CommunicationManager(Protocols.VelvonoNetProtocol, TransportersType.Internet, 3000,
            Sub(Result) Return, Nothing, Sub(Result) Return, eventManager, folder & Path.DirectorySeparatorChar,
            "", "", "", eErrorCode, Nothing, 255, 90000, "COM1", 9600, Handshake.None, "", 1024, "", "", "")
        communication.Connect(90000, "COM1", 9600, Handshake.None, "", "", 1024, "", "", "127.0.0.1", "", standIn.Port)
        Return communication
    End Function
End Module
