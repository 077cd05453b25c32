' Maps a menu name and a table name to a newly built SolnoLio.cTable whose concrete class depends
' on the controller model and memory version fixed at construction. The constructor fills a sorted
' dictionary that maps keys of the form "[MENU]->Table" to parameterless creator subs, one group
' of keys per menu. CreateTable builds the key, clears the shared result field, runs the matching
' creator, and returns whatever that creator stored in m_objTable. Creators report only through
' that field. Each picks its class by Select Case on the model enum, the memory version, or the
' AdvanceFeed flag of the program setup. An unknown key, or a case that assigns nothing, gives
' Nothing.
Imports DalnoMex
Public Class PlatinumProTableFactory
#Region "TableCreationHelpingMembers"
    ''' <summary>
    ''' Controller model, assigned only in the constructor. Registration reads it to choose the
    ''' installation curtain key, and most creators read it to choose a class, so one instance
    ''' serves exactly one model for its whole life.
    ''' </summary>
    Dim m_enumPaltinumType As ControllerType
    ''' <summary>
    ''' Menu part of the current request, upper-cased so that "Device", "device" and "DEVICE" all
    ''' reach the upper-case tags used at registration.
    ''' </summary>
    Dim m_strMenuName As String
    ''' <summary>
    ''' Table part of the current request, kept exactly as passed. The SortedList's default string
    ''' comparer is case-sensitive, so spelling and case must match the registered name.
    ''' </summary>
    Dim m_strRequestedTableName As String
    ''' <summary>
    ''' Full dispatch key. For example, menu "Device" with table "Nest" gives "[DEVICE]-&gt;Nest".
    ''' </summary>
    Dim m_strTableKeyName As String
    ''' <summary>
    ''' Result slot. Every creator writes its new table here instead of returning it, and
    ''' CreateTable reads it back after the creator returns.
    ''' </summary>
    Dim m_objTable As SolnoLio.cTable
    ''' <summary>
    ''' Dispatch table from composite key to creator sub. SortedList orders the keys itself and
    ''' throws ArgumentException on a duplicate Add, so each key can be registered only once.
    ''' </summary>
    Dim m_objTablesMenusFunctions As SortedList(Of String, Action)
#End Region
#Region "TableCreationProperty"
    ''' <summary>
    ''' Data-layout version compared against ranges in the creators. Most ranges start at 0, so a
    ''' negative value falls into the Case Else branch, which there holds the newest class;
    ''' FeedScaleProgram instead tests Is &lt; 23, which sends negatives to its older class.
    ''' </summary>
    Protected m_intMemoryVersion As Short
    ''' <summary>
    ''' Program setup. Only its AdvanceFeed flag is read, and only by the device feed-scale program,
    ''' its set point and the feed-scale hot key, so a Nothing setup fails only when one of those
    ''' keys is requested.
    ''' </summary>
    Protected m_Setting As cProgramConfigData
    Protected His_PaltinumType As ControllerType
#End Region

