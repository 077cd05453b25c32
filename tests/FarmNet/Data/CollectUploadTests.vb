' Runs the whole program through one collect and checks where its files and tags go. For the mail
' test, a default FarmNet.Config is serialized and its settings are overwritten by XPath. The
' farm's CollectSetting from ProgramFarm's Config.xml is then carried in, along with the upload
' targets, and the result is saved before farm.Connect so that the started program reads it.
' Uploads finish after Collect returns, so each result is polled with ProgramFarm.WaitFor and
' fails with the farm's log errors.
Imports System.IO
Imports System.Xml.XPath
Imports System.Windows.Forms
Imports DalnoMex
Imports MailFtpServer
Imports Xunit

''' <summary>
''' A collect's uploads as the running program makes them: Config.xml names the sensors server
''' stand-in and its account, and sets the farm's collect to e-mail through the mail stand-in; the
''' collect's tables go to the sensors server (clsHistoryCollectManager.UpdateCollectDB), and the
''' houses' Excel files are mailed once both are saved (clsSite.CollectSaveToFileDone).
''' </summary>
<Collection("WinForms")>
Public Class CollectUploadTests

    <Fact>
    Public Sub ACollectUploadsItsTagsToTheSensorsServerAndMailsItsExcelFiles()
        ' The sensors server is disposed after the farm, so uploads still running at disconnect
        ' can reach it.
        Using objSensors As New SensorsStandIn()
            ' Each received message is written as an .eml file under the sensors folder's "mail"
            ' directory, which the wait below scans.
            Dim objMail As New SmtpStandIn(objSensors.Folder & "mail", "farm", "secret", cFilesUploaderTests.m_objCertificate)
            objMail.Start()
            Using farm As New ProgramFarm()
                ' The returned account ID goes into SensorsUpload_Set/AccountID, so the tags are
                ' stored under this account.
                Dim intAccount As Integer = objSensors.AddAccount("farm", "secret", "Temperature")
                ' The tag checks below look for 22.5 from house 1 and 25.5 from house 2.
                CollectTests.SetTemperatureHistory(farm, 1, 21.5F, 22.5F)
                CollectTests.SetTemperatureHistory(farm, 2, 25.5F)
                ' Config.xml whole, as the program saves it, with the farm's settings (ProgramFarm's) and the uploads'.
                Dim xFarm As XElement = XElement.Load(modConsts.SettingFolder & "Config.xml")
                ' Only the loaded copy is changed; its whole CollectSetting then replaces the
                ' serialized one.
                xFarm.Descendants("SelectedUploadMethod").Single().Value = "Email"
                ' An initialized default Config gives every element the XPath paths below expect;
                ' a missing path returns Nothing, and setting its Value would throw.
                Dim objConfig As New FarmNet.Config
                objConfig.initialize()
                Dim xConfig As XElement
                Using objWriter As New StringWriter
                    Dim objSerializer As New Xml.Serialization.XmlSerializer(GetType(FarmNet.Config))
                    objSerializer.Serialize(objWriter, objConfig)
                    xConfig = XElement.Parse(objWriter.ToString())
                End Using
                ' Each pair holds an XPath from the root and the text to set there.
                For Each arrSetting As String() In {({"comm_set/conn_type", "Internet"}), ({"comm_set/SelectedProtocol", "VelvonoNetProtocol"}),
                                                    ({"main_screen_set/CollectResolution", "RESULOTION_1_HOUR"}), ({"global_set/languageIndex", "ENGLISH"}), ({"global_set/DebugAcc1", "!@#~1958secret"}),
                                                    ({"Preferences_set/comm_set/internet_comm_params/DirectInternetConnection", "true"}),
                                                    ({"Preferences_set/comm_set/internet_comm_params/DirectInternetConnectionActive", "true"}),
                                                    ({"SensorsUpload_Set/AccountID", CStr(intAccount)}), ({"SensorsUpload_Set/AccountName", "farm"}), ({"SensorsUpload_Set/ServerIP", objSensors.ServerIP})}
                    xConfig.XPathSelectElement(arrSetting(0)).Value = arrSetting(1)
                Next
                xConfig.Element("CollectSetting").ReplaceWith(xFarm.Element("CollectSetting"))
                ' Points the program's FTP settings at the mail server's port and account.
                xConfig.Element("FTP_Setting").ReplaceWith(<FTP_Setting><URL>127.0.0.1</URL><Port><%= objMail.Port %></Port><UserName>farm</UserName><PWD>secret</PWD></FTP_Setting>)
                ' The one selected address is asserted in the received mail.
                xConfig.Element("EMail_Setting").ReplaceWith(<EMail_Setting><AddressesSetting><MailAddress_Setting><Address>farmer@example.com</Address><SelectedForSendTo>true</SelectedForSendTo></MailAddress_Setting></AddressesSetting></EMail_Setting>)
                xConfig.Save(modConsts.SettingFolder & "Config.xml")
                farm.Connect()
                CollectTests.Collect(farm, True)

                ' Returns the first message's text, or Nothing until a file appears, polling for
                ' up to 90 seconds.
                Dim strMail As String = ProgramFarm.WaitFor(Function() Directory.GetFiles(objSensors.Folder & "mail", "*.eml").Select(Function(f) File.ReadAllText(f)).FirstOrDefault(), 90)
                Assert.True(strMail IsNot Nothing, "mail " & farm.Logs())
                Assert.Contains("farmer@example.com", strMail)
                Assert.Contains("Flock1_0House_1.xlsx", strMail)
                Assert.Contains("Flock1_0House_2.xlsx", strMail)
                ' The mail lets go of both workbooks, so that the next collect can save them again.
                For Each h As Integer In {1, 2}
                    ' The workbook path is built from the collect folder, the farm name, the flock
                    ' and the house.
                    Dim strBook As String = Path.Combine(farm.CollectFolder, "StandIn", "Flock1_0", "House_" & h, "EXCEL_Files", "Flock1_0House_" & h & ".xlsx")
                    Assert.NotNull(ProgramFarm.WaitFor(Function()
                                                           Try
                                                               ' Opening for write with FileShare.None throws
                                                               ' IOException while any other handle is open.
                                                               ' Returning "" ends the wait; Nothing keeps polling
                                                               ' for up to 10 seconds.
                                                               Using New FileStream(strBook, FileMode.Open, FileAccess.Write, FileShare.None)
                                                               End Using
                                                               Return ""
                                                           Catch ex As IOException
                                                               Return Nothing
                                                           End Try
                                                       End Function, 10))
                Next

                Dim dtTags As DataTable = objSensors.Store.Table("Tags")
                ' Waits for at least three rows. Each row's values are then joined, so the
                ' Contains checks match whichever column holds the value.
                Assert.True(ProgramFarm.WaitFor(Function() If(dtTags.Rows.Count >= 3, "", Nothing), 60) IsNot Nothing, "tags " & farm.Logs())
                Dim strTags As String = String.Join(" ", dtTags.Rows.Cast(Of DataRow)().Select(Function(r) String.Join(",", r.ItemArray)))
                Assert.Contains("22.5", strTags)
                Assert.Contains("25.5", strTags)
            End Using
            ' The site is disconnected: the stand-ins stop once its last upload has ended.
            Dim intRows As Integer = -1
            ' Starting at -1 forces at least one pass. The loop ends when two reads taken 2
            ' seconds apart give the same count, meaning the last uploads have stopped.
            Do Until intRows = objSensors.Store.Table("RealTimeTags").Rows.Count
                intRows = objSensors.Store.Table("RealTimeTags").Rows.Count
                Threading.Thread.Sleep(2000)
            Loop
            ' The mail server is stopped before End Using disposes the sensors server.
            objMail.Stop()
        End Using
    End Sub

    ''' <summary>
    ''' A collect set to FTP: ProgramFarm's short Config.xml names the FTP stand-in as the upload
    ''' target; both houses' Excel files are stored in its folder once both are saved.
    ''' </summary>
    <Fact>
    Public Sub ACollectSetToFTPStoresItsExcelFilesOnTheFTPServer()
        Using farm As New ProgramFarm()
            ' The FTP root lies under farm.Folder, so the farm's Dispose deletes it.
            Dim objFtp As New FtpStandIn(farm.Folder & "ftp", "farm", "secret")
            objFtp.Start()
            CollectTests.SetTemperatureHistory(farm, 1, 21.5F)
            CollectTests.SetTemperatureHistory(farm, 2, 25.5F)
            Dim xConfig As XElement = XElement.Load(modConsts.SettingFolder & "Config.xml")
            xConfig.Descendants("SelectedUploadMethod").Single().Value = "FTP"
            ' With Folder set to North, the files are expected under ftp\North.
            xConfig.Add(<FTP_Setting><URL>127.0.0.1</URL><Port><%= objFtp.Port %></Port><Folder>North</Folder><UserName>farm</UserName><PWD>secret</PWD></FTP_Setting>)
            xConfig.Save(modConsts.SettingFolder & "Config.xml")
            farm.Connect()
            CollectTests.Collect(farm, True)

            ' Each entry pairs a house's saved workbook with the copy expected on the FTP server.
            Dim arrFiles = {1, 2}.Select(Function(h) {Path.Combine(farm.CollectFolder, "StandIn", "Flock1_0", "House_" & h, "EXCEL_Files", "Flock1_0House_" & h & ".xlsx"),
                                                     Path.Combine(farm.Folder & "ftp", "North", "Flock1_0House_" & h & ".xlsx")}).ToList()
            ' Keeps polling until both copies exist and match their workbooks byte for byte, so a
            ' partly written copy does not pass.
            Dim strStored As String = ProgramFarm.WaitFor(Function() If(arrFiles.All(Function(f) File.Exists(f(1)) AndAlso File.ReadAllBytes(f(1)).SequenceEqual(File.ReadAllBytes(f(0)))), "", Nothing), 90)
            ' The server is stopped before the assert, so a failing run still stops it.
            objFtp.Stop()
            Assert.True(strStored IsNot Nothing, "ftp " & farm.Logs())
        End Using
    End Sub
End Class
