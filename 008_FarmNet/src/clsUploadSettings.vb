' Two serializable settings structures, each with an initializer that sets empty strings, cleared
' switches and default intervals, and a copy_exist_set that runs it and then takes the stored
' fields. Strings replace the defaults only when not Nothing, intervals only when above zero, and
' switches and other numbers as stored. ServerIPAddress builds the address from ServerIP and
' ServerPortNumber on every read, so a change to either shows at once.
Imports DalnoMex

''' <summary>
''' Upload of the houses' data to the sensors database server (SensorsDBManager): the account, the
''' server and its culture, the intervals and the log switches. Part of Config.xml (Config.SensorsUpload_Set).
''' </summary>
<Serializable()> Public Structure SensorsUploadSetting
    Public EnableSensorDBRemoteUpload As Boolean
    Public AccountID As Short
    Public AccountName As String
    Public ServerIP As String
    ''' <summary>
    ''' Zero means no port: ServerIPAddress then returns ServerIP unchanged.
    ''' </summary>
    Public ServerPortNumber As Short
    Public WCFVersion As Integer
    Public ServerCultureName As String
    Public ServerDatePattern As String
    Public ServerDateSeperator As String
    Public MainScreenUploadIntervalInSeconds As Integer
    Public SensorDBOfflineMode As Boolean
    Public SaveSensorDBOfflineModeData As Boolean
    Public UpdateMortality As Boolean
    Public ChangeGrowthDayForBITests As Boolean
    Public ChangeGrowthDayForBIIntervalsInMinutes As Integer
    Public LogServiceRgistrationProcess As Boolean
    Public LogRealTimeUploadProcess As Boolean
    Public LogAlarmsUploadProcess As Boolean
    Public LogTagsUploadProcess As Boolean

    ''' <summary>
    ''' The server as the manager connects to it: the IP, with ":port" when a port is set.
    ''' </summary>
    Public ReadOnly Property ServerIPAddress As String
        Get
            ' Examples: ServerIP "srv" with port 8080 gives "srv:8080"; ServerIP "srv:9000" with
            ' port 8080 stays "srv:9000", since an address that already holds a colon keeps its
            ' own port. Contains needs ServerIP to be set, which Initialize and copy_exist_set
            ' both ensure.
            If ServerPortNumber <> 0 AndAlso Not ServerIP.Contains(":") Then Return ServerIP & ":" & ServerPortNumber
            Return ServerIP
        End Get
    End Property

    ''' <summary>
    ''' Strings start empty, never Nothing, so ServerIPAddress can call Contains on ServerIP once
    ''' this has run.
    ''' </summary>
    Public Sub Initialize()
        EnableSensorDBRemoteUpload = False
        AccountID = 0
        AccountName = ""
        ServerIP = ""
        ServerPortNumber = 0
        WCFVersion = 0
        ServerCultureName = ""
        ServerDatePattern = ""
        ServerDateSeperator = ""
        MainScreenUploadIntervalInSeconds = 60
        SensorDBOfflineMode = False
        SaveSensorDBOfflineModeData = False
        UpdateMortality = False
        ChangeGrowthDayForBITests = False
        ChangeGrowthDayForBIIntervalsInMinutes = 60
        LogServiceRgistrationProcess = False
        LogRealTimeUploadProcess = False
        LogAlarmsUploadProcess = False
        LogTagsUploadProcess = False
    End Sub

    ''' <summary>
    ''' Because Initialize runs first, a Nothing string or a non-positive interval in the stored set
    ''' leaves the default, not the value the structure held before the call.
    ''' </summary>
    Public Sub copy_exist_set(ByVal exist_set As SensorsUploadSetting)
        Initialize()
        EnableSensorDBRemoteUpload = exist_set.EnableSensorDBRemoteUpload
        AccountID = exist_set.AccountID
        If exist_set.AccountName IsNot Nothing Then AccountName = exist_set.AccountName
        If exist_set.ServerIP IsNot Nothing Then ServerIP = exist_set.ServerIP
        ' Port, account and version numbers are copied as stored, zero included; a stored port of
        ' 0 drops the ":port" suffix from ServerIPAddress.
        ServerPortNumber = exist_set.ServerPortNumber
        WCFVersion = exist_set.WCFVersion
        If exist_set.ServerCultureName IsNot Nothing Then ServerCultureName = exist_set.ServerCultureName
        If exist_set.ServerDatePattern IsNot Nothing Then ServerDatePattern = exist_set.ServerDatePattern
        If exist_set.ServerDateSeperator IsNot Nothing Then ServerDateSeperator = exist_set.ServerDateSeperator
        ' Example: a stored 30 is taken; a stored 0 or -5 keeps the 60 set by Initialize.
        If exist_set.MainScreenUploadIntervalInSeconds > 0 Then MainScreenUploadIntervalInSeconds = exist_set.MainScreenUploadIntervalInSeconds
        SensorDBOfflineMode = exist_set.SensorDBOfflineMode
        SaveSensorDBOfflineModeData = exist_set.SaveSensorDBOfflineModeData
        UpdateMortality = exist_set.UpdateMortality
        ChangeGrowthDayForBITests = exist_set.ChangeGrowthDayForBITests
        ' Same rule for the BI interval: a stored 0 keeps 60 minutes, a stored 15 becomes 15.
        If exist_set.ChangeGrowthDayForBIIntervalsInMinutes > 0 Then ChangeGrowthDayForBIIntervalsInMinutes = exist_set.ChangeGrowthDayForBIIntervalsInMinutes
        LogServiceRgistrationProcess = exist_set.LogServiceRgistrationProcess
        LogRealTimeUploadProcess = exist_set.LogRealTimeUploadProcess
        LogAlarmsUploadProcess = exist_set.LogAlarmsUploadProcess
        LogTagsUploadProcess = exist_set.LogTagsUploadProcess
    End Sub
End Structure

''' <summary>
''' Upload of the collected house files to the SYDANIX server by FTP (clsSite's SYDANIX uploaders):
''' the domain, its user and password, the remote folder and the interval. Part of Config.xml
''' (Config.SydaNix_Set).
''' </summary>
<Serializable()> Public Structure SydaNix_Setting
    Public Domain As String
    Public DomainUserName As String
    Public DomainPassword As String
    Public RemoteDirectory As String
    Public UploadIntervalsInMinutes As Integer

    Public Sub init()
        Domain = ""
        DomainUserName = ""
        DomainPassword = ""
        RemoteDirectory = ""
        UploadIntervalsInMinutes = 1
    End Sub

    Public Sub copy_exist_set(ByVal exist_set As SydaNix_Setting)
        init()
        If exist_set.Domain IsNot Nothing Then Domain = exist_set.Domain
        If exist_set.DomainUserName IsNot Nothing Then DomainUserName = exist_set.DomainUserName
        If exist_set.DomainPassword IsNot Nothing Then DomainPassword = exist_set.DomainPassword
        If exist_set.RemoteDirectory IsNot Nothing Then RemoteDirectory = exist_set.RemoteDirectory
        ' A stored 0 or negative interval keeps the one minute set by init; a stored 15 is taken
        ' as 15.
        If exist_set.UploadIntervalsInMinutes > 0 Then UploadIntervalsInMinutes = exist_set.UploadIntervalsInMinutes
    End Sub
End Structure
