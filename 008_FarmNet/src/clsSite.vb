' Holds the site-level state for the house controllers kept in controllers_list and owns the
' communication manager that connects the application to them. Lookup properties walk that linked
' list to find controllers by number, name, grid column, password or validation state. The main
' screen properties forward to a parameters manager that the MainScreenLanguage setter creates, so
' it must run before they are read. Connections go through EstablishConnection, which rebuilds the
' layer via CreateCommunicationLayer after DisconnectConnection has flagged the transporter, while
' a separate test manager serves test sessions. DisconnectConnection and WaitForNetworkRecover
' move m_enumMainScreenProcessState between sleep, idle and network-wait states.
Imports System.Threading
Imports Communication
Imports Belrirel
Imports DalnoMex
Imports System.IO.Ports
Imports SolnoLio
Imports FarmNet._4._30._4_Tables
Imports FilesUploader

Partial Friend Class clsSite

#Region "Constance and Members"

    Public m_listBoolSignature As List(Of Boolean) = New List(Of Boolean)

    Public m_boolReloadConfig As Boolean = False

    Private Const JALRARIO As Boolean = True

    Private Const HISTORY_IN_IDLE_STATE As Int32 = 0

    Private m_boolSendToInProcess As Boolean
    Private m_listIntSendToTargetHouseIds As List(Of Integer)
    Private m_objHouseInCollect As cController
    Private m_enumCollectState As CollectStates

    Private m_objCollect As clsHistoryCollectManager

    Private m_objListHistoryTablesToCollect As List(Of Object) = New List(Of Object)
    Private m_objListNoneHistoryTablesToCollect As List(Of Object) = New List(Of Object)
    Private m_objdtCollectedHouseDetails As DataTable
    Private m_strCollectTargetFolder As String
    Private m_strCollectResultDBFileName As String
    Private m_intCollectProgressBarValue As Integer
    Private m_listIntHousesBeingSavedToExcel As Dictionary(Of Integer, Dictionary(Of String, Boolean))
    Private m_strSavingMsg As String
    Private m_strSavedMsg As String
    Private m_intSavedHouseCount As Integer
    Private m_objController As cController
    Private m_boolSiloEventsCollectInProcess As Boolean = False
    Private m_listIntHousesNumberToCollect As List(Of Integer)
    Private m_objCollectTask As Task
    Private m_boolCollectTaskCanceled As Boolean = False
    Private m_objCollectTaskCancelToken As CancellationTokenSource
    Private m_intTotalTablesCollecting As Integer = 0

    Private m_boolRemoteCollectInProcess As Boolean
    ''' <summary>
    ''' Starts at WaitForConnection. DisconnectConnection moves it to SleepMode, and
    ''' WaitForNetworkRecover moves it to IDLE on recovery or to WaitForNetworkToRecover while the
    ''' network is still down.
    ''' </summary>
    Private m_enumMainScreenProcessState As MainScreenTableReadProcessStates = MainScreenTableReadProcessStates.WaitForConnection
    Private m_structDeviceProtocolInfo As DeviceProtocolPreferences
    Private m_enumReconnectState As ReconnectStates

    Private m_intMainScreenFirstPass As Byte = 0

    ''' <summary>
    ''' WaitForNetworkRecover clears this once m_boolNetworkRecovered is seen and the connection has
    ''' been re-established.
    ''' </summary>
    Private m_boolNetworkError As Boolean = False
    Private m_boolNetworkRecovered As Boolean = False ' This Flag tel the system if the Network is recovered from failor
    ''' <summary>
    ''' Start point for the elapsed-hours check in WaitForNetworkRecover against
    ''' TimeToWaitForNetworkToRecoverInHours.
    ''' </summary>
    Private m_objNetworkDisconnectedTime As DateTime
    Private m_boolTerminateVelvonoNet As Boolean = False
    Private m_boolSaveLoadSettingInProcess As Boolean = False
#End Region 'Constance and Members

    'Members
    Public controllers_list As LinkedList(Of cController) = New LinkedList(Of cController)

    ''' <summary>
    ''' The constructor resets this to Nothing, so code reading the focused house must allow for no
    ''' focus.
    ''' </summary>
    Public m_objHouseInFocus As LinkedListNode(Of cController)

    'Handle The House That is about to start the Main Screen Proccess
    Private m_objControllerInMainScreenReadProcess As LinkedListNode(Of cController)

    Private m_boolAutoCollectRunning As Boolean
    Private m_boolAutoCollectCountdownStart As Boolean

    Private m_dtCollectErrors As DataTable
    Private m_dtCollectErrorsList As DataTable

    Public m_objCollectThread As Thread
    Public sendToThread As Thread


    Private m_objFileUploaderThread As Thread

#Region "Search Variables"
    ''' <summary>
    ''' Stays at -1 until the FirstPassword setter assigns a value.
    ''' </summary>
    Private _FirstPassword As Int32 = -1
    Private _SearchProcessAborted As Boolean = False
