' Shared controller members and the two bottom layers of the controller hierarchy. cController
' holds a rate-limited growth-day step for BI tests, whose mortality and clock steps are left to
' overrides, and a set of nested settings, alarm and date records. EmptyController overrides each
' abstract member with a no-op or empty result, and it adds CreateTableObject, which builds a
' table by reflection from the assembly named by TablesAssemblyName. BasePlatinumController hands
' that factory to the tables configurator and routes the set-point screen through per-menu
' overridable hooks. It registers hot key tables with a clsHotKeysManager that
' InitControlerSpecailMembers must create first.
Imports SolnoLio
Imports DalnoMex
Imports System.Reflection

Partial Public MustInherit Class cController


    Public Sub ChangeGrowthDayForBITests()
        ' Skips the call while fewer seconds than the configured interval have passed since the
        ' last change, in either direction. Example: an interval of 5 minutes becomes 300 seconds,
        ' so a call 200 seconds after the last change exits here.
        If Math.Abs(CInt(DateDiff(DateInterval.Second, Now(), m_objLastGrowthDayChange))) < Utilities.FromMinutesToSeconds(config_set.SensorsUpload_Set.ChangeGrowthDayForBIIntervalsInMinutes) Then Exit Sub
        ' Mortality is updated before the controller clock is moved, and only when the upload
        ' settings ask for it.
        If config_set.SensorsUpload_Set.UpdateMortality Then UpdateMortalityForBITest()
        UpdateControllerTimeToMidnightForBITest()
        ' The timestamp is taken after both steps, so the next interval is counted from the end of
        ' this update.
        m_objLastGrowthDayChange = [Now]
    End Sub

    ''' <summary>
    ''' Empty here, so ChangeGrowthDayForBITests changes the clock only in a class that overrides
    ''' this.
    ''' </summary>
    Protected Overridable Sub UpdateControllerTimeToMidnightForBITest()
        'Platinum/re series only
    End Sub

    ''' <summary>
    ''' Empty here, so no mortality is written unless a derived class overrides this.
    ''' </summary>
    Protected Overridable Sub UpdateMortalityForBITest()
        'Platinum/re series only
    End Sub

    ''' <summary>
    ''' Keeps only the day and time of day of the last collect. The year and month are dropped when
    ''' the value is set.
    ''' </summary>
    Private Class LastCollectData

        ''' <summary>
        ''' Each part starts at 1, so before any set the property reads 1 January of year 1 at
        ''' 01:01:01.
        ''' </summary>
        Private LastTimeCollectDay As Byte = 1
        Private LastTimeCollectHour As Byte = 1
        Private LastTimeCollectMinute As Byte = 1
        Private LastTimeCollectSeconds As Byte = 1

        Friend Property LastTimeCollect As Date
            Get
                ' Rebuilds the date in January of year 1. A stored day of 31 is therefore always
                ' valid, and callers comparing with a real date must compare only these parts.
                Return New Date(1, 1, LastTimeCollectDay, LastTimeCollectHour, LastTimeCollectMinute, LastTimeCollectSeconds)
            End Get
            Set(value As Date)
                ' Each Integer part is narrowed into a Byte. Hour 0-23, minute and second 0-59 and
                ' day 1-31 all fit.
                LastTimeCollectHour = value.Hour
                LastTimeCollectMinute = value.Minute
                LastTimeCollectSeconds = value.Second
                LastTimeCollectDay = value.Day
            End Set
        End Property

    End Class


    ''' <summary>
    ''' Debug settings for advancing the growth day. The constructors and Copy transfer all four
    ''' fields one by one.
    ''' </summary>
    Public Structure DebugAdvanceGrowthDaySetting
        Public m_boolAdvancedGrowthDayActive As Boolean
        Public m_intAdvanceResulotion As Integer
        Public m_intAdvanceGrowthDayLimit As Integer
        Public m_intAdvanceGrowthDayByCounter As Integer

        ''' <summary>
        ''' Counter defaults to -1 when the caller leaves it out.
        ''' </summary>
        Public Sub New(Activate As Boolean, AdvanceResulotion As Integer, Limit As Integer, Optional Counter As Integer = -1)
            m_boolAdvancedGrowthDayActive = Activate
            m_intAdvanceResulotion = AdvanceResulotion
            m_intAdvanceGrowthDayLimit = Limit
            m_intAdvanceGrowthDayByCounter = Counter
        End Sub

        ''' <summary>
        ''' All fields are value types, so the new value shares nothing with src.
        ''' </summary>
        Public Sub New(src As DebugAdvanceGrowthDaySetting)
            m_boolAdvancedGrowthDayActive = src.m_boolAdvancedGrowthDayActive
            m_intAdvanceResulotion = src.m_intAdvanceResulotion
            m_intAdvanceGrowthDayLimit = (src.m_intAdvanceGrowthDayLimit)
            m_intAdvanceGrowthDayByCounter = (src.m_intAdvanceGrowthDayByCounter)
        End Sub

        ''' <summary>
        ''' Overwrites this instance in place with the same four fields the copy constructor takes.
        ''' </summary>
        Public Sub Copy(src As DebugAdvanceGrowthDaySetting)
            m_boolAdvancedGrowthDayActive = src.m_boolAdvancedGrowthDayActive
            m_intAdvanceResulotion = src.m_intAdvanceResulotion
            m_intAdvanceGrowthDayLimit = (src.m_intAdvanceGrowthDayLimit)
            m_intAdvanceGrowthDayByCounter = (src.m_intAdvanceGrowthDayByCounter)
        End Sub

    End Structure

    ''' <summary>
    ''' Debug settings for advancing mortality. They follow the same constructor and Copy layout as
    ''' the growth-day settings.
    ''' </summary>
    Public Structure DebugAdvanceMortalitySetting
        Public m_boolAdvancedMortalityActive As Boolean
        Public m_intAdvanceResulotion As Integer
        Public m_intMortalityStartFrom As Integer
        Public m_intMortalityLimit As Integer

        ''' <summary>
        ''' Limit comes before StartFrom in the argument list, though the fields are declared in the
        ''' other order. StartFrom defaults to 100.
        ''' </summary>
        Public Sub New(Activate As Boolean, AdvanceResulotion As Integer, Limit As Integer, Optional StartFrom As Integer = 100)
            m_boolAdvancedMortalityActive = Activate
            m_intAdvanceResulotion = AdvanceResulotion
            m_intMortalityStartFrom = StartFrom
            m_intMortalityLimit = Limit
        End Sub

        Public Sub New(src As DebugAdvanceMortalitySetting)
            m_boolAdvancedMortalityActive = src.m_boolAdvancedMortalityActive
            m_intAdvanceResulotion = src.m_intAdvanceResulotion
            m_intMortalityStartFrom = (src.m_intMortalityStartFrom)
            m_intMortalityLimit = (src.m_intMortalityLimit)
        End Sub

        Public Sub Copy(src As DebugAdvanceMortalitySetting)
            m_boolAdvancedMortalityActive = src.m_boolAdvancedMortalityActive
            m_intAdvanceResulotion = src.m_intAdvanceResulotion
            m_intMortalityStartFrom = src.m_intMortalityStartFrom
            m_intMortalityLimit = src.m_intMortalityLimit
        End Sub

    End Structure

    ''' <summary>
    ''' Bundles the growth-day and mortality debug settings.
    ''' </summary>
    Public Structure ForDebug

        Public GrowthDay As DebugAdvanceGrowthDaySetting
        Public Mortality As DebugAdvanceMortalitySetting

        ''' <summary>
        ''' Builds each member through its copy constructor, so the bundle holds its own copies of
        ''' both arguments.
        ''' </summary>
        Public Sub New(DebugGrowthDay As DebugAdvanceGrowthDaySetting, DebugMortality As DebugAdvanceMortalitySetting)
            GrowthDay = New DebugAdvanceGrowthDaySetting(DebugGrowthDay)
            Mortality = New DebugAdvanceMortalitySetting(DebugMortality)
        End Sub

    End Structure

    ''' <summary>
    ''' One alarm record to be uploaded. The date comes from the controller, and the time comes from
    ''' the local clock when the record is built.
    ''' </summary>
    Private Structure AlarmSensorData

        Public ID As String
        Public Code As Short
        Public Status As Alarm_Status
        Public Alarm As String
        Public UploadToServer As Boolean
        Public GrowthDay As Integer
        Public Flock As Integer
        Public AlarmDate As String
        Public AlarmTime As String
        Public AlarmCode As Short

        ''' <summary>
        ''' Code arrives as an Integer and is narrowed into the Short field.
        ''' </summary>
        Public Sub New(ByVal AlarmCode As Short, ByVal ID As String, ByVal Code As Integer, ByVal Status As Alarm_Status, ByVal Alarm As String, ByVal GrowthDay As Integer, ByVal Flock As Integer, ByVal ServerDatePattern As String, ByVal objDate As ControllerDate)
            Me.Code = Code
            Me.Status = Status
            Me.Alarm = Alarm
            Me.ID = ID
            ' Every new record starts marked for upload.
            UploadToServer = True
            Me.GrowthDay = GrowthDay
            Me.Flock = Flock
            ' The controller year is stored as an offset from 2000, so a year of 24 builds 2024.
            ' The pattern is spliced into a composite format: "dd/MM/yyyy" gives "{0:dd/MM/yyyy}".
            ' With an empty pattern AlarmDate stays Nothing.
            If ServerDatePattern <> "" Then Me.AlarmDate = String.Format("{0:" + ServerDatePattern + "}", New Date(objDate.Year + 2000, objDate.Month, objDate.Day))
            ' Uses the local clock, not objDate, and does not zero-pad, so 09:05 becomes "9:5".
            Me.AlarmTime = String.Format("{0}:{1}", Now.Hour, Now.Minute)
            Me.AlarmCode = AlarmCode
        End Sub
    End Structure

    ''' <summary>
    ''' A date and time to the minute, with the parts kept as plain integers.
    ''' </summary>
    Public Structure structDT
        Public Year As Integer
        Public Month As Integer
        Public Day As Integer
        Public Hour As Integer
        Public Minute As Integer

        ''' <summary>
        ''' Two values are equal only when all five parts match. Seconds are not held, so times
        ''' within the same minute compare equal.
        ''' </summary>
        Public Overrides Function Equals(obj As Object) As Boolean
            ' obj is converted to structDT before any comparison.
            Dim chkData As structDT = CType(obj, structDT)
            If Me.Year = chkData.Year AndAlso Me.Month = chkData.Month AndAlso Me.Day = chkData.Day AndAlso
                Me.Hour = chkData.Hour AndAlso Me.Minute = chkData.Minute Then Return True Else Return False
        End Function
    End Structure

    ''' <summary>
    ''' An alarm message with two timestamps kept side by side.
    ''' </summary>
    Public Class AlarmData
        Public m_strAlarmMsg As String
        Public m_objAlarmDT As structDT
        Public m_objControllerDT As structDT
    End Class

    Public Delegate Sub ShowSetFormDelegate()
    Public Delegate Sub SetHotKeysCaptionDelegate()

    ''' <summary>
    ''' Pairs a table name with the list of objects related to it.
    ''' </summary>
    Protected Structure TableRelatedObjectListForSaveSetting
        Public TableName As String
        Public _TableRelatedObjectList As List(Of Object)
    End Structure

    ''' <summary>
    ''' Fields declared with Dim inside a structure are public.
    ''' </summary>
    Private Structure structMainScreenSensorSampleData
        Dim Name As String
        Dim value As Object
        Dim SampleTime As String
        Dim sampleDate As String
    End Structure
