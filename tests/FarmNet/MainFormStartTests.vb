Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports DalnoMex
Imports Xunit

''' <summary>
''' The program's start: the application framework creates mfrmMain and shows it; its Load reads
''' Setting\Config.xml and the language files from the program's data folders. The folders are laid
''' out as the installer leaves them (the DB folder that CheckUserAuthorization asks for included).
''' </summary>
Public Class MainFormStartTests
    Implements IDisposable

    Private ReadOnly m_strFolder As String = Path.Combine(Path.GetTempPath(), "farmnet_" & Guid.NewGuid().ToString("N")) & "\"

    Public Sub New()
        modConsts.LanguageFolder = m_strFolder & "LanguageFiles\"
        modConsts.SettingFolder = m_strFolder & "Setting\"
        modConsts.DBFolder = m_strFolder & "DB\"
        modConsts.HistoryFolder = m_strFolder & "History\"
        modConsts.LogsFolder = m_strFolder & "Logs\"
        modConsts.OfflineFolder = m_strFolder & "Offline\"
        modConsts.SkinFolder = m_strFolder & "Skins\"
        modConsts.SpecialSkinFolder = modConsts.SkinFolder & "Skin"
        Directory.CreateDirectory(modConsts.DBFolder)
        Directory.CreateDirectory(modConsts.SettingFolder)
        Dim strProgram As String = Path.GetDirectoryName(New Uri(GetType(FarmNet.modGlobals).Assembly.CodeBase).LocalPath)
        For Each strDir As String In {"LanguageFiles", Path.Combine("Skins", "Skin", "Icons"), Path.Combine("Skins", "CommonIcons")}
            Directory.CreateDirectory(Path.Combine(m_strFolder, strDir))
            For Each strFile As String In Directory.GetFiles(Path.Combine(strProgram, strDir))
                File.Copy(strFile, Path.Combine(m_strFolder, strDir, Path.GetFileName(strFile)))
            Next
        Next
        File.WriteAllText(modConsts.SettingFolder & "Config.xml",
            "<?xml version=""1.0""?><Config><global_set><languageIndex>ENGLISH</languageIndex></global_set><comm_set><InternetDeviceDelayTime>4321</InternetDeviceDelayTime></comm_set></Config>")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The program stops its timers when it closes; a reading timer left running would show the next
        ' test's table once more.
        If FarmNet.modGlobals.ApplicationTimersClassObj IsNot Nothing Then FarmNet.modGlobals.ApplicationTimersClassObj.StopAllTimers()
        Try
            Directory.Delete(m_strFolder, True)
        Catch ex As Exception
        End Try
    End Sub

    <Fact>
    Public Sub MainFormLoadsConfigurationAndLanguageTexts()
        Dim typeMainForm As Type = GetType(FarmNet.modGlobals).Assembly.GetType("FarmNet.mfrmMain")
        Using frm As Form = CType(Activator.CreateInstance(typeMainForm), Form)
            frm.Show()
            Application.DoEvents()

            Assert.Equal(4321, FarmNet.modGlobals.config_set.comm_set.InternetDeviceDelayTime)
            Assert.Equal("View Log", CStr(FarmNet.modGlobals.Language("COMMON_View_Log")))
            Dim itemViewLog As ToolStripMenuItem = CType(typeMainForm.GetProperty("ViewVelvonoNetLogToolStripMenuItem", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(frm), ToolStripMenuItem)
            Assert.Equal("View Log", itemViewLog.Text)
            frm.Hide()
        End Using
    End Sub

End Class