#Region "PublicFunction"

    ''' <summary>
    ''' The controller model and memory version pick each key's class; the program setup is read
    ''' by the feed-scale keys. The keys are registered once, here, after the model is set.
    ''' </summary>
    Public Sub New(ByVal PlatinumType As ControllerType, ByVal MemoryVersion As Short, ByVal Setting As cProgramConfigData)
        ' Assigned before registration because AddInstallMenuTableCreators reads the model to
        ' decide which spelling of the curtain setup key exists.
        m_enumPaltinumType = PlatinumType
        ' Stored without a range check; each creator decides how its own version bands split.
        m_intMemoryVersion = MemoryVersion
        m_Setting = Setting
        ' Must exist before SetTablesMenuFunctionsPointers runs, because every registration sub
        ' calls Add on it.
        m_objTablesMenusFunctions = New SortedList(Of String, Action)
        ' A duplicate key in any registration group would throw here, and no factory instance
        ' would be produced.
        SetTablesMenuFunctionsPointers()
    End Sub

    ''' <summary>
    ''' Returns a new table for the menu/table pair, or Nothing. For example, CreateTable("device",
    ''' "Nest") at memory version 24 builds "[DEVICE]-&gt;Nest", runs Nest and returns a NestsVer24,
    ''' while CreateTable("device", "nest") matches no key and returns Nothing.
    ''' </summary>
    Public Function CreateTable(MenuName As String, TableKeyName As String) As SolnoLio.cTable
        ' Throws NullReferenceException if MenuName is Nothing. Menu tags with spaces, such as
        ' "HOT KEY" and "SET POINT", must be passed with the space.
        m_strMenuName = MenuName.ToUpper
        ' The table name is not normalised, so a name like "Vent/Curtain Setup" must be passed
        ' with its exact punctuation and case.
        m_strRequestedTableName = TableKeyName
        m_strTableKeyName = "[" & m_strMenuName & "]->" & m_strRequestedTableName
        ' Cleared first so that a missing key, or a creator whose Select Case reaches no
        ' assignment, returns Nothing instead of the table from the previous call.
        m_objTable = Nothing


        ' ContainsKey guards the indexer, which would throw KeyNotFoundException for an
        ' unregistered key.
        If (m_objTablesMenusFunctions.ContainsKey(m_strTableKeyName)) Then
            ' The creator runs on this instance and reports only through m_objTable. Because both
            ' the request and the result travel through fields, each call must finish before
            ' another starts on the same factory.
            Call m_objTablesMenusFunctions(m_strTableKeyName).Invoke()
        End If
        ' Each successful call constructs a fresh table; nothing is cached between calls.
        CreateTable = m_objTable
    End Function
#End Region
#Region "CreateTablesManagement"

    ''' <summary>
    ''' Registration order affects only where an exception would arise. SortedList sorts the keys
    ''' itself, and the distinct menu prefixes keep equal table names in different menus apart.
    ''' </summary>
    Private Sub SetTablesMenuFunctionsPointers()
        'Creates a list of tables' names and  function creating them.

        Call AddControlMenuTableCreators()
        Call AddDeviceMenuTableCreators()
        Call AddManagementMenuTableCreators()
        Call AddScaleMenuTableCreators()
        Call AddHistoryMenuTableCreators()
        Call AddTestMenuTableCreators()
        Call AddServiceMenuTableCreators()
        Call AddInstallMenuTableCreators()
        Call AddHotKeysMenuTableCreators()
        Call AddSetPointMenuTableCreators()
    End Sub

    ''' <summary>
    ''' Each Add binds a key to a creator through AddressOf. The creator runs later, at CreateTable
    ''' time, and reads the model and version stored on this instance.
    ''' </summary>
    Private Sub AddControlMenuTableCreators()
        m_objTablesMenusFunctions.Add("[CONTROL]->Temperature Curve", AddressOf CreateTemperatureCurve)
        m_objTablesMenusFunctions.Add("[CONTROL]->Humidity Treatment", AddressOf CreateHumidityTreatment)
        m_objTablesMenusFunctions.Add("[CONTROL]->Min/Max Level", AddressOf CreateMinMaxLevel)
        m_objTablesMenusFunctions.Add("[CONTROL]->Minimum Vent Timer", AddressOf CreateMinimumVentTimer)
        m_objTablesMenusFunctions.Add("[CONTROL]->Static Pressure", AddressOf CreateStaticPressure)
        m_objTablesMenusFunctions.Add("[CONTROL]->Timer Settings", AddressOf CreateTimerSettings)
        m_objTablesMenusFunctions.Add("[CONTROL]->Control Mode", AddressOf CreateControlMode)
        m_objTablesMenusFunctions.Add("[CONTROL]->System Parameters", AddressOf CreateSystemParameters)
        m_objTablesMenusFunctions.Add("[CONTROL]->CO2 Treatment", AddressOf CreateCO2Treatment)
        ' Shares its creator with the CO2 key above, so for a given model both keys yield the same
        ' class.
        m_objTablesMenusFunctions.Add("[CONTROL]->CO22 Treatment", AddressOf CreateCO2Treatment)
        m_objTablesMenusFunctions.Add("[CONTROL]->Egg Room", AddressOf CreateEggRoom)
        m_objTablesMenusFunctions.Add("[CONTROL]->Work Room", AddressOf CreateWorkRoom)
        m_objTablesMenusFunctions.Add("[CONTROL]->Ammonia Treatment", AddressOf CreateAmmonia)
    End Sub
    ''' <summary>
    ''' Several device creators branch on memory version as well as on model, and the feed-scale
    ''' program creator also reads the program setup.
    ''' </summary>
    Private Sub AddDeviceMenuTableCreators() 'device menu
        m_objTablesMenusFunctions.Add("[DEVICE]->Temp And Timer Settings", AddressOf TempAndTimerSettings)
        m_objTablesMenusFunctions.Add("[DEVICE]->Levels Of Ventilation", AddressOf LevelsOfVentilation)
        m_objTablesMenusFunctions.Add("[DEVICE]->Variable Speed Fan Levels", AddressOf VariableSpeedFanLevels)
        m_objTablesMenusFunctions.Add("[DEVICE]->Cool Pad", AddressOf CoolPad)
        m_objTablesMenusFunctions.Add("[DEVICE]->Vent And Curtain Levels", AddressOf VentAndCurtainLevels)
        m_objTablesMenusFunctions.Add("[DEVICE]->Water And Feed", AddressOf WaterAndFeed)
        m_objTablesMenusFunctions.Add("[DEVICE]->Water And Feed Quantity", AddressOf WaterAndFeedQuantity)
        m_objTablesMenusFunctions.Add("[DEVICE]->Stir Fan Levels", AddressOf StirFanLevels)
        m_objTablesMenusFunctions.Add("[DEVICE]->LightForNoFeedDays", AddressOf LightForNoFeedDays)
        m_objTablesMenusFunctions.Add("[DEVICE]->Light", AddressOf Light)
        m_objTablesMenusFunctions.Add("[DEVICE]->Stir Fan Program", AddressOf StirFanProgram)
        m_objTablesMenusFunctions.Add("[DEVICE]->Emergency Setting", AddressOf EmergencySetting)
        m_objTablesMenusFunctions.Add("[DEVICE]->Foggers", AddressOf Foggers)
        m_objTablesMenusFunctions.Add("[DEVICE]->Extra Systems", AddressOf ExtraSystems)
        m_objTablesMenusFunctions.Add("[DEVICE]->Water On Demand", AddressOf WaterOnDemand)
        m_objTablesMenusFunctions.Add("[DEVICE]->Natural Program", AddressOf NaturalProgram)
        m_objTablesMenusFunctions.Add("[DEVICE]->Variable Speed Fans Setting", AddressOf VariableSpeedFanSetting)
        m_objTablesMenusFunctions.Add("[DEVICE]->Nest", AddressOf Nest)
        m_objTablesMenusFunctions.Add("[DEVICE]->Feed Scale Program", AddressOf FeedScaleProgram)
    End Sub 'device menu
    ''' <summary>
    ''' Management keys. Only feed inventory and alarm setting vary, and only alarm setting depends
    ''' on both version and model.
    ''' </summary>
    Private Sub AddManagementMenuTableCreators()
        m_objTablesMenusFunctions.Add("[MANAGEMENT]->Bird Inventory", AddressOf BirdInventory)
        m_objTablesMenusFunctions.Add("[MANAGEMENT]->Feed Inventory", AddressOf FeedInventory)
        m_objTablesMenusFunctions.Add("[MANAGEMENT]->Time And Date", AddressOf TimeAndDate)
        m_objTablesMenusFunctions.Add("[MANAGEMENT]->Growth Day And Flock", AddressOf GrowthDayAndFlock)
        m_objTablesMenusFunctions.Add("[MANAGEMENT]->Alarm Setting", AddressOf AlarmSetting)
        m_objTablesMenusFunctions.Add("[MANAGEMENT]->Alarm Reset", AddressOf AlarmReset)
        m_objTablesMenusFunctions.Add("[MANAGEMENT]->Fail Safe Setting", AddressOf FailSafeSetting)
        m_objTablesMenusFunctions.Add("[MANAGEMENT]->Relay Current Setting", AddressOf RelayCurrent)
        m_objTablesMenusFunctions.Add("[MANAGEMENT]->Password", AddressOf Password)
    End Sub
    ''' <summary>
    ''' Scale keys. Bird scale setting, auger layout and bird weight choose their class at build
    ''' time; the rest always build one class.
    ''' </summary>
    Private Sub AddScaleMenuTableCreators()
        m_objTablesMenusFunctions.Add("[SCALE]->Scale Layout", AddressOf ScaleLayout)
        m_objTablesMenusFunctions.Add("[SCALE]->General Settings", AddressOf GeneralSettings)
        m_objTablesMenusFunctions.Add("[SCALE]->Bird Scale Setting", AddressOf BirdScaleSetting)
        m_objTablesMenusFunctions.Add("[SCALE]->Silo Setting", AddressOf SiloSetting)
        m_objTablesMenusFunctions.Add("[SCALE]->Bird Curve", AddressOf BirdCurve)
        ' The same FeedConversion creator is also registered under the history menu, so both keys
        ' produce a FeedConversion table.
        m_objTablesMenusFunctions.Add("[SCALE]->Feed Conversion", AddressOf FeedConversion)
        m_objTablesMenusFunctions.Add("[SCALE]->Scale Test", AddressOf ScaleTest)
        m_objTablesMenusFunctions.Add("[SCALE]->Scale Calibration", AddressOf ScaleCalibration)
        m_objTablesMenusFunctions.Add("[SCALE]->Last 100 Weights", AddressOf Last100Weights)
        m_objTablesMenusFunctions.Add("[SCALE]->Silo/Auger Layout", AddressOf AugerLayout)
        m_objTablesMenusFunctions.Add("[SCALE]->Bird Weight", AddressOf BirdWeight)
    End Sub
    ''' <summary>
    ''' Several history creators have names close to creators or table classes of other menus. For
    ''' example, EggRoom builds HistoryEggRoom, while the control menu's CreateEggRoom builds
    ''' EggRoom, so follow the AddressOf target rather than the key text.
    ''' </summary>
    Private Sub AddHistoryMenuTableCreators()
        m_objTablesMenusFunctions.Add("[HISTORY]->Temperature", AddressOf Temperature)
        m_objTablesMenusFunctions.Add("[HISTORY]->Humidity", AddressOf Humidity)
        m_objTablesMenusFunctions.Add("[HISTORY]->CO2", AddressOf CO2)
        m_objTablesMenusFunctions.Add("[HISTORY]->Water", AddressOf Water)
        m_objTablesMenusFunctions.Add("[HISTORY]->Feed", AddressOf Feed)
        m_objTablesMenusFunctions.Add("[HISTORY]->Feed Conversion", AddressOf FeedConversion)
        m_objTablesMenusFunctions.Add("[HISTORY]->Mortality", AddressOf Mortality)
        m_objTablesMenusFunctions.Add("[HISTORY]->Heaters", AddressOf Heaters)
        m_objTablesMenusFunctions.Add("[HISTORY]->Radiant Heaters", AddressOf RadiantHeaters)
        m_objTablesMenusFunctions.Add("[HISTORY]->Alarms", AddressOf Alarms)
        m_objTablesMenusFunctions.Add("[HISTORY]->Table Of Events", AddressOf TableOfEvents)
        m_objTablesMenusFunctions.Add("[HISTORY]->History View", AddressOf HistoryView)
        m_objTablesMenusFunctions.Add("[HISTORY]->History Setup", AddressOf HistorySetup)
        m_objTablesMenusFunctions.Add("[HISTORY]->Scale History", AddressOf ScaleHistory)
        m_objTablesMenusFunctions.Add("[HISTORY]->Power Consumption", AddressOf PowerConsumption)
        m_objTablesMenusFunctions.Add("[HISTORY]->Egg Room", AddressOf EggRoom)
        m_objTablesMenusFunctions.Add("[HISTORY]->Egg Belt", AddressOf EggBelt)
        m_objTablesMenusFunctions.Add("[HISTORY]->Egg Counter", AddressOf EggCounter)
        m_objTablesMenusFunctions.Add("[HISTORY]->Ammonia", AddressOf Ammonia)
    End Sub
    ''' <summary>
    ''' Test keys. Two of them reach creators that are easy to confuse with same-named creators in
    ''' the control and installation menus.
    ''' </summary>
    Private Sub AddTestMenuTableCreators()
        m_objTablesMenusFunctions.Add("[TEST]->Alarm", AddressOf AlarmTest)
        m_objTablesMenusFunctions.Add("[TEST]->Analog Sensors", AddressOf AnalogSensorsForTestMenu)
        m_objTablesMenusFunctions.Add("[TEST]->Digital Sensors", AddressOf DigitalSensorsForTestMenu)
        m_objTablesMenusFunctions.Add("[TEST]->Analog Output", AddressOf AnalogOutPutTest)
        ' Maps to StaticPressure, which builds PressureTest, not to CreateStaticPressure used by
        ' the control menu key.
        m_objTablesMenusFunctions.Add("[TEST]->Static Pressure", AddressOf StaticPressure)
        ' Goes to CommunicationTest, which builds a Communication table; the installation
        ' Communication key builds Serial instead.
        m_objTablesMenusFunctions.Add("[TEST]->Communication", AddressOf CommunicationTest)
        m_objTablesMenusFunctions.Add("[TEST]->Hardware Checklist", AddressOf HardwareChecklist)
        m_objTablesMenusFunctions.Add("[TEST]->Emergency Status", AddressOf EmergencyStatus)
        m_objTablesMenusFunctions.Add("[TEST]->Version", AddressOf Version)
    End Sub
    ''' <summary>
    ''' Service keys. Humidity calibration is the only one whose class depends on memory version;
    ''' every other service creator always builds one class.
    ''' </summary>
    Private Sub AddServiceMenuTableCreators()
        m_objTablesMenusFunctions.Add("[SERVICE]->Temperature Calibration", AddressOf TemperatureCalibration)
        m_objTablesMenusFunctions.Add("[SERVICE]->Humidity Calibration", AddressOf HumidityCalibration)
        m_objTablesMenusFunctions.Add("[SERVICE]->CO2 Calibration", AddressOf CO2Calibration)
        m_objTablesMenusFunctions.Add("[SERVICE]->Static Pressure Calibration", AddressOf StaticPressureCalibration)
        m_objTablesMenusFunctions.Add("[SERVICE]->Light Sensor Calibration", AddressOf LightSensorCalibration)
        m_objTablesMenusFunctions.Add("[SERVICE]->Feed Calibration", AddressOf FeedCalibration)
        m_objTablesMenusFunctions.Add("[SERVICE]->Water Calibration", AddressOf WaterCalibration)
        m_objTablesMenusFunctions.Add("[SERVICE]->Potentiometer Calibration", AddressOf PotentiometerCalibration)
        m_objTablesMenusFunctions.Add("[SERVICE]->Set Plug Interface", AddressOf SetPlugInterface)
        m_objTablesMenusFunctions.Add("[SERVICE]->Nipple Flushing", AddressOf NippleFlushing)
        m_objTablesMenusFunctions.Add("[SERVICE]->Feeders And Drinkers", AddressOf FeedersAndDrinkers)
        m_objTablesMenusFunctions.Add("[SERVICE]->Save Settings", AddressOf SaveSettings)
        m_objTablesMenusFunctions.Add("[SERVICE]->Load Settings", AddressOf LoadSetings)
        m_objTablesMenusFunctions.Add("[SERVICE]->Relay Current Calibration", AddressOf RelayCurrentCalibration)
        m_objTablesMenusFunctions.Add("[SERVICE]->Wind Direction Calibration", AddressOf WindDirectionCalibration)
        m_objTablesMenusFunctions.Add("[SERVICE]->Feed Line Calibration", AddressOf FeedLineCalibration)
        m_objTablesMenusFunctions.Add("[SERVICE]->Ammonia Calibration", AddressOf AmmoniaCalibration)

    End Sub

    ''' <summary>
    ''' Installation keys. The curtain entry's key text depends on the model, which is why the
    ''' constructor sets the model before registering.
    ''' </summary>
    Private Sub AddInstallMenuTableCreators()
        m_objTablesMenusFunctions.Add("[INSTALLATION]->Setup", AddressOf Setup)
        m_objTablesMenusFunctions.Add("[INSTALLATION]->Relay Layout", AddressOf RelayLayout)
        m_objTablesMenusFunctions.Add("[INSTALLATION]->Analog Sensors", AddressOf AnalogSensorsForInstallMenu)
        m_objTablesMenusFunctions.Add("[INSTALLATION]->Digital Sensors", AddressOf DigitalSensorsForInstallMenu)
        m_objTablesMenusFunctions.Add("[INSTALLATION]->Analog Output", AddressOf AnalogOutput)

        ' Pro_Xpress_AC2000 and Breeder_AC2000_3G get only "Vent/Curtain Setup", and every other
        ' model gets only "Curtain Setup". Asking for the other spelling finds no key and returns
        ' Nothing. Both spellings run the same CurtainSetup creator.
        If m_enumPaltinumType <> ControllerType.Pro_Xpress_AC2000 And m_enumPaltinumType <> ControllerType.Breeder_AC2000_3G Then
            m_objTablesMenusFunctions.Add("[INSTALLATION]->Curtain Setup", AddressOf CurtainSetup)
        Else
            m_objTablesMenusFunctions.Add("[INSTALLATION]->Vent/Curtain Setup", AddressOf CurtainSetup)
        End If
        m_objTablesMenusFunctions.Add("[INSTALLATION]->Temp Definition", AddressOf TempDefinition)

        m_objTablesMenusFunctions.Add("[INSTALLATION]->Fans Air Capacity", AddressOf FansAirCapacity)
        m_objTablesMenusFunctions.Add("[INSTALLATION]->House Dimensions", AddressOf HouseDimensions)
        m_objTablesMenusFunctions.Add("[INSTALLATION]->Communication", AddressOf Communication)
        m_objTablesMenusFunctions.Add("[INSTALLATION]->Jalbera Drive", AddressOf JalberaDrive)
        m_objTablesMenusFunctions.Add("[INSTALLATION]->Light Dimmer", AddressOf Rled)
    End Sub
    ''' <summary>
    ''' Hot key table names are single words without spaces, unlike most other menus' names, and
    ''' must be requested in that exact form.
    ''' </summary>
    Private Sub AddHotKeysMenuTableCreators()
        m_objTablesMenusFunctions.Add("[HOT KEY]->TemperatrueAndHumidity", AddressOf CreateHKTemperatrueAndHumidity)
        m_objTablesMenusFunctions.Add("[HOT KEY]->StirFan", AddressOf CreateHKStirFan)
        m_objTablesMenusFunctions.Add("[HOT KEY]->AnalogOutputStatus", AddressOf CreateHKAnalogOut)
        m_objTablesMenusFunctions.Add("[HOT KEY]->ZoneInlet", AddressOf CreateHKZoneInlet)
        m_objTablesMenusFunctions.Add("[HOT KEY]->WaterAndFeedStatus", AddressOf CreateHKWaterAndFeed)
        m_objTablesMenusFunctions.Add("[HOT KEY]->LightStatus", AddressOf CreateHKLight)
        m_objTablesMenusFunctions.Add("[HOT KEY]->CurtainsPosition", AddressOf CreateHKCurtains)
        m_objTablesMenusFunctions.Add("[HOT KEY]->CurveStatus", AddressOf CreateHKCurveStatus)
        m_objTablesMenusFunctions.Add("[HOT KEY]->FeedBin", AddressOf CreateHKFeedBin)
        m_objTablesMenusFunctions.Add("[HOT KEY]->BirdScale", AddressOf CreateHKBirdScale)
        m_objTablesMenusFunctions.Add("[HOT KEY]->AirStatus", AddressOf CreateHKAirStatus)
        m_objTablesMenusFunctions.Add("[HOT KEY]->Natural", AddressOf CreateHKnatural)
        m_objTablesMenusFunctions.Add("[HOT KEY]->EggRoom", AddressOf CreateHKEggRoom)
        m_objTablesMenusFunctions.Add("[HOT KEY]->EggCounter", AddressOf CreateHKEggCounter)
        m_objTablesMenusFunctions.Add("[HOT KEY]->FeedScale", AddressOf CreateHKFeedScale)
        m_objTablesMenusFunctions.Add("[HOT KEY]->WaterMeter", AddressOf CreateHKWaterMeter)
    End Sub
    ''' <summary>
    ''' Set point keys build the Sys_ classes. Several have a counterpart in another menu that
    ''' chooses its class differently, for example "[SET POINT]-&gt;BirdWeight" versus
    ''' "[SCALE]-&gt;Bird Weight".
    ''' </summary>
    Private Sub AddSetPointMenuTableCreators()

        m_objTablesMenusFunctions.Add("[SET POINT]->VentAndCurtainLevels", AddressOf CreateVentAndCurtainsLevelsSetPoint)
        m_objTablesMenusFunctions.Add("[SET POINT]->Light", AddressOf CreateLightSetPoint)
        m_objTablesMenusFunctions.Add("[SET POINT]->Fogger", AddressOf CreateFoggerSetPoint)
        m_objTablesMenusFunctions.Add("[SET POINT]->FeedInventory", AddressOf CreateFeedInventorySetPoint)
        m_objTablesMenusFunctions.Add("[SET POINT]->HumidityTreatment", AddressOf CreateHumidityTreatmentSetPoint)
        m_objTablesMenusFunctions.Add("[SET POINT]->LevelsOfVentilation", AddressOf CreateLevelsOfVentilationSetPoint)
        m_objTablesMenusFunctions.Add("[SET POINT]->WaterAndFeed", AddressOf CreateWaterAndFeedSetPoint)
        m_objTablesMenusFunctions.Add("[SET POINT]->CoolPad", AddressOf CreateCoolingSetPoint)
        m_objTablesMenusFunctions.Add("[SET POINT]->AlarmSetting", AddressOf CreateAlarmSetPoint)
        m_objTablesMenusFunctions.Add("[SET POINT]->NippleFlush", AddressOf CreateNippleFlushSetPoint)
        m_objTablesMenusFunctions.Add("[SET POINT]->SoftMin", AddressOf CreateSoftMinSetPoint)
        m_objTablesMenusFunctions.Add("[SET POINT]->ByWeight", AddressOf CreateByWeightSetPoint)
        m_objTablesMenusFunctions.Add("[SET POINT]->FeederAndDrinkers", AddressOf CreateFeederDrinkerSetPoint)
        m_objTablesMenusFunctions.Add("[SET POINT]->AnalogOutput", AddressOf CreateAnalogOutputSetPoint)
        m_objTablesMenusFunctions.Add("[SET POINT]->TemperatureCurve", AddressOf CreateTemperatureCurveSetPoint)
        m_objTablesMenusFunctions.Add("[SET POINT]->EmergencySetting", AddressOf CreateEmergencySettingSetPoint)
        m_objTablesMenusFunctions.Add("[SET POINT]->StaticPressure", AddressOf CreatePressureSetPoint)
        m_objTablesMenusFunctions.Add("[SET POINT]->CO2Treatment", AddressOf CreateCo2SetPoint)
        m_objTablesMenusFunctions.Add("[SET POINT]->GlobalSetting", AddressOf CreateGlobalSettingSetPoint)
        m_objTablesMenusFunctions.Add("[SET POINT]->NaturalProgram", AddressOf CreateNaturalProgramSetPoint)
        m_objTablesMenusFunctions.Add("[SET POINT]->CurtainSetup", AddressOf CreateCurtainSetupSetPoint)
        m_objTablesMenusFunctions.Add("[SET POINT]->MinimumVentTimer", AddressOf CreateMinimumVentAndRampingTimerSetPoint)
        m_objTablesMenusFunctions.Add("[SET POINT]->TempTimerSetting", AddressOf CreateMinimumTempTimerSettingSetPoint)
        m_objTablesMenusFunctions.Add("[SET POINT]->WaterOnDemand", AddressOf CreateWaterOnDemand)
        m_objTablesMenusFunctions.Add("[SET POINT]->EggRoom", AddressOf CreateEggRoomSetPoint)
        ' Uses the breeder-only creator, which ignores the model. The "WaterAndFeed" key above
        ' checks the model first.
        m_objTablesMenusFunctions.Add("[SET POINT]->WaterAndFeedBre", AddressOf CreateWaterAndFeedBreederSetPoint)
        m_objTablesMenusFunctions.Add("[SET POINT]->FeedScaleProgram", AddressOf CreateFeedScaleProgramSetPoint)
        m_objTablesMenusFunctions.Add("[SET POINT]->AmmoniaTreatment", AddressOf CreateAmmoniaSetPoint)
        m_objTablesMenusFunctions.Add("[SET POINT]->BirdCurve", AddressOf CreateBirdCurveSetPoint)
        m_objTablesMenusFunctions.Add("[SET POINT]->Nest", AddressOf CreateNestSetPoint)
        ' The broiler and breeder bird scale set points are separate keys with fixed classes, so
        ' the requested key, not the model, picks the variant.
        m_objTablesMenusFunctions.Add("[SET POINT]->BirdScaleSettingBroiler", AddressOf CreateBirdScaleSetBroiler)
        m_objTablesMenusFunctions.Add("[SET POINT]->BirdScaleSettingBreeder", AddressOf CreateBirdScaleSetBreeder)
        m_objTablesMenusFunctions.Add("[SET POINT]->BirdWeight", AddressOf CreateBirdWeight)

    End Sub
#End Region


#Region "Tables' Factories"

#Region "SET POINT TABLES"


    Private Sub CreateTemperatureCurve()
        m_objTable = New TemperatureCurve()
    End Sub
    ''' <summary>
    ''' The standard group of four (AllDevicePackageForPro, Pro_Shaklai_1, Breeder_AC2000_New,
    ''' BroilerBreeder_R_Controller_new) gets the standard class here and in several other creators.
    ''' Any other enum value falls to Case Else and gets StaticPressure_Precision.
    ''' </summary>
    Private Sub CreateStaticPressure()
        Select Case m_enumPaltinumType
            Case ControllerType.AllDevicePackageForPro, ControllerType.Pro_Shaklai_1, ControllerType.Breeder_AC2000_New, ControllerType.BroilerBreeder_R_Controller_new
                m_objTable = New StaticPressure_Standatd()
            Case Else
                m_objTable = New StaticPressure_Precision()
        End Select
    End Sub
    ''' <summary>
    ''' Same four-model split as CreateStaticPressure. CreateHumidityTreatmentSetPoint adds
    ''' Boiler_Plus to its standard group, so the two lists must be edited separately.
    ''' </summary>
    Private Sub CreateHumidityTreatment()
        Select Case m_enumPaltinumType
            Case ControllerType.AllDevicePackageForPro, ControllerType.Pro_Shaklai_1, ControllerType.Breeder_AC2000_New, ControllerType.BroilerBreeder_R_Controller_new
                m_objTable = New HumidityTreatment_STD()
            Case Else
                m_objTable = New HumidityTreatment()
        End Select
    End Sub

    Private Sub CreateMinMaxLevel()
        m_objTable = New MinMaxLevel()
    End Sub
    ''' <summary>
    ''' Only the four standard models build a MinimumVentTimer. Pro_Xpress_AC2000,
    ''' Breeder_AC2000_3G, Pro_Xpress, BroilerControllerPro, LayerController and any unlisted model
    ''' leave m_objTable Nothing, so CreateTable returns Nothing for them.
    ''' </summary>
    Private Sub CreateMinimumVentTimer()
        Select Case m_enumPaltinumType
            ' A Visual Basic Case with no statements does not fall through to the next Case, so
            ' these models match here and assign nothing.
            Case ControllerType.Pro_Xpress_AC2000
            Case ControllerType.Breeder_AC2000_3G
            Case ControllerType.Pro_Xpress
            Case ControllerType.BroilerControllerPro
            Case ControllerType.AllDevicePackageForPro, ControllerType.Pro_Shaklai_1, ControllerType.Breeder_AC2000_New, ControllerType.BroilerBreeder_R_Controller_new
                m_objTable = New MinimumVentTimer()
            Case ControllerType.LayerController
        End Select
    End Sub
    ''' <summary>
    ''' Same shape as CreateMinimumVentTimer: only the four standard models get a TimerSettings, and
    ''' every other model yields Nothing.
    ''' </summary>
    Private Sub CreateTimerSettings()
        Select Case m_enumPaltinumType
            Case ControllerType.Pro_Xpress_AC2000
            Case ControllerType.Breeder_AC2000_3G
            Case ControllerType.Pro_Xpress
            Case ControllerType.BroilerControllerPro
            Case ControllerType.AllDevicePackageForPro, ControllerType.Pro_Shaklai_1, ControllerType.Breeder_AC2000_New, ControllerType.BroilerBreeder_R_Controller_new
                m_objTable = New TimerSettings()
            Case ControllerType.LayerController
        End Select
    End Sub
    Private Sub CreateControlMode()
        m_objTable = New ControlMode()
    End Sub
    Private Sub CreateSystemParameters()
        m_objTable = New SystemParameters
    End Sub
    ''' <summary>
    ''' Nine models get CO2TreatmentSTD, a wider group than the standard four: it adds
    ''' Breeder_AC2000_3G, Preformance, BroilerBreeder_Layers_new200, Boiler_Plus and
    ''' BroilerGeneralInstallation. CreateAmmonia and CreateAmmoniaSetPoint use the identical list.
    ''' </summary>
    Private Sub CreateCO2Treatment()
        Select Case m_enumPaltinumType
            Case ControllerType.AllDevicePackageForPro, ControllerType.Pro_Shaklai_1, ControllerType.Breeder_AC2000_3G, ControllerType.Breeder_AC2000_New, ControllerType.BroilerBreeder_R_Controller_new, ControllerType.Preformance, ControllerType.BroilerBreeder_Layers_new200, ControllerType.Boiler_Plus, ControllerType.BroilerGeneralInstallation
                m_objTable = New CO2TreatmentSTD()
            Case Else
                m_objTable = New CO2Treatment()
        End Select
    End Sub
    Private Sub CreateEggRoom()
        m_objTable = New EggRoom()
    End Sub
    Private Sub CreateWorkRoom()
        m_objTable = New WorkRoom
    End Sub
    ''' <summary>
    ''' Same nine-model list as CreateCO2Treatment; all other models get AmmoniaTreatmentPre.
    ''' </summary>
    Private Sub CreateAmmonia()
        Select Case m_enumPaltinumType
            Case ControllerType.AllDevicePackageForPro, ControllerType.Pro_Shaklai_1, ControllerType.Breeder_AC2000_3G, ControllerType.Breeder_AC2000_New, ControllerType.BroilerBreeder_R_Controller_new, ControllerType.Preformance, ControllerType.BroilerBreeder_Layers_new200, ControllerType.Boiler_Plus, ControllerType.BroilerGeneralInstallation
                m_objTable = New AmmoniaTreatmentSTD()
            Case Else
                m_objTable = New AmmoniaTreatmentPre()
        End Select
    End Sub

#End Region

#Region "DEVICE Tables"

    ''' <summary>
    ''' As in CreateTimerSettings, only the four standard models get a TempTimerSetting, and the
    ''' empty cases for the other models leave the result Nothing.
    ''' </summary>
    Private Sub TempAndTimerSettings()

        Select Case m_enumPaltinumType
            Case ControllerType.Pro_Xpress_AC2000
            Case ControllerType.Breeder_AC2000_3G
            Case ControllerType.Pro_Xpress
            Case ControllerType.BroilerControllerPro
            Case ControllerType.AllDevicePackageForPro, ControllerType.Pro_Shaklai_1, ControllerType.Breeder_AC2000_New, ControllerType.BroilerBreeder_R_Controller_new
                m_objTable = New TempTimerSetting()
            Case ControllerType.LayerController
        End Select
    End Sub
    ''' <summary>
    ''' Versions 0 through 10 use LevelsOfVentilation; 11 and above, and any negative version, use
    ''' LevelsOfVentilationNew. For example, version 10 gives the old class and version 11 the new
    ''' one.
    ''' </summary>
    Private Sub LevelsOfVentilation()
        Select Case m_intMemoryVersion
            Case 0 To 10
                m_objTable = New LevelsOfVentilation()
            Case Else
                m_objTable = New LevelsOfVentilationNew()
        End Select
    End Sub
    Private Sub VariableSpeedFanLevels()
        m_objTable = New SpeedFanLevels()
    End Sub
    ''' <summary>
    ''' No Case Else: only the four standard models get SpeedFanLevelsSTD, and every other model
    ''' returns Nothing.
    ''' </summary>
    Private Sub VariableSpeedFanSetting()
        Select Case m_enumPaltinumType
            Case ControllerType.AllDevicePackageForPro, ControllerType.Pro_Shaklai_1, ControllerType.Breeder_AC2000_New, ControllerType.BroilerBreeder_R_Controller_new
                m_objTable = New SpeedFanLevelsSTD()
        End Select

    End Sub
    ''' <summary>
    ''' Switches at 24: version 23 gives Nest and version 24 gives NestsVer24.
    ''' </summary>
    Private Sub Nest()
        Select Case m_intMemoryVersion
            Case 0 To 23
                m_objTable = New Nest
            Case Else
                m_objTable = New NestsVer24()
        End Select
    End Sub


    ''' <summary>
    ''' AdvanceFeed is checked before the memory version and overrides it, so with the flag set
    ''' every model and version gets FeedMixingFilling. Otherwise versions below 23, negatives
    ''' included, get FeedScaleProgram, and 23 and above get FeedScaleProgram_Mem23.
    ''' </summary>
    Private Sub FeedScaleProgram()
        If m_Setting.AdvanceFeed Then
            m_objTable = New FeedMixingFilling()
            ' Skips the version test so the advanced table is not replaced by a version-based one.
            GoTo LExit
        End If
        Select Case Me.m_intMemoryVersion
            Case Is < 23
                m_objTable = New FeedScaleProgram()
            Case Else
                m_objTable = New FeedScaleProgram_Mem23()
        End Select
