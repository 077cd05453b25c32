Imports System.IO
Imports System.Windows.Forms
Imports Communication
Imports DalnoMex
Imports FarmNet
Imports Xunit

''' <summary>
''' A controller as the running program joins it: the program's folders laid out as the installer
''' leaves them, mfrmMain shown (it makes the site, the language and the timers), the controller
''' stand-in of one house, and the controller class taken through the site's load steps
''' (CreateControllerObject, SetControllerVersion, InitController, LoadControllerInstallData,
''' LoadControllerSucceded, LoadMainScreenData).
''' </summary>
Public Class ProgramController
    Implements IDisposable

    Public Const CONTROLLER_ID As Byte = 7

    Private ReadOnly m_strFolder As String = Path.Combine(Path.GetTempPath(), "farmnet_" & Guid.NewGuid().ToString("N")) & "\"
    Private ReadOnly m_objEventManager As New clsEventsManager
    Public ReadOnly StandIn As ControllerStandIn.StandIn
    Public ReadOnly Communication As CommunicationManager
    Public ReadOnly MainForm As Form
    Public MainScreenParameters As clsMainScreenParametersManager

    Public Sub New(standInSettings As XElement)
        modConsts.LanguageFolder = m_strFolder & "LanguageFiles\"
        modConsts.SettingFolder = m_strFolder & "Setting\"
        modConsts.DBFolder = m_strFolder & "DB\"
        modConsts.HistoryFolder = m_strFolder & "History\"
        modConsts.LogsFolder = m_strFolder & "Logs\"
        modConsts.OfflineFolder = m_strFolder & "Offline\"
        modConsts.SkinFolder = m_strFolder & "Skins\"
        modConsts.SpecialSkinFolder = modConsts.SkinFolder & "Skin"
        Directory.CreateDirectory(modConsts.SettingFolder)
        Dim strProgram As String = Path.GetDirectoryName(New Uri(GetType(FarmNet.modGlobals).Assembly.CodeBase).LocalPath)
        For Each strDir As String In {"LanguageFiles", "DB", Path.Combine("Skins", "Skin", "Icons"), Path.Combine("Skins", "CommonIcons")}
            Directory.CreateDirectory(Path.Combine(m_strFolder, strDir))
            For Each strFile As String In Directory.GetFiles(Path.Combine(strProgram, strDir))
                File.Copy(strFile, Path.Combine(m_strFolder, strDir, Path.GetFileName(strFile)))
            Next
        Next
        File.WriteAllText(modConsts.SettingFolder & "Config.xml",
            "<?xml version=""1.0""?><Config><global_set><languageIndex>ENGLISH</languageIndex></global_set></Config>")
        MainForm = CType(Activator.CreateInstance(GetType(FarmNet.modGlobals).Assembly.GetType("FarmNet.mfrmMain")), Form)
        MainForm.Show()
        Application.DoEvents()

        StandIn = New ControllerStandIn.StandIn(standInSettings)
        StandIn.Start()
        Communication = ConnectedToStandIn(StandIn, m_objEventManager, m_strFolder.TrimEnd("\"c))
    End Sub

    ''' <summary>
    ''' The site's load steps for the house, as clsSite runs them for a found controller.
    ''' </summary>
    Public Sub Load(control As cController, type As ControllerType)
        control.ControlNumber = CONTROLLER_ID
        control.ControlType = type
        control.IsBigEndian = False
        Assert.True(control.SetControllerVersion(False))
        control.InitTablePreferencesBasicData()
        Dim root As New XElement("CommandsSet")
        With control.ControllerInfo
            Utilities.GetControllerCommandsData(root, .ControllerType, .ControllerVersionMajor, .ControllerVersionMinor, .ControllerVersionRevision, .ControllerMemoryVersion)
        End With
        control.CommandsData = root
        control.CreateMainScreenObject()
        control.SetReferenceOFSensorsDBManager(modGlobals.g_objSensorsDBManager)
        control.ReceiveOnce()
        Assert.True(control.LoadConfigProcessSucceded)
        control.LoadControlLanguageFromCSV()
        control.InitiateTablePreferences()
        control.ReadControllerExtraConfigurationData()
        control.InitControlerSpecailMembers()
        control.InitMainScreenTableData()
        control.BuildMenu()
        MainScreenParameters = New clsMainScreenParametersManager(modConsts.LanguageFolder & "LanguageMainScreen.CSV", modGlobals.config_set.global_set.languageIndex)
        control.DefaultMainScreen(MainScreenParameters)
    End Sub

    ''' <summary>
    ''' A settings table as the main form opens it: the menu's choice, the read on the port thread,
    ''' then (as the reading timer does when the thread is done) the grid.
    ''' </summary>
    Public Function OpenTable(control As cController, menu As String, key As String) As DataTable
        ' The Setting button: the table screen in place of the main screen.
        FormMember(Of Control)("SettingTablesScreenPanel").Visible = True
        control.SetReferenceToRequestedControllerTable(menu, key, key, New List(Of TableGridEventsHandlerDefinition))
        WaitFor(Function() control.ReadingTableProcessState() = ReadWriteTablesStates.READING_DATA_DONE OrElse
                           control.ReadingTableProcessState() = ReadWriteTablesStates.READING_DATA_FAILED)
        Assert.Equal(ReadWriteTablesStates.READING_DATA_DONE, control.ReadingTableProcessState())
        control.ReadDataDone()
        Return FormMember(Of DataTable)("dt_tables")
    End Function

    Public Function FormMember(Of T)(name As String) As T
        Dim flags As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public
        Dim field As Reflection.FieldInfo = MainForm.GetType().GetField(name, flags)
        If field IsNot Nothing Then Return CType(field.GetValue(MainForm), T)
        Return CType(MainForm.GetType().GetProperty(name, flags).GetValue(MainForm), T)
    End Function

    ''' <summary>
    ''' The main form's Send: the grid's edits into the table and out on the port thread, until the
    ''' main form's timer has ended the send (the menu is enabled again only then).
    ''' </summary>
    Public Sub SendTable(control As cController)
        control.TransmitAll()
        WaitFor(Function() (control.ReadingTableProcessState() = ReadWriteTablesStates.TRANSMIT_PROCESS_COMPLETED OrElse
                            control.ReadingTableProcessState() = ReadWriteTablesStates.TRANSMIT_PROCESS_FAILED) AndAlso
                           Not modGlobals.ApplicationTimersClassObj.ReadingControllerTableTimer.Enabled)
        Assert.Equal(ReadWriteTablesStates.TRANSMIT_PROCESS_COMPLETED, control.ReadingTableProcessState())
    End Sub

    ''' <summary>
    ''' A read table's rows as the table screen lays them out (its rows and columns, then its data).
    ''' </summary>
    Public Shared Function GridOf(table As SolnoLio.cTable) As DataTable
        table.SetRowsAndColsNum()
        Dim dg_table As New datagridTable()
        dg_table.Initialize(New DataTable())
        table.AddRowsAndColumnsToDatatable(dg_table)
        table.ConvertDataFromStructureToDataTable(dg_table)
        Return dg_table.GetDataTable
    End Function

    Public Shared Sub WaitFor(condition As Func(Of Boolean))
        Dim until As Date = Now.AddSeconds(20)
        Do Until condition() OrElse Now > until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    ''' <summary>
    ''' What the program wrote to its logs (errors included).
    ''' </summary>
    Public Function LoggedText() As String
        Return String.Concat(Directory.GetFiles(modConsts.LogsFolder).Select(Function(file) IO.File.ReadAllText(file)))
    End Function

    Public Function StoredBytes(command As Integer) As Byte()
        Return StandIn.Controllers(CONTROLLER_ID).Tables(command).Bytes
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The program stops its timers when it closes; a reading timer left running would show the next
        ' test's table once more.
        If FarmNet.modGlobals.ApplicationTimersClassObj IsNot Nothing Then FarmNet.modGlobals.ApplicationTimersClassObj.StopAllTimers()
        MainForm.Hide()
        MainForm.Dispose()
        Communication.Disconnect()
        StandIn.Stop()
        Try
            Directory.Delete(m_strFolder, True)
        Catch ex As Exception
        End Try
    End Sub

End Class