#End Region

    ''' <summary>
    ''' Starts as IDLE and is exposed read-only through MainScreenORTableSettingMode.
    ''' </summary>
    Private m_enumMainScreenORTableSettingMode As SystemGeneralState = SystemGeneralState.IDLE
    Private _ModemDialingProgressScreen As frmDialing

    Private m_boolRestartApplication As Boolean = False

    Private m_frmFlash As Form
    Private m_boolDisconnectTrasporter As Boolean = False

    Private m_intFirstLoadIndicator As Int32 = 0

    Private m_linkListNodeNextHouseForAlaramRead As LinkedListNode(Of cController)

    Private m_frmAlarm As New frmAlarmComm()
    Private m_frmSendToAll As frmNewSendTo

    Private m_listHotKeys As New List(Of HotKeysContainer)

    ''' <summary>
    ''' Defaults to True. HiSpeedModemConnection reads and writes it.
    ''' </summary>
    Private m_boolHiSpeedModemConnection As Boolean = True

    ''' <summary>
    ''' Builds a default CommunicationManager and an empty SiteHousesImage, clears both controller
    ''' cursors and the auto-collect flag, then registers events and creates the send-to-all and
    ''' collect forms. The farm name is read from config_set.global_set, using the configured
    ''' connection type as the index. The stopwatch starts here, so its elapsed time counts from
    ''' construction.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        m_objCommunication = New CommunicationManager
        m_structSiteHousesImage = New SiteHousesImage
        m_objHouseInFocus = Nothing
        m_objControllerInMainScreenReadProcess = Nothing
        m_boolAutoCollectRunning = False

        ' Runs after the communication manager and the houses image are assigned, so both objects
        ' already exist when registration executes.
        RegisterForEvents()
        m_frmSendToAll = New frmNewSendTo
        m_frmCollect = New frmNewCollect
        m_strFarmName = config_set.global_set(config_set.comm_set.conn_type)

        m_objStopwatch = New Stopwatch
        m_objStopwatch.Start()
    End Sub

    ''' <summary>
    ''' The setter serialises writes with SyncLock on this instance, but the getter reads the field
    ''' without the lock. A Boolean read is atomic, so a reader sees either the old value or the new
    ''' one.
    ''' </summary>
    Public Property SaveLoadSettingInProcess As Boolean
        Get
            Return m_boolSaveLoadSettingInProcess
        End Get
        Set(value As Boolean)
            SyncLock Me
                m_boolSaveLoadSettingInProcess = value
            End SyncLock
        End Set
    End Property

    Public ReadOnly Property FarmName As String
        Get
            Return m_strFarmName
        End Get
    End Property

    ''' <summary>
    ''' The backing field is typed Object and initialised to False, so the getter converts it to
    ''' Boolean on return.
    ''' </summary>
    Public Property MapScanImage As Boolean
        Get
            Return m_boolMapScanImage
        End Get
        Set(value As Boolean)
            m_boolMapScanImage = value
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes go straight through the ControlData controller, which must therefore be
    ''' assigned before this property is used.
    ''' </summary>
    Public Property DoneFirstLoadSession As Boolean
        Get
            Return ControlData.DoneFirstLoadSession
        End Get
        Set(value As Boolean)
            ControlData.DoneFirstLoadSession = value
        End Set
    End Property

    Public Overridable Property Controller As cController
        Get
            Return m_objController
        End Get
        Set(value As cController)
            m_objController = value
        End Set
    End Property

    ''' <summary>
    ''' True when the count of controllers in reconnect state equals the list size. With 4
    ''' controllers and a count of 4 it is True, and with a count of 3 it is False. An empty list
    ''' with the count still at 0 also gives True.
    ''' </summary>
    Public ReadOnly Property LostConnectionToSite As Boolean
        Get
            Return m_intCountControllersInReconnectState = controllers_list.Count
        End Get
    End Property

    ''' <summary>
    ''' Returns False at the first controller that does not require a password, so the result is
    ''' True only when every controller requires one. An empty list yields True.
    ''' </summary>
    Public ReadOnly Property NoPasswordEnteredForHouses As Boolean
        Get
            For Each objController As cController In controllers_list
                If Not objController.PasswordRequired Then
                    Return False
                End If
            Next

            Return True
        End Get
    End Property

    ''' <summary>
    ''' Wraps m_objControllerInMainScreenReadProcess, which the constructor resets to Nothing.
    ''' </summary>
    Public Property CurrentControllerInMainScreenProcess As LinkedListNode(Of cController)
        Get
            Return m_objControllerInMainScreenReadProcess
        End Get
        Set(value As LinkedListNode(Of cController))
            m_objControllerInMainScreenReadProcess = value
        End Set
    End Property

    Public ReadOnly Property MainScreenORTableSettingMode As SystemGeneralState
        Get
            Return m_enumMainScreenORTableSettingMode
        End Get
    End Property

    Public ReadOnly Property SendToInProcess As Boolean
        Get
            Return m_boolSendToInProcess
        End Get
    End Property

#Region "Declaration"

#Region "Connection Objects:"

    'Communication LAyer
    Private m_objCommunication As CommunicationManager

    ''' <summary>
    ''' Separate manager used for test sessions. SetConnectionForTest creates it on first use, and
    ''' CloseCommunicationPort(True) closes its port.
    ''' </summary>
    Private m_objTestCommunication As CommunicationManager

    ''' <summary>
    ''' These three callbacks are handed to the manager built in CreateCommunicationLayer. The test
    ''' manager is created with Nothing in their place.
    ''' </summary>
    Private m_ObjConnectionCompleteCallback As Action(Of Object) = New Action(Of Object)(AddressOf ConnectionProccessCompleteCallback)
    Private m_ObjDisconnectionCompleteCallback As Action(Of Object) = New Action(Of Object)(AddressOf DisconnectionProccessCompleteCallback)
    Private m_ObjConnectionShutdownCallback As Action(Of Object) = New Action(Of Object)(AddressOf ConnectionShutDownCallback)

    Private m_listObjConnectionForms As List(Of Object) = New List(Of Object)


#End Region

    Private m_boolAbortCollectingProcess As Boolean = False

#Region "Obsolete Before 6"
    Private ControlData As cController

    ''' <summary>
    ''' Indexed by transport type. CreateCommunicationLayer reads the entry at
    ''' config_set.comm_set.conn_type and SetConnectionForTest reads the entry at
    ''' TransportersType.Com, so the list must hold an entry for each index used.
    ''' </summary>
    Private m_arrayIntDefaultTransporterDelayTime As List(Of Integer) = New List(Of Integer)

    ''' <summary>
    ''' Set from the IsTestCommunication argument of EstablishConnection and cleared by
    ''' CloseCommunicationPort when FromCommunicationTest is passed.
    ''' </summary>
    Private m_boolCommunicationTestInProcess As Boolean = False

    ''' <summary>
    ''' Created by the MainScreenLanguage setter. The main screen getters in the Properties region
    ''' dereference it without a Nothing check.
    ''' </summary>
    Private m_objMainScreenParametersManager As clsMainScreenParametersManager

    Public LanguageControl As MyCol

    Private m_boolShowAlarm As Boolean

    Private m_boolStartAlarmCountdown As Boolean = False
    Private m_boolStartReminderCountdown As Boolean = False
    Private m_boolStartMainScreenUpdateCountdown As Boolean = False

    Private m_boolSiteContainsOneTypeOfControllers As Boolean

    ''' <summary>
    ''' Feeds AvailableLangauges, which puts English first and skips duplicates.
    ''' </summary>
    Private m_enumListAvailableLangauges As New List(Of Lang)
    ''' <summary>
    ''' Searched by ControllerTypeExistInSite.
    ''' </summary>
    Private m_enumListSiteControllersTypes As New List(Of ControllerType)
    ''' <summary>
    ''' Searched by ControllerVersionExistInSite, which uses exact string matching.
    ''' </summary>
    Private m_strListSiteControllersVersion As New List(Of String)

    Private m_frmCollect As frmNewCollect
    Private m_objSyncLockObject As Object = New Object
    Private m_boolStopSearchProcess As Boolean = False
    Private m_boolApplicationEndRequest As Boolean = False
    Private m_boolConnectToSiteInProcess As Boolean = False
    Private m_boolSearchCommunicator As Boolean = False
    ''' <summary>
    ''' SiteControllersIDs returns this list as is, and ControllerIDByMainScreenGridColumnIndex
    ''' walks it.
    ''' </summary>
    Private m_listIntSiteExistControllersIDs As List(Of Integer)

    Private m_objThread As Thread

    Private m_boolCommunicationDeviceChanged As Boolean = False
    Private m_intGrowthDayForRSW As Short
    Private m_intMainScreenNotUpdatedCounter As Integer
    Private m_strFarmName As String
    Private m_objStopwatch As Stopwatch
    Public m_boolReadWriteAlarm As Boolean = False

    Protected m_objTableReadWrite As Object

    Private m_enumPingProcessState As PingControllersStates = PingControllersStates.IDLE
    Private m_enumLoadControllerConfigState As LoadControllerConfigurationStates = LoadControllerConfigurationStates.IDLE
    Private m_enumSreachProcessState As SearchProcessStates = SearchProcessStates.IDLE
    Private m_structSiteHousesImage As SiteHousesImage
    Private m_boolMapScanImage As Object = False
    Private m_frmSearch As frmSplash
    Private m_intPingTargetControllerID As LinkedListNode(Of Byte) = Nothing
    ''' <summary>
    ''' LostConnectionToSite compares this with controllers_list.Count.
    ''' </summary>
    Private m_intCountControllersInReconnectState As Short = 0
    Private m_objControllerInProcess As LinkedListNode(Of cController)
    Private m_boolMainScreenLoadCountdown As Boolean = False
    Private m_strMainScreenStopReasone As String = ""
    Private m_boolConnectionShutdown As Boolean = False
    Private syncobj As Object = New Object
    Private m_boolSettingMode As Boolean = False
    Private m_objSettingModeThread As Thread
    Private m_enumCheckAlarmState As SettingModeState
    Private m_structAlarm As cNetAlarm
    Private m_listObjSYDANIXUploaders As Dictionary(Of Integer, SYDANIX_CollectedData)

    ''' <summary>
    ''' Builds a new list on each call. It starts with Lang.Eng and then appends the name of each
    ''' listed language not already present, keeping first-seen order. If the source holds Eng
    ''' followed by another language twice, the result holds Eng and that language once each.
    ''' </summary>
    Public ReadOnly Property AvailableLangauges As List(Of String)
        Get
            Dim listAvailableLangauges As New List(Of String)(New String() {Lang.Eng.ToString})

            For Each ListedLanguage As Lang In m_enumListAvailableLangauges
                If Not listAvailableLangauges.Contains(ListedLanguage.ToString) Then
                    listAvailableLangauges.Add(ListedLanguage.ToString)
                End If
            Next

            Return listAvailableLangauges
        End Get
    End Property


    ''' <summary>
    ''' True if any of the given types exists in the site. With an empty list it returns False.
    ''' </summary>
    Default Public ReadOnly Property ControllerTypeExistInSite(ByVal TypeOfControllerList() As ControllerType) As Boolean
        Get
            For Each TypeOfController As ControllerType In TypeOfControllerList
                If m_enumListSiteControllersTypes.Contains(TypeOfController) Then
                    Return True
                End If
            Next

            Return False
        End Get
    End Property


    ''' <summary>
    ''' Takes any number of version strings through ParamArray and returns True at the first exact
    ''' match. Called with no arguments, it returns False.
    ''' </summary>
    Public ReadOnly Property ControllerVersionExistInSite(ByVal ParamArray ControllersVersionList() As String) As Boolean
        Get
            For Each ControllerVersion As String In ControllersVersionList
                If m_strListSiteControllersVersion.Contains(ControllerVersion) Then
                    Return True
                End If
            Next

            Return False
        End Get
    End Property

    Public ReadOnly Property SiteContainsOneTypeOfControllers As Boolean
        Get
            Return m_boolSiteContainsOneTypeOfControllers
        End Get
    End Property

    ''' <summary>
    ''' Scans until it finds a controller whose ControllerNeedToValidate is False and then returns
    ''' False. If no such controller exists, including for an empty list, the result is True.
    ''' </summary>
    Public ReadOnly Property AllControllerInListNeedValidation As Boolean
        Get
            Dim NodeController As LinkedListNode(Of cController) = Me.controllers_list.First
            Dim boolStatusApproved As Boolean = False

            Do Until NodeController Is Nothing
                If Not NodeController.Value.ControllerNeedToValidate Then
                    boolStatusApproved = True
                    Exit Do
                End If

                NodeController = NodeController.Next
            Loop

            If Not boolStatusApproved Then
                Return True
            End If

            Return False
        End Get
    End Property

    Public Property SearchProcessAborted As Boolean
        Get
            Return _SearchProcessAborted
        End Get
        Set(value As Boolean)
            _SearchProcessAborted = value

        End Set
    End Property

    'This Property works on the server side only. on the client side the relevant value is stored
    'on the controller configuration class
    Public Property FirstPassword As Integer
        Get
            Return _FirstPassword
        End Get
        Set(value As Integer)
            _FirstPassword = value
        End Set
    End Property