LExit:
    End Sub
    Private Sub CoolPad()
        m_objTable = New CoolPad()
    End Sub

    ''' <summary>
    ''' LayerController and BroilerBreeder_Layers_new get the layer class. BroilerControllerPro and
    ''' every other model get VentAndCurtainLevelsBro.
    ''' </summary>
    Private Sub VentAndCurtainLevels()
        Select Case m_enumPaltinumType
            Case ControllerType.BroilerControllerPro
                m_objTable = New VentAndCurtainLevelsBro()

            Case ControllerType.LayerController, ControllerType.BroilerBreeder_Layers_new
                m_objTable = New VentAndCurtainLevelsLayer()
            Case Else
                m_objTable = New VentAndCurtainLevelsBro()
        End Select
    End Sub

    ''' <summary>
    ''' Four version bands: 0-3 WaterAndFeed, 4-16 WaterAndFeedNew, 17-24 model-dependent, and 25
    ''' and above (negatives too) the model-dependent Ver24 classes. The breeder group is
    ''' Pro_Xpress, Pro_Shaklai_1, BroilerBreeder_R_Controller_new and
    ''' BroilerBreeder_L_550_New_Plat. For example, Pro_Xpress gets WaterAndFeedBreeder at 20 and
    ''' WaterAndFeedBreederVer24 at 25, while LayerController gets WaterAndFeedNew at 20.
    ''' </summary>
    Private Sub WaterAndFeed()
        Select Case m_intMemoryVersion
            Case 0 To 3
                m_objTable = New WaterAndFeed()

            Case 4 To 16
                m_objTable = New WaterAndFeedNew()

            Case 17 To 24
                Select Case Me.m_enumPaltinumType
                    Case ControllerType.Pro_Xpress, ControllerType.Pro_Shaklai_1, ControllerType.BroilerBreeder_R_Controller_new, ControllerType.BroilerBreeder_L_550_New_Plat
                        m_objTable = New WaterAndFeedBreeder
                    Case Else
                        m_objTable = New WaterAndFeedNew()

                End Select
            Case Else
                Select Case Me.m_enumPaltinumType
                    Case ControllerType.Pro_Xpress, ControllerType.Pro_Shaklai_1, ControllerType.BroilerBreeder_R_Controller_new, ControllerType.BroilerBreeder_L_550_New_Plat
                        m_objTable = New WaterAndFeedBreederVer24
                    Case Else
                        m_objTable = New WaterAndFeedVer24
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' The Ver24 class starts at version 25, so version 24 still gets WaterAndFeedQuantityNew.
    ''' Light, LightForNoFeedDays and WaterAndFeed switch at the same point; Nest switches one
    ''' version earlier.
    ''' </summary>
    Private Sub WaterAndFeedQuantity()
        Select Case m_intMemoryVersion
            Case 0 To 3
                m_objTable = New WaterAndFeedQuantity()

            Case 4 To 24
                m_objTable = New WaterAndFeedQuantityNew()


            Case Else
                m_objTable = New WaterAndFeedQuantityVer24()

        End Select
    End Sub

    ''' <summary>
    ''' Same bands as WaterAndFeedQuantity: 0-3, 4-24, and everything else. LightForNoFeedDays below
    ''' uses the same bands.
    ''' </summary>
    Private Sub Light()
        Select Case m_intMemoryVersion
            Case 0 To 3
                m_objTable = New LightForFeedDays()
            Case 4 To 24
                m_objTable = New LightForFeedDaysNew()
            Case Else
                m_objTable = New LightForFeedDaysVer24()
        End Select

    End Sub

    Private Sub LightForNoFeedDays()
        Select Case m_intMemoryVersion
            Case 0 To 3
                m_objTable = New LightForNoFeedDays()
            Case 4 To 24
                m_objTable = New LightForNoFeedDaysNew()

            Case Else
                m_objTable = New LightForNoFeedDaysVer24()
        End Select
    End Sub
    Private Sub StirFanLevels()
        m_objTable = New StirFanLevels()
    End Sub
    Private Sub StirFanProgram()
        m_objTable = New StirFanProgram()
    End Sub
    ''' <summary>
    ''' CType converts the Short to the Memory_Version enum without checking that the value is a
    ''' defined member, so the version reaches the constructor unchanged.
    ''' </summary>
    Private Sub EmergencySetting()
        m_objTable = New EmergencySetting(CType(m_intMemoryVersion, Memory_Version))
    End Sub
    Private Sub Foggers()
        m_objTable = New Foggers()
    End Sub
    Private Sub ExtraSystems()
        m_objTable = New ExtraSystems()
    End Sub
    Private Sub WaterOnDemand()
        m_objTable = New WaterOnDemand()
    End Sub
    Private Sub NaturalProgram()
        m_objTable = New NaturalProgram()
    End Sub
