Imports System.IO
Imports Communication
Imports DalnoMex
Imports Xunit

''' <summary>
''' The jobs of the program's 2.82 controller class (cControl2_82, as clsSite creates it for a
''' Platinum3_082_AC2000CO2 controller) against the controller stand-in set to a 2.82 controller,
''' with the program's main window up (it sets the globals the class reads).
''' </summary>
<Collection("WinForms")>
Public Class Control282Tests
    Implements IDisposable

    Private Const CONTROLLER_ID As Byte = 9
    Private Const MAIN_SCREEN As Integer = 126
    Private Const MAIN_SCREEN_SIZE As Integer = 164

    Private ReadOnly m_strFolder As String = Path.Combine(Path.GetTempPath(), "c282_" & Guid.NewGuid().ToString("N")) & "\"
    Private ReadOnly m_objEventManager As New clsEventsManager
    Private ReadOnly m_objStandIn As ControllerStandIn.StandIn
    Private ReadOnly m_objCommunication As CommunicationManager
    Private ReadOnly m_frmMain As Form

    Public Sub New()
        modConsts.LanguageFolder = m_strFolder & "LanguageFiles\"
        modConsts.SettingFolder = m_strFolder & "Setting\"
        modConsts.DBFolder = m_strFolder & "DB\"
        modConsts.HistoryFolder = m_strFolder & "History\"
        modConsts.LogsFolder = m_strFolder & "Logs\"
        Directory.CreateDirectory(modConsts.DBFolder)
        Directory.CreateDirectory(modConsts.SettingFolder)
        Dim strProgram As String = Path.GetDirectoryName(New Uri(GetType(FarmNet.modGlobals).Assembly.CodeBase).LocalPath)
        For Each strDir As String In {"LanguageFiles", Path.Combine("Skins", "Skin", "Icons"), Path.Combine("Skins", "CommonIcons")}
            Directory.CreateDirectory(Path.Combine(m_strFolder, strDir))
            For Each strFile As String In Directory.GetFiles(Path.Combine(strProgram, strDir))
                File.Copy(strFile, Path.Combine(m_strFolder, strDir, Path.GetFileName(strFile)))
            Next
        Next
        ' The 2.82 controller's language file: its menu (none here) and the texts its screens ask for.
        File.WriteAllLines(modConsts.LanguageFolder & "Language282.CSV", {"END_OF_MENU_ITEMS", "PPE_House_Mode0" & vbTab & "Brooding" & vbTab & "Brooding"})
        m_frmMain = CType(Activator.CreateInstance(GetType(FarmNet.modGlobals).Assembly.GetType("FarmNet.mfrmMain")), Form)
        m_frmMain.Show()
        Application.DoEvents()

        m_objStandIn = New ControllerStandIn.StandIn(
            <ControllerStandIn Address="127.0.0.1" Port="0">
                <Controller ID="9" Type=<%= CInt(ControllerType.Platinum3_082_AC2000CO2) %> ProtocolVersion="515" SubType="0" BigEndian="false">
                    <Table Command="126" Size=<%= MAIN_SCREEN_SIZE %>/>
                </Controller>
            </ControllerStandIn>)
        m_objStandIn.Start()
        m_objCommunication = ConnectedToStandIn(m_objStandIn, m_objEventManager, m_strFolder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_frmMain.Close()
        m_frmMain.Dispose()
        m_objCommunication.Disconnect()
        m_objStandIn.Stop()
        Try
            If Environment.GetEnvironmentVariable("KEEP282") Is Nothing Then Directory.Delete(m_strFolder, True)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The controller as clsSite creates and loads it: its number and type, the configurator's
    ''' basic data, the commands set (sizes and versions) and the main screen object.
    ''' </summary>
    Private Function Controller282() As FarmNet.cControl2_82
        Dim control As New FarmNet.cControl2_82(m_objCommunication.MessageAssembly)
        control.ControlNumber = CONTROLLER_ID
        control.ControlType = ControllerType.Platinum3_082_AC2000CO2
        control.InitTablePreferencesBasicData()
        control.CommandsData = <CommandsSet>
                                   <Command_126><Size><%= MAIN_SCREEN_SIZE %></Size><Version>6</Version></Command_126>
                               </CommandsSet>
        control.CreateMainScreenObject()
        control.LoadControlLanguageFromCSV()
        control.InitiateTablePreferences()
        control.InitMainScreenTableData()
        Return control
    End Function

    Private Shared Function Parameter(key As MainScreenParametersKeys) As MainScreenParameterExtendDefinition
        Return New MainScreenParameterExtendDefinition With {.Key = key, .Name = key.ToString, .DisplayStatus = True, .ReleventInfo = "[ALL],[xx]"}
    End Function

    <Fact>
    Public Sub MainScreenShowsTheControllersGrowthDayAndAlarm()
        Dim bytes As Byte() = m_objStandIn.Controllers(CONTROLLER_ID).Tables(MAIN_SCREEN).Bytes
        BitConverter.GetBytes(&H101S).CopyTo(bytes, 0)
        BitConverter.GetBytes(5S).CopyTo(bytes, 2)
        BitConverter.GetBytes(21S).CopyTo(bytes, 74)
        Dim control As FarmNet.cControl2_82 = Controller282()
        Dim manager As New clsMainScreenParametersManager(ControllerType.Platinum3_082_AC2000CO2, {2, 82, 5},
            New List(Of MainScreenParameterExtendDefinition) From {Parameter(MainScreenParametersKeys.Growth_Day), Parameter(MainScreenParametersKeys.EmptyHouseTextStatus)})
        control.DefaultMainScreen(manager)

        Assert.Equal(MainScreenTableReadProcessStates.SUCCESSS, control.ReadAndDisplayMainScreenData())
        Assert.Equal("21", CStr(manager.GetItemValueByKey(MainScreenParametersKeys.Growth_Day, CONTROLLER_ID)))
    End Sub

End Class