#End Region 'Obsolete Before 6

    ''' <summary>
    ''' Returns the first node that needs no validation and requires no password, or Nothing when
    ''' the walk passes the last node. The And operator does not short-circuit, so both conditions
    ''' are evaluated for every node visited.
    ''' </summary>
    Public ReadOnly Property FirstValidControllerInSite As LinkedListNode(Of cController)
        Get
            Dim ControllerInHouse As LinkedListNode(Of cController) = controllers_list.First()

            Do Until ControllerInHouse Is Nothing

                If ControllerInHouse.Value.ControllerNeedToValidate = False And
                   ControllerInHouse.Value.PasswordRequired = False Then
                    Exit Do
                End If

                ControllerInHouse = ControllerInHouse.Next

            Loop

            Return ControllerInHouse

        End Get

    End Property

#End Region 'Declaration

#Region "Properties"

    ''' <summary>
    ''' The first call creates the parameters manager from LanguageMainScreen.CSV in LanguageFolder
    ''' with the requested language. SetLanguage is still applied on that first call. The setter
    ''' then reloads the parameters into the main form's table and refreshes the main screen.
    ''' </summary>
    Public WriteOnly Property MainScreenLanguage As Lang
        Set(ByVal value As Lang)
            If m_objMainScreenParametersManager Is Nothing Then
                m_objMainScreenParametersManager = New clsMainScreenParametersManager(LanguageFolder & "LanguageMainScreen.CSV", value)
            End If

            m_objMainScreenParametersManager.SetLanguage(value)

            ' Runs after SetLanguage, so the reload sees the language just set.
            LoadMainScreenParameters(g_frmMainForm.dt_main_screen)

            'Update the main screen 
            g_frmMainForm.UpdateMainScreenData(True)
        End Set
    End Property

    ''' <summary>
    ''' Requires the parameters manager, which the MainScreenLanguage setter creates. The same holds
    ''' for the other main screen getters that follow.
    ''' </summary>
    Public ReadOnly Property NumberOfMainScreenRows As Integer
        Get
            Return m_objMainScreenParametersManager.NumberOfDisplayedItems
        End Get
    End Property

    Public ReadOnly Property MainScreenDisplayedParameterKey(ParameterIndex As Integer) As MainScreenParametersKeys
        Get
            Return m_objMainScreenParametersManager.DisplayedItemsKeys(ParameterIndex)
        End Get

    End Property

    Public ReadOnly Property MainScreenRelevantParameterKey(ParameterIndex As Integer) As MainScreenParametersKeys
        Get
            Return m_objMainScreenParametersManager.RelevantItemsKeys(ParameterIndex)
        End Get

    End Property


    ''' <summary>
    ''' Passes DisplayedItemsOnly to the manager unchanged. The argument defaults to False, which
    ''' requests the full list.
    ''' </summary>
    Public ReadOnly Property MainScreenParameters(Optional ByVal DisplayedItemsOnly As Boolean = False) As List(Of MainScreenParameterDefinition)
        Get
            Return m_objMainScreenParametersManager.MainScreenParameters(DisplayedItemsOnly)
        End Get

    End Property

    'TotalMainScreenParameters
    Public ReadOnly Property TotalMainScreenStatusParameters As Integer
        Get
            Return m_objMainScreenParametersManager.TotalMainScreenStatusParameters
        End Get

    End Property
    Public ReadOnly Property TotalMainScreenSensorsParameters As Integer
        Get
            Return m_objMainScreenParametersManager.TotalMainScreenSensorsParameters
        End Get

    End Property

    Public ReadOnly Property TotalMainScreenActivesParameters As Integer
        Get
            Return m_objMainScreenParametersManager.TotalMainScreenActivesParameters
        End Get

    End Property

    Public ReadOnly Property NOFStatusLinesInMainScreenGrid As Integer
        Get
            Return m_objMainScreenParametersManager.NOFStatusLinesInMainScreenGrid
        End Get

    End Property

    Public ReadOnly Property NOFSensorsLinesInMainScreenGrid As Integer
        Get
            Return m_objMainScreenParametersManager.NOFSensorsLinesInMainScreenGrid
        End Get

    End Property

    Public ReadOnly Property NOFActiveLinesInMainScreenGrid As Integer
        Get
            Return m_objMainScreenParametersManager.NOFActiveLinesInMainScreenGrid
        End Get

    End Property

    Public ReadOnly Property MainScreenParameterName(ParameterKey As MainScreenParametersKeys) As String
        Get
            Return m_objMainScreenParametersManager.GetItemNameByKey(ParameterKey)
        End Get

    End Property

    Public ReadOnly Property MainScreenParameterRelevantStatus(ParameterKey As MainScreenParametersKeys) As String
        Get
            Return m_objMainScreenParametersManager.ItemRelevant(ParameterKey)
        End Get

    End Property

    ''' <summary>
    ''' Both accessors address one item by key. The setter changes that item's display status inside
    ''' the parameters manager.
    ''' </summary>
    Public Property MainScreenParameterDisplayStatus(ParameterKey As MainScreenParametersKeys) As Boolean

        Get
            Return m_objMainScreenParametersManager.GetItemDisplayStatusByKey(ParameterKey)
        End Get

        Set(ByVal value As Boolean)
            m_objMainScreenParametersManager.UpdateItemsDisplayStatusByKey(ParameterKey, value)
        End Set
    End Property

    ''' <summary>
    ''' Walks from the head and returns the first node whose controller exists, needs no validation
    ''' and has a matching ControlNumber. Nodes that fail either of the first two checks are
    ''' skipped. With no match the loop ends with node_ at Nothing, and that is what is returned.
    ''' </summary>
    Public ReadOnly Property Node(ByVal control_num As Object) As LinkedListNode(Of cController)
        Get
            Dim node_ As LinkedListNode(Of cController) = Me.controllers_list.First
            Do While Not node_ Is Nothing
                If Not node_.Value Is Nothing Then
                    If Not node_.Value.ControllerNeedToValidate Then
                        If node_.Value.ControlNumber = control_num Then
                            Return node_
                        End If
                    End If
                End If


                node_ = node_.Next
            Loop

            Return node_

        End Get

    End Property  'Node

    ''' <summary>
    ''' Returns the first node whose ColumnIndexInMainScreenGrid equals the index, or Nothing after
    ''' the last node. Unlike the Node lookup by number, it does not skip nodes that need validation
    ''' and reads Value without a Nothing check.
    ''' </summary>
    Public ReadOnly Property NodeByMainGridIndex(ByVal MainGridColumnIndex As Byte) As LinkedListNode(Of cController)
        Get
            Dim node_ As LinkedListNode(Of cController) = Me.controllers_list.First
            Do Until node_ Is Nothing
                If node_.Value.ColumnIndexInMainScreenGrid = MainGridColumnIndex Then
                    Exit Do
                End If

                node_ = node_.Next
            Loop

            Return node_

        End Get

    End Property

    ''' <summary>
    ''' A numeric string is matched against ControlNumber after CDbl, and any other string is
    ''' matched against NameItem. So "3" finds the controller numbered 3, while a house name finds
    ''' that house by name. Nodes that need validation are not skipped, and Nothing comes back when
    ''' no node matches.
    ''' </summary>
    Public ReadOnly Property Node(ByVal control_ID As String) As LinkedListNode(Of cController)
        Get
            Dim node_ As LinkedListNode(Of cController) = Me.controllers_list.First
            Do While Not node_ Is Nothing
                If IsNumeric(control_ID) Then

                    If node_.Value.ControlNumber = CDbl(control_ID) Then
                        Exit Do 'While
                    End If
                Else

                    If node_.Value.NameItem = control_ID Then
                        Exit Do 'While
                    End If

                End If

                node_ = node_.Next
            Loop

            Return node_

        End Get
    End Property

    ''' <summary>
    ''' Returns the stored list itself rather than a copy, so changes a caller makes show up in the
    ''' site's list.
    ''' </summary>
    Public ReadOnly Property SiteControllersIDs As List(Of Integer)
        Get
            Return m_listIntSiteExistControllersIDs
        End Get

    End Property


    ''' <summary>
    ''' Filters the controllers whose StatusItem is Connect and projects their ControlNumber into a
    ''' new List(Of Byte) on each call.
    ''' </summary>
    Public ReadOnly Property SiteConnectedControllersIDs As List(Of Byte)
        Get
            Return Me.controllers_list.Where(Function(x) x.StatusItem = ConnectionStatus.Connect).Select(Function(y) y.ControlNumber).ToList
        End Get

    End Property

    ''' <summary>
    ''' Copies the linked list into a new List in head-to-tail order. Adding or removing entries on
    ''' the result leaves controllers_list unchanged.
    ''' </summary>
    Public ReadOnly Property SiteControllersList As List(Of cController)
        Get
            Dim listSiteControllersList As New List(Of cController)
            Dim currentController = controllers_list.First

            Do Until currentController Is Nothing
                listSiteControllersList.Add(currentController.Value)

                currentController = currentController.Next
            Loop

            Return listSiteControllersList

        End Get

    End Property

    ''' <summary>
    ''' Searches a fresh snapshot from SiteControllersList for the first matching ControlNumber.
    ''' When nothing matches, Return Nothing yields the default value of ControllerType.
    ''' </summary>
    Public ReadOnly Property GetHouseType(HouseNumber As Integer) As ControllerType
        Get
            Dim SiteControllersList As List(Of cController) = Me.SiteControllersList

            For intIndex As Integer = 0 To SiteControllersList.Count - 1

                If SiteControllersList(intIndex).ControlNumber = HouseNumber Then

                    Return SiteControllersList(intIndex).ControlType
                End If

            Next

            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Checks whether the node has a successor. The node passed in must not be Nothing, because
    ''' Next is read on it directly.
    ''' </summary>
    Public ReadOnly Property ControllerIsLast(ByVal node As LinkedListNode(Of cController)) As Boolean
        Get
            If node.Next Is Nothing Then
                Return True
            Else
                Return False
            End If

        End Get
    End Property

    Public Property HiSpeedModemConnection() As Boolean
        Get
            Return m_boolHiSpeedModemConnection
        End Get
        Set(value As Boolean)
            m_boolHiSpeedModemConnection = value
        End Set
    End Property

    ''' <summary>
    ''' Reads ConnectionType from the current manager instance, whether the constructor or
    ''' CreateCommunicationLayer built it.
    ''' </summary>
    Public ReadOnly Property CurrentConnectionType As TransportersType
        Get
            Return m_objCommunication.ConnectionType
        End Get
    End Property


    ''' <summary>
    ''' Get the Controller ID According to its Index in the main screen grid. In the GPRS only one house will be displayed on the Grid with multyple controller id's
    ''' </summary>
    ''' <value>The controller identifier by main screen grid column index.</value>
    ''' <returns>Byte.</returns>
    Public ReadOnly Property ControllerIDByMainScreenGridColumnIndex(MainScreenGridColumnIndex As Byte) As Byte
        Get
            ' Looks up each ID through Node and returns the first one whose controller sits in the
            ' given grid column. Each ID must resolve to a node, because Value is read without a
            ' check. If nothing matches, the getter ends without a Return, and VB yields the
            ' default Byte, 0.
            For Each intControllerId As Byte In m_listIntSiteExistControllersIDs

                If Node(intControllerId).Value.ColumnIndexInMainScreenGrid = MainScreenGridColumnIndex Then
                    Return intControllerId
                End If

            Next

        End Get
    End Property

#End Region 'Properties

#Region "Communication"

    ''' <summary>
    ''' Closes an open port on the current manager, drops the manager and builds a new one from
    ''' config_set.comm_set. It passes the protocol, the connection type, that type's default delay,
    ''' the three callbacks, the event manager, and the log, inbox, outbox and error folders.
    ''' Success is judged only by eErrorCode equalling NOERROR after construction; objException is
    ''' passed in but not examined here.
    ''' </summary>
    Private Function CreateCommunicationLayer() As Boolean

        Dim eErrorCode As CommunicationErrorCodes
        Dim objException As Object = Nothing

        ' The port status is requested with an empty name, and only a PORT_OPEN answer triggers
        ' the close.
        If CommunicationPortStatus("") = BaseTransport.Port_Status.PORT_OPEN Then

            CloseCommunicationPort()
        End If


        m_objCommunication = Nothing

        m_objCommunication = New CommunicationManager(config_set.comm_set.SelectedProtocol,
           config_set.comm_set.conn_type, m_arrayIntDefaultTransporterDelayTime(config_set.comm_set.conn_type),
           m_ObjConnectionCompleteCallback,
           m_ObjConnectionShutdownCallback,
           m_ObjDisconnectionCompleteCallback,
           EventManagerObj,
           LogsFolder,
           config_set.comm_set.InBoxFolder,
           config_set.comm_set.OutBoxFolder,
           config_set.comm_set.ErrorFolder,
           eErrorCode,
           objException,
           config_set.comm_set.block_size, 90000, config_set.comm_set.port_name, config_set.comm_set.baud_rate, Handshake.None, "", 1024, "", "", "")

        If Not eErrorCode = CommunicationErrorCodes.NOERROR Then
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' The handler goes to whichever manager instance is current at the time of the call, so
    ''' m_objCommunication must be set.
    ''' </summary>
    Public Sub RegisterCommunicationEventHandler(ByVal RequestedAction As Action(Of Object), ByVal RequestedEvent As CommunicationEvents)
        m_objCommunication.RegisterClientCommunicationEventsHandlers(RequestedAction, RequestedEvent)

    End Sub

    ''' <summary>
    ''' Reports Disconnect when no manager exists instead of dereferencing Nothing. Otherwise it
    ''' returns the manager's own status.
    ''' </summary>
    Private Function CommuniationStatus() As BaseTransport.Connection_Status

        If m_objCommunication Is Nothing Then
            Return Communication.BaseTransport.Connection_Status.Disconnect
        End If

        Return m_objCommunication.ConnectionStatus
    End Function

    ''' <summary>
    ''' True only for the Connect status. Any other status gives False, including the Disconnect
    ''' reported when no manager exists.
    ''' </summary>
    Public Function CommunicationStatusIsConnect() As Boolean

        If CommuniationStatus() = BaseTransport.Connection_Status.Connect Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Opens either a test session or the real connection. A non-test call closes the communication
    ''' form first. Omitted arguments then fall back to config_set.comm_set values before the
    ''' manager's Connect receives the port, modem, serial, account and server details.
    ''' </summary>
    Public Sub EstablishConnection(Optional RemoteModemPhoneNumber As String = "",
                              Optional PortName As String = "",
                              Optional BaudRate As Integer = Nothing,
                              Optional _IChipSerialNumber As String = "",
                              Optional _AccountName As String = "",
                              Optional _AccountPassword As String = "",
                              Optional _ServerURL As String = "",
                              Optional _FarmName As String = "",
                              Optional IsTestCommunication As Boolean = False,
                              Optional _ServerAccessPortNumber As Int32 = -1)

        If IsTestCommunication = False Then
            CloseCommunicationForm()
        End If

        ' This check must stay ahead of the reset below. A DisconnectConnection call or a failed
        ' connect sets the flag, so the next connect rebuilds the communication layer first and
        ' then clears the flag.
        If m_boolDisconnectTrasporter = True Then
            CreateCommunicationLayer()
        End If

        m_boolDisconnectTrasporter = False
        ' Set on every call, so a normal call also clears a test flag left over from an earlier
        ' test session.
        m_boolCommunicationTestInProcess = IsTestCommunication

        'this is just to get test communication session 
        If m_boolCommunicationTestInProcess Then

            ' Test sessions use the separate test manager and leave m_objCommunication untouched.
            SetConnectionForTest()

        Else
            If m_objCommunication Is Nothing Then
                m_objCommunication = New CommunicationManager
            End If 'Nothing

            ' An Integer parameter defaulted with Nothing holds 0, so these checks test for 0.
            ' With no BaudRate and a configured rate of 19200, the configured rate is used. When
            ' both are 0, the rate falls back to 9600.
            If (BaudRate = Nothing) And (config_set.comm_set.baud_rate <> Nothing) Then
                BaudRate = config_set.comm_set.baud_rate
            ElseIf BaudRate = Nothing Then
                BaudRate = 9600
            End If 'Nothing

            ' An empty PortName takes the configured port.
            If PortName = String.Empty Then
                PortName = config_set.comm_set.port_name
            End If 'String.Empty

            ' The account password is written as asterisks, so it never reaches the log, while the
            ' other connection details are logged as given.
            Utilities.WriteLoggerFile("clsSite", "EstablishConnection", 0, 0, "Start " & m_objCommunication.ConnectionType.ToString &
                                " Connection: [" &
                                "PortName:" & PortName & "]" &
                                "[BaudRate:" & CStr(BaudRate) & "]" &
                                "[PhoneNumber:" & RemoteModemPhoneNumber & "]" &
                                "[IChipSerialNumber:" & _IChipSerialNumber & "]" &
                                "[InternetAccountName:" & _AccountName & "]" &
                                "[_InternetAccountPassword:****]" &
                                "[_ServerURL:" & _ServerURL & "]" &
                                "[_ServerAccessPortNumber:" & _ServerAccessPortNumber & "]", 0, True, True, "", False, True)


            m_objCommunication.Connect(90000, PortName, BaudRate, Handshake.None, RemoteModemPhoneNumber, _IChipSerialNumber, 1024, _AccountName, _AccountPassword, _ServerURL, "", _ServerAccessPortNumber)

        End If

    End Sub

    ''' <summary>
    ''' Creates the test manager once, always on the Com transport with that transport's default
    ''' delay, no callbacks and its own block size. It then connects with the configured port and
    ''' baud rate, and later test calls reuse the same instance.
    ''' </summary>
    Private Sub SetConnectionForTest()
        If m_objTestCommunication Is Nothing Then

            m_objTestCommunication = New CommunicationManager(config_set.comm_set.SelectedProtocol,
                                                                          TransportersType.Com, m_arrayIntDefaultTransporterDelayTime(TransportersType.Com),
                                                                          Nothing,
                                                                          Nothing, Nothing,
                                                                          EventManagerObj,
                                                                          LogsFolder,
                                                                          config_set.comm_set.InBoxFolder,
                                                                          config_set.comm_set.OutBoxFolder,
                                                                          config_set.comm_set.ErrorFolder,
                                                                          Nothing, Nothing, 255, 90000, config_set.comm_set.port_name, config_set.comm_set.baud_rate, Handshake.None, "", 1024, "", "", "")
        End If

        m_objTestCommunication.Connect(90000, config_set.comm_set.port_name, config_set.comm_set.baud_rate, Handshake.None, "", "", 1024, "", "", "", "")


    End Sub

    ''' <summary>
    ''' Logs the call and shows a disconnect message only for modem transports. It then flags the
    ''' transporter for a rebuild on the next EstablishConnection, asks the manager to disconnect
    ''' and puts the main screen read process into SleepMode.
    ''' </summary>
    Public Sub DisconnectConnection()
        Utilities.WriteLoggerFile("clsSite", "DisconnectConnection", 0, 0, "", 0, True, False, "", False, False)

        If m_objCommunication.ConnectionType = TransportersType.Modem Then
            UpdateUserMessage(Language("COMMON_MSG_DisconnectModem"), 0, True, True, True)
        End If


        m_boolDisconnectTrasporter = True 'This Member Variable Determines if Disconnection Occure due to Wrong Passowrd Sent etc..

        m_objCommunication.Disconnect()

        m_enumMainScreenProcessState = MainScreenTableReadProcessStates.SleepMode

    End Sub

    ''' <summary>
    ''' Once m_boolNetworkRecovered is set, this resets the main screen state to IDLE, reconnects
    ''' and clears the network error flag. Until then it compares the hours since
    ''' m_objNetworkDisconnectedTime with the configured limit and sets the state to
    ''' WaitForNetworkToRecover.
    ''' </summary>
    Private Sub WaitForNetworkRecover()
        Utilities.WriteLoggerFile("clsSite", "WaitForNetworkRecover", 0, 0, "Wait For Network To Recover", 0, True, False, "", False, False)

        If m_boolNetworkRecovered Then
            'Setting the state to Idel only in case the network is recovered on the same sesstion the state has been set to non idle
            Utilities.WriteLoggerFile("clsSite", "WaitForNetworkRecover", 0, 0, "Set m_enumMainScreenProcessState to IDLE", 0, True, False, "", False, False)
            m_enumMainScreenProcessState = MainScreenTableReadProcessStates.IDLE

            Utilities.WriteLoggerFile("clsSite", "WaitForNetworkRecover", 0, 0, "Re - Establishing the Connection", 0, True, False, "", False, False)
            ' Called with no arguments, so the port and baud rate come from config and the modem,
            ' account and server fields stay empty. If the disconnect flag is set, the layer is
            ' rebuilt first.
            Me.EstablishConnection()
            m_boolNetworkError = False
        Else
            ' With a limit of 2 hours, a disconnect 3 hours ago gives 3 > 2, so the failure is
            ' logged and config_set is saved. At exactly 2 hours the test is still false and
            ' nothing is logged.
            Dim intCounter As Int32 = DateDiff(DateInterval.Hour, m_objNetworkDisconnectedTime, Now)

            If intCounter > config_set.comm_set.TimeToWaitForNetworkToRecoverInHours Then
                Utilities.WriteLoggerFile("clsSite", "WaitForNetworkRecover", 0, 0, "APPLICATION DIDN'T RECOVER FROM NETWORK FAILOR", 0, True, False, "", False, True)
                Utilities.WriteLoggerFile("clsSite", "WaitForNetworkRecover", 0, 0, "THERE FOR APPPLICATION IS BEING CLOSED", 0, True, False, "", False, True)
                config_set.Save()

            End If
            m_enumMainScreenProcessState = MainScreenTableReadProcessStates.WaitForNetworkToRecover
        End If

    End Sub

    ''' <summary>
    ''' With FromCommunicationTest, the test manager's port is closed if that manager exists and the
    ''' test flag is cleared. Otherwise the main manager's port is closed, which requires
    ''' m_objCommunication to be set.
    ''' </summary>
    Public Sub CloseCommunicationPort(Optional ByVal FromCommunicationTest As Boolean = False)

        If FromCommunicationTest Then

            If Not m_objTestCommunication Is Nothing Then
                m_objTestCommunication.CloseCommunicationPort()
            End If

            m_boolCommunicationTestInProcess = False
        Else

            m_objCommunication.CloseCommunicationPort()
        End If

    End Sub

#Region "Connection Events"

#Region "Connection Status Events"

#End Region 'Connection Status Events

#End Region 'Connection Events

#End Region 'Communication

End Class 'clsSite
