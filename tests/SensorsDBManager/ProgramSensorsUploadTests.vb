Imports System.IO
Imports DalnoMex
Imports System.Reflection
Imports System.Windows.Forms
Imports System.Xml.XPath
Imports Xunit

''' <summary>
''' The sensors upload as the running program joins it: Config.xml's SensorsUpload_Set names the
''' sensors server stand-in and the account, mfrmMain makes the manager at its start
''' (ConnectToSensorDB_WCF), the internet farm's Connect loads a 2.23 house from the controller
''' stand-in, the site hands the manager to the house, and the house's main screen values go to the
''' server each time the interval has passed.
''' </summary>
<Collection("WinForms")>
Public Class ProgramSensorsUploadTests

    Private Const GROWTH_DAY As Byte = 21

    <Fact>
    Public Sub MainScreenValuesOfTheHouseReachTheServerOnTheirInterval()
        Dim strFolder As String = Path.Combine(Path.GetTempPath(), "farmnet_sensors_" & Guid.NewGuid().ToString("N")) & "\"
        modConsts.SettingFolder = strFolder & "Setting\" : modConsts.DBFolder = strFolder & "DB\" : modConsts.LanguageFolder = strFolder & "LanguageFiles\"
        modConsts.HistoryFolder = strFolder & "History\" : modConsts.LogsFolder = strFolder & "Logs\" : modConsts.OfflineFolder = strFolder & "Offline\"
        modConsts.SkinFolder = strFolder & "Skins\" : modConsts.SpecialSkinFolder = modConsts.SkinFolder & "Skin"
        Directory.CreateDirectory(modConsts.SettingFolder)
        Dim strProgram As String = Path.GetDirectoryName(New Uri(GetType(FarmNet.modGlobals).Assembly.CodeBase).LocalPath)
        For Each strDir As String In {"DB", "LanguageFiles", Path.Combine("Skins", "Skin", "Icons"), Path.Combine("Skins", "CommonIcons")}
            Directory.CreateDirectory(Path.Combine(strFolder, strDir))
            For Each strFile As String In Directory.GetFiles(Path.Combine(strProgram, strDir))
                File.Copy(strFile, Path.Combine(strFolder, strDir, Path.GetFileName(strFile)))
            Next
        Next
        Dim bytMainScreen(209) As Byte
        bytMainScreen(112) = GROWTH_DAY
        Dim objHouses As New ControllerStandIn.StandIn(
            <ControllerStandIn Address="127.0.0.1" Port="0">
                <Controller ID="1" Type="23" ProtocolVersion="515" SubType="4" BigEndian="false">
                    <Table Command="1" Size="6" Data="000001170300"/>
                    <Table Command="49" Size="12"/>
                    <Table Command="56" Size="4"/>
                    <Table Command="105" Size="24"/>
                    <Table Command="121" Size="210" Data=<%= BitConverter.ToString(bytMainScreen).Replace("-", "") %>/>
                    <Table Command="144" Size="134"/>
                </Controller>
            </ControllerStandIn>)
        objHouses.Start()

        Using objServer As New SensorsStandIn()
            Dim intAccount As Integer = objServer.AddAccount("farm", "secret", "Daily History")
            ' Config.xml as the program saves it; the port is kept with the address (the port setting is a Short).
            Dim objConfig As New FarmNet.Config
            objConfig.initialize()
            Dim xConfig As XElement
            Using objWriter As New StringWriter
                Dim objSerializer As New Xml.Serialization.XmlSerializer(GetType(FarmNet.Config))
                objSerializer.Serialize(objWriter, objConfig)
                xConfig = XElement.Parse(objWriter.ToString())
            End Using
            For Each arrSetting As String() In {({"comm_set/conn_type", "Internet"}), ({"comm_set/SelectedProtocol", "VelvonoNetProtocol"}),
                                                ({"global_set/languageIndex", "ENGLISH"}), ({"global_set/DebugAcc1", "!@#~1958secret"}),
                                                ({"Preferences_set/comm_set/internet_comm_params/DirectInternetConnection", "true"}),
                                                ({"Preferences_set/comm_set/internet_comm_params/DirectInternetConnectionActive", "true"}),
                                                ({"SensorsUpload_Set/AccountID", CStr(intAccount)}), ({"SensorsUpload_Set/AccountName", "farm"}),
                                                ({"SensorsUpload_Set/ServerIP", objServer.ServerIP}), ({"SensorsUpload_Set/MainScreenUploadIntervalInSeconds", "1"})}
                xConfig.XPathSelectElement(arrSetting(0)).Value = arrSetting(1)
            Next
            xConfig.Save(modConsts.SettingFolder & "Config.xml")
            Dim objFarm As New XElement("DirectInternetList", New XElement("RecordID", "1"), New XElement("Farm_Name", "StandIn"), New XElement("DirectIP", "127.0.0.1"),
                                        New XElement("DirectPort", objHouses.Port), New XElement("NumberOfControllersInSite", "1"),
                                        New XElement("PRIMARY_controllers_names", String.Join("@", Enumerable.Range(1, 64).Select(Function(i) i & "-" & i))), New XElement("NewRowIndicator", "False"))
            For Each strField As String In {"Account_Name", "Account_Pwd", "iChip_SN", "Baute_Rate", "Controller_Type", "Farm_Phone", "SiteControllersIDImage",
                                            "SiteControllersIDImageAttribute", "RecordDate", "AccountID", "SensorDBServerIP", "SensorDBAccountName", "SensorDBAccountPWD"}
                objFarm.Add(New XElement(strField, ""))
            Next
            File.WriteAllText(modConsts.DBFolder & "FarmList.DB", New XElement("NewDataSet", objFarm).ToString())

            Dim frm As Form = CType(Activator.CreateInstance(GetType(FarmNet.modGlobals).Assembly.GetType("FarmNet.mfrmMain")), Form)
            Try
                frm.Show()
                Dim frmFarms As Form = Nothing
                Assert.True(WaitFor(Function()
                                        frmFarms = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = "frmConnectInternet")
                                        Return frmFarms IsNot Nothing
                                    End Function))
                frmFarms.Controls.OfType(Of ToolStrip)().SelectMany(Function(s) s.Items.Cast(Of ToolStripItem)()).First(Function(i) i.Name = "btnDial").PerformClick()

                ' The main screen's growth day, with the flock and house, as the house held them.
                Dim dtRealTime As DataTable = objServer.Store.Table("RealTimeTags")
                Assert.True(WaitFor(Function() dtRealTime.Rows.Count > 0))
                ' The first row: the server goes on adding rows on its own thread meanwhile.
                Dim r As DataRow = dtRealTime.Rows(0)
                Assert.Equal(CInt(GROWTH_DAY), CInt(r("GrowthDay")))
                Assert.Equal(1, CInt(r("HouseID")))
                Assert.Equal(intAccount, CInt(r("FarmID")))
                ' The main screen's sensors are described to the server the first time.
                Assert.True(WaitFor(Function() objServer.Store.Table("TagsMetaData").Rows.Count > 0))
                ' The next read after the interval goes up again.
                Dim intFirst As Integer = dtRealTime.Rows.Count
                Assert.True(WaitFor(Function() dtRealTime.Rows.Count > intFirst))
                Dim site As Object = GetType(FarmNet.modGlobals).GetField("mySite", BindingFlags.Static Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(Nothing)
                site.GetType().GetMethod("DisconnectConnection", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(site, Nothing)
                ' The last upload ends before the server stops (Mono's service host fails a reply it
                ' is still writing when it closes).
                Dim intRows As Integer = -1
                For intTry As Integer = 1 To 15
                    If intRows = dtRealTime.Rows.Count Then Exit For
                    intRows = dtRealTime.Rows.Count
                    WaitFor(Function() False, 2)
                Next
            Finally
                frm.Hide()
                frm.Dispose()
                objHouses.Stop()
            End Try
        End Using
    End Sub

    Private Shared Function WaitFor(ByVal Condition As Func(Of Boolean), Optional ByVal Seconds As Integer = 90) As Boolean
        Dim objEnd As DateTime = Now.AddSeconds(Seconds)
        Do Until Condition()
            If Now > objEnd Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return True
    End Function

End Class
