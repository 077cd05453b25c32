' Abstract base for one networked controller. It holds the controller's identity, version, units,
' passwords, menus, alarms, main-screen data and history-collection state. Every device-specific
' action, such as reading the main screen, building tables, hot keys, relays and collect lists, is
' left to derived classes through MustOverride members. Identity setters (ControlNumber,
' ControlType, NameItem and the CtrlVer* properties) copy each value into m_structControllerInfo,
' and while that structure's ControllerType is still 0 they also stamp it with the current
' controller type. Unit and scale properties read and write m_objTablesConfigurator late-bound,
' and menu properties delegate to m_objControllerMenus, so both objects must be assigned before
' those members are used.
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports Communication
Imports DalnoMex
Imports DalnoMex.Utilities
Imports SolnoLio
Imports SensorsDBManager
Imports SensorsDBManager.clsSensorDBManager

Partial Public MustInherit Class cController

#Region "Data Members"

#Region "Common data members"

	''' <summary>
	''' A Protected instance field despite its constant-style name, so it is 0 until a derived class
	''' assigns it.
	''' </summary>
	Protected PRESSURE_SENSOR_FAILED_CODE As Short
	''' <summary>
	''' Typed as Object, so every member access on it (ScaleMode, ControllerID and the unit
	''' properties) is late-bound and resolved at run time. A missing member fails only when that
	''' line runs, and any access while the field is Nothing throws.
	''' </summary>
	Protected m_objTablesConfigurator As Object

	'Collection of all the control tables
	Protected _TableRelatedObjectList As List(Of Object)
	''' <summary>
	''' IsPP223Version reads this element's Name, so the field must be assigned before that property
	''' is read.
	''' </summary>
	Private m_objControllerCommandsData As XElement
	Protected m_arrayEnumHumiditySensorsStatus() As EXIST_STATUS
	Protected m_listIntTemperatureSensorsRead As New List(Of Short)
	Protected _DisplayTableSetParameters As Boolean
	Protected _TableRelatedObjectListForSaveSetting As MyCol
	Protected m_objMainScreenParametersManager As clsMainScreenParametersManager
	Protected m_listMainScreenParametersNames As New List(Of String)
	Protected m_strControlTypeLanguageFile As String
	Protected m_objLanguageControl As DalnoMex.LanguageCollection
	Protected m_frmTeperatureReminder As frmTempReminder
	Private m_boolTeperatureReminderHasBeingConfirmed As Boolean
	Protected m_objListSettingTablesList As New List(Of SolnoLio.cTable)
	Protected m_objGridDesiner As New clsGridDesiner
	Protected m_boolTablesAreReadOnly As Boolean
	Protected m_objMainScreen As Object
	''' <summary>
	''' SortedDictionary keyed by Byte, so enumeration yields entries in ascending key order and the
	''' same key cannot be added twice.
	''' </summary>
	Protected m_listStrDevicesGroupString As SortedDictionary(Of Byte, String)
	Protected m_objGetSizeCommand As cCommandSize
	Protected m_objUpdateVariablesList As New List(Of Object)
	Protected m_enumDataDirection As DataDirection
	Protected m_enumReadingTableProcessStage As ReadingTableProcessStage

	''' <summary>
	''' These four lists each hold a set of ReadWriteTablesStates values. They are Private, so only
	''' this class touches them.
	''' </summary>
	Private m_listEnumCheckSignatureInProccesStateOptions As List(Of ReadWriteTablesStates)
	Private m_listEnumReloadConfigStateOptions As List(Of ReadWriteTablesStates)
	Private m_listEnumReloadConfigInProcessStateOptions As List(Of ReadWriteTablesStates)
	Private m_listEnumDoneStateOptions As List(Of ReadWriteTablesStates)
	''' <summary>
	''' Exposed read-only through SupportSignatureBL; only derived or internal code can change it.
	''' </summary>
	Protected m_boolSupportSignatureBL As Boolean
	Protected m_dtObjTableData As DalnoMex.datagridTable
	Private m_oblDataGridDisplay As datagridDisplay
	Protected dogTableSet As DalnoMex.datagridTable
	Private dogFormatSet As datagridFormat
	Protected m_objDgDisplayForSetForm As datagridDisplay
	''' <summary>
	''' A Byte, so this column index is limited to 0 to 255.
	''' </summary>
	Protected m_intColumnIndexInMainScreenGrid As Byte
	Protected m_boolIsHidden As Boolean
	Protected m_frmRelaysTestLayout As Object
	Protected m_boolIsProcessOn As Boolean
	Protected m_boolAskUserForPWD As Boolean
	''' <summary>
	''' SortedList keeps its entries ordered by the Integer key, and Add throws on a duplicate key.
	''' </summary>
	Protected m_listStrHotHeysCaptionKeys As New SortedList(Of Integer, String)
	Protected m_intControllerNumber As Byte
	Protected m_enumControllerType As ControllerType
	Protected m_intFlockNumber As Integer
	Protected m_intGrowthDay As Short
	Protected m_strHouseName As String
	Protected m_intControllerCurrentSetTemperature As Short
	Protected m_intControllerReferenceSetTemperature As Short
	''' <summary>
	''' Declared Single despite the m_int prefix, so fractional temperatures are kept; the
	''' set-temperature fields above are Short.
	''' </summary>
	Protected m_intControllerPreviusTemperature As Single
	Protected m_intControllerCurrentTemperature As Single
	Protected m_floatTemperatueReminderChange As Single
	Protected m_strControllerVersion As String
	'===================================================
	'Main interface to collect all relevant general info on the controller
	Protected m_objControllerInfo As DalnoMex.ControllerInfo

	Protected m_strControllerActualVersion As String
	Protected m_boolSaveAndLoadEnabeld As Boolean
	Protected m_intLastReminderDay As Short
	Protected m_enumVentMode As DalnoMex.VentMode
	Protected m_enumEmptyHouse As YES_NO
	Protected m_boolArmControllerType As Boolean
	Protected m_enumPressureCardFailed As YES_NO
	Protected m_intGrowingZone As Byte
	Protected m_enumMinimumVentilation As YES_NO
	Protected m_enumNaturalVentilation As YES_NO
	Protected m_enumTunnelVentilation As YES_NO
	Protected _SetTempReminder As Single
	Protected _RelayTestStatus As RelayTestStaus
	Protected m_intArrayEmergencyCardSlotLocation As List(Of Integer)
	Protected _RelaysLayout() As Object
	Protected _RelaysStatus As RelayStatus()
	Protected m_arrayObjAnalogOutput As New List(Of Object)
	Protected _RelayExtensionExist As Boolean
	Protected _NOFWeatherStation As Byte
	Protected _NumberOfAnalogInputCards As Byte
	Protected m_objDeviceManager As DeviceManager.clsDeviceManager
	Protected m_structDeviceGroupInfo As DeviceManager.structDeviceGroupAttribute
	Protected m_ByteFeedByQuantity As YES_NO
	''' <summary>
	''' Exposed read-only through LoadConfigProcessSucceded.
	''' </summary>
	Protected m_boolLoadConfigProcessSucceded As Boolean
	Protected m_objMainScreenDGTable As New DalnoMex.datagridTable
	''' <summary>
	''' This first-failure time and the failure counter below are read and written through
	''' MainScreenFailedTime and MainScreenFailedNum.
	''' </summary>
	Protected _TimeOfMainScreenFirstFailor As Date
	Private _MainScreenFailorsCounter As Long
	Protected m_objTimeOfMainScreenReadError As Date
	Protected _CustomizeMainScreen As Boolean
	''' <summary>
	''' Auto-implemented property that starts as False.
	''' </summary>
	Public Property ErrorReadingMainScreen As Boolean

	Private m_objLastMainScreenUploadTime As DateTime
	'===================================================
	Protected m_objControllerMenus As clsControllerMenu

	''' <summary>
	''' Indexed by DataToCollect values through the default LastCollectTime property, so it needs an
	''' entry at every enum value that callers pass.
	''' </summary>
	Private m_structMainScreenLastCollect As List(Of LastCollectData)
	Private m_structSpecialLastCollect As LastCollectData
	Protected m_boolHistoryDBExist As Boolean
	Protected m_strCollectTargetFolder As String
	Protected m_strCollectResultDBFileName As String
	Protected exceptions_file As String

	Protected _CollectStatus As CollectStatus
	Protected m_objListCollectTables As New List(Of SolnoLio.cTable)
	''' <summary>
	''' AvailableTablesForCollect returns this same dictionary instance, so callers share it and can
	''' change it.
	''' </summary>
	Protected m_listStrAvailableTablesForCollect As Dictionary(Of String, String)
	Protected m_listHistoryViewItems As List(Of HistoryViewItem)
	Protected m_listRelaytedTablesForCollectedTable As SortedList(Of String, List(Of Object))
	Protected m_objCollectManager As clsHistoryCollectManager
	Protected _IsBigEndian As Boolean
	Protected _ProtocolVersion As Integer
	Protected _IsWriteOffLineMode As Boolean

#End Region 'Common data members

#Region "general"

	Protected m_structDebug As DebugAdvanceGrowthDaySetting
	''' <summary>
	''' The getter returns m_structDebug. The setter does not replace the field; it calls Copy on
	''' the existing value and passes the new one.
	''' </summary>
	Public Property AdvanceGrowthFayForDebugSetting As DebugAdvanceGrowthDaySetting
		Get
			Return m_structDebug
		End Get
		Set
			m_structDebug.Copy(Value)
		End Set
	End Property

#End Region 'general

	''' <summary>
	''' Bounds 0 to 6 give seven entries, matching the 0-to-6 loop in ControlPassword.
	''' </summary>
	Protected control_pass(6) As Short
	Protected main_password As Short
	Protected _PasswordRequired As Boolean
	Protected m_objControllerAlarms As cNetAlarm
	Protected m_objControllerActiveAlarms As PlatinumPro.ActiveAlarm
	Protected password_level As DalnoMex.PasswordLevel
	Protected read_relay_extension As Boolean
	Protected m_intAverageTemperatureGridIndex As Integer
	Protected status As ConnectionStatus
	Protected repeat_transmitions As Short
	Protected OffLineTables As Collection
	'Main interface to collect all relevant general info on the controller
	Protected m_structControllerInfo As DalnoMex.ControllerInfo

	Protected m_boolControllerNeedToValidate As Boolean
#End Region 'Data Members

#Region "Properties"

	Protected m_intControllerVerMajor As Byte
	Protected m_intControllerVerMinor As Byte
	Protected m_intControllerVerRevision As Byte
	Protected m_intControllerMemoryVersion As Integer

	Protected m_floatTargetPressure As Single

	Private m_enumReadingTableProcessState As ReadWriteTablesStates
	Protected m_objCommincationMessageAssembly As Object
	Protected m_boolAbortCollectingProcess As Boolean

	Public Property ControllerNeedToValidate As Boolean
		Get
			Return m_boolControllerNeedToValidate
		End Get
		Set
			m_boolControllerNeedToValidate = Value
		End Set
	End Property

	''' <summary>
	''' A Default property, so callers can write controller(someValue) without naming
	''' LastCollectTime. The enum value is used directly as the list index, so a value past the
	''' list's last entry throws ArgumentOutOfRangeException.
	''' </summary>
	Default Public Property LastCollectTime(ByVal RequsetedDataToCollect As DataToCollect) As Date
		Get
			Return m_structMainScreenLastCollect(RequsetedDataToCollect).LastTimeCollect
		End Get
		Set
			m_structMainScreenLastCollect(RequsetedDataToCollect).LastTimeCollect = Value
		End Set
	End Property

	''' <summary>
	''' Overridable, so a derived class can return a different main-screen object than
	''' m_objMainScreen.
	''' </summary>
	Protected Overridable ReadOnly Property MainScreen As Object
		Get
			Return m_objMainScreen
		End Get
	End Property

	Public ReadOnly Property ControllerTime As DateTime
		Get
			Return m_controllerTime
		End Get
	End Property

	Public ReadOnly Property SupportSignatureBL As Boolean
		Get
			Return m_boolSupportSignatureBL
		End Get
	End Property

	Public ReadOnly Property LoadConfigProcessSucceded As Boolean
		Get
			Return m_boolLoadConfigProcessSucceded
		End Get
	End Property

	''' <summary>
	''' The base answer is always False; derived classes may override it.
	''' </summary>
	Public Overridable ReadOnly Property IsBreeder As Boolean
		Get
			Return False
		End Get
	End Property

	Public Property IsHidden As Boolean
		Get
			Return m_boolIsHidden
		End Get
		Set
			m_boolIsHidden = Value
		End Set
	End Property

	''' <summary>
	''' A substring test on the element name's text, which includes any namespace that
	''' XName.ToString adds. Any name containing "2.23" counts, so both "PP2.23" and "PP12.23"
	''' match.
	''' </summary>
	Protected ReadOnly Property IsPP223Version As Boolean
		Get
			Return m_objControllerCommandsData.Name.ToString().Contains("2.23")
		End Get
	End Property

	Public Property ControllerVersionForDB As String
		Get
			Return m_strControllerVersion
		End Get
		Set
			m_strControllerVersion = Value
		End Set
	End Property

	Public Property ControllerActualVersion As String
		Get
			Return m_strControllerActualVersion
		End Get
		Set
			m_strControllerActualVersion = Value
		End Set
	End Property

	Public ReadOnly Property LanguageControl As DalnoMex.LanguageCollection
		Get
			Return m_objLanguageControl
		End Get
	End Property

	Public Property TablesPreferencesInitiatorObj As Object
		Get
			Return m_objTablesConfigurator
		End Get
		Set
			m_objTablesConfigurator = Value
		End Set
	End Property

	Public Property IsWriteOffLineMode As Boolean
		Get
			Return _IsWriteOffLineMode
		End Get
		Set
			_IsWriteOffLineMode = Value
		End Set
	End Property

	Public Property IsBigEndian As Boolean
		Get
			Return _IsBigEndian
		End Get
		Set
			_IsBigEndian = Value
		End Set
	End Property

	''' <summary>
	''' The getter builds a new structure from three separate fields, and the setter writes them
	''' back. The setter assigns m_enumControllerType directly, so unlike ControlType it leaves
	''' m_structControllerInfo unchanged.
	''' </summary>
	Public Property DeviceProtocolPreferences As DalnoMex.DeviceProtocolPreferences
		Get
			Dim structPreferences As DalnoMex.DeviceProtocolPreferences
			structPreferences.DeviceType = m_enumControllerType
			structPreferences.IsBigEndian = _IsBigEndian
			structPreferences.ProtocolVersion = _ProtocolVersion
			Return structPreferences
		End Get
		Set
			_IsBigEndian = Value.IsBigEndian
			_ProtocolVersion = Value.ProtocolVersion
			m_enumControllerType = Value.DeviceType
		End Set
	End Property

	Public ReadOnly Property EfficiencyDataExist As Boolean
		Get
			Return m_boolHistoryDBExist
		End Get
	End Property

	''' <summary>
	''' Each version setter stores the value, copies it into m_structControllerInfo, and fills
	''' ControllerType there only while it is still 0. Example: with ControllerType 0 and
	''' m_enumControllerType already set, assigning CtrlVerMajor = 3 sets ControllerVersionMajor to
	''' 3 and copies the type. A later ControlType change then updates strControllerType but leaves
	''' ControllerType as it was.
	''' </summary>
	Public Property CtrlVerMajor As Byte
		Get
			Return m_intControllerVerMajor
		End Get
		Set
			m_intControllerVerMajor = Value
			m_structControllerInfo.ControllerVersionMajor = Value
			If m_structControllerInfo.ControllerType = 0 Then m_structControllerInfo.ControllerType = m_enumControllerType
		End Set
	End Property

	Public Property CtrlVerMinor As Byte
		Get
			Return m_intControllerVerMinor
		End Get
		Set
			m_intControllerVerMinor = Value
			m_structControllerInfo.ControllerVersionMinor = Value
			If m_structControllerInfo.ControllerType = 0 Then m_structControllerInfo.ControllerType = m_enumControllerType
		End Set
	End Property

	Public Property CtrlVerRevision As Byte
		Get
			Return m_intControllerVerRevision
		End Get
		Set
			m_intControllerVerRevision = Value
			m_structControllerInfo.ControllerVersionRevision = Value
			If m_structControllerInfo.ControllerType = 0 Then m_structControllerInfo.ControllerType = m_enumControllerType
		End Set
	End Property

	Public Property CtrlMemoryVersion As Integer
		Get
			Return m_intControllerMemoryVersion
		End Get
		Set
			m_intControllerMemoryVersion = Value
			m_structControllerInfo.ControllerMemoryVersion = Value
			If m_structControllerInfo.ControllerType = 0 Then m_structControllerInfo.ControllerType = m_enumControllerType
		End Set
	End Property

	Public Property collect_result_status As CollectStatus
		Get
			Return _CollectStatus
		End Get
		Set
			_CollectStatus = Value
		End Set
	End Property

	''' <summary>
	''' Late-bound on m_objTablesConfigurator. The getter narrows the stored value with CByte before
	''' it becomes a ScaleMode, so a value outside 0 to 255 throws OverflowException.
	''' </summary>
	Public Overridable Property ScaleMode As DalnoMex.ScaleMode
		Set
			m_objTablesConfigurator.ScaleMode = Value
		End Set
		Get
			Return CByte(m_objTablesConfigurator.ScaleMode)
		End Get
	End Property

	''' <summary>
	''' Setting this also writes ControllerID on m_objTablesConfigurator.
	''' TablesPreferencesInitiatorObj must therefore be assigned first, or the late-bound call fails
	''' on Nothing.
	''' </summary>
	Public Property ControlNumber As Byte
		Get
			Return m_intControllerNumber
		End Get
		Set
			m_intControllerNumber = Value
			m_structControllerInfo.ControllerID = Value
			m_objTablesConfigurator.ControllerID = Value
			If m_structControllerInfo.ControllerType = 0 Then m_structControllerInfo.ControllerType = m_enumControllerType
		End Set
	End Property

	''' <summary>
	''' Every set stores the enum's name text in strControllerType, but ControllerType in the
	''' structure is written only while it is 0.
	''' </summary>
	Public Overridable Property ControlType As ControllerType
		Get
			Return m_enumControllerType
		End Get
		Set
			m_enumControllerType = Value
			m_structControllerInfo.strControllerType = Value.ToString()
			If m_structControllerInfo.ControllerType = 0 Then m_structControllerInfo.ControllerType = m_enumControllerType
		End Set
	End Property

	''' <summary>
	''' Each unit property reads the matching member of m_objTablesConfigurator late-bound and
	''' converts it with CByte, so the stored value must fit in 0 to 255.
	''' </summary>
	Public ReadOnly Property TempUnit As TempUnits
		Get
			Return CByte(m_objTablesConfigurator.TemperatureUnit)
		End Get
	End Property

	Public ReadOnly Property WeightUnit As WeightUnits
		Get
			Return CByte(m_objTablesConfigurator.WeightUnit)
		End Get
	End Property

	Public ReadOnly Property PressureUnit As PressureUnits
		Get
			Return CByte(m_objTablesConfigurator.PressureUnit)
		End Get
	End Property

	Public ReadOnly Property CapacityUnit As CapcityUnits
		Get
			Return CByte(m_objTablesConfigurator.CapacityUnit)
		End Get
	End Property

	Public ReadOnly Property LengthUnit As LengthUnits
		Get
			Return CByte(m_objTablesConfigurator.LengthUnit)
		End Get
	End Property

	Public Overridable ReadOnly Property VentMode As DalnoMex.VentMode
		Get
			Return m_enumVentMode
		End Get
	End Property

	Public Property MainScreenFailedTime As Date
		Get
			Return _TimeOfMainScreenFirstFailor
		End Get
		Set
			_TimeOfMainScreenFirstFailor = Value
		End Set
	End Property

	Public Property MainScreenFailedNum As Long
		Get
			Return _MainScreenFailorsCounter
		End Get
		Set
			_MainScreenFailorsCounter = Value
		End Set
	End Property

	Public Property RelayTestStatus As RelayTestStaus
		Get
			Return _RelayTestStatus
		End Get
		Set
			_RelayTestStatus = Value
		End Set
	End Property

	''' <summary>
	''' The getter has a one-time side effect. When the global PrintPass flag is set, it clears the
	''' flag, appends one text entry for each level 0 to 6 to the global Pass list, saves the
	''' configuration, and only then returns the requested entry. Example: controller 4 holding 1234
	''' at level 0 adds "4__", then level 0's enum text, then "_1234". An index outside 0 to 6
	''' throws IndexOutOfRangeException.
	''' </summary>
	Public Property ControlPassword(ByVal index As Integer) As Short
		Get
			If modGlobals.config_set.global_set.PrintPass Then
				modGlobals.config_set.global_set.PrintPass = False
				For passLevel As DalnoMex.PasswordLevel = 0 To 6
					modGlobals.config_set.global_set.Pass.Add(m_intControllerNumber & "__" & passLevel.ToString() & "_" & control_pass(CInt(Val(passLevel))))
				Next
				modGlobals.config_set.Save()
			End If
			Return control_pass(index)
		End Get
		Set
			control_pass(index) = Value
		End Set
	End Property

	Public Property MainPassword As Short
		Get
			Return main_password
		End Get
		Set
			main_password = Value
		End Set
	End Property

	Public Property PasswordRequired As Boolean
		Get
			Return _PasswordRequired
		End Get
		Set
			_PasswordRequired = Value
		End Set
	End Property

	Public Property AskUserForPWD As Boolean
		Get
			Return m_boolAskUserForPWD
		End Get
		Set
			m_boolAskUserForPWD = Value
		End Set
	End Property

	Public Property CustomizeMainScreen As Boolean
		Get
			Return _CustomizeMainScreen
		End Get
		Set
			_CustomizeMainScreen = Value
		End Set
	End Property

	Public ReadOnly Property DataGridTable As DalnoMex.datagridTable
		Get
			Return m_dtObjTableData
		End Get
	End Property

	Public Property PasswordLevel As DalnoMex.PasswordLevel
		Get
			Return password_level
		End Get
		Set
			password_level = Value
		End Set
	End Property

	Public ReadOnly Property ReadRelayExtension As Boolean
		Get
			Return read_relay_extension
		End Get
	End Property

	''' <summary>
	''' The base returns Nothing, so callers must handle Nothing unless a derived class overrides
	''' this.
	''' </summary>
	Public Overridable ReadOnly Property RelaysTable() As Object()
		Get
			Return Nothing
		End Get
	End Property

	Public Overridable Property FlockNumber As Integer
		Get
			Return m_intFlockNumber
		End Get
		Set
			m_intFlockNumber = Value
		End Set
	End Property

	''' <summary>
	''' Like the parameterless overload, the base returns Nothing whatever the flag is.
	''' </summary>
	Public Overridable ReadOnly Property RelaysTable(ByVal temperature_relayted_relays_only As Boolean) As Object()
		Get
			Return Nothing
		End Get
	End Property

	Public Overridable ReadOnly Property AvgTempIndex As Integer
		Get
			Return m_intAverageTemperatureGridIndex
		End Get
	End Property

	Public Overridable ReadOnly Property EmptyHouse As YES_NO
		Get
			Return m_enumEmptyHouse
		End Get
	End Property

	Public ReadOnly Property WeatherStationNumber As Byte
		Get
			Return _NOFWeatherStation
		End Get
	End Property

	''' <summary>
	''' IIf evaluates both branches, so the language lookup runs even when a name is set. In VB a
	''' Nothing string compares equal to "", so an unset name also falls back. Example: controller 5
	''' with no name gives the COMMON_House text, a space and "5".
	''' </summary>
	Public Property NameItem As String
		Get
			Return CStr(IIf(m_strHouseName <> "", m_strHouseName, modGlobals.Language("COMMON_House") & " " & m_intControllerNumber.ToString()))
		End Get
		Set
			m_strHouseName = Value
			m_structControllerInfo.ControllerName = Value
			If m_structControllerInfo.ControllerType = 0 Then m_structControllerInfo.ControllerType = m_enumControllerType
			' Besides the local field and m_structControllerInfo, the name is also written into
			' global configuration, keyed by the current connection type and this controller
			' number.
			modGlobals.config_set.global_set.ControllerName(modGlobals.config_set.comm_set.conn_type, m_intControllerNumber) = Value
		End Set
	End Property

	Public ReadOnly Property GrowingZones As Byte
		Get
			Return m_intGrowingZone
		End Get
	End Property

	Public Property GrowthDay As Short
		Get
			Return m_intGrowthDay
		End Get
		Set
			m_intGrowthDay = Value
		End Set
	End Property

	Public Property StatusItem As ConnectionStatus
		Get
			Return status
		End Get
		Set
			status = Value
		End Set
	End Property

	Public Property RepeatTransmitions As Short
		Get
			Return repeat_transmitions
		End Get
		Set
			repeat_transmitions = Value
		End Set
	End Property

	Public Property ProtocolVersion As Integer
		Get
			Return _ProtocolVersion
		End Get
		Set
			_ProtocolVersion = Value
		End Set
	End Property

	Public ReadOnly Property ControllerInfo As DalnoMex.ControllerInfo
		Get
			Return m_structControllerInfo
		End Get
	End Property

#End Region 'Properties

#Region "Methods"
	''' <summary>
	''' Each derived controller must implement this; the base provides no default.
	''' </summary>
	Public MustOverride Sub UpdateVariables()

#End Region 'Methods

#Region "Reading and Display Mainscreen Values"

#Region "Data Members"

	Protected m_activeAlarm As PlatinumPro.ActiveAlarm
	Private m_boolShowAlarm As Boolean
	Private m_boolDoneFirstLoadSession As Boolean

	Public m_structActiveAlarm As PlatinumPro.ActiveAlarm
	Public m_lstLastSentAlarms As List(Of AlarmData)

	Protected m_listAlarmsNew As New List(Of String)

#End Region 'Data Members

#Region "properties"
	Public Property DoneFirstLoadSession As Boolean
		Get
			Return m_boolDoneFirstLoadSession
		End Get
		Set
			m_boolDoneFirstLoadSession = Value
		End Set
	End Property

#End Region 'properties

#Region "Methods"

	''' <summary>
	''' Derived classes read and display the main screen and report progress as a
	''' MainScreenTableReadProcessStates value.
	''' </summary>
	Public MustOverride Function ReadAndDisplayMainScreenData() As MainScreenTableReadProcessStates

#End Region 'Methods

#End Region 'Reading and Display Mainscreen Values

#Region "Data Members"

	Private m_strControllerSensorsSignature As String
	Protected m_objSensorsDBManager As clsSensorDBManager
	Protected m_boolCollectMainScreenSensor As Boolean
	Private m_listObjMainScreenSensorSampleData As New List(Of structMainScreenSensorSampleData)
	Private m_listObjMainScreenSensorColumns As New List(Of DataColumn)
	Private m_objDateLastMainScreenUploadTime As Date
	Private m_boolAddTimeColumn As Boolean
	Private m_boolAddDateColumn As Boolean
	Private m_boolAddGrowthDayColumn As Boolean
	Private m_boolForUpload As Boolean
	Private m_dtAlarmsForUpload As DataTable
	''' <summary>
	''' SortedList keyed by String, so entries stay ordered by key and adding an existing key
	''' throws.
	''' </summary>
	Private m_listAlarms As New SortedList(Of String, AlarmSensorData)
	Private m_objAlarmSensor As AlarmSensorData

#End Region 'Data Members

#Region "Data Members"

	Protected m_intCurrentCFM As Integer
	Protected m_intCFMPercentage As Integer
	Protected m_listIntNumberOfInstalledDevicesPerGroups As Dictionary(Of MainScreenParametersKeys, Short)
	Protected m_listRelaysGroupsRange As Dictionary(Of MainScreenParametersKeys, Short())
	Protected m_listObjMainScreenKeyMetaData As List(Of clsSensorDBManager.MainScreenKeyMetaData)
	Protected m_objControllerDate As ControllerDate
	Protected m_listLightMainScreenKeyToLightDeviceID As Dictionary(Of MainScreenParametersKeys, Short)
	Protected m_controllerTime As DateTime
#End Region 'Data Members

#Region "properties"

	Public ReadOnly Property AvailableTablesForCollect As Dictionary(Of String, String)
		Get
			Return m_listStrAvailableTablesForCollect
		End Get
	End Property

	''' <summary>
	''' The base default is True; derived classes may override it to turn the option off.
	''' </summary>
	Public Overridable ReadOnly Property IsSendToAllEnabled As Boolean
		Get
			Return True
		End Get
	End Property

#End Region 'properties

#Region "Data Members"

	Protected m_PCHistoryTableIndex As Integer
	Protected m_intRequestedControlleHistoryTableCurrentIndex As UInt64
	Protected m_strControllerDBMasterSignature As String
	Protected m_strTableSignature As String
	Protected m_enumHistoryTableReadState As ReadWriteTablesStates
	Protected m_strHistoryTableRequestedKey As String
	Protected m_strRequestedTableMultiLanguageName As String
	''' <summary>
	''' Its type is Boolean, inferred from True.
	''' </summary>
	Protected Const EXIST = True
	Protected m_boolLogReadHistory As Boolean
	Protected m_objHistoryDBManager As clsHistoryTableReadManager
	Protected m_boolRelaytedTableAdded As Boolean
	''' <summary>
	''' Auto-implemented and Friend, so only code in the same assembly can reach it; it starts as
	''' False.
	''' </summary>
	Friend Property DisplaySiloEvent As Boolean

#End Region 'Data Members

#Region "properties"

	''' <summary>
	''' Delegates to m_objHistoryDBManager, which must be assigned before this property is read.
	''' </summary>
	Public Overridable ReadOnly Property HistoryProcessState As Integer
		Get
			Return m_objHistoryDBManager.HistoryProcessState
		End Get
	End Property

#End Region 'properties

#Region "Collect History"

#Region "Data Members"

	Protected m_intSecondselpsedFromReconnectStartTime As Integer
	Protected m_listStrNamesOfTablesSelectedForCollect As List(Of String)
	Protected m_objLastGrowthDayChange As Date

#End Region 'Data Members

#End Region 'Collect History

	Public MustOverride Sub InitControlerSpecailMembers()
	Protected MustOverride Function EnableDisableTablesSetpointBtn(Optional SetPointTableName As String = "") As Boolean


#Region "Menus"

	Public MustOverride Sub CreateMainScreenObject()
	Public MustOverride Function GetDeviceGroupName(ByVal GroupId As Byte) As String
	''' <summary>
	''' GridEventsRequest is ByRef, so an override may replace the caller's list, not only add to
	''' it.
	''' </summary>
	Public MustOverride Sub SetReferenceToRequestedControllerTable(ByVal MenuName As String, ByVal RequestedTableKey As String, ByVal RequestedTableName As String, ByRef GridEventsRequest As List(Of TableGridEventsHandlerDefinition))
	Public MustOverride Sub Set_Refernce(table_caption As String)
	''' <summary>
	''' The three callbacks each receive an Integer array, and the created hot key is returned as
	''' Object.
	''' </summary>
	Public MustOverride Function CreateHotKey(ByVal HotKeyNumber As Byte, ByVal HotKeyReadCompleteOK As Action(Of Integer()), ByVal HotKeyReadCompleteFailed As Action(Of Integer()), ByVal HotKeyRemoved As Action(Of Integer())) As Object
	Public MustOverride Function RemoveHotKeyTable(ByVal HotKeyTableName As String, ByVal HouseID As Integer, ByVal HotKeyNumber As Byte) As Boolean
	Public MustOverride Sub UpdateRelays(Optional ByVal WithCurrentSense As Boolean = False)
	Public MustOverride Sub LoadRelayTest(ByVal load_tab As Boolean, ByVal show_relay_extension As Boolean)
	Public MustOverride Sub UpdateVision()
	Public MustOverride Function GetCollectHistoryTablesList() As List(Of Object)
	Public MustOverride Function GetCollectNoneHistoryTablesList() As List(Of Object)

	Public ReadOnly Property NumberOfMainMenuItems As Byte
		Get
			' Uses the fixed key "Main Menu", so it gives the same result as
			' NumberOfMenuItems("Main Menu").
			Return m_objControllerMenus.NumberOfMenuItems("Main Menu")
		End Get
	End Property

	Public ReadOnly Property NumberOfMenuItems(ByVal MenuKeyName As String) As Byte
		Get
			Return m_objControllerMenus.NumberOfMenuItems(MenuKeyName)
		End Get
	End Property

	Public ReadOnly Property MainMenuFirstItemKey As String
		Get
			Return m_objControllerMenus.MainMenuFirstItemKey
		End Get
	End Property

	Public ReadOnly Property MainMenuFirstItemName As String
		Get
			' Passes the current global language index, so the result follows the language setting
			' at the time of the read.
			Return m_objControllerMenus.MainMenuFirstItemName(modGlobals.config_set.global_set.languageIndex)
		End Get
	End Property

	Public ReadOnly Property MainMenuItemKey(ByVal ItemIndex As Byte) As String
		Get
			Return m_objControllerMenus.MainMenuItemKey(ItemIndex)
		End Get
	End Property

	''' <summary>
	''' Falls back to language index 1 when the current language has no text for this item, so the
	''' menu may be queried twice.
	''' </summary>
	Public ReadOnly Property MainMenuItemName(ByVal ItemIndex As Byte) As String
		Get
			If m_objControllerMenus.MainMenuItemName(ItemIndex, modGlobals.config_set.global_set.languageIndex) = String.Empty Then
				Return m_objControllerMenus.MainMenuItemName(ItemIndex, 1)
			Else
				Return m_objControllerMenus.MainMenuItemName(ItemIndex, modGlobals.config_set.global_set.languageIndex)
			End If
		End Get
	End Property

	Public ReadOnly Property MenuItemKey(ByVal MenuKeyName As String, ByVal ItemIndex As Byte) As String
		Get
			Return m_objControllerMenus.MenuItemKey(MenuKeyName, ItemIndex)
		End Get
	End Property

	''' <summary>
	''' Same fallback pattern, but it falls back to Lang.ENGLISH rather than index 1.
	''' </summary>
	Public ReadOnly Property MenuItemName(ByVal MenuKeyName As String, ByVal ItemIndex As Byte) As String
		Get
			If m_objControllerMenus.MenuItemName(MenuKeyName, ItemIndex, modGlobals.config_set.global_set.languageIndex) = String.Empty Then
				Return m_objControllerMenus.MenuItemName(MenuKeyName, ItemIndex, Lang.ENGLISH)
			Else
				Return m_objControllerMenus.MenuItemName(MenuKeyName, ItemIndex, modGlobals.config_set.global_set.languageIndex)
			End If
		End Get
	End Property

	Public ReadOnly Property MenuItemName(ByVal MenuKeyName As String, ByVal ItemKey As String) As String
		Get
			If m_objControllerMenus.MenuItemName(MenuKeyName, ItemKey, modGlobals.config_set.global_set.languageIndex) = String.Empty Then
				Return m_objControllerMenus.MenuItemName(MenuKeyName, ItemKey, Lang.ENGLISH)
			Else
				Return m_objControllerMenus.MenuItemName(MenuKeyName, ItemKey, modGlobals.config_set.global_set.languageIndex)
			End If
		End Get
	End Property

	Public ReadOnly Property MenuItemKeyExist(ByVal MenuKeyName As String, ByVal MenuItemKey As String) As Boolean
		Get
			Return m_objControllerMenus.MenuItemKeyExist(MenuKeyName, MenuItemKey)
		End Get
	End Property

	''' <summary>
	''' Builds two lists from the same menu, keys from language index 1 and names from the current
	''' language, and pairs them by position: the key's index in the first list picks the name in
	''' the second. This relies on MenuItemsList returning both lists in the same order. Example: a
	''' key at position 2 returns listNames(2), and a key not found returns "".
	''' </summary>
	Protected ReadOnly Property SubMenuItemLangaugeNameByKey(ByVal MenuName As String, ByVal ItemKey As String) As String
		Get
			Dim listKeys As New List(Of String)
			Dim listNames As New List(Of String)
			m_objControllerMenus.MenuItemsList(listKeys, MenuName, 1)
			m_objControllerMenus.MenuItemsList(listNames, MenuName, modGlobals.config_set.global_set.languageIndex)
			Dim intIndex As Integer
			Dim strName As String = ""
			Utilities.SearchedValue = ItemKey
			intIndex = listKeys.IndexOf(ItemKey)
			If Not (intIndex = -1) Then strName = listNames(intIndex)
			' The lists are cleared and passed to DisposeObject before returning. strName still
			' refers to the string taken out earlier, so the returned text is unaffected.
			listKeys.Clear()
			listNames.Clear()
			Utilities.DisposeObject(listKeys)
			Utilities.DisposeObject(listNames)
			Return strName
		End Get
	End Property

#End Region 'Menus
#Region "Device Manager"

	''' <summary>
	''' Each derived controller names the assembly that holds its tables.
	''' </summary>
	Public MustOverride Function TablesAssemblyName() As String
	Public MustOverride Function SaveAndLoadWhereClauseQuery() As List(Of String)

	''' <summary>
	''' The override decides, for each table, which SendToAllOptions value applies when that table
	''' is sent to another controller.
	''' </summary>
	Public MustOverride Function ValidTOTransmitTableToOtherController(ByVal table As cTable) As DalnoMex.SendToAllOptions

#End Region 'Device Manager


End Class