#End Region

#Region "Management Tables"
    Private Sub BirdInventory()
        m_objTable = New BirdInventory
    End Sub
    ''' <summary>
    ''' Only versions 0-3 get the original class; every other version, negatives included, gets
    ''' FeedInventoryNew. CreateFeedInventorySetPoint splits the same way.
    ''' </summary>
    Private Sub FeedInventory()
        Select Case m_intMemoryVersion
            Case 0 To 3
                m_objTable = New FeedInventory
            Case Else
                m_objTable = New FeedInventoryNew
        End Select
    End Sub
    Private Sub TimeAndDate()
        m_objTable = New Time
    End Sub
    Private Sub GrowthDayAndFlock()
        m_objTable = New GrowthDay
    End Sub
    ''' <summary>
    ''' Chooses by version band first and, from version 18, by model as well. The layer group is
    ''' LayerController, BroilerBreeder_Layers_new, BroilerBreeder_Layers_new200 and Boiler_Plus.
    ''' For example, version 20 gives AlarmSettingTableVer6Layers on Boiler_Plus and
    ''' AlarmSettingTableVer6 on Pro_Xpress, and version 30 gives one of the Ver9 pair.
    ''' </summary>
    Private Sub AlarmSetting()

        Select Case m_intMemoryVersion
            Case 0 To 3
                m_objTable = New AlarmSetting
            Case 4 To 15
                m_objTable = New AlarmSettingNew
            ' Versions 16 and 17 each map to a single class for every model.
            Case 16
                m_objTable = New AlarmSettingTableVer3

            Case 17
                m_objTable = New AlarmSettingTableVer4

            Case 18 To 19
                Select Case m_enumPaltinumType
                    Case ControllerType.LayerController, ControllerType.BroilerBreeder_Layers_new, ControllerType.BroilerBreeder_Layers_new200, ControllerType.Boiler_Plus
                        m_objTable = New AlarmSettingTableVer5Layers
                    Case Else
                        m_objTable = New AlarmSettingTableVer5
                End Select
            Case 20 To 21
                Select Case m_enumPaltinumType
                    Case ControllerType.LayerController, ControllerType.BroilerBreeder_Layers_new, ControllerType.BroilerBreeder_Layers_new200, ControllerType.Boiler_Plus
                        m_objTable = New AlarmSettingTableVer6Layers
                    Case Else
                        m_objTable = New AlarmSettingTableVer6

                End Select
            Case 22
                Select Case m_enumPaltinumType
                    Case ControllerType.LayerController, ControllerType.BroilerBreeder_Layers_new, ControllerType.BroilerBreeder_Layers_new200, ControllerType.Boiler_Plus
                        m_objTable = New AlarmSettingTableVer7Layers
                    Case Else
                        m_objTable = New AlarmSettingTableVer7
                End Select

            Case 23
                Select Case m_enumPaltinumType
                    Case ControllerType.LayerController, ControllerType.BroilerBreeder_Layers_new, ControllerType.BroilerBreeder_Layers_new200, ControllerType.Boiler_Plus
                        m_objTable = New AlarmSettingTableVer8Layers
                    Case Else
                        m_objTable = New AlarmSettingTableVer8

                End Select
            ' Versions 24 and above, and any negative version, land here.
            Case Else
                Select Case m_enumPaltinumType
                    Case ControllerType.LayerController, ControllerType.BroilerBreeder_Layers_new, ControllerType.BroilerBreeder_Layers_new200, ControllerType.Boiler_Plus
                        m_objTable = New AlarmSettingTableVer9Layers
                    Case Else
                        m_objTable = New AlarmSettingTableVer9
                End Select
        End Select


    End Sub

    Private Sub AlarmReset()
        m_objTable = New AlarmReset
    End Sub
    Private Sub FailSafeSetting()
        m_objTable = New FailSave
    End Sub
    Private Sub RelayCurrent()
        m_objTable = New RelayCurrentBase
    End Sub
    Private Sub Password()
        m_objTable = New Password
    End Sub

