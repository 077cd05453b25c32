' Runs clsSensorDBManager against a SensorsStandIn server on loopback, with each test owning its
' own server, store and temporary folder. Most tests start from ConnectedManager, which mirrors a
' program start with a registered account: the manager connects on its own, then the site is sent.
' The test then uploads one table through Upload and polls the server's store tables, since the
' manager delivers on background threads. The rest cover registration and service-folder
' discovery, pausing setting downloads, daily collect timing and offline saving.
Imports System.IO
Imports DalnoMex
Imports SensorsDBManager
Imports Xunit

Public Class clsSensorDBManagerTests

    ''' <summary>
    ''' Two readings for growth days 3 and 4. The table name matches the collect list that
    ''' AddAccount gives the account, and the second Humidity value is a dashed, unread sensor.
    ''' </summary>
    Private Shared Function HistoryTable() As DataTable
        Dim dtTable As New DataTable("Daily History")
        dtTable.Columns.Add("GrowthDay", GetType(Integer))
        dtTable.Columns.Add("Temp 1")
        dtTable.Columns.Add("Humidity")
        dtTable.Rows.Add(3, "21.5", "60")
        dtTable.Rows.Add(4, "22.5", "- - -")
        Return dtTable
    End Function

    ''' <summary>
    ''' Every test passes the same fixed arguments with each unit enum at zero, so results differ
    ''' only by the table sent.
    ''' </summary>
    Private Shared Sub Upload(ByVal Manager As clsSensorDBManager, ByVal Table As DataTable)
        Manager.UploadData(Table, 1, 0, ControllerType.AC2000_PLUS_BROILER, 5, CType(0, LengthUnits), CType(0, WeightUnits), CType(0, TempUnits),
                           CType(0, PressureUnits), CType(0, CapcityUnits), CType(0, SpeedUnits), 7UI)
    End Sub

    ''' <summary>As FarmNet starts with a registered account: connect, send the site, then collect.</summary>
    Private Shared Function ConnectedManager(ByVal objServer As SensorsStandIn) As clsSensorDBManager
        ' The account collects "Daily History" for house 1 only, through the CollectHouses
        ' setting.
        Dim intID As Integer = objServer.AddAccount("farm", "secret", "Daily History")
        ' The ID and name are given up front, so no RegisterForServices call is made; the wait
        ' that follows shows the manager registers and activates by itself.
        Dim objManager As clsSensorDBManager = objServer.NewManager(objServer.ServerIP, intID, "farm", "secret")
        ' The connect thread ends with the server's date culture.
        Assert.True(SensorsStandIn.WaitFor(Function() objManager.ISRegister AndAlso objManager.IsActive AndAlso objManager.ServerCulrute IsNot Nothing))
        ' Sent before any upload; the collected-table test finds its HousesNumbers "1" in
        ' ClientHousesConfiguration.
        objManager.UploadSiteConfigurationToServer(New List(Of Object) From {New SiteHouse(1, ControllerType.AC2000_PLUS_BROILER)})
        Return objManager
    End Function

    <Fact>
    Public Sub RegisterForServices_AccountOnServer_SucceedsAndWrongPasswordIsRefused()
        Using objServer As New SensorsStandIn()
            Dim intID As Integer = objServer.AddAccount("farm", "secret", "Daily History")
            Dim strError As String = ""

            ' An empty manager (no server, account 0), as before the user registers;
            ' RegisterForServices fills in the account ID and the server's date culture.
            Dim objManager As clsSensorDBManager = objServer.NewManager("", 0, "", "")
            Assert.True(objManager.RegisterForServices(objServer.ServerIP, "farm", "secret", strError))
            Assert.True(objManager.ISRegister)
            Assert.Equal(intID, objManager.AccountID)
            Assert.Equal("M/d/yyyy", objManager.ServerCulruteObj.m_strServerDatePattern)

            ' A separate manager, so the refused attempt cannot start from the first one's
            ' registered state.
            Dim objRefused As clsSensorDBManager = objServer.NewManager("", 0, "", "")
            Assert.False(objRefused.RegisterForServices(objServer.ServerIP, "farm", "wrong", strError))
            Assert.False(objRefused.ISRegister)
            ' The failure reason is a message key returned through the ByRef error argument.
            Assert.Equal("Err_AccountWrongPwd", strError)
        End Using
    End Sub

    <Fact>
    Public Sub UploadData_CollectedTable_TagsReachServerWithTheirValues()
        Using objServer As New SensorsStandIn()
            Dim objManager As clsSensorDBManager = ConnectedManager(objServer)

            Upload(objManager, HistoryTable())

            Dim dtTags As DataTable = objServer.Store.Table("Tags")
            ' Four rows: two table rows times the two value columns, because GrowthDay is a key
            ' and not a tag.
            Assert.True(SensorsStandIn.WaitFor(Function() dtTags.Rows.Count >= 4))
            ' Spaces are dropped from both the table and column names, so "Daily History" and
            ' "Temp 1" become DailyHistory#Temp1.
            Dim objTemp = dtTags.Select("TagID = '31#DailyHistory#Temp1'", "GrowthDay")
            Assert.Equal({"21.5", "22.5"}, objTemp.Select(Function(r) CStr(r("RValue"))).ToArray)
            Assert.Equal({3, 4}, objTemp.Select(Function(r) CInt(r("GrowthDay"))).ToArray)
            ' A dashed reading is sent as -1; the growth day column is a key, not a tag.
            Assert.Equal("-1", CStr(dtTags.Select("TagID = '31#DailyHistory#Humidity' AND GrowthDay = 4")(0)("RValue")))
            Assert.Empty(dtTags.Select("TagID LIKE '%GrowthDay'"))
            ' Each tag row carries the registered account ID as its FarmID.
            Assert.All(dtTags.Rows.Cast(Of DataRow), Sub(r) Assert.Equal(objManager.AccountID, CInt(r("FarmID"))))
            ' The site went with it, and the upload state is back to idle, so settings download again.
            Assert.Equal("1", CStr(objServer.Store.Table("ClientHousesConfiguration").Rows(0)("HousesNumbers")))
            ' Polled rather than asserted once, because the upload finishes on a background thread
            ' before the download can run.
            Assert.True(SensorsStandIn.WaitFor(Function() objManager.DownloadSettingFromServer()))
        End Using
    End Sub

    <Fact>
    Public Sub UploadData_TableAddedToTheCollectList_IsUploaded()
        Using objServer As New SensorsStandIn()
            Dim objManager As clsSensorDBManager = ConnectedManager(objServer)
            ' Changing the server setting has no effect until the manager downloads settings
            ' again, so the download is asserted before the upload.
            objServer.Store.SetAccountSetting(objManager.AccountID, "CollectTablesList", "Daily History,Hourly History")
            Assert.True(objManager.DownloadSettingFromServer())
            Dim dtTable As DataTable = HistoryTable()
            ' Same columns under a new name, so only the table part of each tag ID changes.
            dtTable.TableName = "Hourly History"

            Upload(objManager, dtTable)

            Dim dtTags As DataTable = objServer.Store.Table("Tags")
            Assert.True(SensorsStandIn.WaitFor(Function() dtTags.Rows.Count >= 4))
            ' One row per growth day (3 and 4) for the temperature column.
            Assert.Equal(2, dtTags.Select("TagID = '31#HourlyHistory#Temp1'").Length)
        End Using
    End Sub

    <Fact>
    Public Sub UploadData_MainScreenAndAlarms_RealTimeValuesReachServer()
        Using objServer As New SensorsStandIn()
            Dim objManager As clsSensorDBManager = ConnectedManager(objServer)
            ' Alarms wait in their queue and go out after the main screen values.
            Dim dtAlarms As DataTable = objManager.GetTableTamplate(clsSensorDBManager.ServerTablesTamplates.RealTimeAlarms)
            ' The template supplies the server's RealTimeAlarms columns, so the filled row matches
            ' what the server expects.
            dtAlarms.Rows.Add(dtAlarms.NewRow)
            dtAlarms.Rows(0)("TagID") = "31#Alarms#Alarm#1"
            dtAlarms.Rows(0)("RValue") = "High Temp^On"
            dtAlarms.Rows(0)("HouseID") = 1
            dtAlarms.Rows(0)("FarmID") = objManager.AccountID
            Upload(objManager, dtAlarms)
            ' Growth_Day and Flock supply the GrowthDay and FlockID values of the real-time rows;
            ' the wait for three rows below matches the table's three columns.
            Dim dtMainScreen As New DataTable("Main Screen")
            dtMainScreen.Columns.Add("Growth_Day")
            dtMainScreen.Columns.Add("Flock")
            dtMainScreen.Columns.Add("OutSideTemp")
            dtMainScreen.Rows.Add("12", "5", "18.5")

            Upload(objManager, dtMainScreen)

            Dim dtRealTime As DataTable = objServer.Store.Table("RealTimeTags")
            Assert.True(SensorsStandIn.WaitFor(Function() dtRealTime.Rows.Count >= 3))
            Dim objRow As DataRow = dtRealTime.Select("TagID = '31#MainScreen#OutSideTemp'")(0)
            Assert.Equal("18.5", CStr(objRow("RValue")))
            Assert.Equal(12, CInt(objRow("GrowthDay")))
            Assert.Equal(5, CInt(objRow("FlockID")))
            Assert.Equal(1, CInt(objRow("HouseID")))
            Dim dtServerAlarms As DataTable = objServer.Store.Table("RealTimeAlarms")
            ' Exactly one alarm, the one queued before the main screen values.
            Assert.True(SensorsStandIn.WaitFor(Function() dtServerAlarms.Rows.Count = 1))
            Assert.Equal("High Temp^On", CStr(dtServerAlarms.Rows(0)("RValue")))
        End Using
    End Sub

    <Fact>
    Public Sub UploadMainScreenMetaData_SensorsAddedForTheHouse_ReachServer()
        Using objServer As New SensorsStandIn()
            Dim objManager As clsSensorDBManager = ConnectedManager(objServer)
            ' Leftover metadata is cleared first, so the first server row is the sensor added
            ' next.
            objManager.ClearMetaDataTable()
            ' Day 5, month 3, year 24 with "14:05" arrives on the server as 5 March 2024 at 14:05,
            ' as the ControllerDT assert checks.
            objManager.AddMainScreenSensorMetaData(1, ControllerType.AC2000_PLUS_BROILER, New ControllerDate(5, 3, 24), "14:05", "OutSideTemp", "5", 2,
                                                   MDT_DeviceType.DT_AnalogSensor, MDT_UnitTypes.UT_Temperature)

            ' The row is read without waiting, so the metadata is already on the server when this
            ' call returns True.
            Assert.True(objManager.UploadMainScreenMetaData(1, 0, ControllerType.AC2000_PLUS_BROILER, 5))

            Dim objRow As DataRow = objServer.Store.Table("TagsMetaData").Rows(0)
            Assert.Equal("31#MainScreen#OutSideTemp", CStr(objRow("TagID")))
            Assert.Equal(New Date(2024, 3, 5, 14, 5, 0), CDate(objRow("ControllerDT")))
            Assert.Equal(2, CInt(objRow("TotalDevices")))
            Assert.Equal(CInt(MDT_UnitTypes.UT_Temperature), CInt(objRow("UnitType")))
        End Using
    End Sub

    <Theory>
    <InlineData("/SUpload_V10201/WCFIISHost.svc", 10201)>
    <InlineData("/WCFService_V10103/WCFIISHost.svc", 10103)>
    <InlineData("/WCFService/WCFIISHost.svc", 10000)>
    Public Sub RegisterForServices_FindsTheServiceFolderOfTheNewestVersionTheServerHas(ByVal ServicePath As String, ByVal Version As Integer)
        Using objServer As New SensorsStandIn(ServicePath)
            objServer.AddAccount("farm", "secret", "Daily History")
            Dim objManager As clsSensorDBManager = objServer.NewManager("", 0, "", "")

            Assert.True(objManager.RegisterForServices(objServer.ServerIP, "farm", "secret", ""))
            Assert.Equal(Version, objManager.WCFVersion)
        End Using
    End Sub

    <Fact>
    Public Sub RegisterForServices_NoServer_FailsAsEndpointNotFound()
        Using objServer As New SensorsStandIn()
            ' The port and folder stay reserved while nothing listens there, so the address points
            ' at no endpoint.
            objServer.StopServer()
            Dim strError As String = ""
            Dim objManager As clsSensorDBManager = objServer.NewManager("", 0, "", "")

            Assert.False(objManager.RegisterForServices(objServer.ServerIP, "farm", "secret", strError))
            Assert.Equal("Err_EndPointNotFound", strError)
        End Using
    End Sub

    <Fact>
    Public Sub DownloadSettingFromServer_WaitsWhileStoppedAndRunsWhenResumed()
        Using objServer As New SensorsStandIn()
            Dim objManager As clsSensorDBManager = ConnectedManager(objServer)
            ' The server now holds 120, while the manager still has its earlier value.
            objServer.Store.SetAccountSetting(objManager.AccountID, "WaitTimeBetweenMainScreenUpload", 120)

            ' While downloads are stopped the call returns False and the local value stays at 300.
            objManager.StopDownloadSetting()
            Assert.False(objManager.DownloadSettingFromServer())
            Assert.Equal(300, objManager.WaitTimeBetweenMainScreenUpload)

            objManager.ResumeDownloadSetting()
            Assert.True(objManager.DownloadSettingFromServer())
            Assert.Equal(120, objManager.WaitTimeBetweenMainScreenUpload)
        End Using
    End Sub

    <Fact>
    Public Sub TimeToCollect_DailyTimeAlreadyPassed_WaitsForTomorrow()
        Using objServer As New SensorsStandIn()
            Dim objManager As clsSensorDBManager = ConnectedManager(objServer)
            ' Two minutes before now, in the "H:mm" form the setting uses.
            objServer.Store.SetAccountSetting(objManager.AccountID, "AutoCollectTime", Now.AddMinutes(-2).ToString("H:mm"))
            Assert.True(objManager.DownloadSettingFromServer())
            Dim intSeconds As Integer = 0

            ' The wait comes back through the ByRef seconds argument; at 10:00 with a 9:58
            ' setting, it is about 23 h 58 min, or 86280 seconds.
            Assert.False(objManager.TimeToCollect(intSeconds, True))
            ' Two minutes late moves the collect to the same time tomorrow (or, just after
            ' midnight, to later today).
            Assert.True(intSeconds > 60)
        End Using
    End Sub

    <Fact>
    Public Sub UploadData_OffLineMode_WritesTheOfflineFileInsteadOfUploading()
        Using objServer As New SensorsStandIn()
            Dim objManager As clsSensorDBManager = ConnectedManager(objServer)
            objManager.OffLineMode = True
            objManager.SaveOfflineData = True
            objManager.OfflineDataPath = objServer.Folder

            Upload(objManager, HistoryTable())

            Dim strFile As String = objServer.Folder & "SensorDBData.data"
            ' The file can appear before it is fully written, so reading is retried until it
            ' parses with all four tag rows.
            Assert.True(SensorsStandIn.WaitFor(Function() File.Exists(strFile)))
            Dim dsOffline As New DataSet
            Assert.True(SensorsStandIn.WaitFor(Function()
                                                   Try
                                                       dsOffline.Clear()
                                                       dsOffline.ReadXml(strFile)
                                                       Return dsOffline.Tables(0).Rows.Count = 4
                                                   Catch ex As Exception
                                                       Return False
                                                   End Try
                                               End Function))
            ' Nothing reached the server while offline mode was on.
            Assert.Equal(0, objServer.Store.Table("Tags").Rows.Count)
        End Using
    End Sub
End Class