End Class

''' <summary>
''' Class to use when creating controller in case the object type is not supported.
''' </summary>
''' <remarks></remarks>
Public Class EmptyController
    Inherits cController


#Region "Complete methods"
    ''' <summary>
    ''' Both constructors only pass through to cController.
    ''' </summary>
    Public Sub New()
        MyBase.New
    End Sub

    Public Sub New(_objCommincationMessageAssembly As Object)
        MyBase.New(_objCommincationMessageAssembly)
    End Sub

#End Region

#Region "Override methods"
    ''' <summary>
    ''' No hot key table exists for this controller, so callers get Nothing.
    ''' </summary>
    Public Overrides Function CreateHotKey(ByVal HotKeyNumber As Byte, ByVal HotKeyReadCompleteOK As System.Action(Of Integer()), HotKeyReadCompleteFailed As System.Action(Of Integer()), HotKeyRemoved As System.Action(Of Integer())) As Object
        'do not create hot key table to empty controller
        Return Nothing
    End Function
    Protected Overrides Function EnableDisableTablesSetpointBtn(Optional ByVal SetPointTableName As String = "") As Boolean
        'All tables in this controller are not with set point
        Return False
    End Function
    ''' <summary>
    ''' Both collect lists are Nothing, not empty lists, so callers must test for Nothing before
    ''' enumerating.
    ''' </summary>
    Public Overrides Function GetCollectHistoryTablesList() As List(Of Object)
        Return Nothing
    End Function
    Public Overrides Function GetCollectNoneHistoryTablesList() As List(Of Object)
        Return Nothing
    End Function
    Public Overrides Sub InitControlerSpecailMembers()
        'Specific controller initialization

    End Sub

    Public Overrides Sub LoadRelayTest(ByVal load_tab As Boolean, ByVal show_relay_extension As Boolean)

    End Sub
    Public Overrides Function ReadAndDisplayMainScreenData() As MainScreenTableReadProcessStates
        ' Tells the main screen loop that nothing is to be read.
        Return (DalnoMex.MainScreenTableReadProcessStates.Nothing_To_Read)
    End Function
    ''' <summary>
    ''' With no Return the function yields False.
    ''' </summary>
    Public Overrides Function RemoveHotKeyTable(ByVal HotKeyTableName As String, ByVal HouseID As Integer, ByVal HotKeyNumber As Byte) As Boolean

    End Function
    Public Overrides Sub Set_Refernce(ByVal table_caption As String)

    End Sub
    Public Overrides Sub SetReferenceToRequestedControllerTable(ByVal MenuName As String, ByVal RequestedTableKey As String, ByVal RequestedTableName As String, ByRef GridEventsRequest As List(Of DalnoMex.TableGridEventsHandlerDefinition))

    End Sub
#End Region

    ''' <summary>
    ''' Searches the assemblies referenced by the executing assembly for the name returned by
    ''' TablesAssemblyName, then creates its (not nested) type named TableClassName. It returns
    ''' Nothing when no assembly matches, when the type is not found, or when any exception
    ''' occurs, including a type that is not a cTable.
    ''' </summary>
    Protected Function CreateTableObject(ByVal TableClassName As String) As cTable

        ' TablesAssemblyName is overridable, so a derived class decides here which assembly is
        ' searched.
        Dim AssemblyName As String = TablesAssemblyName()
        Dim generatedData As cTable = Nothing
        Try
            Dim assem As AssemblyName

            ' GetReferencedAssemblies lists the compile-time references of the assembly holding
            ' this code, not every assembly loaded in the process. The loop goes on after a match.
            For Each assem In Assembly.GetExecutingAssembly.GetReferencedAssemblies
                If assem.Name = AssemblyName Then
                    'load that assembly
                    ' The table parts keep their tables under their own root namespace (the assembly "4.03 Tables" holds Controller_403_Tables), so the type is taken by its name.
                    Dim tableType As Type = Assembly.Load(assem).GetTypes().FirstOrDefault(Function(t) t.Name = TableClassName AndAlso Not t.IsNested)
                    ' A later matching assembly that also has the type replaces the object made
                    ' from an earlier one.
                    If tableType IsNot Nothing Then generatedData = CType(Activator.CreateInstance(tableType), cTable)
                End If
            Next
        Catch ex As Exception

        End Try
        Return generatedData
    End Function

    Public Overrides Sub UpdateRelays(Optional WithCurrentSense As Boolean = False)
        'Nothing to do 
    End Sub

    Public Overrides Sub UpdateVision()
        'Nothing to do
    End Sub

    ''' <summary>
    ''' Reads table.TableCmd, so table must not be Nothing. Every table gets the option value 0.
    ''' </summary>
    Public Overrides Function ValidTOTransmitTableToOtherController(ByVal table As cTable) As SendToAllOptions
        'Nothing to do
        Select Case table.TableCmd
        End Select
        ' 0 is converted implicitly to SendToAllOptions.
        Return 0
    End Function

    Public Overrides Sub UpdateVariables()
    End Sub

    ''' <summary>
    ''' Returns Nothing rather than an empty list.
    ''' </summary>
    Public Overrides Function SaveAndLoadWhereClauseQuery() As List(Of String)
        Return Nothing

    End Function

    Public Overrides Function TablesAssemblyName() As String
        Return ""
    End Function

    Public Overrides Function GetDeviceGroupName(ByVal GroupId As Byte) As String
        Return ""
    End Function

    Public Overrides Sub CreateMainScreenObject()

    End Sub



End Class

''' <summary>
''' Base for controllers whose set-point screens, collect tables and hot keys come from overridable
''' hooks filled in by derived classes.
''' </summary>
Public Class BasePlatinumController
    Inherits EmptyController

#Region "complete methods and Variables"
    ''' <summary>
    ''' Names of the tables that have a set point. It is filled only by the constructor that takes
    ''' the message assembly.
    ''' </summary>
    Protected m_listStrTablesWithSetPoint As New List(Of String)
    Protected m_strSelectedMenu As String
    Protected m_boolVentAndCurtainTableCanOpen As Boolean = False
    Protected m_strVentAndCurtainsMsg As String
    Protected m_objHotKeyManager As clsHotKeysManager
    ''' <summary>
    ''' Set only by InitTablePreferencesBasicData and never cleared here.
    ''' </summary>
    Protected m_boolControllerVersion301AndUp As Boolean = False

    ''' <summary>
    ''' Factory handed to the tables configurator. It stays Nothing when the parameterless
    ''' constructor is used.
    ''' </summary>
    Protected m_objFuncCreateReferenceToTableObject As Func(Of String, cTable)


    ''' <summary>
    ''' Leaves the caption keys, the set-point list and the table factory unset.
    ''' </summary>
    Public Sub New()
        MyBase.New()

    End Sub

    Public Sub New(_objCommincationMessageAssembly As Object)
        MyBase.New(_objCommincationMessageAssembly)
        'Configures the controller pages for hot key tables
        m_listStrHotHeysCaptionKeys.Add(HotKeysCaptionsIndexes.TempAndRH, "HK_TempAndRHHeader")
        ' Five caption indexes are mapped to language keys here.
        m_listStrHotHeysCaptionKeys.Add(HotKeysCaptionsIndexes.Curve, "HK_CurveHeader")
        m_listStrHotHeysCaptionKeys.Add(HotKeysCaptionsIndexes.Curtain, "HK_CurtainHeader")
        m_listStrHotHeysCaptionKeys.Add(HotKeysCaptionsIndexes.Light, "HK_LightHeader")
        m_listStrHotHeysCaptionKeys.Add(HotKeysCaptionsIndexes.Analog_Output, "HK_AnalogOutputHeader")
        m_listStrTablesWithSetPoint.AddRange({"TemperatureCurve", "HumidityTreatment", "StaticPressure_Precision", "StaticPressure_Standatd", "TempTimerSettings", "LevelsOfVentilation", "VentAndCurtainLevels", "StirFanProgram", "CoolPad", "Foggers", "WaterAndFeed", "Light", "LightForFeedDays",
                      "LightForNoFeedDays", "EmergencySetting", "EmergencySetting_PCI", "FeedInventory", "AlarmSetting", "GlobalSetting", "NippleFlush",
                      "FeederAndDrinkers", "RelayLayout", "RelayLayout_PCI", "MinimumVentTimer", "MinMaxLevel", "CurtainSetup", "CO2Treatment", "CO2TreatmentSTD", "VentAndCurtainLevelsBro", "SpeedFanLevelsSTD",
                      "TempTimerSetting", "HumidityTreatment_STD", "LevelsOfVentilationNew", "MinMaxLevelWeight", "EggRoom", "WaterAndFeedBre", "FeedScaleProgram", "FeedScaleProgram_Mem23", "AmmoniaTreatmentPre",
                      "AmmoniaTreatmentSTD", "FeedMixingFilling"})
        ' The delegate is bound to this instance, so it uses this object's TablesAssemblyName
        ' override.
        m_objFuncCreateReferenceToTableObject = AddressOf CreateTableObject
    End Sub


#End Region

    ''' <summary>
    ''' Prepare table CreateReferenceToTableObject method for all tables configurators
    ''' 
    ''' </summary>
    Public Overrides Sub InitTablePreferencesBasicData()
        'Configure table  CreateReferenceToTableObject 
        m_objTablesConfigurator.FuncCreateReferenceToTableObject = m_objFuncCreateReferenceToTableObject
        'Configure the method that related to the controller to get the table size and version from controller type, # of ventilation levels....
        CType(m_objTablesConfigurator, TablesPreferencesInitiator).GetTableSizeAndVersion = AddressOf GetTableSizeAndVersion
        ' The version is known here, before the receive once, which takes its 3.01 layout by this
        ' flag. Both the major and the minor number must pass their own test.
        If m_intControllerVerMajor >= 3 And m_intControllerVerMinor >= 1 Then
            ' Example: major 3 and minor 2 set the flag, while major 2 and minor 5 leave it False.
            m_boolControllerVersion301AndUp = True
        End If
    End Sub
#Region "Complete methods"
    Public Overrides Sub InitControlerSpecailMembers()
        'Specific controller initialization
        Try
            ' The manager gets six language captions in this order, which adds HK_ScalesTitle to
            ' the five keys mapped in the constructor. Any failure in the lookups is logged, and
            ' m_objHotKeyManager is left unset.
            m_objHotKeyManager = New clsHotKeysManager(New List(Of String) From {CType(m_objLanguageControl("HK_TempAndRHHeader"), String),
                                                                                 CType(m_objLanguageControl("HK_CurveHeader"), String),
                                                                                 CType(m_objLanguageControl("HK_CurtainHeader"), String),
                                                                                 CType(m_objLanguageControl("HK_ScalesTitle"), String),
                                                                                 CType(m_objLanguageControl("HK_LightHeader"), String),
                                                                                 CType(m_objLanguageControl("HK_AnalogOutputHeader"), String)})
        Catch ex As Exception
            ' Logs under the fixed label and method name given here, with the controller number.
            Utilities.WriteErrorToFile("2.23 Controller", NameOf(InitControllerVersion), m_intControllerNumber, 0, ex.ToString())
        End Try
    End Sub

    Protected Overrides Function GetInstalledRelaysNames() As List(Of String)
        ' Skips empty slots and keeps layout order, taking each relay's ToString as its name.
        Return (From w In _RelaysLayout Where w IsNot Nothing Select Name = w.ToString).ToList
    End Function

#End Region

#Region "Virtual Methods"
    ''' <summary>
    ''' The base body returns the enumeration's default value.
    ''' </summary>
    Protected Overridable Function CheckRelayGroupExisiting(Relay_Group As RelayGruop) As RelayGroupExistingStatus

    End Function

    Protected Overridable Sub VentAndCurtainsLevelBL()

    End Sub
