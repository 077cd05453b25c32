Imports System.IO
Imports System.IO.Ports
Imports System.Reflection
Imports System.Xml.Linq
Imports Communication
Imports Xunit

''' <summary>
''' CommunicationManager made and connected as clsSite makes it (CreateCommunicationLayer and
''' EstablishConnection), talking to the controller stand-in on a free loopback port.
''' </summary>
Public Class cCommunicationManagerTests
    Implements IDisposable

    ''' <summary>
    ''' Ping, reads and writes address controller 1, the ID in StartStandIn's settings.
    ''' </summary>
    Private Const CONTROLLER_ID As Byte = 1
    Private Const TABLE_COMMAND As Short = 10
    ''' <summary>
    ''' Must equal the Size in StartStandIn's settings.
    ''' </summary>
    Private Const TABLE_SIZE As Integer = 600
    Private Const TABLE_VERSION As Byte = 1

    Private ReadOnly m_strFolder As String = Path.Combine(Path.GetTempPath(), "comm_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly m_objEventManager As New DalnoMex.clsEventsManager
    Private m_objStandIn As ControllerStandIn.StandIn
    Private m_objCommunication As CommunicationManager
    ''' <summary>
    ''' Each connect or disconnect callback appends its Result here, so a test can check how often
    ''' it fired and with what value.
    ''' </summary>
    Private m_listConnectResults As New List(Of Object)
    Private m_listDisconnectResults As New List(Of Object)

    Public Sub New()
        Directory.CreateDirectory(m_strFolder)
    End Sub

    Private Function Folder(ByVal Name As String) As String
        Return Path.Combine(m_strFolder, Name)
    End Function

    ''' <summary>
    ''' One controller with a 600-byte table filled with a known pattern; with Gateway the stand-in
    ''' also answers the request folder.
    ''' </summary>
    Private Sub StartStandIn(Optional ByVal Gateway As Boolean = False)
        Dim Settings = <ControllerStandIn Address="127.0.0.1" Port="0">
                           <Controller ID="1" Type="23" ProtocolVersion="515" SubType="4" BigEndian="false">
                               <Table Command="10" Size="600"/>
                           </Controller>
                       </ControllerStandIn>
        If Gateway Then
            ' These are the same three folders CreateCommunicationLayer passes, so both ends share
            ' the request, complete and dump folders.
            Settings.SetAttributeValue("RequestFolder", Folder("GW_Inbox"))
            Settings.SetAttributeValue("CompleteFolder", Folder("GW_Outbox"))
            Settings.SetAttributeValue("DumpFolder", Folder("GW_Dumped"))
        End If
        m_objStandIn = New ControllerStandIn.StandIn(Settings)
        For i As Integer = 0 To TABLE_SIZE - 1
            ' Byte i is (7i+3) mod 256: byte 0 is 3, byte 1 is 10, byte 36 is 255 and byte 37
            ' wraps to 6.
            m_objStandIn.Controllers(1).Tables(TABLE_COMMAND).Bytes(i) = CByte((i * 7 + 3) Mod 256)
        Next
        m_objStandIn.Start()
    End Sub

    ''' <summary>
    ''' The callbacks append to the result lists; eErrorCode is filled in by the constructor and
    ''' returned so the tests can check NOERROR.
    ''' </summary>
    Private Function CreateCommunicationLayer(ByVal Protocol As Protocols) As CommunicationErrorCodes
        Dim eErrorCode As CommunicationErrorCodes
        m_objCommunication = New CommunicationManager(Protocol, TransportersType.Internet, 3000,
            Sub(Result) m_listConnectResults.Add(Result), Nothing, Sub(Result) m_listDisconnectResults.Add(Result),
            m_objEventManager, m_strFolder & Path.DirectorySeparatorChar,
            Folder("GW_Inbox"), Folder("GW_Outbox"), Folder("GW_Dumped"),
            eErrorCode, Nothing, 255, 90000, "COM1", 9600, Handshake.None, "", 1024, "", "", "")
        Return eErrorCode
    End Function

    Private Sub ConnectOverInternet()
        StartStandIn()
        Assert.Equal(CommunicationErrorCodes.NOERROR, CreateCommunicationLayer(Protocols.VelvonoNetProtocol))
        m_objCommunication.Connect(90000, "COM1", 9600, Handshake.None, "", "", 1024, "", "", "127.0.0.1", "", m_objStandIn.Port)
    End Sub

    <Fact>
    Public Sub ConnectsPingsReadsInBlocksWritesBackAndDisconnects()
        ConnectOverInternet()
        ' The connect callback fired once, with True.
        Assert.Equal(New Object() {True}, m_listConnectResults.ToArray)
        Assert.True(m_objCommunication.ConnectionStatus = BaseTransport.Connection_Status.Connect)

        Dim Version, ControllerType As Integer
        Dim BigEndian As Boolean = True
        Assert.True(m_objCommunication.Ping(CONTROLLER_ID, Version, ControllerType, BigEndian))
        Assert.Equal({515, 23}, {Version, ControllerType})
        Assert.False(BigEndian)

        Dim Assembly As MessageAssembly = m_objCommunication.MessageAssembly
        Dim SizeBuffer(4) As Byte
        ' The size comes after one leading byte: 600 is read as an Int32 from offset 1 of the
        ' 5-byte buffer.
        Assert.True(Assembly.GetCommandSize(SizeBuffer, CONTROLLER_ID, TABLE_COMMAND, 4, TABLE_VERSION))
        Assert.Equal(TABLE_SIZE, BitConverter.ToInt32(SizeBuffer, 1))

        Dim Blocks = Assembly.GetBlocksData(TABLE_SIZE)
        ' The 600 bytes split into blocks of at most 254: 254+254+92=600, at offsets 0, 254 and
        ' 508.
        Assert.Equal({254, 254, 92}, Blocks.Select(Function(b) b.BlockSize).ToArray)
        Dim Table(TABLE_SIZE - 1) As Byte
        For Each Block In Blocks
            ' Dim(BlockSize) makes BlockSize+1 bytes, and the block's data is copied from index 0
            ' of this buffer.
            Dim BlockBuffer(Block.BlockSize) As Byte
            Assert.True(Assembly.ReadMainScreen(BlockBuffer, CONTROLLER_ID, TABLE_COMMAND, CUShort(Block.BlockSize), CUShort(Block.BlockOffset), TABLE_VERSION))
            Array.Copy(BlockBuffer, 0, Table, Block.BlockOffset, Block.BlockSize)
        Next
        Assert.Equal(m_objStandIn.Controllers(1).Tables(TABLE_COMMAND).Bytes, Table)

        ' 92 bytes, the size of the last block, written at offset 508, so the table's last bytes
        ' become 255 down to 164.
        Dim Changed(91) As Byte
        For i As Integer = 0 To Changed.Length - 1
            Changed(i) = CByte(255 - i)
        Next
        ' TransmitMessage is called on the protocol object directly, with no table involved.
        Assert.True(Assembly.ProtocolObj.TransmitMessage(Changed, CONTROLLER_ID, TABLE_COMMAND, CUShort(Changed.Length), 508, TABLE_VERSION))
        Assert.Equal(Changed, m_objStandIn.Controllers(1).Tables(TABLE_COMMAND).Bytes.Skip(508).ToArray)

        m_objCommunication.Disconnect()
        ' Disconnect reports True through its callback and leaves the status at Disconnect.
        Assert.Equal(New Object() {True}, m_listDisconnectResults.ToArray)
        Assert.True(m_objCommunication.ConnectionStatus = BaseTransport.Connection_Status.Disconnect)
    End Sub

    <Fact>
    Public Sub ConnectToAClosedPortReportsTheTransportersErrorAsCommunicationError()
        StartStandIn()
        Dim ClosedPort As Integer = m_objStandIn.Port
        m_objStandIn.Stop()
        CreateCommunicationLayer(Protocols.VelvonoNetProtocol)

        m_objCommunication.Connect(90000, "COM1", 9600, Handshake.None, "", "", 1024, "", "", "127.0.0.1", "", ClosedPort)

        ' A failed connect still calls the connect callback once, with False, and the
        ' transporter's socket-closed code appears as CommunicationError.
        Assert.Equal(New Object() {False}, m_listConnectResults.ToArray)
        Assert.Equal(CommunicationErrorCodes.CE_InternetSocketClose, m_objCommunication.CommunicationError.ErrorCode)
        Assert.True(m_objCommunication.ConnectionStatus = BaseTransport.Connection_Status.Disconnect)
    End Sub

    ''' <summary>
    ''' The Internet transporter's socket, taken before the disconnect that has to close it.
    ''' </summary>
    Private Function TransportSocket() As Net.Sockets.Socket
        ' Reads private fields by reflection: first the manager's transporter, then the Internet
        ' transporter's TcpClient, whose Client socket is returned.
        Dim Transporter As Object = GetType(CommunicationManager).GetField("_m_objTransporter", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(m_objCommunication)
        Return CType(GetType(Internet).GetField("m_objTcpClient", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Transporter), Net.Sockets.TcpClient).Client
    End Function

    <Fact>
    Public Sub DisconnectAfterAFailedConnectClosesTheSocket()
        StartStandIn()
        Dim ClosedPort As Integer = m_objStandIn.Port
        m_objStandIn.Stop()
        CreateCommunicationLayer(Protocols.VelvonoNetProtocol)
        m_objCommunication.Connect(90000, "COM1", 9600, Handshake.None, "", "", 1024, "", "", "127.0.0.1", "", ClosedPort)
        Dim Socket As Net.Sockets.Socket = TransportSocket()

        m_objCommunication.Disconnect()

        Assert.Equal(New Object() {True}, m_listDisconnectResults.ToArray)
        ' A disposed socket throws ObjectDisposedException on Available, which shows Disconnect
        ' closed it even though the connect had failed.
        Assert.Throws(Of ObjectDisposedException)(Function() Socket.Available)
    End Sub

    <Fact>
    Public Sub DisconnectAfterTheControllerClosedTheLinkClosesTheSocket()
        ConnectOverInternet()
        Dim Socket As Net.Sockets.Socket = TransportSocket()
        m_objStandIn.Stop()
        Dim Version, ControllerType As Integer
        Dim BigEndian As Boolean
        Assert.False(m_objCommunication.Ping(CONTROLLER_ID, Version, ControllerType, BigEndian))

        m_objCommunication.Disconnect()

        Assert.Equal(New Object() {True}, m_listDisconnectResults.ToArray)
        Assert.Throws(Of ObjectDisposedException)(Function() Socket.Available)
    End Sub

    <Fact>
    Public Sub RefusedReadComesBackAsTheControllersProtocolError()
        ConnectOverInternet()
        Dim Reported As New List(Of Object)
        ' The refusal must also raise the event manager's ProtocolError exactly once.
        AddHandler m_objEventManager.ProtocolError, Sub(ErrorInfo) Reported.Add(ErrorInfo)

        Dim Assembly As MessageAssembly = m_objCommunication.MessageAssembly
        Dim Buffer(100) As Byte
        Assert.False(Assembly.ReadMainScreen(Buffer, CONTROLLER_ID, TABLE_COMMAND, 100, 550, TABLE_VERSION))

        Assert.Equal(ProtocolError.NackRange, Assembly.GetProtocolError())
        Assert.Equal(CInt(ProtocolError.NackRange), CInt(Reported.Single().ErrorCode))
    End Sub

    <Fact>
    Public Sub RefusedSizeReadLeavesTheHistoryReadsWorking()
        ConnectOverInternet()
        Dim Assembly As MessageAssembly = m_objCommunication.MessageAssembly
        Dim SizeBuffer(4) As Byte
        Assert.False(Assembly.GetCommandSize(SizeBuffer, CONTROLLER_ID, 99, 4, TABLE_VERSION))

        Dim Buffer(40) As Byte
        ' Reads 40 bytes from offset 100. Unlike ReadMainScreen, the data starts at index 1 of the
        ' buffer, hence the Skip(1).
        Assert.True(Assembly.ReadHistoryMessage(Buffer, CONTROLLER_ID, TABLE_COMMAND, 40, 100, TABLE_VERSION, 40, 40))
        Assert.Equal(m_objStandIn.Controllers(1).Tables(TABLE_COMMAND).Bytes.Skip(100).Take(40), Buffer.Skip(1))
    End Sub

    <Fact>
    Public Sub GatewayProtocolAnswersThroughTheRequestFolders()
        StartStandIn(Gateway:=True)
        Assert.Equal(CommunicationErrorCodes.NOERROR, CreateCommunicationLayer(Protocols.GW_Protocol))

        Dim Version, ControllerType As Integer
        Dim BigEndian As Boolean = True
        Assert.True(m_objCommunication.Ping(CONTROLLER_ID, Version, ControllerType, BigEndian))
        Assert.Equal({515, 23}, {Version, ControllerType})

        Dim Assembly As MessageAssembly = m_objCommunication.MessageAssembly
        Dim Buffer(40) As Byte
        Assert.True(Assembly.ReadMainScreen(Buffer, CONTROLLER_ID, TABLE_COMMAND, 40, 100, TABLE_VERSION))
        ' Here the 40 bytes start at index 0, as they do with the Internet read.
        Assert.Equal(m_objStandIn.Controllers(1).Tables(TABLE_COMMAND).Bytes.Skip(100).Take(40), Buffer.Take(40))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_objStandIn?.Stop()
        Try
            Directory.Delete(m_strFolder, True)
        Catch ex As Exception
        End Try
    End Sub
End Class
