Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports DalnoMex

''' <summary>
''' The program as a user starts it: its data folders laid out as the installer leaves them,
''' Setting\Config.xml as given, mfrmMain created and shown as the application framework does.
''' Restart reads Config.xml again as the next start does (modMain.LoadApplicationConfig_Set).
''' </summary>
Public Class ProgramWindow
    Implements IDisposable

    Public Const FLAGS As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "farmnet_ui_" & Guid.NewGuid().ToString("N")) & "\"
    Public ReadOnly Main As Form

    Public Sub New(Optional config As String = "<Config><global_set><languageIndex>ENGLISH</languageIndex></global_set></Config>")
        modConsts.LanguageFolder = Folder & "LanguageFiles\"
        modConsts.SettingFolder = Folder & "Setting\"
        modConsts.DBFolder = Folder & "DB\"
        modConsts.HistoryFolder = Folder & "History\"
        modConsts.LogsFolder = Folder & "Logs\"
        modConsts.OfflineFolder = Folder & "Offline\"
        modConsts.SkinFolder = Folder & "Skins\"
        modConsts.SpecialSkinFolder = modConsts.SkinFolder & "Skin"
        Directory.CreateDirectory(modConsts.SettingFolder)
        Dim strProgram As String = Path.GetDirectoryName(New Uri(GetType(FarmNet.modGlobals).Assembly.CodeBase).LocalPath)
        For Each strDir As String In {"LanguageFiles", "DB", Path.Combine("Skins", "Skin", "Icons"), Path.Combine("Skins", "CommonIcons")}
            Directory.CreateDirectory(Path.Combine(Folder, strDir))
            For Each strFile As String In Directory.GetFiles(Path.Combine(strProgram, strDir))
                File.Copy(strFile, Path.Combine(Folder, strDir, Path.GetFileName(strFile)))
            Next
        Next
        File.WriteAllText(modConsts.SettingFolder & "Config.xml", config)
        Main = CType(Activator.CreateInstance(ProgramType("mfrmMain")), Form)
        Main.Show()
        Application.DoEvents()
    End Sub

    Public Shared Function ProgramType(name As String) As Type
        Return GetType(FarmNet.modGlobals).Assembly.GetType("FarmNet." & name)
    End Function

    Public Function Member(Of T)(owner As Object, name As String) As T
        Dim field As FieldInfo = owner.GetType().GetField(name, FLAGS)
        If field IsNot Nothing Then Return CType(field.GetValue(owner), T)
        Return CType(owner.GetType().GetProperty(name, FLAGS).GetValue(owner), T)
    End Function

    ''' <summary>
    ''' The main window's menu item or tool strip button of that name, clicked.
    ''' </summary>
    Public Sub Click(name As String)
        Member(Of ToolStripItem)(Main, name).PerformClick()
        Application.DoEvents()
    End Sub

    Public Shared Function OpenForm(typeName As String) As Form
        Return WaitFor(Function() Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.GetType().Name = typeName AndAlso f.Visible), 20)
    End Function

    ''' <summary>
    ''' Acts on a window (a modal one included) once it is shown: the action runs on the window
    ''' thread's timer, inside the modal loop.
    ''' </summary>
    Public Shared Sub WhenShown(typeName As String, action As Action(Of Form))
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   Dim frm As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = typeName AndAlso f.Visible)
                                   If frm Is Nothing Then Exit Sub
                                   timer.Stop()
                                   timer.Dispose()
                                   action(frm)
                               End Sub
        timer.Start()
    End Sub

    Public Shared Function WaitFor(Of T As Class)(find As Func(Of T), seconds As Integer) As T
        Dim stopAt As DateTime = DateTime.Now.AddSeconds(seconds)
        Dim found As T = find()
        Do While found Is Nothing AndAlso DateTime.Now < stopAt
            Application.DoEvents()
            Threading.Thread.Sleep(20)
            found = find()
        Loop
        Return found
    End Function

    Public Shared Function Find(Of T As Control)(frm As Form, name As String) As T
        Return CType(frm.Controls.Find(name, True).FirstOrDefault(), T)
    End Function

    ''' <summary>
    ''' The next start's reading of Setting\Config.xml.
    ''' </summary>
    Public Shared Function Restart() As FarmNet.Config
        ProgramType("modMain").GetMethod("LoadApplicationConfig_Set", FLAGS).Invoke(Nothing, Nothing)
        Return FarmNet.modGlobals.config_set
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The program stops its timers when it closes; a reading timer left running would show the next
        ' test's table once more.
        If FarmNet.modGlobals.ApplicationTimersClassObj IsNot Nothing Then FarmNet.modGlobals.ApplicationTimersClassObj.StopAllTimers()
        For Each frm As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f IsNot Main).ToList()
            frm.Dispose()
        Next
        Main.Hide()
        Main.Dispose()
        Try
            Directory.Delete(Folder, True)
        Catch ex As Exception
        End Try
    End Sub

End Class
