' Keeps a snapshot of which house controllers a site holds, and refreshes the main form's setting
' tabs, grid header, panel and chart from the site's controller list. SiteHousesImage is built
' from given IDs and attributes, or reset to IDs 1..N before a search. During a scan it collects
' found controllers with rising main-screen indices, and SetImageData() with no arguments then
' makes those found controllers the image. The UI helpers test InvokeRequired and call themselves
' again through Invoke, so the work runs on the form's thread. Shared state is g_frmMainForm,
' controllers_list, m_objHouseInFocus, CurrentControllerInMainScreenProcess and config_set.
Imports System.IO
Imports System.Linq.Enumerable
Imports System.Threading.Thread
Imports SpreadsheetLight

Imports DalnoMex
Imports DalnoMex.GP1Parameters
Imports DalnoMex.MainScreenParametersKeys
Imports DalnoMex.ManualSettingsParametersKeys
Imports DalnoMex.SettingPrmConstCls
Imports DalnoMex.Utilities

Partial Friend Class clsSite

#Region " Members Varabiels "

#End Region

#Region " SiteHousesImage "

	''' <summary>
	''' Provides pre-search snapshot to control or re-scan of site controllers
	''' </summary>
	''' <remarks></remarks>
	Partial Private Structure SiteHousesImage

		''' <summary> Houses to search or scanned, must be marked as contains </summary>
		''' <remarks></remarks>
		Public HousesIDs As LinkedList(Of Byte)
		''' <summary>
		''' Attribute entries for the image; both SetImageData overloads fill this, alongside
		''' HousesIDs.
		''' </summary>
		Public HousesControllersAttribute As List(Of ControllerInfo)
		''' <summary>
		''' Set True only when SetImageData with source lists passes every check; Initialize sets it
		''' back to False.
		''' </summary>
		Public ImageExist As Boolean
		''' <summary>
		''' Set when collect, contains controller we found there model and version
		''' Cleared when new collect start
		''' </summary>
		''' <remarks></remarks>
		Private FoundHousesAttrib As List(Of ControllerInfo)
		''' <summary>
		''' IDs of controllers found in the current scan, in the order AddControllerFoundInScan
		''' received them.
		''' </summary>
		Private FoundHousesIDs As List(Of Byte)

		''' <summary>
		''' One "major.minor.revision" string per entry of HousesControllersAttribute, rebuilt by
		''' SetControllersVersionsList.
		''' </summary>
		Private ControllersVersions As List(Of String)
		Public NewImage As Boolean
		Public NumberOfHousesToSearch As Byte
		Public SaveImage As Boolean
		''' <summary>
		''' Set when scan start, increment with controller found
		''' </summary>
		''' <remarks></remarks>
		Public MainScreenIndexCounter As Byte
		Public NewTypeOrVersionFouned As Boolean

		''' <summary>
		''' This is a Structure, so assigning it copies the value-type fields such as counters and
		''' flags, while the List and LinkedList fields still point at the same list objects.
		''' Initialize runs inside SetImageData and creates every list, so the structure is usable
		''' only after this constructor.
		''' </summary>
		Public Sub New(SrcHousesID As List(Of Byte), SrcHousesControllersAttribute As List(Of ControllerInfo), ImageFromMap As Boolean)

			SaveImage = False
			MainScreenIndexCounter = 1

			SetImageData(SrcHousesID, SrcHousesControllersAttribute, ImageFromMap)
			NewTypeOrVersionFouned = False
		End Sub

		''' <summary>
		''' Creates new list objects instead of clearing the old ones. A list returned earlier by
		''' GetFoundHousesIDs therefore stops seeing later additions. HousesIDs is filled with
		''' 1..NumberOfControllers (3 gives 1,2,3; 0 gives an empty list), and the scan index
		''' counter restarts at 1.
		''' </summary>
		Private Sub Initialize(Optional NumberOfControllers As Short = MAXIMUM_CONTROLLER_NUM)
			HousesIDs = New LinkedList(Of Byte)
			ControllersVersions = New List(Of String)

			MainScreenIndexCounter = 1
			For I = 1 To NumberOfControllers
				HousesIDs.AddLast(I)

			Next

			HousesControllersAttribute = New List(Of ControllerInfo)

			ImageExist = False
			FoundHousesAttrib = New List(Of ControllerInfo)
			FoundHousesIDs = New List(Of Byte)

		End Sub

		''' <summary>
		''' Rebuilds HousesIDs with duplicates dropped and first-occurrence order kept; for example,
		''' {3,1,3} gives 3,1.
		''' </summary>
		Private Sub SetControllersIDsList(ControllersIDs As List(Of Byte))

			HousesIDs.Clear()
			For Each ID In ControllersIDs
				If Not HousesIDs.ToList.Contains(ID) Then

					HousesIDs.AddLast(ID)
				End If
			Next

		End Sub

		''' <summary>
		''' Fill controllers versions list according to Houses_controllers_attribute
		''' </summary>
		''' <remarks></remarks>
		Private Sub SetControllersVersionsList()

			' Clears and refills the list, so its count always equals the attribute count;
			' duplicate versions are kept.
			ControllersVersions.Clear()
			For Each controller_attr In HousesControllersAttribute
				' The parts are joined with dots: major 1, minor 12, revision 3 gives "1.12.3".
				' ControllerVersionExistInImage must build the same form.
				Dim ver = controller_attr.ControllerVersionMajor.ToString & "." & controller_attr.ControllerVersionMinor.ToString & "." & controller_attr.ControllerVersionRevision.ToString
				ControllersVersions.Add(ver)
			Next

		End Sub

		''' <summary>
		''' Setting controller Attribute and id list for first time (when file created). clear current list and fill it.
		''' </summary>
		''' <remarks></remarks>
		Public Sub SetImageData()

			' Replaces the image with the controllers found in the scan, in found order, and takes
			' each ID from its attribute. ControllersVersions and ImageExist are left unchanged
			' here.
			HousesIDs.Clear()
			HousesControllersAttribute.Clear()
			For Each controller_attr In FoundHousesAttrib
				HousesIDs.AddLast(controller_attr.ControllerID)
				HousesControllersAttribute.Add(controller_attr)
			Next

		End Sub

		''' <summary>
		''' Set controllers ID and controllers attribute list to reflect one controller -
		''' full controller image or new selected controller
		''' </summary>
		''' <param name="SrcHousesID"></param>
		''' <param name="SrcHousesControllersAttribute"></param>
		''' <remarks></remarks>
		Public Sub SetImageData(SrcHousesID As List(Of Byte), SrcHousesControllersAttribute As List(Of ControllerInfo), ImageFromMap As Boolean)

			' The reset runs before the checks, so any early exit below leaves HousesIDs as
			' 1..MAXIMUM_CONTROLLER_NUM, empty attribute lists, and ImageExist False.
			Me.Initialize()

			If IsNothing(SrcHousesID) Then Exit Sub

			If SrcHousesID.Count = 0 Then Exit Sub

			' Only a source that is not ImageFromMap must bring a non-empty attribute list with
			' one entry per ID. A map image may bring fewer attributes, or Nothing.
			If Not ImageFromMap Then
				If SrcHousesControllersAttribute.Count = 0 Then Exit Sub

				If Not SrcHousesID.Count = SrcHousesControllersAttribute.Count Then Exit Sub
			End If

			' For example, IDs {2,5} with two attributes give HousesIDs 2,5, two attribute entries
			' and two version strings.
			SetControllersIDsList(SrcHousesID)

			If Not IsNothing(SrcHousesControllersAttribute) Then
				HousesControllersAttribute.AddRange(SrcHousesControllersAttribute.ToArray)
			End If

			SetControllersVersionsList()

			ImageExist = True

		End Sub


		''' <summary>
		''' The index comes from the counter, which starts at 1 after construction or Initialize, so
		''' the third controller found gets 3. The stored entry carries that index, and both found
		''' lists grow together.
		''' </summary>
		Public Sub AddControllerFoundInScan(ControllerAttribute As ControllerInfo)

			ControllerAttribute.MainScreenIndex = MainScreenIndexCounter
			MainScreenIndexCounter += 1

			FoundHousesAttrib.Add(ControllerAttribute)
			FoundHousesIDs.Add(ControllerAttribute.ControllerID)

		End Sub

		Public Sub UpdateFoundControllerAttribute(ControllerAttribute As ControllerInfo)

			'update list with controller attribute: if controller with same ID found, replace it

			Dim I As Integer

			For I = 0 To FoundHousesAttrib.Count - 1
				If FoundHousesAttrib(I).ControllerID = ControllerAttribute.ControllerID Then
					ControllerAttribute.MainScreenIndex = FoundHousesAttrib(I).MainScreenIndex
					FoundHousesAttrib.RemoveAt(I)
					Exit For
				End If

			Next

			FoundHousesAttrib.Insert(I, ControllerAttribute)

		End Sub

		''' <summary>
		''' Full reset, the same as Initialize; the search list becomes IDs
		''' 1..NumberOfControllersToSearch.
		''' </summary>
		Public Sub SetNumberOfControllersToSearch(NumberOfControllersToSearch As Short)

			Me.Initialize(NumberOfControllersToSearch)

		End Sub

		''' <summary>
		''' Returns the list object itself, so the caller sees controllers added later until
		''' Initialize replaces it.
		''' </summary>
		Public Function GetFoundHousesIDs() As List(Of Byte)
			Return FoundHousesIDs
		End Function

	End Structure

#End Region
#Region " Private Methods "
	''' <summary>
	''' objProtocolError is late-bound, so its ErrorCode, ErrorDescription, ProtocolState and
	''' Attempt members are resolved at run time. The log line wraps each value in brackets, such as
	''' "[Code:10]", and ShowProtocolErrors decides whether it is shown.
	''' </summary>
	Private Sub HandleProtocolErrorEvent(ByVal objProtocolError As Object)

		' when protocol send error it uses this event to send error description to site.
		' there are two types of errors , one is connectivity error and the other is logical error in set values.

		Dim log_msg As String = "[" & Now() & "] , [Receive Error From Protocol!] , [Code:" & objProtocolError.ErrorCode & "],[Description:" & objProtocolError.ErrorDescription & "],[Protocol State:" & objProtocolError.ProtocolState & "],[Attempt:" & objProtocolError.Attempt & "]"
		Dim prot_err_str = "[" & Now() & "] , [Error]"
		Utilities.WriteLoggerFile("clsSite", "HandleProtocolErrorEvent", 0, 0, "Receive Protocol Error: " & log_msg, 0, config_set.DebugSet.ShowProtocolErrors, True, "", False, True)

		Try
			If Me.m_enumMainScreenORTableSettingMode = SystemGeneralState.TABLE_READING Then
				If ((objProtocolError.ErrorCode = 10) Or (objProtocolError.ErrorCode < 0)) And (objProtocolError.Attempt >= 3) Then
				End If
			End If

		Catch ex As Exception
		End Try

	End Sub

	''' <summary>
	''' Set house in focus (face of application) 
	''' It will become part of the connect process all relevant data will be read and displayed.
	''' </summary>
	''' <param name="ControllerNumber"></param>
	''' <remarks></remarks>
	Public Sub SetCurrentControllerInSettingMode(ControllerNumber As Integer)
		' When no node matches ControllerNumber, the house in focus and its hot-key captions stay
		' as they were.
		Dim node_house_in_focus = Me.Node(ControllerNumber)

		If Not node_house_in_focus Is Nothing Then
			'set m_objHouseInFocus to the house we go to setting mode in.
			Me.m_objHouseInFocus = node_house_in_focus

			Me.m_objHouseInFocus.Value.SetHotKeysCaption()
		End If
	End Sub

	Private Sub UpdateSettingTabs(controllerBeeingValidatedID As Integer, AddRemoveTab As _AddRemoveSettingTab)

		' Invoke blocks until the form's thread has run this same method with the same arguments;
		' that call takes the Else branch.
		If g_frmMainForm.HousesSettingTablesTabs.InvokeRequired Then

			g_frmMainForm.HousesSettingTablesTabs.Invoke(New UpdateSettingTabsDelegate(AddressOf UpdateSettingTabs), New Object() {controllerBeeingValidatedID, AddRemoveTab})

		Else

			Dim TabKey As String
			Dim TabName As String


			' When no tabs exist, nothing is removed; the first house's tab is added below.
			If g_frmMainForm.HousesSettingTablesTabs.TabPages.Count = 0 And AddRemoveTab = _AddRemoveSettingTab.RemoveTab Then Exit Sub


			Try

				If AddRemoveTab = _AddRemoveSettingTab.AddTab Then

					' Allows at most one tab per controller in controllers_list.
					If g_frmMainForm.HousesSettingTablesTabs.TabPages.Count >= Me.controllers_list.Count Then

						Utilities.WriteLoggerFile("clsSite", "UpdateSettingTabs", 0, 0, "Try to add Tab where there are already tab for all controllers", 0, True, False, "", False, False)
						Exit Sub
					End If

					Utilities.WriteLoggerFile("clsSite", "UpdateSettingTabs", 0, 0, "Add {1} Tab for house: " + controllerBeeingValidatedID.ToString + " current # tabPages: " + g_frmMainForm.HousesSettingTablesTabs.TabPages.Count.ToString, 0, True, False, "", False, False)

					' Insert(index, key, text) is used below, so TabName (the ID string) is the
					' key and TabKey is the caption. For example, ID 4 named "North" gives key "4"
					' and the caption "House North" in the current language; an unnamed house
					' shows "4".
					TabKey = controllerBeeingValidatedID.ToString
					If Not Me.Node(controllerBeeingValidatedID.ToString).Value.NameItem = "" Then
						TabKey = Language.Item("COMMON_House") & " " & Me.Node(controllerBeeingValidatedID.ToString).Value.NameItem
					End If

					TabName = controllerBeeingValidatedID.ToString

					If g_frmMainForm.HousesSettingTablesTabs.TabPages.Count = 0 Then
						Utilities.WriteLoggerFile("clsSite", "UpdateSettingTabs", 0, 0, "Add {2} Tab for house: " + controllerBeeingValidatedID.ToString + " current # tabPages: " + g_frmMainForm.HousesSettingTablesTabs.TabPages.Count.ToString, 0, True, False, "", False, False)

						' FindMyTabOrdinalPosition returns a 1-based position and Insert needs a
						' 0-based index, hence the minus 1. Both branches insert the same way and
						' differ only in the log text.
						g_frmMainForm.HousesSettingTablesTabs.TabPages.Insert(Me.FindMyTabOrdinalPosition(controllerBeeingValidatedID) - 1, TabName, TabKey)
						' The tab is found by its key, and the controller ID is also kept in Tag.
						g_frmMainForm.HousesSettingTablesTabs.TabPages.Item(TabName).Tag = controllerBeeingValidatedID.ToString

					Else
						Utilities.WriteLoggerFile("clsSite", "UpdateSettingTabs", 0, 0, "Insert Tab for house: " + controllerBeeingValidatedID.ToString + " current # tabPages: " + g_frmMainForm.HousesSettingTablesTabs.TabPages.Count.ToString, 0, True, False, "", False, False)

						g_frmMainForm.HousesSettingTablesTabs.TabPages.Insert(Me.FindMyTabOrdinalPosition(controllerBeeingValidatedID) - 1, TabName, TabKey)
						g_frmMainForm.HousesSettingTablesTabs.TabPages.Item(TabName).Tag = controllerBeeingValidatedID.ToString

					End If

				Else

					' A remove request for an ID without a tab does nothing.
					If g_frmMainForm.HousesSettingTablesTabs.TabPages.ContainsKey(controllerBeeingValidatedID.ToString) Then

						Utilities.WriteLoggerFile("clsSite", "UpdateSettingTabs", 0, 0, "RemoveByKey", 0, True, False, "", False, False)

						If g_frmMainForm.HousesSettingTablesTabs.TabPages.Count >= 1 Then

							g_frmMainForm.HousesSettingTablesTabs.TabPages.RemoveByKey(controllerBeeingValidatedID.ToString)

							' When the removed tab belonged to the house in focus, both focus and
							' the main-screen process move to the first valid controller. Its grid
							' column is selected only while some tab remains.
							If Me.m_objHouseInFocus.Value.ControlNumber = controllerBeeingValidatedID Then
								Me.m_objHouseInFocus = Me.FirstValidControllerInSite
								Me.CurrentControllerInMainScreenProcess = Me.FirstValidControllerInSite

								If Not g_frmMainForm.HousesSettingTablesTabs.TabPages.Count < 1 Then
									g_frmMainForm.grdMainShow.Columns.Item(Me.m_objHouseInFocus.Value.ControlNumber).Selected = True
								End If
							End If
						Else
							Utilities.WriteLoggerFile("clsSite", "UpdateSettingTabs", 0, 0, "RemoveByKey 2", 0, True, False, "", False, False)

						End If

					End If

				End If

			Catch ex As Exception
				WriteErrorToFile("clsSite", "UpdateSettingTabs", 0, 0, ex.ToString, 0, False, "", False)
			End Try
		End If

	End Sub

	''' <summary>
	''' Walks the controllers from FirstValidControllerInSite, skipping those that still need
	''' validation, and tracks the grid column of the last validated one before the target. If that
	''' column is lower than the target's, the target gets previous + 1; for example, previous 2 and
	''' target 5 give 3, and a first target in column 1 gives 0 + 1 = 1. If the ID is never met,
	''' TabPosition keeps its default of 0.
	''' </summary>
	Private Function FindMyTabOrdinalPosition(controllerBeeingValidatedID As Integer) As Integer

		Dim TabPosition As Integer
		Dim PreviousControllerTabPosition As Integer = 0
		Dim current_house As LinkedListNode(Of cController)
		current_house = Me.FirstValidControllerInSite

		Do While Not current_house Is Nothing

			If Not current_house.Value.ControllerNeedToValidate Then

				If controllerBeeingValidatedID = current_house.Value.ControlNumber Then

					If PreviousControllerTabPosition < current_house.Value.ColumnIndexInMainScreenGrid Then
						TabPosition = PreviousControllerTabPosition + 1
					Else
						TabPosition = current_house.Value.ColumnIndexInMainScreenGrid
					End If

					Exit Do
				End If

				PreviousControllerTabPosition = current_house.Value.ColumnIndexInMainScreenGrid

			End If

			current_house = current_house.Next

		Loop


		Return TabPosition
	End Function

	' <summary>
	'  UpdateMainScreenGridHeader update main screen House grid header. It can be call from different threads
	'  so it invoke a UpdateMainScreenGridHeader_delegate
	'  if necessary.
	' </summary>
	' <param name="controller_name">current controller number </param>
	' <param name="controller_id"></param>
	' <remarks></remarks>
	Private Sub UpdateMainScreenGridHeader(controller_name As String, controller_id As Integer)
		' The grid column index is the controller ID. Its width comes from the config table for
		' the current connection type, and any exception, such as a column that does not exist, is
		' ignored.
		If g_frmMainForm.grdMainShow.InvokeRequired Then
			Dim d As New UpdateMainScreenGridHeaderDelegate(AddressOf UpdateMainScreenGridHeader)
			' update the main screen grid header with controller name. 
			' this function works as delegate for other thread to properly update the grid.
			g_frmMainForm.grdMainShow.Invoke(d, New Object() {controller_name, controller_id})
		Else
			Try
				g_frmMainForm.grdMainShow.Columns(controller_id).HeaderCell.Style.Font = g_frmMainForm.HeaderFont(FontStyle.Bold)
				g_frmMainForm.grdMainShow.Columns(controller_id).HeaderText = controller_name
				g_frmMainForm.grdMainShow.Columns(controller_id).HeaderCell.Style.ForeColor = Color.DodgerBlue
				g_frmMainForm.grdMainShow.Columns(controller_id).Width = config_set.cols_width(config_set.comm_set.conn_type).col_width(controller_id)
			Catch ex As Exception
			End Try
		End If
	End Sub

	''' <summary>
	''' UpdateMainScreenPanel update main screen panel content. The panel is hide/show according to connect procedure progress
	''' It can be called from different thread and if so it invoke UpdateMainScreenPanel_delegate
	''' </summary>
	''' <param name="VisibileState"></param>
	''' <remarks></remarks>
	Private Sub UpdateMainScreenPanel(VisibileState As Boolean)
		' Marshals to the grid's thread the same way, and only toggles MainScreenPanel visibility.
		If g_frmMainForm.grdMainShow.InvokeRequired Then
			Dim d As New UpdateMainScreenPanelDelegate(AddressOf UpdateMainScreenPanel)
			g_frmMainForm.grdMainShow.Invoke(d, New Object() {VisibileState})
		Else
			Try
				g_frmMainForm.MainScreenPanel.Visible = VisibileState
			Catch ex As Exception
			End Try
		End If
	End Sub

	''' <summary>
	''' Returns the site to an idle, empty state: flags reset, tabs and main screen cleared, tools
	''' disabled, controllers list emptied, and the focus and process references set to Nothing. A
	''' failure while clearing tabs is ignored so the remaining resets still run.
	''' </summary>
	Public Sub SetClassMainMembersToThereDefaults()

		Me.m_boolAutoCollectRunning = False
		Me.m_boolAutoCollectCountdownStart = False

		WriteLoggerFile("clsSite", "SetClassMainMembersToThereDefaults", 0, 0, "", 0, True, False, "", False, False)

		Me.m_boolStopSearchProcess = False
		Me.m_boolSearchCommunicator = True

		Try
			g_frmMainForm.HousesSettingTablesTabs.TabPages.Clear()
		Catch ex As Exception

		End Try

		ClearMainScreen()
		Call EnableDisableTools(False)

		Me.m_enumCollectState = CollectStates.COLLECT_IDLE
		Me.controllers_list.Clear()

		Me.CurrentControllerInMainScreenProcess = Nothing
		Me.m_objHouseInFocus = Nothing

		Me.m_boolAbortCollectingProcess = False
		Me.m_boolSiteContainsOneTypeOfControllers = True

		Me.m_boolSendToInProcess = False

		If Not Me.m_boolApplicationEndRequest Then

			Me.m_boolApplicationEndRequest = False

		End If
		g_objVision = Nothing

		If Not Me.m_listIntSiteExistControllersIDs Is Nothing Then
			Me.m_listIntSiteExistControllersIDs.Clear()
		End If

	End Sub

	''' <summary>
	''' The threshold starts at 60 and is multiplied by the factor chosen for the resolution; any
	''' resolution not listed keeps 60. For example, COLLECT_5SECONDS gives 300, so a last collect
	''' at 10:00:00 checked at 10:06:00 gives 360 &gt; 300, which returns True.
	''' </summary>
	Private Function CheckTimeForCollect(CollectResolution As COLLECT_RESULOTION, RequestedDataToCollect As DataToCollect) As Boolean
		' Availplow power ,DHR:saves and request according to seconds rather than minutes as the others !!!!!!!!
		'so we need to use seconds as conversion time.

		Dim intSetResulotionAccordingToSeconds As Integer = 60

		Dim datCurrentDateTime As Date = CurrentControllerInMainScreenProcess.Value.LastCollectTime(RequestedDataToCollect)
		Dim datControllerCurrentDateTime As Date

		Dim boolTimeForCollect As Boolean = False

		' Rebuilt from its parts, so milliseconds are dropped before the comparison.
		datControllerCurrentDateTime = New Date(Date.Now.Year, Date.Now.Month, Date.Now.Day, Date.Now.Hour, Date.Now.Minute, Date.Now.Second)

		Select Case CollectResolution

			Case COLLECT_RESULOTION.COLLECT_5SECONDS
				intSetResulotionAccordingToSeconds *= 5

			Case COLLECT_RESULOTION.COLLECT_10SECONDS
				intSetResulotionAccordingToSeconds *= 10

			Case COLLECT_RESULOTION.COLLECT_15SECONDS
				intSetResulotionAccordingToSeconds *= 15

			Case COLLECT_RESULOTION.COLLECT_30SECONDS
				intSetResulotionAccordingToSeconds *= 30

			Case COLLECT_RESULOTION.COLLECT_1MINUTE
				intSetResulotionAccordingToSeconds *= 60

			Case COLLECT_RESULOTION.COLLECT_2MINUTES
				intSetResulotionAccordingToSeconds *= 120

			Case COLLECT_RESULOTION.COLLECT_4MINUTES
				intSetResulotionAccordingToSeconds *= 240

			Case COLLECT_RESULOTION.COLLECT_8MINUTES
				intSetResulotionAccordingToSeconds *= 480

			Case COLLECT_RESULOTION.COLLECT_10MINUTES
				intSetResulotionAccordingToSeconds *= 600

			Case COLLECT_RESULOTION.COLLECT_12MINUTES
				intSetResulotionAccordingToSeconds *= 720

			Case COLLECT_RESULOTION.COLLECT_24MINUTES
				intSetResulotionAccordingToSeconds *= 1440

		End Select

		' Duration takes the absolute value, so a stored time in the future also counts toward the
		' threshold.
		Dim ts As TimeSpan = datControllerCurrentDateTime.Subtract(datCurrentDateTime)
		ts = ts.Duration()

		If ts.TotalSeconds > intSetResulotionAccordingToSeconds Then

			boolTimeForCollect = True

		End If

		' On success the stored time moves to now, so the next check for this data kind measures
		' from this collect.
		If boolTimeForCollect Then
			Me.CurrentControllerInMainScreenProcess.Value.LastCollectTime(RequestedDataToCollect) = Date.Now
		End If

		Return boolTimeForCollect

	End Function

	''' <summary>
	''' An unknown connection type gives an empty label. The farm name is left out only when
	''' AddFarmNm is False and the connection is MODEM_INTERNET_; for example, a serial port with
	''' AddFarmNm False still gives "Local network   Farm &lt;name&gt;".
	''' </summary>
	Public Function NetworkTypeString(Optional AddFarmNm As Boolean = True) As String

		Dim networkText As String

		If config_set.comm_set.conn_type = Utilities.TransportDevices.DEMO_ Then 'Demo
			networkText = Language.Item("COMMON_Demo")
		ElseIf config_set.comm_set.conn_type = Utilities.TransportDevices.SERIAL_PORT_ Then 'Local network
			networkText = Language.Item("COMMON_Local_Network")
		ElseIf config_set.comm_set.conn_type = Utilities.TransportDevices.MODEM_ Then 'Modem
			networkText = Language.Item("COMMON_Modem")
		ElseIf config_set.comm_set.conn_type = Utilities.TransportDevices.MODEM_INTERNET_ Then 'Modem Internet
			networkText = Language.Item("COMMON_Modem_Internet")
		Else
			networkText = ""
		End If


		If AddFarmNm Or (Not config_set.comm_set.conn_type = Utilities.TransportDevices.MODEM_INTERNET_) Then

			networkText += "   " + Language.Item("COMMON_Farm_") + " " & m_strFarmName

		End If

		Return networkText

	End Function

	''' <summary>
	''' The communication manual menu item ends hidden in every path that does not throw.
	''' </summary>
	Public Sub SetHelpMenu(ByVal vent_mode As DalnoMex.VentMode)

		Try
			g_frmMainForm.CommunicationManualToolStripMenuItem.Visible = False

			If My.Application.Info.ProductName = "FarmNet" Then
				g_frmMainForm.CommunicationManualToolStripMenuItem.Visible = False
			End If

		Catch ex As Exception

		End Try

	End Sub

	''' <summary>
	''' Builds a one-row table with one column per controller. Each value is read from that
	''' controller's grid column in the average-temperature row, which is found through
	''' m_objHouseInFocus, and non-numeric cells become 0. The Y axis is then widened by 10% each
	''' way and stored as Integer; for example, values 20 and 25 give min 18 and max 27.5, which
	''' rounds to 28. Any exception, such as a duplicate column name, stops the build quietly,
	''' returns the table as built so far and leaves the chart axes unchanged.
	''' </summary>
	Public Function UpdateDataTableChart() As DataTable

		Dim dt_rt As New DataTable
		Dim max As Integer = 0
		Dim min As Integer = 0
		Dim cell_value As Object = 0

		Try

			Dim current_house As LinkedListNode(Of cController)
			current_house = Me.controllers_list.First
			Do While Not current_house Is Nothing
				dt_rt.Columns.Add(g_frmMainForm.dt_main_screen.Rows(Me.m_objHouseInFocus.Value.AvgTempIndex)(0) & " " & Language.Item("COMMON_House") & " " & current_house.Value.NameItem)
				current_house = current_house.Next
			Loop

			dt_rt.Rows.Add()
			current_house = Me.controllers_list.First
			Dim i As Integer = 0
			Do While Not current_house Is Nothing
				cell_value = g_frmMainForm.dt_main_screen.Rows(Me.m_objHouseInFocus.Value.AvgTempIndex)(current_house.Value.ColumnIndexInMainScreenGrid)
				If Not IsNumeric(cell_value) Then cell_value = 0
				dt_rt.Rows(0)(i) = cell_value
				If Val(dt_rt.Rows(0)(i)) > max Then max = dt_rt.Rows(0)(i)
				If i = 0 Then
					min = dt_rt.Rows(0)(i)
				Else
					If Val(dt_rt.Rows(0)(i)) < min Then min = dt_rt.Rows(0)(i)
				End If

				current_house = current_house.Next
				i += 1
			Loop

			min = min - (min * 0.1)
			max = max * 1.1
			g_frmMainForm.real_time_chart.MaxYAxis = max
			g_frmMainForm.real_time_chart.MinYAxis = min

		Catch ex As Exception

		End Try

		Return dt_rt

	End Function

	''' <summary>
	''' A failed language reload is logged and the loop goes on to the next controller.
	''' </summary>
	Public Sub LoadNewSelectedLanguageForControllers()

		For Each current_controller As cController In Me.controllers_list

			Try

				current_controller.LoadControlLanguageFromCSV()

			Catch ex As Exception
				Utilities.WriteErrorToFile("", "", current_controller.ControlNumber, 0, "Failed to reload selected language for controller:" & ex.ToString, 0, False, "", False)
			End Try

			If g_frmMainForm.HousesSettingTablesTabs.TabPages.ContainsKey(current_controller.ControlNumber.ToString) Then
				' This runs outside the Try. A controller without a tab yet gets its caption when
				' UpdateSettingTabs adds the tab; the caption is the one given there, with the house name.
				g_frmMainForm.HousesSettingTablesTabs.TabPages.Item(current_controller.ControlNumber.ToString).Text = Language.Item("COMMON_House") & " " & current_controller.NameItem

			End If

			' Set for every controller, whether or not its reload succeeded.
			current_controller.CustomizeMainScreen = True

		Next

	End Sub

	''' <summary>
	''' Create an SYDANIX csv uploader for new controller
	''' </summary>
	''' <remarks></remarks>
	Private Sub SYDANIX_CreateUploader()

		' One uploader is kept per controller ID and is created only when collecting for SYDANIX
		' is enabled. m_intPingTargetControllerID must already point at the controller.
		If config_set.global_set.CollectForSYDANIX Then

			' Created lazily on first use, with one entry per controller ID.
			If m_listObjSYDANIXUploaders Is Nothing Then m_listObjSYDANIXUploaders = New Dictionary(Of Integer, SYDANIX_CollectedData)

			If Not m_listObjSYDANIXUploaders.ContainsKey(m_intPingTargetControllerID.Value) Then

				Dim uploader_setting As New SYDANIX_UploaderSetting(config_set.SydaNix_Set.Domain, config_set.SydaNix_Set.DomainUserName, config_set.SydaNix_Set.DomainPassword,
																  m_strFarmName, m_intPingTargetControllerID.Value, LogsFolder,
																  config_set.SydaNix_Set.RemoteDirectory, config_set.SydaNix_Set.UploadIntervalsInMinutes)

				m_listObjSYDANIXUploaders.Add(m_intPingTargetControllerID.Value, New SYDANIX_CollectedData(uploader_setting))
			End If

		End If

	End Sub

	''' <summary>
	''' Looks up the uploader by the current controller number, so SYDANIX_CreateUploader must
	''' already have added that ID or the Dictionary indexer throws. Values come from the
	''' controller's main-screen items, and "NA" fills the positions that are not read here.
	''' </summary>
	Private Sub SYDANIX_AddRead()

		Dim ControllerID As Integer = CurrentControllerInMainScreenProcess.Value.ControlNumber

		If Not (m_listObjSYDANIXUploaders Is Nothing) Then m_listObjSYDANIXUploaders(ControllerID).AddData(
			CurrentControllerInMainScreenProcess.Value.GetMainScreenItemValueByKey(AVERAGE_TEMPERATURE), "NA", "NA",
			CurrentControllerInMainScreenProcess.Value.GetMainScreenItemValueByKey(WATER), "NA", "NA",
			CurrentControllerInMainScreenProcess.Value.GetMainScreenItemValueByKey(VENTCURRONDAY), CurrentControllerInMainScreenProcess.Value.GetMainScreenItemValueByKey(VENT_VALUE),
			CurrentControllerInMainScreenProcess.Value.GetMainScreenItemValueByKey(EXHAUSTFANS_VALUE),
			CurrentControllerInMainScreenProcess.Value.GetMainScreenItemValueByKey(TOTAL_INPUT_CO2))

	End Sub

#End Region

End Class
