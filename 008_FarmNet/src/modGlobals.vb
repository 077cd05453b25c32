Imports System.Threading
Imports DalnoMex

''' <summary>
''' The program's globals. mfrmMain.InitGlobalObject creates them when the main window loads;
''' the controller classes, the site and the forms read them from here.
''' </summary>
Public Module modGlobals
    ''' <summary>
    ''' Houses a site can hold: controller IDs run 1 to 64.
    ''' </summary>
    Public Const MAXIMUM_CONTROLLER_NUM As Byte = 64
    ''' <summary>
    ''' Largest block a modem connection reads at once (comm_settings.block_size is kept from 24 up to it).
    ''' </summary>
    Public Const C_DAFAULT_MODEM_CONN_BLOCK_SIZE As Integer = 256

    ''' <summary>
    ''' The program's settings, read from Setting\Config.xml (defaults where it is missing).
    ''' </summary>
    Public config_set As Config
    Friend mySite As clsSite
    Friend g_frmMainForm As mfrmMain
    ''' <summary>
    ''' Screen texts (LanguageFiles\Language.csv) and alarm texts (LanguageFiles\Alarm.csv) in the selected language.
    ''' </summary>
    Public Language As LanguageCollection
    Public Language_Alarm As LanguageCollection
    Public EventManagerObj As clsEventsManager
    Public ApplicationTimersClassObj As clsTimers
    Public dogFormat1 As datagridFormat
    Public dogFormat2 As datagridFormat
    Public g_objFarmListDBManager As clsFarmListDB
    Public g_objSensorsDBManager As SensorsDBManager.clsSensorDBManager
    Public g_objVision As cVision
    ''' <summary>
    ''' The relay test table of the house in focus; each controller family has its own RelaysTest class.
    ''' </summary>
    Public g_objRelaysTest As Object
    Public g_objPortCommThread As Thread
    Public testTablesThread As Thread
    Public relaysTableThread As Thread
    ''' <summary>
    ''' The table shown in the setting screen, and the table the set form edits.
    ''' </summary>
    Public TableObj As SolnoLio.cTable
    Public SetTableObj As SolnoLio.cTable
    Friend set_form As frmSet
    Public main_screen_status As MainScreenStatus
    Public Setting_Controller_Tab_Level As Object
    Public User_Saved_Change_Force_Exit As Boolean
End Module