#End Region
    Public Overrides Sub Set_Refernce(table_caption As String)
        ' Without a current table there is no set point to open, so the user is told and nothing
        ' else changes.
        If TableObj Is Nothing Then
            MessageBox.Show("No Set Point!    ", My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        ' Clears any earlier set table so that a stale object cannot be shown when no menu hook
        ' creates one.
        SetTableObj = Nothing

        ' Emptied so that the menu hook and InitiateRelatedTable fill the list afresh for this
        ' table.
        If _TableRelatedObjectList IsNot Nothing Then _TableRelatedObjectList.Clear()

        ' The menu name must match one of these upper-case strings exactly. Any other value runs
        ' no hook.
        Select Case m_strSelectedMenu
            Case "CONTROL"
                ControlMenuTablesSetPointReference()
            Case "DEVICE"
                DeviceMenuTablesSetPointReference()
            Case "MANAGEMENT"
                ManagementMenuTablesSetPointReference()
            Case "SCALE"
                ScaleMenuTablesSetPointReference()
            Case "SERVICE"
                ServiceMenuTablesSetPointReference()
            Case "INSTALLATION"
                InstallMenuTablesSetPointReference()
        End Select


        ' The related objects are prepared before the table is initialized with them, and the form
        ' is shown only after initialization.
        If SetTableObj IsNot Nothing Then
            InitiateRelatedTable()
            SetTableObj.InitializeTable(m_objTablesConfigurator, _TableRelatedObjectList)
            Show_Set()
        Else
            'if object is not created try base class   
            MyBase.Set_Refernce(table_caption)
        End If

    End Sub

#Region "Virtual Methods"
    ''' <summary>
    ''' Set_Refernce shows a table only when a hook like this leaves SetTableObj set. The base body
    ''' sets nothing.
    ''' </summary>
    Protected Overridable Sub ControlMenuTablesSetPointReference()
        'Platinum method only
    End Sub

    Protected Overridable Sub DeviceMenuTablesSetPointReference()
        'Platinum method only
    End Sub

    Protected Overridable Sub ManagementMenuTablesSetPointReference()
        'Platinum method only
    End Sub

    Protected Overridable Sub ScaleMenuTablesSetPointReference()
        'Platinum method only
    End Sub

    Protected Overridable Sub ServiceMenuTablesSetPointReference()
        'Platinum method only
    End Sub

    Protected Overridable Sub InstallMenuTablesSetPointReference()
        'Platinum method only
    End Sub

    ''' <summary>
    ''' Takes the collect list by reference so an override can add to it. Here it is left untouched.
    ''' </summary>
    Protected Overridable Sub Collect_CreateTablesObjects(ByRef ListCollectTables As List(Of Object), ByVal clearRelayted As Boolean)
        'Platinum only

        'Nothing To DO

    End Sub
    ''' <summary>
    ''' The base body leaves HotKeyTable as Nothing.
    ''' </summary>
    Protected Overridable Sub CreateRequestedHotKey(hot_key As Byte, ByRef HotKeyTable As cTable)
        'User hot key table
    End Sub

#End Region


    Public Overrides Function CreateHotKey(HotKeyNumber As Byte, ByVal HotKeyReadCompleteOK As System.Action(Of Integer()), HotKeyReadCompleteFailed As System.Action(Of Integer()), HotKeyRemoved As System.Action(Of Integer())) As Object

        Dim hotKeyTable As cTable = Nothing
        ' The table is created before any callback is registered, so a failure below can dispose
        ' it.
        CreateRequestedHotKey(HotKeyNumber, hotKeyTable)

        ' If InitControlerSpecailMembers has not built the manager, the first call throws. The
        ' exception is caught below, and Nothing is returned.
        Try
            'add event handler for complete ok 
            m_objHotKeyManager.RegisterForReadCompleteOKAction(HotKeyReadCompleteOK)
            'Add event handler for read failed
            m_objHotKeyManager.RegisterForReadFailedAction(HotKeyReadCompleteFailed)
            m_objHotKeyManager.RegisterForHotKeyRemoved(HotKeyRemoved)
            ' The table is keyed by controller number and hot key number.
            m_objHotKeyManager.AddHotKeyTable(hotKeyTable, m_intControllerNumber, HotKeyNumber)
            Return hotKeyTable
        Catch ex As Exception
            Utilities.WriteErrorToFile(Me.GetType().Name, NameOf(CreateHotKey), m_intControllerNumber, 0, "While register and active hot key: " & ex.ToString())
            ' On any failure the partly registered table is disposed and the caller gets Nothing.
            Utilities.DisposeObject(hotKeyTable)
        End Try
        Return Nothing
    End Function

    Public Overrides Function RemoveHotKeyTable(HotKeyTableName As String, HouseID As Integer, HotKeyNumber As Byte) As Boolean
        ' Not guarded: this throws if the hot key manager was never created.
        Return m_objHotKeyManager.RemoveHotKeyTable(HotKeyTableName, HouseID, HotKeyNumber)
    End Function

    Public Overrides Function GetTempReminderTable() As cPlatinumTable
        ' Each call returns a new TempReminder with its command set, so callers do not share one
        ' instance.
        Dim reminderTable As New TempReminder
        reminderTable.TableCmd = &H41S
        Return reminderTable
    End Function


End Class