#End Region

#Region "SCALE TABLE"

    ''' <summary>
    ''' Receives the version cast to Memory_Version, unchecked, as in EmergencySetting.
    ''' </summary>
    Private Sub ScaleLayout()
        m_objTable = New ScaleLayout(CType(m_intMemoryVersion, Memory_Version))
    End Sub
    ''' <summary>
    ''' The "General Settings" key builds GlobalSetting, while the "[SET POINT]-&gt;GlobalSetting"
    ''' key builds Sys_BirdCurve.
    ''' </summary>
    Private Sub GeneralSettings()
        m_objTable = New GlobalSetting
    End Sub
    ''' <summary>
    ''' Through version 23 one class serves every model. From 24, eight models get
    ''' BirdScaleSettingBreeder: Pro_Xpress, LayerController, Pro_Shaklai_1,
    ''' BroilerBreeder_R_Controller_new, BroilerBreeder_Layers_new, BroilerBreeder_L_550_New_Plat,
    ''' BroilerBreeder_Layers_new200 and Boiler_Plus. All others get BirdScaleSettingBroiler.
    ''' BirdWeight and CreateBirdWeight use the same eight-model list.
    ''' </summary>
    Private Sub BirdScaleSetting()
        Select Case m_intMemoryVersion
            Case 0 To 23
                m_objTable = New BirdScaleSetting()
            Case Else
                Select Case m_enumPaltinumType
                    Case ControllerType.Pro_Xpress, ControllerType.LayerController, ControllerType.Pro_Shaklai_1, ControllerType.BroilerBreeder_R_Controller_new, ControllerType.BroilerBreeder_Layers_new, ControllerType.BroilerBreeder_L_550_New_Plat, ControllerType.BroilerBreeder_Layers_new200, ControllerType.Boiler_Plus
                        m_objTable = New BirdScaleSettingBreeder()
                    Case Else
                        m_objTable = New BirdScaleSettingBroiler()

                End Select
        End Select


    End Sub

    Private Sub SiloSetting()
        m_objTable = New SiloSetting()
    End Sub
    Private Sub BirdCurve()
        m_objTable = New BirdCurve()
    End Sub
    Private Sub ScaleTest()
        m_objTable = New ScaleTest()
    End Sub
    Private Sub ScaleCalibration()
        m_objTable = New ScaleCalibration()
    End Sub
    Private Sub Last100Weights()
        Select Case m_enumPaltinumType
            Case ControllerType.Pro_Xpress_AC2000
            Case ControllerType.Breeder_AC2000_3G
            Case ControllerType.Pro_Xpress
            Case ControllerType.Pro_Shaklai_1
            Case ControllerType.BroilerControllerPro
            Case ControllerType.AllDevicePackageForPro
            Case ControllerType.LayerController
        End Select
    End Sub
    ''' <summary>
    ''' Versions 0-21 use AugerLayout; 22 and above, and negatives, use AugerLayoutMemoryVersion22.
    ''' </summary>
    Private Sub AugerLayout()
        Select Case m_intMemoryVersion
            Case 0 To 21
                m_objTable = New AugerLayout()
            Case Else
                m_objTable = New AugerLayoutMemoryVersion22
        End Select

    End Sub

    ''' <summary>
    ''' Model only, with no version check: the eight-model breeder group from BirdScaleSetting gets
    ''' BirdWeightBreeder, and every other model gets BirdWeightBroiler.
    ''' </summary>
    Private Sub BirdWeight()
        Select Case m_enumPaltinumType
            Case ControllerType.Pro_Xpress, ControllerType.LayerController, ControllerType.Pro_Shaklai_1, ControllerType.BroilerBreeder_R_Controller_new, ControllerType.BroilerBreeder_Layers_new, ControllerType.BroilerBreeder_L_550_New_Plat, ControllerType.BroilerBreeder_Layers_new200, ControllerType.Boiler_Plus
                m_objTable = New BirdWeightBreeder()
            Case Else
                m_objTable = New BirdWeightBroiler()
        End Select
    End Sub

#End Region
#Region "HISTORY Menu"


    Private Sub Temperature()
        m_objTable = New HistoryTemperature()
    End Sub
    Private Sub Humidity()
        m_objTable = New HistoryHumidity()
    End Sub
    Private Sub CO2()
        m_objTable = New HistoryCO2()
    End Sub

    ''' <summary>
    ''' Through version 16 every model gets HistoryWater. From 17 the model decides:
    ''' DairyControllerv2_150, Breeder_AC2000_New, BroilerBreeder_R_Controller_new,
    ''' BroilerBreeder_L_550_New_Plat and DigitalShaklaiController get HistoryWaterPro, the two
    ''' AC2000 models get HistoryWaterProAC20003G, and the rest keep HistoryWater.
    ''' </summary>
    Private Sub Water()
        Select Case m_intMemoryVersion
            Case 0 To 16
                m_objTable = New HistoryWater()

            Case Else
                Select Case m_enumPaltinumType
                    Case ControllerType.DairyControllerv2_150, ControllerType.Breeder_AC2000_New, ControllerType.BroilerBreeder_R_Controller_new, ControllerType.BroilerBreeder_L_550_New_Plat, ControllerType.DigitalShaklaiController
                        m_objTable = New HistoryWaterPro()
                    Case ControllerType.Pro_Xpress_AC2000, ControllerType.Breeder_AC2000_3G
                        m_objTable = New HistoryWaterProAC20003G()
                    Case Else
                        m_objTable = New HistoryWater()
                End Select
        End Select
    End Sub


    ''' <summary>
    ''' Only Pro_Xpress_AC2000 gets HistoryFeedAC20003G, at every version. Below 17 other models get
    ''' HistoryFeed. From 17 the four-model breeder group gets HistoryFeedBreeder and the rest get
    ''' HistoryFeedBroiler, so Breeder_AC2000_3G at version 20 gets HistoryFeedBroiler.
    ''' </summary>
    Private Sub Feed()
        Select Case m_intMemoryVersion
            Case 0 To 16
                Select Case m_enumPaltinumType
                    Case ControllerType.Pro_Xpress_AC2000
                        m_objTable = New HistoryFeedAC20003G()
                    Case Else
                        m_objTable = New HistoryFeed()
                End Select
            Case Else
                Select Case m_enumPaltinumType
                    Case ControllerType.Pro_Xpress_AC2000
                        m_objTable = New HistoryFeedAC20003G
                    Case ControllerType.Pro_Xpress, ControllerType.Pro_Shaklai_1, ControllerType.BroilerBreeder_R_Controller_new, ControllerType.BroilerBreeder_L_550_New_Plat
                        m_objTable = New HistoryFeedBreeder()
                    Case Else
                        m_objTable = New HistoryFeedBroiler()
                End Select
        End Select
    End Sub

    Private Sub FeedConversion()
        m_objTable = New FeedConversion()
    End Sub
    Private Sub Mortality()
        m_objTable = New HistoryMortality()
    End Sub
    Private Sub Heaters()
        m_objTable = New HistoryHeaters()
    End Sub
    Private Sub RadiantHeaters()
        m_objTable = New HistoryRadiantHeaters()
    End Sub
    Private Sub Alarms()
        m_objTable = New HistoryAlarms()
    End Sub
    Private Sub Scales()
        m_objTable = New HistoryScales()
    End Sub
    Private Sub TableOfEvents()
        m_objTable = New HistoryEvents()
    End Sub

    Private Sub HistoryView()
        m_objTable = New HistoryView
    End Sub
    Private Sub PowerConsumption()
        m_objTable = New HistoryPowerConsumption()

    End Sub
    Private Sub HistorySetup()
        m_objTable = New HistoryViewItemsDefinition()
    End Sub
    ''' <summary>
    ''' Three bands. From 0 to 22 every model gets HistoryScales. From 23 to 25 the nine listed
    ''' models get HistoryScalesVer23 and the rest get HistoryScales. From 26 the eight-model
    ''' breeder group gets HistoryScalesBreNew, the AC2000 pair gets HistoryScalesAC2000, and the
    ''' rest get HistoryScalesBroNew. For example, Pro_Xpress at 24 is not in the middle list and
    ''' gets HistoryScales, but at 26 it gets HistoryScalesBreNew.
    ''' </summary>
    Private Sub ScaleHistory()
        Select Case m_intMemoryVersion
            Case 0 To 22
                m_objTable = New HistoryScales()

            Case 23 To 25
                Select Case m_enumPaltinumType
                    Case ControllerType.Pro_Xpress_AC2000, ControllerType.DairyControllerv2_150, ControllerType.Breeder_AC2000_New, ControllerType.BroilerBreeder_R_Controller_new, ControllerType.BroilerBreeder_Layers_new, ControllerType.BroilerBreeder_L_550_New_Plat, ControllerType.DigitalShaklaiController, ControllerType.Boiler_Plus, ControllerType.BroilerGeneralInstallation
                        m_objTable = New HistoryScalesVer23
                    Case Else
                        m_objTable = New HistoryScales
                End Select
            ' Negative versions also land here, not in the first band.
            Case Else ' 26 and up
                Select Case m_enumPaltinumType
                    Case ControllerType.Pro_Xpress, ControllerType.LayerController, ControllerType.Pro_Shaklai_1, ControllerType.BroilerBreeder_R_Controller_new, ControllerType.BroilerBreeder_Layers_new, ControllerType.BroilerBreeder_L_550_New_Plat, ControllerType.BroilerBreeder_Layers_new200, ControllerType.Boiler_Plus
                        m_objTable = New HistoryScalesBreNew()
                    Case ControllerType.Pro_Xpress_AC2000, ControllerType.Breeder_AC2000_3G
                        m_objTable = New HistoryScalesAC2000()
                    Case Else
                        m_objTable = New HistoryScalesBroNew()

                End Select
        End Select

    End Sub
    Private Sub EggRoom()
        m_objTable = New HistoryEggRoom()
    End Sub
    Private Sub EggBelt()
        m_objTable = New HistoryEggBelt()
    End Sub


    Private Sub EggCounter()
        m_objTable = New HistoryEggCounter()
    End Sub
    Private Sub Ammonia()
        m_objTable = New HistoryAmmonia()
    End Sub
#End Region

#Region "Test Menu"
    Private Sub AlarmTest()
        m_objTable = New AlarmTest()
    End Sub
    Private Sub AnalogSensorsForTestMenu()
        m_objTable = New AnalogSensorsTest()
    End Sub
    Private Sub DigitalSensorsForTestMenu()
        m_objTable = New DigitalSensorsTest()
    End Sub
    Private Sub AnalogOutPutTest()
        m_objTable = New AnalogOutPutTest()
    End Sub
    ''' <summary>
    ''' Reached only from the test menu key and builds PressureTest. The control menu key uses
    ''' CreateStaticPressure.
    ''' </summary>
    Private Sub StaticPressure()
        m_objTable = New PressureTest()
    End Sub
    ''' <summary>
    ''' Builds the Communication table for the test menu. The Communication sub in the installation
    ''' region builds Serial.
    ''' </summary>
    Private Sub CommunicationTest()
        m_objTable = New Communication()
    End Sub
    Private Sub HardwareChecklist()
        m_objTable = New HardwareCheckList()
    End Sub
    Private Sub EmergencyStatus()
        m_objTable = New EmergencyStatus()
    End Sub
    Private Sub Version()
        Select Case m_enumPaltinumType
            Case ControllerType.Pro_Xpress_AC2000
            Case ControllerType.Breeder_AC2000_3G
            Case ControllerType.Pro_Xpress
            Case ControllerType.Pro_Shaklai_1
            Case ControllerType.BroilerControllerPro
            Case ControllerType.AllDevicePackageForPro
            Case ControllerType.LayerController
        End Select
    End Sub
#End Region
#Region "Service Menu"
    Private Sub TemperatureCalibration()
        m_objTable = New TempFactor
    End Sub
    ''' <summary>
    ''' Switches at 16: versions 0-15 get HumidityFactor, and 16 and above, plus negatives, get
    ''' HumidityFactorNew.
    ''' </summary>
    Private Sub HumidityCalibration()
        Select Case m_intMemoryVersion
            Case 0 To 15
                m_objTable = New HumidityFactor()
            Case Else
                m_objTable = New HumidityFactorNew
        End Select
    End Sub
    Private Sub CO2Calibration()
        m_objTable = New CO2Calibration()
    End Sub

    Private Sub StaticPressureCalibration()
        m_objTable = New StaticPressureCalibration()
    End Sub

    Private Sub LightSensorCalibration()
        m_objTable = New LightSensorCalibration()
    End Sub
    Private Sub PotentiometerCalibration()
        m_objTable = New PotentiometerCalibration()
    End Sub
    Private Sub FeedCalibration()
        m_objTable = New FeedCalibration()
    End Sub
    Private Sub FeedLineCalibration()
        m_objTable = New FeedLineCalibration()
    End Sub

    Private Sub WaterCalibration()
        m_objTable = New WaterCalibration()
    End Sub
    Private Sub SetPlugInterface()
        m_objTable = New GoldPlug()
    End Sub
    Private Sub NippleFlushing()
        m_objTable = New NippleFlush()
    End Sub
    Private Sub FeedersAndDrinkers()
        m_objTable = New FeederAndDrinkers()
    End Sub
    Private Sub WindDirectionCalibration()
        m_objTable = New WindCalibration()
    End Sub
    Private Sub SaveSettings()
        m_objTable = New SaveSettings()
    End Sub
    Private Sub LoadSetings()
        m_objTable = New LoadSettings()
    End Sub
    Private Sub RelayCurrentCalibration()
        m_objTable = New RelayCurrentCalibration()
    End Sub


    Private Sub AmmoniaCalibration()
        m_objTable = New AmmoniaFactor()
    End Sub
#End Region
#Region "Install Menu"
    ''' <summary>
    ''' SetupLayers is built only for LayerController at versions 0-7. Every other model, and
    ''' LayerController from version 8, gets SetupBroiler.
    ''' </summary>
    Private Sub Setup()
        Select Case Me.m_enumPaltinumType
            Case ControllerType.BroilerControllerPro
                m_objTable = New SetupBroiler()

            Case ControllerType.LayerController
                Select Case m_intMemoryVersion
                    Case 0 To 7
                        m_objTable = New SetupLayers()
                    Case Else
                        m_objTable = New SetupBroiler()
                End Select

            Case Else
                m_objTable = New SetupBroiler()

        End Select
    End Sub
    ''' <summary>
    ''' Only LayerController gets the layer variant. BroilerBreeder_Layers_new gets
    ''' RelayLayoutBroiler here, unlike in VentAndCurtainLevels, where it counts as a layer model.
    ''' </summary>
    Private Sub RelayLayout()
        Select Case Me.m_enumPaltinumType
            Case ControllerType.LayerController
                m_objTable = New RelayLayoutLayers()
            Case Else
                m_objTable = New RelayLayoutBroiler()

        End Select

    End Sub
    Private Sub AnalogSensorsForInstallMenu()
        m_objTable = New AnalogSensors()
    End Sub
    Private Sub DigitalSensorsForInstallMenu()
        m_objTable = New DigitalSensorsBroiler()
    End Sub
    ''' <summary>
    ''' Same split as RelayLayout: LayerController gets AnalogOutputLayers, and every other model
    ''' gets AnalogOutputBroiler.
    ''' </summary>
    Private Sub AnalogOutput()
        Select Case Me.m_enumPaltinumType
            Case ControllerType.LayerController
                m_objTable = New AnalogOutputLayers()

            Case Else
                m_objTable = New AnalogOutputBroiler()



        End Select

    End Sub
    ''' <summary>
    ''' Reached from whichever curtain key was registered for the model. The key's spelling does not
    ''' affect the result; only the model does.
    ''' </summary>
    Private Sub CurtainSetup()
        Select Me.m_enumPaltinumType
            Case ControllerType.LayerController
                m_objTable = New CurtainSetupLayers()

            Case Else
                m_objTable = New CurtainSetupBroiler()


        End Select
    End Sub
    ''' <summary>
    ''' LayerController gets TempDefinitionLayers; every other model, including the other
    ''' layer-named models, gets TempDefinitionBroiler.
    ''' </summary>
    Private Sub TempDefinition()
        Select Me.m_enumPaltinumType
            Case ControllerType.LayerController
                m_objTable = New TempDefinitionLayers()
            Case Else
                m_objTable = New TempDefinitionBroiler()

        End Select

    End Sub

    Private Sub FansAirCapacity()
        m_objTable = New FanAirCapacity()
    End Sub
    Private Sub JalberaDrive()
        m_objTable = New JalberaDrive()
    End Sub

    Private Sub HouseDimensions()
        m_objTable = New Ralsator.HouseDimensions()
    End Sub
    ''' <summary>
    ''' Registered as "[INSTALLATION]-&gt;Communication" and builds Serial; the test menu key goes
    ''' to CommunicationTest instead.
    ''' </summary>
    Private Sub Communication()
        m_objTable = New Serial()
    End Sub
    Private Sub Rled()
        m_objTable = New Rled()
    End Sub
#End Region


#Region "Hot Key Menu"
    ''' <summary>
    ''' This and the other hot key creators that take the version pass it cast to Memory_Version
    ''' without a range check, as EmergencySetting does.
    ''' </summary>
    Private Sub CreateHKTemperatrueAndHumidity()
        m_objTable = New HK_TempAndHumidity(CType(m_intMemoryVersion, Memory_Version))
    End Sub

    ''' <summary>
    ''' LayerController gets StirFanLayers; every other model gets StirFanBroiler.
    ''' </summary>
    Private Sub CreateHKStirFan()
        Select Me.m_enumPaltinumType
            Case ControllerType.LayerController
                m_objTable = New StirFanLayers()

            Case Else
                m_objTable = New StirFanBroiler()
        End Select
    End Sub

    Private Sub CreateHKCurveStatus()
        m_objTable = New HK_Curve(CType(m_intMemoryVersion, Memory_Version))
    End Sub
    Private Sub CreateHKAnalogOut()
        m_objTable = New HK_AnalogOutoputBroiler()
    End Sub
    Private Sub CreateHKZoneInlet()
        m_objTable = New HK_ZoneInletPosition(CType(m_intMemoryVersion, Memory_Version))
    End Sub

    Private Sub CreateHKWaterAndFeed()
        m_objTable = New HK_WaterAndFeed()
    End Sub
    Private Sub CreateHKLight()
        m_objTable = New HK_LightBase()
    End Sub
    Private Sub CreateHKWaterMeter()
        m_objTable = New HK_WaterMeter()
    End Sub

    ''' <summary>
    ''' Through version 23 the model chooses among the broiler, layer and standard classes, each
    ''' given the version. From 24 the AC2000 pair gets HK_CurtainsAC2000 and all others get
    ''' HK_CurtainsNew, and neither receives the version. For example, Breeder_AC2000_New gets
    ''' HK_CurtainsStandard at 20 and HK_CurtainsNew at 24.
    ''' </summary>
    Private Sub CreateHKCurtains()
        Select Case m_intMemoryVersion
            Case 0 To 23
                Select Case m_enumPaltinumType
                    Case ControllerType.BroilerControllerPro
                        m_objTable = New HK_CurtainsBroiler(CType(m_intMemoryVersion, Memory_Version))
                    Case ControllerType.LayerController
                        m_objTable = New HK_CurtainsLayers(CType(m_intMemoryVersion, Memory_Version))

                    Case ControllerType.AllDevicePackageForPro, ControllerType.Pro_Shaklai_1, ControllerType.Breeder_AC2000_New, ControllerType.BroilerBreeder_R_Controller_new
                        m_objTable = New HK_CurtainsStandard(CType(m_intMemoryVersion, Memory_Version))
                    Case Else
                        m_objTable = New HK_CurtainsBroiler(CType(m_intMemoryVersion, Memory_Version))
                End Select

            Case Else
                Select Case m_enumPaltinumType
                    Case ControllerType.Pro_Xpress_AC2000, ControllerType.Breeder_AC2000_3G
                        m_objTable = New HK_CurtainsAC2000()


                    Case Else
                        m_objTable = New HK_CurtainsNew()
                End Select
        End Select
    End Sub

    Private Sub CreateHKFeedBin()
        m_objTable = New HK_FeedBin(CType(m_intMemoryVersion, Memory_Version))
    End Sub

    ''' <summary>
    ''' Switches at 24, the same point as Nest and BirdScaleSetting: 0-23 get HK_BirdsScales, and
    ''' everything else gets HK_BirdsScalesNew.
    ''' </summary>
    Private Sub CreateHKBirdScale()
        Select Case m_intMemoryVersion
            Case 0 To 23
                m_objTable = New HK_BirdsScales()
            Case Else
                m_objTable = New HK_BirdsScalesNew()

        End Select
    End Sub
    Private Sub CreateHKAirStatus()
        m_objTable = New HK_AirStatus()
    End Sub
    Private Sub CreateHKnatural()
        m_objTable = New HK_Natural()
    End Sub
    Private Sub CreateHKEggRoom()
        m_objTable = New HK_EggRoom()
    End Sub
    Private Sub CreateHKEggCounter()
        m_objTable = New HK_EggCounter()
    End Sub
    ''' <summary>
    ''' AdvanceFeed is read only for the four-model breeder group; for any other model the flag is
    ''' ignored and HK_FeedScale is built. In FeedScaleProgram, by contrast, the flag applies to
    ''' every model.
    ''' </summary>
    Private Sub CreateHKFeedScale()
        Select Case m_enumPaltinumType
            Case ControllerType.Pro_Xpress, ControllerType.Pro_Shaklai_1, ControllerType.BroilerBreeder_R_Controller_new, ControllerType.BroilerBreeder_L_550_New_Plat
                If m_Setting.AdvanceFeed Then
                    m_objTable = New HK_FeedScaleBre_Advance()
                Else
                    m_objTable = New HK_FeedScale()
                End If
            Case Else
                m_objTable = New HK_FeedScale()
        End Select
    End Sub

#End Region

#Region "Set Point Tables"
    Private Sub CreateEmergencySettingSetPoint()

        m_objTable = New Sys_EmergencySet
    End Sub

    Public Sub CreatePressureSetPoint()

        m_objTable = New Sys_StaticPressure()
    End Sub
    ''' <summary>
    ''' The standard group here has five models, the four standard ones plus Boiler_Plus, which is
    ''' narrower than the nine in CreateCO2Treatment. For example, Preformance gets CO2TreatmentSTD
    ''' from the control menu but Sys_CO2 here.
    ''' </summary>
    Public Sub CreateCo2SetPoint()

        Select Case m_enumPaltinumType
            Case ControllerType.AllDevicePackageForPro,
                ControllerType.Pro_Shaklai_1,
                ControllerType.Breeder_AC2000_New,
                ControllerType.BroilerBreeder_R_Controller_new,
                ControllerType.Boiler_Plus
                m_objTable = New Sys_CO2_STD()
            Case Else
                m_objTable = New Sys_CO2()

        End Select

    End Sub
    ''' <summary>
    ''' The GlobalSetting key builds Sys_BirdCurve, while the BirdCurve key below builds
    ''' Sys_BirdCurveNew.
    ''' </summary>
    Public Sub CreateGlobalSettingSetPoint()
        m_objTable = New Sys_BirdCurve
    End Sub

    Public Sub CreateBirdCurveSetPoint()
        m_objTable = New Sys_BirdCurveNew
    End Sub
    Private Sub CreateTemperatureCurveSetPoint()

        m_objTable = New Sys_TemperatureCurve()
    End Sub
    Private Sub CreateAnalogOutputSetPoint()
        m_objTable = New Sys_AnalogOutput()
    End Sub
    Private Sub CreateSoftMinSetPoint()
        m_objTable = New Sys_SoftMinMaxLevel
    End Sub
    Private Sub CreateByWeightSetPoint()
        m_objTable = New Sys_ByWeightMinMaxLevel
    End Sub

    Private Sub CreateNippleFlushSetPoint()
        m_objTable = New Sys_NippleFlushing()
    End Sub
    Private Sub CreateLevelsOfVentilationSetPoint()
        m_objTable = New Sys_VentilationLevels()
    End Sub
    Private Sub CreateCoolingSetPoint()
        m_objTable = New Sys_CoolPad()
    End Sub
    ''' <summary>
    ''' Versions 0-3 give Sys_WaterAndFeed for every model. Above that, the four-model breeder group
    ''' splits at 23: Pro_Xpress gets Sys_WaterAndFeed_Breeder at 22 and Sys_WaterAndFeed_BreederNew
    ''' at 23, while other models stay on Sys_WaterAndFeed. A negative version reaches Case Else
    ''' and, for the breeder group, the pre-23 class.
    ''' </summary>
    Private Sub CreateWaterAndFeedSetPoint()
        Select Case m_intMemoryVersion
            Case 0 To 3
                m_objTable = New Sys_WaterAndFeed()


            Case Else

                Select Case m_enumPaltinumType

                    Case ControllerType.Pro_Xpress, ControllerType.Pro_Shaklai_1, ControllerType.BroilerBreeder_R_Controller_new, ControllerType.BroilerBreeder_L_550_New_Plat

                        If m_intMemoryVersion >= 23 Then
                            m_objTable = New Sys_WaterAndFeed_BreederNew
                        Else
                            m_objTable = New Sys_WaterAndFeed_Breeder
                        End If
                    Case Else
                        m_objTable = New Sys_WaterAndFeed()
                End Select

        End Select
    End Sub

    ''' <summary>
    ''' Applies the breeder split at 23 to any model and has no 0-3 band, so even a non-breeder
    ''' model gets a breeder class through this key.
    ''' </summary>
    Private Sub CreateWaterAndFeedBreederSetPoint()

        If m_intMemoryVersion >= 23 Then
            m_objTable = New Sys_WaterAndFeed_BreederNew
        Else
            m_objTable = New Sys_WaterAndFeed_Breeder
        End If

    End Sub
    ''' <summary>
    ''' AdvanceFeed overrides everything. Otherwise Sys_FeedScale is built for every model and
    ''' version, with no version split, unlike the device-menu FeedScaleProgram.
    ''' </summary>
    Private Sub CreateFeedScaleProgramSetPoint()

        If m_Setting.AdvanceFeed Then
            m_objTable = New Sys_FeedMixingFilling()
            ' Leaving here keeps the Sys_FeedScale assignment below from replacing the advanced
            ' table.
            Exit Sub
        End If

        m_objTable = New Sys_FeedScale()


    End Sub

    Private Sub CreateAlarmSetPoint()
        m_objTable = New Sys_Alarm_Setting()
    End Sub
    Private Sub CreateNestSetPoint()
        m_objTable = New Sys_Nest()
    End Sub


    Public Sub CreateBirdScaleSetBroiler()
        m_objTable = New Sys_BirdScaleSetting_Broiler
    End Sub
    Public Sub CreateBirdScaleSetBreeder()
        m_objTable = New Sys_BirdScaleSetting_Breeder
    End Sub
    ''' <summary>
    ''' Models outside the eight-model breeder group get Sys_BirdCurveNew, the same class the
    ''' BirdCurve set point key builds.
    ''' </summary>
    Public Sub CreateBirdWeight()

        Select Case m_enumPaltinumType
            Case ControllerType.Pro_Xpress,
                    ControllerType.LayerController,
                    ControllerType.Pro_Shaklai_1,
                    ControllerType.BroilerBreeder_R_Controller_new,
                    ControllerType.BroilerBreeder_Layers_new,
                    ControllerType.BroilerBreeder_L_550_New_Plat,
                    ControllerType.BroilerBreeder_Layers_new200,
                    ControllerType.Boiler_Plus
                m_objTable = New Sys_BirdWeight_Breeder
            Case Else
                m_objTable = New Sys_BirdCurveNew
        End Select

    End Sub

    Private Sub CreateFeederDrinkerSetPoint()
        m_objTable = New Sys_FeedersAndDrinkers()
    End Sub
    ''' <summary>
    ''' Version first. From 0 to 15 the model decides, with the layer pair getting the layer class.
    ''' At 16 and 17 the layer pair gets the new layer class and others the new class. From 18 to 23
    ''' every model gets Ver5, and anything else, negatives included, gets Ver7. For example,
    ''' LayerController gets Sys_VentAndCurtainLevelsLayerNew at 17 and
    ''' Sys_VentAndCurtainLevelsTableVer5 at 18.
    ''' </summary>
    Private Sub CreateVentAndCurtainsLevelsSetPoint()
        Select Case m_intMemoryVersion
            Case 0 To 15
                Select Case Me.m_enumPaltinumType
                    Case ControllerType.BroilerControllerPro
                        m_objTable = New Sys_VentAndCurtainLevels()
                    Case ControllerType.LayerController, ControllerType.BroilerBreeder_Layers_new
                        m_objTable = New Sys_VentAndCurtainLevelsLayer()
                    Case Else
                        m_objTable = New Sys_VentAndCurtainLevels
                End Select

            Case 16, 17
                Select Case Me.m_enumPaltinumType
                    Case ControllerType.LayerController, ControllerType.BroilerBreeder_Layers_new
                        m_objTable = New Sys_VentAndCurtainLevelsLayerNew()
                    Case Else
                        m_objTable = New Sys_VentAndCurtainLevelsNew()
                End Select
            Case 18 To 23
                m_objTable = New Sys_VentAndCurtainLevelsTableVer5()
            Case Else
                m_objTable = New Sys_VentAndCurtainLevelsTableVer7()

        End Select
    End Sub

    Private Sub CreateCurtainSetupSetPoint()
        m_objTable = New Sys_CurtainCalibration()
    End Sub

    ''' <summary>
    ''' The four standard models get Sys_STDFoggers; every other model gets Sys_Foggers.
    ''' </summary>
    Private Sub CreateFoggerSetPoint()
        Select Me.m_enumPaltinumType
            Case ControllerType.AllDevicePackageForPro, ControllerType.Pro_Shaklai_1, ControllerType.Breeder_AC2000_New, ControllerType.BroilerBreeder_R_Controller_new
                m_objTable = New Sys_STDFoggers()
            Case Else
                m_objTable = New Sys_Foggers()
        End Select
    End Sub
    ''' <summary>
    ''' DairyControllerv2_3G and DigitalShaklaiController get no table, so CreateTable returns
    ''' Nothing for them; every other model gets Sys_Light. And evaluates both comparisons, which
    ''' has no side effect here.
    ''' </summary>
    Private Sub CreateLightSetPoint()

        If m_enumPaltinumType <> ControllerType.DairyControllerv2_3G And m_enumPaltinumType <> ControllerType.DigitalShaklaiController Then
            m_objTable = New Sys_Light()
        End If

    End Sub
    Private Sub CreateFeedInventorySetPoint()
        Select Case Me.m_intMemoryVersion
            Case 0 To 3
                m_objTable = New Sys_FeedInventory()
            Case Else
                m_objTable = New Sys_NewFeedInventory()
        End Select
    End Sub
    ''' <summary>
    ''' Five models, including Boiler_Plus, get Sys_Humidity_STD. The control menu's
    ''' CreateHumidityTreatment uses only the standard four, so Boiler_Plus gets the standard set
    ''' point table but the non-standard control table.
    ''' </summary>
    Private Sub CreateHumidityTreatmentSetPoint()
        Select Case m_enumPaltinumType
            Case ControllerType.AllDevicePackageForPro,
                    ControllerType.Pro_Shaklai_1,
                    ControllerType.Breeder_AC2000_New,
                    ControllerType.BroilerBreeder_R_Controller_new,
                    ControllerType.Boiler_Plus
                m_objTable = New Sys_Humidity_STD()
            Case Else
                m_objTable = New Sys_Humidity()
        End Select
    End Sub

    Private Sub CreateNaturalProgramSetPoint()
        m_objTable = New Sys_NaturalProgram()
    End Sub
    Private Sub CreateMinimumTempTimerSettingSetPoint()
        m_objTable = New Sys_TempAndTimerSetting()
    End Sub
    Private Sub CreateMinimumVentAndRampingTimerSetPoint()
        m_objTable = New Sys_MinimumVentAndRampingTimer()
    End Sub
    Private Sub CreateWaterOnDemand()
        m_objTable = New Sys_WaterOnDemand()
    End Sub
    Private Sub CreateEggRoomSetPoint()
        m_objTable = New Sys_EggRoomSetPoint()
    End Sub
    ''' <summary>
    ''' Same nine-model list as CreateAmmonia, so the control and set point ammonia tables always
    ''' agree on the STD or Pre variant for a given model.
    ''' </summary>
    Private Sub CreateAmmoniaSetPoint()
        Select Case m_enumPaltinumType
            Case ControllerType.AllDevicePackageForPro, ControllerType.Pro_Shaklai_1, ControllerType.Breeder_AC2000_3G, ControllerType.Breeder_AC2000_New, ControllerType.BroilerBreeder_R_Controller_new, ControllerType.Preformance, ControllerType.BroilerBreeder_Layers_new200, ControllerType.Boiler_Plus, ControllerType.BroilerGeneralInstallation
                m_objTable = New Sys_Ammonia_STD()
            Case Else
                m_objTable = New Sys_Ammonia_Pre()
        End Select
    End Sub

#End Region

#End Region

End Class
