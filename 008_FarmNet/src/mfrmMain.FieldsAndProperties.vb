Imports System.Threading
Imports Velvono.SPT_V2.Objects
Imports Velvono.SensorsDBManager
Imports Velvono.Communication.Modems
Imports ZalviNo
Imports Velvono.Communication
Imports Velvono.SPT_V2
Imports DalnoMex

''' <summary>
''' The Main form of the software
''' </summary>
''' <remarks></remarks>
Partial Class mfrmMain
#Region "Variables"
    ''' <summary>
    ''' the main passivis data
    ''' </summary>
    ''' <remarks></remarks>
    Friend dt_main_screen As New DataTable("mydatatable")
    Private m_dtMainScreen As New DataTable("mydatatable")
    ''' <summary>
    ''' The settings data
    ''' </summary>
    ''' <remarks></remarks>
    Friend dt_tables As New DataTable("mydatatable2")

    ''' <summary>
    ''' True if we are currently in the main screen, false if we are in the setting tables screen
    ''' </summary>
    ''' <remarks></remarks>
    Private m_boolOnMainScreen As Boolean = True

    ''' <summary>
    ''' The tree view in the main screen (contains the static menu)
    ''' </summary>
    ''' <remarks></remarks>
    Private m_treeViewCtrlSubMenuItems As New TreeView

    ''' <summary>
    ''' The key of the last selected item in main menu
    ''' </summary>
    ''' <remarks></remarks>
    Private m_strLastMainMenuSelectedKey As String = ""

    ''' <summary>
    ''' The last Combobox selected index (used for avoid recalling datachange in setting page)
    ''' </summary>
    ''' <remarks></remarks>
    Private m_intLastComboIndex As Integer = 0

    ''' <summary>
    ''' The index of the last column clicked in the setting table
    ''' </summary>
    ''' <remarks>change the font color by this index</remarks>
    Private m_intColClicked As Integer = 0

    Private m_boolFinishLoadTable As Boolean = False
    
    Dim _FontBrush As New System.Drawing.SolidBrush(Color.Black)
    Dim _LockObject As New Object
    ''' <summary>
    ''' Created in the signaled state, so a wait on it returns at once until something calls Reset.
    ''' </summary>
    Friend _TableReadInProcessMutex As New ManualResetEvent(True)

    Dim m_objSize As SizeF = New SizeF

    Dim m_objListSettingTablesGridEventRequest As New List(Of TableGridEventsHandlerDefinition)


    Dim m_boolResetMenuWidth As Boolean = True

    ''' <summary>
    ''' List of controls of ventilation cycle
    ''' </summary>
    ''' <remarks></remarks>
    Dim m_listStrVentPanelCycleControlsNames As New System.Collections.Generic.List(Of String)(New String() {"CycleNone", "CycleContinue", "Cycle", "CycleRotate"})



    Dim m_boolSaveLoadInProcess As Boolean = False
    Dim m_boolGridFirstBuild As Boolean = True

#End Region


    Public Sub New()
        InitializeComponent()
        ' Both screen panels start hidden, so neither shows until code elsewhere picks the main
        ' screen or the setting tables screen.
        MainScreenPanel.Visible = False
        SettingTablesScreenPanel.Visible = False
        ' This must come after InitializeComponent, which creates the grid, print document and
        ' header label passed in here. Before that call they would be Nothing.
        PrintDoc = New cPrinter(dogGrid, PrintDocument1, lblSettingGridHeader)
    End Sub


#Region "Properties"

    ''' <summary>
    ''' not in Use
    ''' </summary>
    ''' <remarks></remarks>
    Protected m_boolShowIconInUserMessage As Boolean = True

    ''' <summary>
    ''' not in Use
    ''' </summary>
    ''' <remarks></remarks>
    Protected m_boolShowProgressBarInUserMessage As Boolean = True

    ''' <summary>
    ''' not in Use
    ''' </summary>
    ''' <remarks></remarks>
    Protected m_boolBlinkUserMessage As Boolean = True

    ''' <summary>
    ''' not in Use
    ''' </summary>
    ''' <remarks></remarks>
    Public WithEvents MessageBlinkerTimer As New System.Windows.Forms.Timer

    ''' <summary>
    ''' not in Use
    ''' </summary>
    ''' <remarks></remarks>
    Private m_enumBlinkState As BlinkMsgState = BlinkMsgState.BlinkOn

    ''' <summary>
    ''' These three arrays are paired by index. Entry 0 is visible and red, and entry 1 is hidden
    ''' and light gray. Keep all three the same length of two.
    ''' </summary>
    Private m_strBlinkMessage() As String = New String() {"", ""}
    Private m_strBlinkVisible() As Boolean = New Boolean() {True, False}
    Private m_strBlinkMessageColor() As Color = New Color() {Color.Red, Color.LightGray}
#End Region


End Class
