Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports DalnoMex
Imports SensorsDBManager
Imports SensorsServer

''' <summary>
''' Starts the sensors server stand-in on a free loopback port, and makes clsSensorDBManager the way
''' FarmNet does at start (mfrmMain.ConnectToSensorDB_WCF).
''' </summary>
Public Class SensorsStandIn
    Implements IDisposable

    Public ReadOnly Folder As String
    Public ReadOnly Port As Integer
    Public ReadOnly Store As ServerStore
    Private m_objHost As SensorsServerHost

    Public Sub New(Optional ByVal ServicePath As String = SensorsServerHost.DEFAULT_PATH)
        Folder = Path.Combine(Path.GetTempPath(), "sensorsdb_" & Guid.NewGuid().ToString("N")) & Path.DirectorySeparatorChar
        Directory.CreateDirectory(Folder)
        ' A free port below 32768: the program keeps the server's port as a Short.
        Dim objRandom As New Random()
        Do
            Dim objFreePort As New TcpListener(IPAddress.Loopback, objRandom.Next(20000, 32767))
            Try
                objFreePort.Start()
            Catch ex As SocketException
                Continue Do
            End Try
            Port = CType(objFreePort.LocalEndpoint, IPEndPoint).Port
            objFreePort.Stop()
            Exit Do
        Loop
        Store = New ServerStore(Folder & "server")
        m_objHost = New SensorsServerHost(Store, Port, ServicePath)
        m_objHost.Start()
    End Sub

    ''' <summary>The server address as FarmNet's settings give it: this machine and the port.</summary>
    Public ReadOnly Property ServerIP As String
        Get
            Return "127.0.0.1:" & Port
        End Get
    End Property

    ''' <summary>An account that collects the given tables of house 1.</summary>
    Public Function AddAccount(ByVal Name As String, ByVal Password As String, ByVal Tables As String) As Integer
        Dim intID As Integer = Store.AddAccount(Name, Password)
        Store.SetAccountSetting(intID, "CollectTablesList", Tables)
        Store.SetAccountSetting(intID, "CollectHouses", "1")
        Return intID
    End Function

    Public Function NewManager(ByVal ServerIP As String, ByVal AccountID As Integer, ByVal AccountName As String, ByVal Password As String) As clsSensorDBManager
        Return New clsSensorDBManager("1.0.0", 10000, ServerIP, "", "", "", AccountID, AccountName, "!@#~1958" & Password,
                                      Folder, Folder, New clsEventsManager, New List(Of Boolean) From {False, False, False, False})
    End Function

    Public Sub StopServer()
        m_objHost.Dispose()
    End Sub

    ''' <summary>Waits up to 60 seconds (a loaded machine) for a condition that a background thread brings about.</summary>
    Public Shared Function WaitFor(ByVal Condition As Func(Of Boolean)) As Boolean
        Dim objEnd As DateTime = Now.AddSeconds(60)
        Do Until Condition()
            If Now > objEnd Then Return False
            Threading.Thread.Sleep(50)
        Loop
        Return True
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        m_objHost.Dispose()
        Try
            Directory.Delete(Folder, True)
        Catch ex As IOException
        End Try
    End Sub
End Class

''' <summary>A house of the site as UploadSiteConfigurationToServer reads it (clsSite.SiteControllersList).</summary>
Public Class SiteHouse
    Public ControllerInfo As ControllerInfo
    Public Sub New(ByVal HouseNumber As Integer, ByVal Type As ControllerType)
        ControllerInfo.ControllerID = HouseNumber
        ControllerInfo.ControllerType = Type
        ControllerInfo.ControllerVersionMajor = 8
        ControllerInfo.ControllerVersionMinor = 7
        ControllerInfo.ControllerVersionRevision = 1
    End Sub
End Class
