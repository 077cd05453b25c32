' Handles the main window's shared state and loads the configuration at start-up.
' LoadApplicationConfig_Set first rewrites Config.xml in place through the SupportVersion* and
' SupportOLDImage steps, then deserializes it into config_set, falling back to the archived copy
' if that fails. Other routines show, hide, enable and disable main-form buttons and menus
' according to the site's controller types, and build the main tab's title. A 500 ms blink timer
' drives the status-strip message, whose text and colors are kept in module fields. One connection
' form is kept in m_objConnForm and reused while its type matches the request. Several entry
' points check InvokeRequired and run themselves again on the UI thread before touching any
' control.
Imports DalnoMex

Module modMain
    ''' <summary>
    ''' These four fields hold the status-strip message last requested: foreground color, background
    ''' color, text and visibility. UpdateMainScreenMsg copies all four onto ToolStripMsg, and the
    ''' blink tick switches the text between its value and an empty string.
    ''' </summary>
    Private m_objMainFormMassangerColor As Color
    Private m_objMainFormMassangerBGColor As Color
    Private m_strMainFormMassangerString As String
    Private m_boolMainFormMassangerVisbilty As Boolean
    ''' <summary>
    ''' This is a Windows Forms timer, so its Tick handler runs on the UI thread. The Handles clause
    ''' on m_objMainFormMessageBlinkerTimer_Tick wires it up because the field is declared
    ''' WithEvents.
    ''' </summary>
    Private WithEvents m_objMainFormMessageBlinkerTimer As New System.Windows.Forms.Timer
    ''' <summary>
    ''' The migration steps fill this from the raw XML, and the end of LoadApplicationConfig_Set
    ''' overwrites it with the value read from global_set.
    ''' </summary>
    Private m_strCurrentFarmName As String


    ''' <summary>
    ''' When True, Table_Status returns at once, so communication-direction updates neither open nor
    ''' close the communication info form.
    ''' </summary>
    Public DoNotDisplayCommMessage As Boolean = False


    ''' <summary>
    '''  Init the main screen message blinker
    ''' </summary>
    Public Sub Main(Optional InLoad As Boolean = True)
        ' The blinker starts stopped, and UpdateMainScreenMessage starts it only when blink is
        ' requested. At 500 ms per tick the text is visible for one tick and blank for the next,
        ' which makes a one-second cycle.
        m_objMainFormMessageBlinkerTimer.Interval = 500 ' 0.5 second
        m_objMainFormMessageBlinkerTimer.Stop()
    End Sub

    ''' <summary>
    ''' Hebrew switches the grids, menus, tab controls and context menu to right-to-left and docks
    ''' the tables menu panel on the right. Every other language sets them left-to-right and docks
    ''' the panel on the left. Any exception, for example from a control that does not exist yet, is
    ''' swallowed, and the layout is left as far as it got.
    ''' </summary>
    Public Sub SetLayoutByLang(ByRef frm As mfrmMain)
        Try
            If config_set.global_set.languageIndex = Lang.Hebrew Then       '<<   HEBREW       >>'
                frm.grdMainShow.RightToLeft = RightToLeft.Yes
                frm.MenuStrip1.RightToLeft = RightToLeft.Yes
                frm.dogGrid.RightToLeft = RightToLeft.Yes
                frm.doggrid2.RightToLeft = RightToLeft.Yes
                frm.PanelTablesMenu.Dock = DockStyle.Right
                frm.HousesSettingTablesTabs.RightToLeft = RightToLeft.Yes
                frm.HousesSettingTablesTabs.RightToLeftLayout = True
                frm.TabMainScreen.RightToLeft = RightToLeft.Yes
                frm.TabMainScreen.RightToLeftLayout = True
                ' Both branches bring the controls forward in the same order. The z-order, which
                ' WinForms also uses to lay out docked controls, therefore ends the same whichever
                ' language is chosen.
                frm.MenuStrip1.BringToFront()
                frm.ToolStrip1.BringToFront()
                frm.ToolStrip1.RightToLeft = RightToLeft.Yes
                frm.MainScreenPanel.BringToFront()
                frm.SettingTablesScreenPanel.BringToFront()
                frm.ContextMenuStrip1.RightToLeft = RightToLeft.Yes
            Else                                                            '<< ALL OTHERS LANG >>'
                frm.MenuStrip1.RightToLeft = RightToLeft.No
                frm.grdMainShow.RightToLeft = RightToLeft.No
                frm.dogGrid.RightToLeft = RightToLeft.No
                frm.doggrid2.RightToLeft = RightToLeft.No
                frm.PanelTablesMenu.Dock = DockStyle.Left
                frm.HousesSettingTablesTabs.RightToLeft = RightToLeft.No
                frm.HousesSettingTablesTabs.RightToLeftLayout = False
                frm.TabMainScreen.RightToLeft = RightToLeft.No
                frm.TabMainScreen.RightToLeftLayout = False
                frm.MenuStrip1.BringToFront()
                frm.ToolStrip1.BringToFront()
                frm.ToolStrip1.RightToLeft = RightToLeft.No
                frm.MainScreenPanel.BringToFront()
                frm.SettingTablesScreenPanel.BringToFront()
                frm.ContextMenuStrip1.RightToLeft = RightToLeft.No
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Runs the raw-XML migrations before deserializing. Each migration loads and may rewrite
    ''' Config.xml on its own, so the serializer only ever sees the migrated layout. Failures during
    ''' migration are swallowed, so loading continues with whatever state the file is in.
    ''' </summary>
    Public Sub LoadApplicationConfig_Set()
        Try

            ' SupportOLDImage fills this list from the legacy serial bitmask. The IDs are applied
            ' only after a successful load, because GetConfigData resets config_set.
            Dim OldImageHousesIDList As New List(Of Byte)

            Utilities.WriteLoggerFile("mfrmMain", "LoadApplicationConfig_Set", TeldaRo.Logger.LoggerLevel.Debug, 0, "Load application config and setting data", 0)

            ' Order matters. control_set is moved to the end before the farm name and old image
            ' are read. The collect-resolution and collect-set rewrites then run on the file that
            ' the earlier steps saved.
            Try
                SupportVersion404ControlSetChange()
                SupportVersion409FarmName()
                SupportOLDImage(OldImageHousesIDList)
                SupportVersion415MainScreenCollectResolution()
                SupportVersion421NewCollectSet()
            Catch ex As Exception
            End Try

            ' GetConfigData receives the path without ".xml". A successful load copies the file
            ' into the Archive folder, overwriting any older copy, so the archive always holds the
            ' last file that deserialized.
            If GetConfigData(SettingFolder & "Config") = True Then
                My.Computer.FileSystem.CreateDirectory(SettingFolder & "Archive")
                My.Computer.FileSystem.CopyFile(SettingFolder & "Config.xml", SettingFolder & "Archive\Config.xml", True)
                ' The image IDs replace HousesIDs only when the legacy bitmask had at least one
                ' bit set. An empty list keeps the value from the file.
                If OldImageHousesIDList.Count > 0 Then
                    config_set.SiteHousesImageForLocalConnection_Set.HousesIDs = OldImageHousesIDList
                End If
            Else
                Utilities.WriteErrorToFile("modMain", "LoadApplicationConfig_Set", Utilities.ErrorLevel.Minor, 0, "Error Loading the Config.XML, try to get one from the archive")
                ' The archive is used only when the main file fails to deserialize. If the archive
                ' also fails, config_set keeps the initialized defaults that GetConfigData set
                ' before trying.
                If My.Computer.FileSystem.FileExists(SettingFolder & "Archive\Config.xml") = True Then
                    If GetConfigData(SettingFolder & "Archive\Config") = True Then
                    Else
                        Utilities.WriteErrorToFile("modMain", "LoadApplicationConfig_Set", Utilities.ErrorLevel.Minor, 0, "Error Loading the Config.XML from the archive")
                    End If
                End If
            End If
            ' A stored Lang.ALL is turned into a concrete language here. The farm name is then
            ' read from global_set's indexed value for the current connection type.
            If config_set.global_set.languageIndex = Lang.ALL Then config_set.global_set.languageIndex = Lang.Arabic
            ' the first screen is in Arabic
            m_strCurrentFarmName = CStr(config_set.global_set(config_set.comm_set.conn_type))
        Catch ex As Exception
            ' Any unexpected exception is logged and not rethrown, so start-up continues with
            ' whatever config_set holds at that point.
            Utilities.WriteErrorToFile("modMain", "LoadApplicationConfig_Set", Utilities.ErrorLevel.Minor, 0, "Error Loading Config.XML:" & ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Converts a legacy collect section, either NewCollect_Set or Collect_Set, into a
    ''' CollectSetting built with AddFarm and stored under the root. It returns without change when
    ''' the file or both sections are missing.
    ''' </summary>
    Private Sub SupportVersion421NewCollectSet()
        If My.Computer.FileSystem.FileExists(SettingFolder & "Config.xml") = False Then
            Exit Sub
        Else
            Dim xelementMain As XElement = XElement.Load(SettingFolder & "Config.xml")
            Dim oldCollectSet As XElement

            ' NewCollect_Set is preferred when both sections exist. Only the chosen section is
            ' removed before the new element is added.
            If xelementMain.Element("NewCollect_Set") IsNot Nothing Then
                oldCollectSet = xelementMain.Element("NewCollect_Set")
            ElseIf xelementMain.Element("Collect_Set") IsNot Nothing Then
                oldCollectSet = xelementMain.Element("Collect_Set")
            Else
                Exit Sub
            End If

            Dim selectedSites As IEnumerable(Of XElement)
            Dim selectedHouses As IEnumerable(Of XElement)

            Dim newCollectSet As New CollectSetting
            Dim siteFarmName As String
            Dim oldCollectPreferences As XElement
            Dim collectPrefernces As New CollectPreferences
            Dim hash As Dictionary(Of String, List(Of String))
            Dim cpComplete As New ControllerInfo

            Try
                ' Keeps only SitesCollectSet entries with a non-empty FarmName whose
                ' HouseSelectedForCollect reads "true" in any letter case. A missing flag becomes
                ' "" and is therefore not selected.
                selectedSites = oldCollectSet.Descendants(XName.Get("SitesCollectSet")).Where(Function(x) x...<FarmName>.Value <> "" And IIf(x...<HouseSelectedForCollect>.Value Is Nothing, "", x...<HouseSelectedForCollect>.Value).ToString().ToLower() = "true")
                ' Each child of a selected entry is read as a farm that provides its own FarmName
                ' and CollectPreferences.
                For Each elem In selectedSites.Elements
                    siteFarmName = elem.Element("FarmName").Value
                    oldCollectPreferences = elem.Element("CollectPreferences")
                    collectPrefernces.copy_exist_set(oldCollectPreferences)

                    ' The same case-insensitive "true" test is applied to the houses nested under
                    ' HouseCollectSet.
                    selectedHouses = elem.Descendants(XName.Get("HouseCollectSet")).Elements(XName.Get("HouseCollectSet")).Where(Function(x) IIf(x...<HouseSelectedForCollect>.Value Is Nothing, "", x...<HouseSelectedForCollect>.Value).ToString().ToLower() = "true")
                    ' Maps each selected house's ControllerID to its TableName values. A duplicate
                    ' ControllerID makes ToDictionary throw, the Catch swallows it, and the file
                    ' is left unsaved and unchanged.
                    hash = selectedHouses.ToDictionary(Function(x) x...<ControllerID>.Value, Function(y) y.Descendants(XName.Get("TableName")).Select(Function(z) CStr(z.Value)).ToList())

                    For Each elem2 In selectedHouses
                        cpComplete.copy_exist_set(elem2.Element("HouseData"))

                        ' Each selected house is added with the farm's name and preferences, plus
                        ' the table list looked up by the ControllerID that copy_exist_set loaded
                        ' from HouseData.
                        newCollectSet.AddFarm(siteFarmName, collectPrefernces, cpComplete.ControllerID, hash(cpComplete.ControllerID))
                    Next
                Next

                ' The old section is removed and the new one added in the same XElement, and the
                ' file is saved only once all farms have converted without error.
                oldCollectSet.Remove()
                xelementMain.Add(newCollectSet.ToXElement)
                xelementMain.Save(SettingFolder & "Config.xml")

            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Moves the root's control_set element so it becomes the last child, and saves only when it
    ''' was not last already.
    ''' </summary>
    Private Sub SupportVersion404ControlSetChange()

        If My.Computer.FileSystem.FileExists(SettingFolder & "Config.xml") = False Then
            Exit Sub
        Else
            Try
                Dim xmlDoc As New Xml.XmlDocument
                xmlDoc.Load(SettingFolder & "Config.xml")


                Dim firstNode As Xml.XmlElement = xmlDoc.DocumentElement.FirstChild
                Dim LastNode As Xml.XmlElement = xmlDoc.DocumentElement.LastChild

                ' Load to 4.04 version only that has control_set After the other templates | Fix error where collect menu available only for 1 tenplate '
                If xmlDoc.DocumentElement.SelectSingleNode("control_set") Is Nothing Then
                    firstNode = Nothing
                    LastNode = Nothing
                    xmlDoc = Nothing
                    Exit Sub
                End If

                ' SelectSingleNode above has already found control_set, so this walk along the
                ' siblings ends on it instead of running off the end.
                If xmlDoc.DocumentElement.LastChild.Name <> "control_set" Then
                    Do
                        If firstNode.Name = "control_set" Then Exit Do
                        firstNode = firstNode.NextSibling
                    Loop

                    ' The node is detached and then inserted after the old last child, which makes
                    ' control_set the new last child.
                    xmlDoc.DocumentElement.RemoveChild(firstNode)
                    xmlDoc.DocumentElement.InsertAfter(firstNode, LastNode)
                    xmlDoc.Save(SettingFolder & "Config.xml")
                End If
                xmlDoc = Nothing
            Catch ex As Exception
            End Try

        End If
    End Sub
    ''' <summary>
    ''' Reads global_set/CurrentFarmName into m_strCurrentFarmName when its first child is text. An
    ''' empty element leaves the field as "".
    ''' </summary>
    Private Sub SupportVersion409FarmName()
        m_strCurrentFarmName = ""
        If My.Computer.FileSystem.FileExists(SettingFolder & "Config.xml") = False Then
            Exit Sub
        Else
            Dim xmlDoc As New Xml.XmlDocument
            xmlDoc.Load(SettingFolder & "Config.xml")
            Dim NewGlobalSetNode As Xml.XmlElement = xmlDoc.DocumentElement.SelectSingleNode("global_set")
            Dim NewFarmNameSetNode As Xml.XmlElement = NewGlobalSetNode.SelectSingleNode("CurrentFarmName")
            ' The TypeOf test skips an element with no child or a non-text child.
            If TypeOf NewFarmNameSetNode.FirstChild Is Xml.XmlText Then
                m_strCurrentFarmName = NewFarmNameSetNode.FirstChild.Value
            End If

            NewFarmNameSetNode = Nothing

            xmlDoc = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Rewrites a numeric CollectResolution as the COLLECT_RESULOTION member name that has that
    ''' value, for example the text "2" becomes the name of member 2.
    ''' </summary>
    Private Sub SupportVersion415MainScreenCollectResolution()
        m_strCurrentFarmName = ""
        If My.Computer.FileSystem.FileExists(SettingFolder & "Config.xml") = False Then
            Exit Sub
        Else
            Dim xmlDoc As New Xml.XmlDocument
            xmlDoc.Load(SettingFolder & "Config.xml")
            Dim NewMainScreenSetNode As Xml.XmlElement = xmlDoc.DocumentElement.SelectSingleNode("main_screen_set")
            Dim collectResoulotionNode As Xml.XmlElement = NewMainScreenSetNode.SelectSingleNode("CollectResolution")
            Dim collectResoulotionFirstChild = collectResoulotionNode.FirstChild
            ' After one conversion the value is a name, not a number, so later start-ups neither
            ' convert nor save again.
            If IsNumeric(collectResoulotionFirstChild.Value) = True Then
                collectResoulotionFirstChild.Value = System.Enum.ToObject(GetType(COLLECT_RESULOTION), CByte(collectResoulotionFirstChild.Value)).ToString()
                xmlDoc.Save(SettingFolder & "Config.xml")
            End If
            collectResoulotionNode = Nothing

            xmlDoc = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Reads the legacy serial template's exist_controllers bitmask and returns the house IDs it
    ''' encodes through the ByRef list. The list is untouched when the section or value is missing.
    ''' </summary>
    Private Sub SupportOLDImage(ByRef OldImageHousesIDList As List(Of Byte))
        If My.Computer.FileSystem.FileExists(SettingFolder & "Config.xml") = False Then
            Exit Sub
        Else
            Dim NumOfControllers As Integer
            Dim ExistControllers As ULong

            Dim xmlDoc As New Xml.XmlDocument
            xmlDoc.Load(SettingFolder & "Config.xml")

            Dim searchImageSettings As Xml.XmlElement = xmlDoc.DocumentElement.SelectSingleNode("control_set/search_image_settings")

            If searchImageSettings Is Nothing Then
                xmlDoc = Nothing
                Exit Sub
            End If

            ' The XPath picks the controllers_image_settings entry whose comm_type_image_setting
            ' is 'Serial'.
            Dim oldTemplate As Xml.XmlElement = searchImageSettings.SelectSingleNode("controllers_image_settings[comm_type_image_setting='Serial']/num_of_controllers")
            If TypeOf oldTemplate.FirstChild Is Xml.XmlText Then
                NumOfControllers = CStr(oldTemplate.FirstChild.Value)
            End If
            oldTemplate = Nothing
            oldTemplate = searchImageSettings.SelectSingleNode("controllers_image_settings[comm_type_image_setting='Serial']/exist_controllers")
            If TypeOf oldTemplate.FirstChild Is Xml.XmlText Then
                ' The text is converted implicitly to ULong, so non-numeric content throws out of
                ' this routine into the caller's Catch.
                ExistControllers = CStr(oldTemplate.FirstChild.Value)
                ' A zero mask has no houses, so ParseImage is skipped and the caller's list stays
                ' empty.
                If ExistControllers > 0 Then
                    OldImageHousesIDList = ParseImage(ExistControllers)
                End If
            End If
            oldTemplate = Nothing
            xmlDoc = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Turns a bitmask into 1-based positions of its set bits. Example: 5 (binary 101) gives a
    ''' match at shift 0, so it adds 1 and shifts to 2. Bit 0 of 2 is clear, so it shifts to 1 with
    ''' the counter at 2. That bit is set, so it adds 3. The result is {1, 3}.
    ''' </summary>
    Public Function ParseImage(ByVal oldImage As ULong) As List(Of Byte)
        Dim run = True
        Dim remainingBits As ULong
        Dim lowestBit As ULong
        Dim OnesCounter As Integer = 0
        Dim OldImageHousesIDList As New List(Of Byte)
        remainingBits = oldImage

        Do Until remainingBits <= 0
            run = True
            ' OnesCounter tracks how far the mask has been shifted. The inner loop then scans up
            ' to the next set bit of remainingBits and records its position.
            If oldImage >> OnesCounter > 0 Then
                While run = True
                    lowestBit = 1
                    lowestBit = remainingBits And lowestBit
                    If lowestBit = 1 Then
                        OnesCounter = OnesCounter + 1
                        OldImageHousesIDList.Add(CByte(OnesCounter))
                        run = False
                    Else
                        ' Stops the inner scan once 64 positions have been counted, the width of a
                        ' ULong.
                        If OnesCounter >= 64 Then
                            run = False
                        Else
                            remainingBits = remainingBits >> 1
                            OnesCounter = OnesCounter + 1
                        End If
                    End If
                End While
            End If

            ' Drops the bit just recorded, so the outer loop ends when no set bits are left.
            remainingBits = remainingBits >> 1
        Loop

        Return OldImageHousesIDList
    End Function

    ''' <summary>
    ''' Initializes the temporary object and config_set and applies defaults before deserializing.
    ''' config_set is overwritten only when deserialization succeeds, and any failure returns False
    ''' after logging.
    ''' </summary>
    Private Function GetConfigData(ByVal FullConfigFilePath As String) As Boolean
        Dim cTempConfig As New Config

        Try
            cTempConfig.initialize()
            config_set.initialize()
            DefaultSettings.DefaultAll()
            ' FullConfigFilePath has no extension; DeserializeXMLFileToObject receives it as
            ' given.
            If Utilities.DeserializeXMLFileToObject(GetType(Config), cTempConfig, FullConfigFilePath) = True Then
                config_set.copy_exist_set(cTempConfig)
                Return True
            Else
                Utilities.WriteErrorToFile("modMain", "GetConfigData", Utilities.ErrorLevel.Minor, 0, "{A} Error Loading the Config.XML")
                Return False
            End If
        Catch ex As Exception
            Utilities.WriteErrorToFile("modMain", "GetConfigData", Utilities.ErrorLevel.Minor, 0, "{B} Error Loading the Config.XML")
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Each type branch is tested in order and the first match wins. Platinum sites follow flag for
    ''' the relay extension and hide Graph. AC2000 and RSW2/SetPoint/Smart sites force Set and Graph
    ''' off whatever flag is.
    ''' </summary>
    Public Sub EnableDisableMainScreenTools(ByVal flag As Boolean)
        ' The tools belong to the UI thread; the site's threads (the ping's end) hand the call to it.
        If g_frmMainForm.InvokeRequired Then
            g_frmMainForm.Invoke(New Action(Of Boolean)(AddressOf EnableDisableMainScreenTools), flag)
            Exit Sub
        End If
        Try
            g_frmMainForm.btnHotKeys.Enabled = flag
            g_frmMainForm.btnUploadSettings.Enabled = flag
            g_frmMainForm.btnDownloadSettings.Enabled = flag
            g_frmMainForm.btnRelay.Enabled = flag
            g_frmMainForm.btnGraph.Enabled = flag
            ' mySite is queried with a set of controller types; each branch gives a different
            ' button set.
            If mySite(Utilities.ALL_PLATINUMS.ToArray()) = True Then
                g_frmMainForm.btnRelayExtension.Enabled = flag
                g_frmMainForm.btnGraph.Enabled = False      ' 20180313 not implement yet
                g_frmMainForm.btnGraph.Visible = False      ' 20180313 not implement yet
            ElseIf mySite(New ControllerType() {ControllerType.CONTROLLER_AC2000_Broiler,
                                                ControllerType.CONTROLLER_AC2000_SE_Broiler,
                                                ControllerType.CONTROLLER_AC2000_Pigs,
                                                ControllerType.CONTROLLER_AC2000_SE_Breeder,
                                                ControllerType.CONTROLLER_AC2000_Breeder,
                                                ControllerType.CONTROLLER_AC2000_SE_Pigs,
                                                ControllerType.CONTROLLER_AC2000_VG_Pig}) = True Then
                g_frmMainForm.btnSet.Enabled = False
                g_frmMainForm.btnGraph.Enabled = False      ' 20180313 not implement yet
            ElseIf mySite(New ControllerType() {ControllerType.RSW2, ControllerType.SetPoint, ControllerType.CONTOLLER_SMART}) = True Then
                g_frmMainForm.btnSet.Enabled = False
                g_frmMainForm.btnGraph.Enabled = False
            End If

            g_frmMainForm.LanguageToolStripMenuItem.Enabled = flag

            ' Send-to is always disabled here, whatever flag is.
            g_frmMainForm.btnSendTo.Enabled = False

            ' Vision follows flag only when VisionSetup is on; otherwise its state is left as it
            ' was.
            If config_set.global_set.VisionSetup = True Then
                g_frmMainForm.btnVision.Enabled = flag
            End If
        Catch ex As Exception

        End Try
    End Sub

    Public Delegate Sub EnableDisableToolsDelegate(ByVal flag As Boolean)
    ''' <summary>
    ''' Sets generic states first, then lets the connection type, the product-name check and the
    ''' site's displayed controller type override them. The later assignments therefore win, and
    ''' moving them earlier would undo the type-specific hiding.
    ''' </summary>
    Public Sub EnableDisableTools(ByVal flag As Boolean)
        If g_frmMainForm.InvokeRequired = True Then
            g_frmMainForm.Invoke(New EnableDisableToolsDelegate(AddressOf modMain.EnableDisableTools), flag)
        Else
            ' The relays test menu is hidden here and shown again below only for the PlatinumPro
            ' range.
            g_frmMainForm.RelaysTestScreenLayoutToolStripMenuItem.Visible = False
            g_frmMainForm.LanguageToolStripMenuItem.Enabled = flag
            g_frmMainForm.btnHotKeys.Visible = flag
            g_frmMainForm.btnRelay.Visible = True
            g_frmMainForm.btnSet.Visible = True
            If config_set.global_set.IsVisionEnable = True Then
                g_frmMainForm.btnVision.Visible = True
            End If
            g_frmMainForm.btnHelp.Visible = False

            g_frmMainForm.btnCollect.Visible = flag
            g_frmMainForm.btnCommunicator.Enabled = flag
            g_frmMainForm.btnMainScreen.Enabled = flag
            g_frmMainForm.btnSetting.Enabled = flag
            g_frmMainForm.btnCollect.Enabled = flag
            g_frmMainForm.btnUploadSettings.Enabled = flag
            g_frmMainForm.btnDownloadSettings.Enabled = flag
            g_frmMainForm.btnRelay.Enabled = flag       ' let the user open the relay screen and display {no data} when the communication is down
            g_frmMainForm.btnGraph.Enabled = flag
            If config_set.global_set.VisionSetup = True Then
                g_frmMainForm.btnVision.Enabled = flag
            End If

            ' Print and Send-to are always disabled. Alarm and Set are only ever disabled here,
            ' never enabled.
            g_frmMainForm.btnPrint.Enabled = False
            g_frmMainForm.btnSendTo.Enabled = False

            If flag = False Then
                g_frmMainForm.btnAlarm.Enabled = False
            End If

            g_frmMainForm.SirenActivationToolStripMenuItem.Enabled = flag
            g_frmMainForm.CustomizeMainScreenToolStripMenuItem.Enabled = flag
            g_frmMainForm.VisionSetupToolStripMenuItem.Enabled = flag
            If flag = False Then
                g_frmMainForm.btnSet.Enabled = False
            End If

            g_frmMainForm.HotKey0.Enabled = flag
            g_frmMainForm.HotKey1.Enabled = flag
            g_frmMainForm.HotKey2.Enabled = flag
            g_frmMainForm.HotKey3.Enabled = flag
            g_frmMainForm.HotKey4.Enabled = flag
            g_frmMainForm.HotKey5.Enabled = flag

            g_frmMainForm.btnHistoryBrowse.Visible = True
            g_frmMainForm.btnHistoryBrowse.Enabled = True     ' allways enable

            ' Serial disables both dial buttons, Modem enables only btnModem, and Internet enables
            ' only btnInternet. Any other connection type leaves both as they were.
            Select Case config_set.comm_set.conn_type
                Case Utilities.TransportDevices.Serial
                    g_frmMainForm.btnModem.Enabled = False
                    g_frmMainForm.btnInternet.Enabled = False
                Case Utilities.TransportDevices.Modem
                    g_frmMainForm.btnModem.Enabled = True
                    g_frmMainForm.btnInternet.Enabled = False
                Case Utilities.TransportDevices.Internet
                    g_frmMainForm.btnModem.Enabled = False
                    g_frmMainForm.btnInternet.Enabled = True
            End Select

            ' When the product name equals this string, Vision is hidden after all the earlier
            ' settings. The type branches below can hide it but never show it again.
            If My.Application.Info.ProductName = "FarmNet" Then
                g_frmMainForm.btnVision.Visible = False
                g_frmMainForm.VisionSetupToolStripMenuItem.Visible = False
            End If

            ' With no controllers no type can be chosen, so only Vision is hidden and the per-type
            ' settings are skipped.
            If mySite.controllers_list.Count = 0 Then
                g_frmMainForm.btnVision.Visible = False
                g_frmMainForm.VisionSetupToolStripMenuItem.Visible = False
            Else
                Dim DislayTypeOfController As ControllerType
                ' A site with one controller type uses its first controller's type. A mixed site
                ' picks by precedence: Platinum, Platinum_TEM, PlatinumPLUS, Classic, then any
                ' AC2000 type mapped to AC2000_Broiler. If none matches, the variable keeps the
                ' enum's default value.
                If mySite.SiteContainsOneTypeOfControllers = True Then
                    DislayTypeOfController = mySite.controllers_list.First.Value.ControlType
                Else
                    If mySite(New ControllerType() {ControllerType.Platinum}) = True Then
                        DislayTypeOfController = ControllerType.Platinum
                    ElseIf mySite(New ControllerType() {ControllerType.Platinum_TEM}) = True Then
                        DislayTypeOfController = ControllerType.Platinum_TEM
                    ElseIf mySite(New ControllerType() {ControllerType.PlatinumPLUS}) = True Then
                        DislayTypeOfController = ControllerType.PlatinumPLUS
                    ElseIf mySite(New ControllerType() {ControllerType.Classic}) = True Then
                        DislayTypeOfController = ControllerType.Classic
                    ElseIf mySite(New ControllerType() {ControllerType.CONTROLLER_AC2000_Broiler,
                                                        ControllerType.CONTROLLER_AC2000_SE_Broiler,
                                                        ControllerType.CONTROLLER_AC2000_Pigs,
                                                        ControllerType.CONTROLLER_AC2000_Breeder,
                                                        ControllerType.CONTROLLER_AC2000_SE_Breeder,
                                                        ControllerType.CONTROLLER_AC2000_SE_Pigs,
                                                        ControllerType.CONTROLLER_AC2000_VG_Pig}) = True Then
                        DislayTypeOfController = ControllerType.CONTROLLER_AC2000_Broiler
                    End If
                End If
                ' The PlatinumPro range is matched with To, so every type between PlatinumProFirst
                ' and PlatinumProLast shows the relays test menu.
                Select Case DislayTypeOfController
                    Case ControllerType.PlatinumProFirst To ControllerType.PlatinumProLast
                        g_frmMainForm.RelaysTestScreenLayoutToolStripMenuItem.Visible = True
                    Case ControllerType.PlatinumPLUS
                        g_frmMainForm.HotKey6.Visible = False
                        g_frmMainForm.HotKey7.Visible = False
                        g_frmMainForm.HotKey8.Visible = False
                        g_frmMainForm.HotKey9.Visible = False
                        g_frmMainForm.HotKey10.Visible = False
                        g_frmMainForm.HotKey11.Visible = False
                        g_frmMainForm.HotKey12.Visible = False
                        g_frmMainForm.HotKey13.Visible = False
                        g_frmMainForm.HotKey14.Visible = False
                        g_frmMainForm.HotKey15.Visible = False
                        g_frmMainForm.btnGraph.Visible = True
                        g_frmMainForm.btnGraph.Enabled = True
                    Case ControllerType.Platinum_TEM
                        g_frmMainForm.HotKey6.Visible = False
                        g_frmMainForm.HotKey7.Visible = False
                        g_frmMainForm.HotKey8.Visible = False
                        g_frmMainForm.HotKey9.Visible = False
                        g_frmMainForm.HotKey10.Visible = False
                        g_frmMainForm.HotKey11.Visible = False
                        g_frmMainForm.HotKey12.Visible = False
                        g_frmMainForm.HotKey13.Visible = False
                        g_frmMainForm.HotKey14.Visible = False
                        g_frmMainForm.HotKey15.Visible = False
                        g_frmMainForm.btnGraph.Visible = True
                        g_frmMainForm.btnGraph.Enabled = True
                    ' For Classic, hot keys 6–10 follow flag through Enabled and keys 11–15 follow
                    ' it through Visible. Graph is forced visible and enabled.
                    Case ControllerType.Classic
                        g_frmMainForm.HotKey6.Enabled = flag
                        g_frmMainForm.HotKey7.Enabled = flag
                        g_frmMainForm.HotKey8.Enabled = flag
                        g_frmMainForm.HotKey9.Enabled = flag
                        g_frmMainForm.HotKey10.Enabled = flag
                        g_frmMainForm.HotKey11.Visible = flag
                        g_frmMainForm.HotKey12.Visible = flag
                        g_frmMainForm.HotKey13.Visible = flag
                        g_frmMainForm.HotKey14.Visible = flag
                        g_frmMainForm.HotKey15.Visible = flag
                        g_frmMainForm.btnGraph.Visible = True
                        g_frmMainForm.btnGraph.Enabled = True
                    ' AC2000 sites hide the relay, hot-key, vision and set tools, force the
                    ' download and upload buttons on whatever flag is, and disable Graph.
                    Case ControllerType.CONTROLLER_AC2000_Broiler, ControllerType.CONTROLLER_AC2000_Breeder,
                         ControllerType.CONTROLLER_AC2000_SE_Broiler, ControllerType.CONTROLLER_AC2000_SE_Breeder,
                         ControllerType.CONTROLLER_AC2000_Pigs, ControllerType.CONTROLLER_AC2000_SE_Pigs,
                         ControllerType.CONTROLLER_AC2000_VG_Pig
                        g_frmMainForm.btnRelay.Visible = False
                        g_frmMainForm.btnHotKeys.Visible = False
                        g_frmMainForm.btnVision.Visible = False
                        g_frmMainForm.btnSet.Visible = False
                        g_frmMainForm.VisionSetupToolStripMenuItem.Visible = False
                        g_frmMainForm.btnDownloadSettings.Enabled = True
                        g_frmMainForm.btnDownloadSettings.Visible = True
                        g_frmMainForm.btnUploadSettings.Enabled = True
                        g_frmMainForm.btnUploadSettings.Visible = True
                        g_frmMainForm.btnGraph.Enabled = False

                    Case ControllerType.RSW2
                        g_frmMainForm.btnRelay.Visible = False
                        g_frmMainForm.btnVision.Visible = False
                        g_frmMainForm.btnSet.Visible = False
                        g_frmMainForm.btnHotKeys.Visible = False
                        g_frmMainForm.btnGraph.Enabled = False
                        g_frmMainForm.VisionSetupToolStripMenuItem.Visible = False

                    Case ControllerType.CONTOLLER_SMART
                        g_frmMainForm.btnRelay.Visible = False
                        g_frmMainForm.btnVision.Visible = False
                        g_frmMainForm.btnSet.Visible = False
                        g_frmMainForm.btnHotKeys.Visible = False
                        g_frmMainForm.btnGraph.Enabled = False
                        g_frmMainForm.VisionSetupToolStripMenuItem.Visible = False

                End Select
            End If
        End If
    End Sub
    ''' <summary>
    ''' Chooses buttons by the type of the house in focus, or else of the first valid controller. It
    ''' touches controls with no Invoke, so it must be called on the UI thread.
    ''' </summary>
    Public Sub EnableDisableMainScreenMenuButton()
        Dim ControlTypeInFocus As ControllerType
        ' The house whose type is read: the house in focus, else the first valid one.
        Dim objHouse As LinkedListNode(Of cController) = If(mySite.m_objHouseInFocus, mySite.FirstValidControllerInSite)
        ' The same in-focus-or-first-valid rule used for objHouse picks the type. With neither,
        ' only Vision is hidden and nothing else changes.
        If mySite.m_objHouseInFocus IsNot Nothing Then
            ControlTypeInFocus = mySite.m_objHouseInFocus.Value.ControlType
        ElseIf mySite.FirstValidControllerInSite IsNot Nothing Then
            ControlTypeInFocus = mySite.FirstValidControllerInSite.Value.ControlType
        Else
            g_frmMainForm.btnVision.Visible = False
            g_frmMainForm.VisionSetupToolStripMenuItem.Visible = False
            Exit Sub
        End If

        ' Download and upload are hidden first so only the AC2000 branch shows them.
        g_frmMainForm.btnDownloadSettings.Visible = False
        g_frmMainForm.btnUploadSettings.Visible = False
        Select Case ControlTypeInFocus
            Case ControllerType.Platinum, ControllerType.PlatinumProFirst To ControllerType.PlatinumProLast
                g_frmMainForm.btnRelay.Visible = True
                g_frmMainForm.btnHotKeys.Visible = True
                ' Vision is shown only when the controller's major version is below 5, for example
                ' 4. At 5 or above Vision and its setup menu keep their previous visibility.
                If objHouse.Value.ControllerInfo.ControllerVersionMajor < 5 Then
                    If config_set.global_set.IsVisionEnable = True Then
                        g_frmMainForm.btnVision.Visible = True
                    End If
                    g_frmMainForm.VisionSetupToolStripMenuItem.Visible = True
                End If
                g_frmMainForm.btnSet.Visible = True
            Case ControllerType.Platinum_TEM, ControllerType.Classic, ControllerType.PlatinumPLUS
                g_frmMainForm.btnRelay.Visible = True
                g_frmMainForm.btnHotKeys.Visible = True
                If objHouse.Value.ControllerInfo.ControllerVersionMajor < 5 Then
                    If config_set.global_set.IsVisionEnable = True Then
                        g_frmMainForm.btnVision.Visible = True
                    End If
                    g_frmMainForm.VisionSetupToolStripMenuItem.Visible = True
                End If
                g_frmMainForm.btnSet.Visible = True
                g_frmMainForm.btnRelayExtension.Visible = True
                ' Classic shares this branch but then has its relay extension hidden again.
                If ControlTypeInFocus = ControllerType.Classic Then g_frmMainForm.btnRelayExtension.Visible = False
            Case ControllerType.CONTROLLER_AC2000_Broiler, ControllerType.CONTROLLER_AC2000_Breeder,
                ControllerType.CONTROLLER_AC2000_SE_Broiler, ControllerType.CONTROLLER_AC2000_SE_Breeder,
                ControllerType.CONTROLLER_AC2000_Pigs, ControllerType.CONTROLLER_AC2000_SE_Pigs,
                ControllerType.CONTROLLER_AC2000_VG_Pig
                g_frmMainForm.btnRelay.Visible = False
                g_frmMainForm.btnHotKeys.Visible = False
                g_frmMainForm.btnVision.Visible = False
                g_frmMainForm.btnSet.Visible = False
                g_frmMainForm.VisionSetupToolStripMenuItem.Visible = False
                g_frmMainForm.btnRelayExtension.Visible = False
                g_frmMainForm.btnDownloadSettings.Visible = True
                g_frmMainForm.btnUploadSettings.Visible = True
                g_frmMainForm.btnDownloadSettings.Enabled = True
                g_frmMainForm.btnUploadSettings.Enabled = True
                g_frmMainForm.btnGraph.Enabled = False
            Case ControllerType.RSW2, ControllerType.CONTOLLER_SMART, ControllerType.SetPoint
                g_frmMainForm.btnRelay.Visible = False
                g_frmMainForm.btnVision.Visible = False
                g_frmMainForm.btnSet.Visible = False
                g_frmMainForm.btnHotKeys.Visible = False
                g_frmMainForm.btnGraph.Enabled = False
                g_frmMainForm.VisionSetupToolStripMenuItem.Visible = False
                g_frmMainForm.btnRelayExtension.Visible = False
        End Select
        ' Runs last, so the product-name check hides Vision even when a branch above showed it.
        If My.Application.Info.ProductName = "FarmNet" Then
            g_frmMainForm.btnVision.Visible = False
            g_frmMainForm.VisionSetupToolStripMenuItem.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Info is compared as an Object against DataDirection and TableGuiState values and the listed
    ''' numbers. Receive and Send open the info form, 301 leaves it as it is, and every other value
    ''' closes it.
    ''' </summary>
    Public Sub Table_Status(ByVal Info As Object)
        If DoNotDisplayCommMessage = True Then Exit Sub

        Select Case Info
            Case DataDirection.Receive
                g_frmMainForm.ShowCommunicationInfoForm(DataDirection.Receive)
            Case DataDirection.Send
                g_frmMainForm.ShowCommunicationInfoForm(DataDirection.Send)
            Case 131
                g_frmMainForm.CloseCommunicationInfoForm()
            Case 132
                g_frmMainForm.CloseCommunicationInfoForm()
            Case 134
                g_frmMainForm.CloseCommunicationInfoForm()
            Case 135
                g_frmMainForm.CloseCommunicationInfoForm()
            Case TableGuiState.TABLE_DISPLAYED
                g_frmMainForm.CloseCommunicationInfoForm()
            Case 301
                Exit Sub
            Case Else
                g_frmMainForm.CloseCommunicationInfoForm()
        End Select
    End Sub
    ''' <summary>
    ''' Does not touch the UI directly. It queues a Main countdown event with the text, icon and
    ''' color, and queues nothing while the site connection is shut down.
    ''' </summary>
    Public Sub ShowCommStatus(ByVal str_status As String, Optional ByVal icon_num As Integer = 0, Optional ByVal font_color As System.Drawing.Color = Nothing)
        If mySite.ConnectionShutdown = False Then ApplicationTimersClassObj.StartCoundown("Main", CountdownEventsID.ShowCommStatus, 1, New List(Of Object)({str_status, icon_num, font_color}))
    End Sub

    ''' <summary>
    ''' Rebuilds the main tab control with a single page titled after the first valid controller, or
    ''' an empty title when there is none. The relays test menu is shown only for CONTROLLER_VALVE.
    ''' </summary>
    Public Sub SetMainScreenTab()
        Dim index As Integer = -1
        Dim ControllerInFocus As LinkedListNode(Of cController)
        Dim valueNameAbstract As String = ""

        ControllerInFocus = mySite.FirstValidControllerInSite
        g_frmMainForm.TabMainScreen.TabPages.Clear()
        If ControllerInFocus IsNot Nothing Then
            valueNameAbstract = GetNameOfControllerTypeForDisplayInTheTabMain(ControllerInFocus.Value)
        End If
        g_frmMainForm.TabMainScreen.TabPages.Add(valueNameAbstract)
        g_frmMainForm.RelaysTestScreenLayoutToolStripMenuItem.Visible = False
        If ControllerInFocus IsNot Nothing Then
            If ControllerInFocus.Value.ControlType = ControllerType.CONTROLLER_VALVE Then
                g_frmMainForm.RelaysTestScreenLayoutToolStripMenuItem.Visible = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds a title as the localized type name, then the breed part, a space,
    ''' ControllerActualVersion and " SE" when it applies. Platinum-family controllers also get the
    ''' localized vent-mode name. Example: a Broiler controller that falls into Case Else gets " ("
    ''' &amp; the Broiler text &amp; ")".
    ''' </summary>
    Public Function GetNameOfControllerTypeForDisplayInTheTabMain(ByVal controller As cController) As String
        Dim flavorLevel As String = ""
        Dim valueName As String
        Dim appName As String = ""
        Dim breedType As String = Language.Item("COMMON_Broiler")
        Dim pigsType As String = "Pigs"
        ' The implicit conversion of the enum to String gives its numeric value, which becomes
        ' part of the "COMMON_Control_Type" language key.
        Dim typeString As String = controller.ControlType

        If controller.IsBreeder = True Then breedType = Language.Item("COMMON_Breeder")

        ' Fixed texts replace the breeder/broiler word for pig, Smart, AC2000, RSW2, layer and
        ' breeder types. Every other type gets the localized word in parentheses.
        Select Case controller.ControlType
            Case ControllerType.CONTROLLER_AC2000_VG_Pig, ControllerType.CONTROLLER_AC2000_SE_Pigs
                breedType = " (" & pigsType & ")"
            Case ControllerType.CONTOLLER_SMART
                breedType = ""
            Case ControllerType.CONTROLLER_AC2000_Broiler, ControllerType.CONTROLLER_AC2000_Breeder, ControllerType.CONTROLLER_AC2000_SE_Broiler,
                 ControllerType.CONTROLLER_AC2000_SE_Breeder, ControllerType.CONTROLLER_AC2000_Pigs
                breedType = ""
            Case ControllerType.PlatinumPigs
                breedType = " (" & pigsType & ")"
            Case ControllerType.CONTROLLER_VALVE, ControllerType.PlatinumPro_Layers
                breedType = " Layers"
            Case ControllerType.RSW2
                breedType = ""
            Case ControllerType.PlatinumPro_Breeder, ControllerType.RFS6, ControllerType.PlatinumTouch_Breeder, ControllerType.PlatinumPro_Breeder_Plus
                breedType = " Breeder"
            Case Else
                breedType = " (" & breedType & ")"
        End Select
        If IsTypeOfControllerIsAC2000SE(controller) = True Then
            flavorLevel = " SE"
        End If
        If controller.ControlType = ControllerType.CONTOLLER_SMART Then
            ' Smart controllers extend the key with "_" and their SmartTypeOriginal(False) value,
            ' giving a different name for each Smart variant.
            typeString = typeString & "_" & CType(controller, cControl_Smart).SmartTypeOriginal(False)
        End If
        ' For this product name the key gets an "_FarmNet" suffix and the SE flavor is dropped.
        If My.Application.Info.ProductName = "FarmNet" Then
            appName = "_FarmNet"
            flavorLevel = ""
        End If
        ' If the localized type name already contains "Pigs", the breed part is left out.
        If Language.Item("COMMON_Control_Type" & typeString & appName).Contains("Pigs") = True Then
            breedType = ""
        End If
        valueName = Language.Item("COMMON_Control_Type" & typeString & appName) & breedType & " " & controller.ControllerActualVersion & flavorLevel

        If Utilities.IsPLatinumFamily(controller.ControlType) = True Then
            valueName = valueName & " " & Language.Item("COMMON_VentMode" & controller.VentMode.ToString())
        End If

        Return valueName
    End Function
    ''' <summary>
    ''' Only the five listed AC2000 types are checked, and only a CtrlVerMajor of 8 counts as SE.
    ''' The types already named SE_Broiler and SE_Pigs return False.
    ''' </summary>
    Private Function IsTypeOfControllerIsAC2000SE(ByVal controller As cController) As Boolean
        If controller.ControlType = ControllerType.CONTROLLER_AC2000_Breeder Or
                controller.ControlType = ControllerType.CONTROLLER_AC2000_Broiler Or
                controller.ControlType = ControllerType.CONTROLLER_AC2000_SE_Breeder Or
                controller.ControlType = ControllerType.CONTROLLER_AC2000_VG_Pig Or
                controller.ControlType = ControllerType.CONTROLLER_AC2000_Pigs Then
            If CType(controller, cControl_AC2000Broiler).CtrlVerMajor = 8 Then
                Return True             '   SE
            End If
        End If
        Return False
    End Function

    Public Delegate Sub UpdateMainScreenMessangerDelegate()
    ''' <summary>
    ''' Copies the four message fields onto ToolStripMsg on the UI thread. The blink tick and
    ''' UpdateMainScreenMessage both call it to render the current state.
    ''' </summary>
    Private Sub UpdateMainScreenMsg()
        If g_frmMainForm.InvokeRequired = True Then
            g_frmMainForm.Invoke(New UpdateMainScreenMessangerDelegate(AddressOf modMain.UpdateMainScreenMsg))
        Else
            Try
                g_frmMainForm.ToolStripMsg.Text = m_strMainFormMassangerString
                g_frmMainForm.ToolStripMsg.ForeColor = m_objMainFormMassangerColor
                g_frmMainForm.ToolStripMsg.BackColor = m_objMainFormMassangerBGColor
                g_frmMainForm.ToolStripMsg.Visible = m_boolMainFormMassangerVisbilty
            Catch ex As Exception
                Utilities.WriteErrorToFile("clsSite", "HandleMainScreenUpdate", Utilities.ErrorLevel.Minor, 0, ex.ToString())
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The colors are ARGB integers. -16777216 is 0xFF000000, opaque black, and -1 is 0xFFFFFFFF,
    ''' opaque white. The new text is stored before the timer changes state, so a running blink
    ''' picks it up. The saving threads call it too: it runs on the UI thread, where the blinker
    ''' (a Windows Forms timer) ticks.
    ''' </summary>
    Public Sub UpdateMainScreenMessage(Optional ByVal msg As String = "", Optional ByVal blink As Boolean = False, Optional ByVal msgColor As Integer = -16777216, Optional ByVal msgBgColor As Integer = -1, Optional ByVal ShowTheMessage As Boolean = True)
        If g_frmMainForm.InvokeRequired = True Then
            g_frmMainForm.Invoke(New Action(Sub() UpdateMainScreenMessage(msg, blink, msgColor, msgBgColor, ShowTheMessage)))
            Exit Sub
        End If
        ' The text and visibility are stored before the timer is started or stopped, and the
        ' colors after. The UpdateMainScreenMsg call at the end renders all of them at once, so
        ' the new message shows without waiting for a tick.
        m_strMainFormMassangerString = msg
        m_boolMainFormMassangerVisbilty = ShowTheMessage
        If blink = True Then
            m_objMainFormMessageBlinkerTimer.Start()
        Else
            m_objMainFormMessageBlinkerTimer.Stop()
        End If
        m_objMainFormMassangerColor = Color.FromArgb(msgColor)
        m_objMainFormMassangerBGColor = Color.FromArgb(msgBgColor)
        UpdateMainScreenMsg()

    End Sub
    ''' <summary>
    ''' Renders the current state, then switches the text for the next tick. Example: with "Saving",
    ''' tick 1 shows it and clears the field, tick 2 shows "" and restores "Saving", and so on.
    ''' </summary>
    Private Sub m_objMainFormMessageBlinkerTimer_Tick(sender As Object, e As EventArgs) Handles m_objMainFormMessageBlinkerTimer.Tick
        ' Static, so the text saved here survives between ticks; it is initialized once, on the
        ' first tick.
        Static strTemp As String = m_strMainFormMassangerString
        UpdateMainScreenMsg()
        ' A non-empty text is saved into strTemp before it is blanked, so the next tick can
        ' restore it.
        If m_strMainFormMassangerString <> "" Then
            strTemp = m_strMainFormMassangerString
            m_strMainFormMassangerString = ""
        Else
            m_strMainFormMassangerString = strTemp
        End If
    End Sub

    ''' <summary>
    ''' Tells the connection forms apart. None is never given to a form; LoadCommForm replaces it
    ''' with NextConnectionFormToOpen.
    ''' </summary>
    Public Enum ConnectionFormsType As Integer
        NetworkSetup = 0
        ModemFarmList = 1
        InternetFarmList = 2
        None = 3
    End Enum

    ''' <summary>
    ''' The only open connection form. LoadCommForm reuses or replaces it, and
    ''' CloseCommunicationForm closes and disposes it.
    ''' </summary>
    Private m_objConnForm As ConnectionForm
    ''' <summary>
    ''' Base class for the connection forms; it records which kind of form an instance is.
    ''' </summary>
    Public Class ConnectionForm
        Inherits Form

        Public Sub New()
            ' Me.GetType() returns the derived form's runtime type, so a subclass gets its kind
            ' from its class name. Any other name keeps NetworkSetup.
            Select Case Me.GetType().Name
                Case "frmConnectInternet" : ConnectionFormType = ConnectionFormsType.InternetFarmList
                Case "frmModemDial" : ConnectionFormType = ConnectionFormsType.ModemFarmList
                Case "frmNetworkSetup" : ConnectionFormType = ConnectionFormsType.NetworkSetup
            End Select
        End Sub

        ''' <summary>
        ''' VB runs this initializer before the constructor body, so the Select above overrides it
        ''' for the three known forms.
        ''' </summary>
        Public Property ConnectionFormType As ConnectionFormsType = ConnectionFormsType.NetworkSetup
    End Class

    ''' <summary>
    ''' The form opened when LoadCommForm is called with None.
    ''' </summary>
    Public Property NextConnectionFormToOpen As ConnectionFormsType = ConnectionFormsType.NetworkSetup


    Public Delegate Sub ShowConnectuionFormDelegate()
    ''' <summary>
    ''' Off the UI thread it queues itself with BeginInvoke and returns at once. On the UI thread it
    ''' shows the form, restores it from minimized and makes it topmost.
    ''' </summary>
    Private Sub ShowConnectuionForm()
        Try
            If m_objConnForm IsNot Nothing Then
                If m_objConnForm.InvokeRequired = True Then
                    m_objConnForm.BeginInvoke(New ShowConnectuionFormDelegate(AddressOf modMain.ShowConnectuionForm))
                Else
                    If m_objConnForm IsNot Nothing Then
                        m_objConnForm.Show()
                        m_objConnForm.WindowState = FormWindowState.Normal
                        m_objConnForm.BringToFront()
                        m_objConnForm.TopMost = True
                        m_objConnForm.TopLevel = True
                        m_objConnForm.Focus()
                    End If
                End If
            End If
        Catch ex As Exception
            Utilities.WriteErrorToFile(, , , , ex.ToString())
        End Try
    End Sub
    ''' <summary>
    ''' Reuses the current form when it is alive and of the requested kind. A form of another kind
    ''' is closed first, and a disposed form is replaced by a new instance.
    ''' </summary>
    Public Sub LoadCommForm(Optional ByVal RequestedConnectionForm As ConnectionFormsType = ConnectionFormsType.None)

        If RequestedConnectionForm = ConnectionFormsType.None Then RequestedConnectionForm = NextConnectionFormToOpen
        If m_objConnForm IsNot Nothing Then
            If m_objConnForm.IsDisposed = False Then
                If m_objConnForm.ConnectionFormType <> RequestedConnectionForm Then
                    CloseCommunicationForm()
                Else
                    ShowConnectuionForm()
                    Exit Sub
                End If
            End If
        End If

        ' Only the three concrete kinds create a form.
        Select Case RequestedConnectionForm
            Case ConnectionFormsType.InternetFarmList
                m_objConnForm = New frmConnectInternet()

            Case ConnectionFormsType.ModemFarmList
                m_objConnForm = New frmModemDial()

            Case ConnectionFormsType.NetworkSetup
                m_objConnForm = New frmNetworkSetup()
        End Select
        ShowConnectuionForm()

    End Sub
    ''' <summary>
    ''' Does not open anything directly. It queues an OpenCommunicationForm countdown of 5 that
    ''' carries the requested kind.
    ''' </summary>
    Public Sub OpenCommunicationForm(Optional ByVal RequestedConnectionForm As ConnectionFormsType = ConnectionFormsType.None)
        ApplicationTimersClassObj.StartCoundown("Main", CountdownEventsID.OpenCommunicationForm, 5, New List(Of Object)({RequestedConnectionForm}))
    End Sub
    Public Delegate Sub CloseCommunicationFormDelegate()
    ''' <summary>
    ''' Closes the form on its own thread with a synchronous Invoke, then disposes it through
    ''' Utilities.DisposeObject. With no form it does nothing.
    ''' </summary>
    Public Sub CloseCommunicationForm()
        If m_objConnForm Is Nothing Then Exit Sub
        If m_objConnForm.InvokeRequired = True Then
            m_objConnForm.Invoke(New CloseCommunicationFormDelegate(AddressOf modMain.CloseCommunicationForm))
        Else
            If m_objConnForm IsNot Nothing Then
                m_objConnForm.Close()

                Utilities.DisposeObject(m_objConnForm)
            End If

        End If

    End Sub

End Module
