' Startup half of the main form: it fixes and creates the working folders, checks that the
' critical ones exist, loads the configuration and builds the shared global objects and language
' tables, then wires the crash handlers and event-manager events. Later steps connect the sensor
' database service, apply the skin, icons and button images, keep the stored compile date current
' and set the window caption. The order matters because later steps read state set by earlier
' ones. InitGlobalObject must run before RegisterForEvents and ConnectToSensorDB_WCF, since it
' creates EventManagerObj and loads config_set. SetApplicationCaption also needs the mySite object
' that InitGlobalObject creates.
Imports System.IO
Imports System.Threading
Imports DalnoMex

Partial Friend Class mfrmMain
    Inherits System.Windows.Forms.Form


    Public ReadOnly Property OnMainScreen() As Boolean
        Get
            Return m_boolOnMainScreen
        End Get
    End Property
    Public Property ValueHasChanged() As Boolean
        Get
            Return m_boolValueHasChanged
        End Get
        Set(ByVal value As Boolean)
            m_boolValueHasChanged = value
        End Set
    End Property
    ''' <summary>
    ''' Only the colour of the existing _FontBrush is changed; the brush object is kept, so any
    ''' later drawing done with it uses the new colour.
    ''' </summary>
    Public WriteOnly Property StatusBarFontColor() As System.Drawing.Color
        Set(ByVal value As System.Drawing.Color)
            _FontBrush.Color = value
        End Set
    End Property

    ''' <summary>
    ''' The value is stored inverted: setting True clears m_boolGridFirstBuild and setting False
    ''' sets it.
    ''' </summary>
    Public WriteOnly Property EnableMainGridResize() As Boolean
        Set(ByVal value As Boolean)
            m_boolGridFirstBuild = Not value
        End Set
    End Property
    ''' <summary>
    ''' Builds one framed text block and writes it to the logger in a single call, so the report
    ''' stays together in the log. The block has two star lines, a header naming the sender, the
    ''' full exception text, a closing line and two more star lines. The cursor is then reset so a
    ''' busy cursor is not left on screen.
    ''' </summary>
    Private Sub Handle_UnhandledException(ByVal sender As Object, ByVal e As UnhandledExceptionEventArgs)
        Dim tab As String = vbTab + vbTab + vbTab
        ' Each separator line is three tabs followed by the star run and a line break. The pair of
        ' lines is used both before and after the body.
        Dim startSeperator As String = String.Format("{0}{1}{2}{0}{1}{2}", tab, "*************************************************************************************************", vbCrLf)
        Dim senderTxt As String = "***********************************"
        Dim text As String = "Handle_UnhandledException: " + sender.ToString()

        ' The field widths are computed at run time. VB applies + before &, so the star run of 35
        ' characters gives width 39. A text of 30 characters gives width 34, making the format
        ' "{3}{0,-39}{1,-34}{0}{2}": tabs, padded stars, padded text, stars again and a line
        ' break.
        Dim exceptionLogText As String = String.Format("{3}{0,-" & senderTxt.Length + 4 & "}{1,-" & text.Length + 4 & "}{0}{2}", senderTxt, text, vbCrLf, tab)
        exceptionLogText += e.ExceptionObject.ToString() + vbCrLf
        text = " "
        ' The same layout with a single space as text (width 5) produces the closing star line of
        ' the body.
        exceptionLogText += String.Format("{3}{0,-" & senderTxt.Length + 4 & "}{1,-" & text.Length + 4 & "}{0}{2}", senderTxt, text, vbCrLf, tab)

        exceptionLogText = String.Format("{0}{1}{0}", startSeperator, exceptionLogText)

        Utilities.WriteLoggerFile("", "", Nothing, 0, exceptionLogText, 0, True, True, "", False, False)

        ' This handler can be raised on a worker thread, and form members may only be touched on
        ' the UI thread. BeginInvoke queues the reset without blocking the failing thread.
        If Me.InvokeRequired Then
            Me.BeginInvoke(New MethodInvoker(Sub() Me.Cursor = Cursors.Default))
        Else
            Me.Cursor = Cursors.Default
        End If
    End Sub
    ''' <summary>
    ''' Handles exceptions raised on the Windows Forms UI thread. The report goes twice: to the
    ''' logger as three entries (star line, details, star line) and to the error file as one entry
    ''' with the sender and the event arguments.
    ''' </summary>
    Private Sub Handle_ThreadException(ByVal sender As Object, ByVal e As Threading.ThreadExceptionEventArgs)
        Utilities.WriteLoggerFile("", "", Nothing, 0, "***********************************", 0, True, True, "", False, False)
        Utilities.WriteLoggerFile("", "", Nothing, 0, "*********************************** Handle_ThreadException: " + Convert.ToString(sender) + ControlChars.CrLf + e.ToString() + vbCrLf + e.Exception.ToString(), 0, True, True, "", False, False)
        Utilities.WriteLoggerFile("", "", Nothing, 0, "***********************************", 0, True, True, "", False, False)
        Utilities.WriteErrorToFile("Handle_ThreadException", Convert.ToString(sender), Nothing, 0, e.ToString(), 0, False, "", False)
    End Sub


    ''' <summary>
    ''' Creates the sensor database manager from the sensor-upload settings and copies back the
    ''' service version and server culture values it ends up holding. The configuration is then
    ''' saved so those values are reused on the next start. Any failure is logged and the save is
    ''' skipped, and g_objSensorsDBManager is then left as it was. One such failure is CInt on a
    ''' non-numeric AccountID.
    ''' </summary>
    Private Sub ConnectToSensorDB_WCF(ByVal AppVersion As String)
        Try
            ' The four log flags are passed to the manager as a positional list. Their order here
            ' is what the manager receives, so it must not be rearranged.
            Dim tempSensorDBLogs As New List(Of Boolean)

            tempSensorDBLogs.Add(config_set.SensorsUpload_Set.LogServiceRgistrationProcess)
            tempSensorDBLogs.Add(config_set.SensorsUpload_Set.LogRealTimeUploadProcess)
            tempSensorDBLogs.Add(config_set.SensorsUpload_Set.LogAlarmsUploadProcess)
            tempSensorDBLogs.Add(config_set.SensorsUpload_Set.LogTagsUploadProcess)

            Utilities.WriteLoggerFile("mfrmMain", "ConnectToSensorDBWCF", Nothing, 0, "Start WCF object", 0, True, False, "", False, False)
            g_objSensorsDBManager = New SensorsDBManager.clsSensorDBManager(AppVersion,
                                                                            config_set.SensorsUpload_Set.WCFVersion,
                                                                            config_set.SensorsUpload_Set.ServerIPAddress,
                                                                            config_set.SensorsUpload_Set.ServerDatePattern,
                                                                            config_set.SensorsUpload_Set.ServerDateSeperator,
                                                                            config_set.SensorsUpload_Set.ServerCultureName,
                                                                            CInt(config_set.SensorsUpload_Set.AccountID),
                                                                            config_set.SensorsUpload_Set.AccountName,
                                                                            config_set.global_set.DebugAcc1,
                                                                            modConsts.SettingFolder,
                                                                            modConsts.LogsFolder,
                                                                            EventManagerObj,
                                                                            tempSensorDBLogs)
            ' These reads run only after the constructor returned without throwing. Values the
            ' manager resolved therefore replace what was read from config_set above.
            config_set.SensorsUpload_Set.WCFVersion = g_objSensorsDBManager.WCFVersion
            config_set.SensorsUpload_Set.ServerCultureName = g_objSensorsDBManager.ServerCulruteObj.m_strServerCultureName
            config_set.SensorsUpload_Set.ServerDatePattern = g_objSensorsDBManager.ServerCulruteObj.m_strServerDatePattern
            config_set.SensorsUpload_Set.ServerDateSeperator = g_objSensorsDBManager.ServerCulruteObj.m_strServerDateSeperator
            config_set.Save()
        Catch ex As Exception
            Utilities.WriteErrorToFile("mfrmMain", "ConnectToSensorDBWCF", Nothing, 0, "In load app config:" + vbCrLf + ex.ToString, 0, False, "App_StartUp_Proc", False)
        End Try

    End Sub

    ''' <summary>
    ''' Builds the global state in a fixed order. Folder paths are first set and created, then
    ''' critical folders are checked and configuration is loaded. Only then are the language
    ''' collections made from the configured languageIndex, so config_set must be loaded before
    ''' them. EventManagerObj, mySite, the grid formats, timers and the farm-list manager are
    ''' created here, so this must run before any method that uses them.
    ''' </summary>
    Private Sub InitGlobalObject()
        SetFolderForDebugAndTouch()

        CheckCriticalFolderExist()
        CheckApplicationWorkingFolder()

        LoadApplicationConfig_Set()

        ' The previous collections are handed to Utilities.DisposeObject before being replaced, so
        ' repeating this setup does not keep the old ones alive.
        Utilities.DisposeObject(Language)
        Utilities.DisposeObject(Language_Alarm)

        Language = New LanguageCollection(config_set.global_set.languageIndex)
        EventManagerObj = New clsEventsManager
        mySite = New clsSite


        dogFormat1 = New datagridFormat
        dogFormat2 = New datagridFormat
        ApplicationTimersClassObj = New clsTimers
        Language_Alarm = New LanguageCollection(config_set.global_set.languageIndex)
        g_objFarmListDBManager = New clsFarmListDB
        ' Publishes this form instance through the global reference so code outside the form can
        ' reach it.
        g_frmMainForm = Me
        Try
            ' A failure here is logged. Each file is loaded on its own, and a file that fails
            ' keeps the collection created above.
            Language = Utilities.Load_International_Msg(config_set.global_set.languageIndex, LanguageFolder + "Language.csv")
        Catch ex As Exception
            Utilities.WriteErrorToFile("mfrmMain", "InitGlobalObject", Nothing, 0, "In load Language.csv:" + vbCrLf + ex.ToString, 0, False, "", False)
        End Try
        Try
            Language_Alarm = Utilities.Load_International_Msg(config_set.global_set.languageIndex, LanguageFolder + "Alarm.csv")
        Catch ex As Exception
            Utilities.WriteErrorToFile("mfrmMain", "InitGlobalObject", Nothing, 0, "In load Alarm.csv:" + vbCrLf + ex.ToString, 0, False, "", False)
        End Try

    End Sub


    ''' <summary>
    ''' Needs EventManagerObj from InitGlobalObject, or the AddHandler lines on it fail. AddHandler
    ''' adds a new subscription each time, so calling this twice makes every handler run twice per
    ''' event.
    ''' </summary>
    Private Sub RegisterForEvents()
        AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf Handle_UnhandledException
        AddHandler Application.ThreadException, AddressOf Handle_ThreadException
        AddHandler EventManagerObj.SL_ProcessStart, AddressOf SaveLoadSettingsProcessStart
        AddHandler EventManagerObj.SL_ProcessFinish, AddressOf SaveLoadSettingsProcessEnd
        AddHandler EventManagerObj.CountdownTimerExpire, AddressOf CountdownTimerExpireHandler

    End Sub

    ''' <summary>
    ''' Treats a missing DB folder as lack of permission, except under the debugger. Both conditions
    ''' are evaluated because And does not short-circuit. Application.Exit only asks the message
    ''' loops to close, so the caller continues after this method returns.
    ''' </summary>
    Private Sub CheckUserAuthorization()

        If Directory.Exists(DBFolder) = False And Utilities.RunFromVSDebugger() = False Then
            MessageBox.Show("User " + Environment.UserName + " is not authorized to run " + My.Application.Info.ProductName, My.Application.Info.ProductName, MessageBoxButtons.OK)
            Application.Exit()
        End If
    End Sub

    Private Function GetVelvonoNetDebuggerRootFolder() As String
        ' Climbs parent folders from the program folder until a source-tree marker folder or a
        ' short path is reached. The ancestor where it stops is returned.
        Dim tempFolder As String = My.Application.Info.DirectoryPath
        Dim boolFolderFound As Boolean = True

        While boolFolderFound
            ' DoEvents and the 5 ms sleep on each step keep the UI responsive during the climb.
            My.Application.DoEvents()
            ' The first step already moves up, so the program folder itself is never tested. From
            ' ...\Projects\VelvonoNet\App\bin\Debug the climb stops after three steps, at
            ' ...\Projects\VelvonoNet.
            tempFolder = Directory.GetParent(tempFolder).FullName
            ' Both tests ignore case. Or evaluates both, and either match stops the loop after
            ' this step.
            If tempFolder.EndsWith("Projects\VelvonoNet", True, Nothing) Or tempFolder.EndsWith("Source\VelvonoNet", True, Nothing) Then
                boolFolderFound = False
            End If
            ' "Projects\VelvonoNet" is 20 characters, so the climb also stops at any path of 20
            ' characters or less. A drive root such as "C:\" therefore ends it before GetParent
            ' could return Nothing. If no marker folder is met, that short ancestor is returned.
            If tempFolder.Length <= "Projects\VelvonoNet".Length Then
                boolFolderFound = False
            End If
            Thread.Sleep(5)
        End While

        Return tempFolder
    End Function

    ''' <summary>
    ''' Outside the debugger the modConsts paths are left as they are. In both cases every folder is
    ''' then created if missing. Directory.CreateDirectory also creates missing parent folders.
    ''' Nothing here catches errors, so a folder that cannot be created throws to the caller.
    ''' </summary>
    Private Sub SetFolderForDebugAndTouch()

        If Utilities.RunFromVSDebugger() Then
            ' Under the debugger every folder is placed under the program folder. Skin and Vision
            ' are the exception: they come from the root found by
            ' GetVelvonoNetDebuggerRootFolder.
            modConsts.LanguageFolder = My.Application.Info.DirectoryPath + "\LanguageFiles\"
            modConsts.SettingFolder = My.Application.Info.DirectoryPath + "\Setting\"
            modConsts.DBFolder = My.Application.Info.DirectoryPath + "\DB\"
            modConsts.HistoryFolder = My.Application.Info.DirectoryPath + "\History\"
            modConsts.LogsFolder = My.Application.Info.DirectoryPath + "\Logs\"
            modConsts.OfflineFolder = My.Application.Info.DirectoryPath + "\Offline\"
            ' Each call repeats the whole parent-folder climb; both calls start from the same
            ' folder and give the same root.
            modConsts.SkinFolder = GetVelvonoNetDebuggerRootFolder() + "\VelvonoNetRunRimeComponnents\Skins\"
            modConsts.VisionFolder = GetVelvonoNetDebuggerRootFolder() + "\VelvonoNetRunRimeComponnents\Vision\"
            modConsts.ManualsFolder = My.Application.Info.DirectoryPath + "\Manuals\"
            modConsts.UpdateFolder = My.Application.Info.DirectoryPath + "\Update\"
            ' This path has no trailing backslash, unlike the others, because LoadSkin may append
            ' "_" and a number to it.
            modConsts.SpecialSkinFolder = modConsts.SkinFolder & "Skin"
        End If

        If Directory.Exists(LanguageFolder) = False Then
            Directory.CreateDirectory(LanguageFolder)
        End If
        If Directory.Exists(SettingFolder) = False Then
            Directory.CreateDirectory(SettingFolder)
        End If
        If Directory.Exists(DBFolder) = False Then
            Directory.CreateDirectory(DBFolder)
        End If
        If Directory.Exists(HistoryFolder) = False Then
            Directory.CreateDirectory(HistoryFolder)
        End If
        If Directory.Exists(LogsFolder) = False Then
            Directory.CreateDirectory(LogsFolder)
        End If
        If Directory.Exists(OfflineFolder) = False Then
            Directory.CreateDirectory(OfflineFolder)
        End If
        If Directory.Exists(SkinFolder) = False Then
            Directory.CreateDirectory(SkinFolder)
        End If
        If Directory.Exists(VisionFolder) = False Then
            Directory.CreateDirectory(VisionFolder)
        End If
        If Directory.Exists(ManualsFolder) = False Then
            Directory.CreateDirectory(ManualsFolder)
        End If
        If Directory.Exists(UpdateFolder) = False Then
            Directory.CreateDirectory(UpdateFolder)
        End If
        If Directory.Exists(SpecialSkinFolder) = False Then
            Directory.CreateDirectory(SpecialSkinFolder)
        End If

    End Sub

    ''' <summary>
    ''' Counts running processes with this process's name whose executable path contains
    ''' "\productname\" in lower case; the current process is counted if its own path matches. For
    ''' example, two copies started from a ...\FarmNet\ folder give a count of 2, and this instance
    ''' exits. Reading MainModule of a process it cannot access throws. That exception is logged and
    ''' the check is abandoned, so the application keeps running.
    ''' </summary>
    Private Sub CheckIfAnotherApplicationInstanceExist()
        Dim tempProcesseName As String = Process.GetCurrentProcess.ProcessName

        Try
            If Utilities.RunFromVSDebugger Then
                Exit Sub
            End If
            Dim test() As Process = Process.GetProcessesByName(tempProcesseName)
            Dim numberOfVelvonoNetApplications As Integer = 0

            ' With only one process of this name, the loop is skipped, the count stays 0 and
            ' nothing happens.
            If test.Length > 1 Then
                For index As Integer = 0 To test.Length - 1
                    If test(index).MainModule.FileName.ToLower.Contains("\" & My.Application.Info.ProductName.ToLower & "\") Then
                        numberOfVelvonoNetApplications = numberOfVelvonoNetApplications + 1
                    End If
                Next
            End If


            If numberOfVelvonoNetApplications > 1 Then
                MessageBox.Show("VelvonoNet is already run in your system." & vbCrLf & "This Instance will be terminated")
                Application.Exit()
            End If
        Catch ex As Exception
            Utilities.WriteErrorToFile("mfrmMain", "AnotherApplicationInstanceExist", Nothing, 0, ex.ToString, 0, False, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' The folder paths end with "\", so cutting at the last backslash tests the folder itself. For
    ''' example "C:\App\LanguageFiles\" becomes "C:\App\LanguageFiles". Either folder missing ends
    ''' the application. A path with no backslash makes Substring throw. The empty Catch then ends
    ''' the check without exiting.
    ''' </summary>
    Private Sub CheckCriticalFolderExist()
        Dim FileParth As String
        Dim result As Boolean = True

        Try
            FileParth = LanguageFolder.Substring(0, LanguageFolder.LastIndexOf("\"))
            Utilities.WriteLoggerFile("mfrmMain", "CriticalFolderExist", Nothing, 0, "Look for: " + FileParth, 0, True, False, "", False, False)
            If My.Computer.FileSystem.DirectoryExists(FileParth) = False Then
                result = False
            End If
            FileParth = DBFolder.Substring(0, DBFolder.LastIndexOf("\"c))
            If My.Computer.FileSystem.DirectoryExists(FileParth) = False Then
                result = False
            End If

            ' result is cleared by either test. FileParth then holds the DB path tested last, and
            ' that is what the error file records.
            If Not result Then
                Utilities.WriteErrorToFile("mfrmMain", "CriticalFolderExist", Nothing, 0, FileParth + "Not exist. Application terminated", 0, False, "", False)
                MessageBox.Show("The Folder " & LanguageFolder & "Doesn't exist." + My.Application.Info.ProductName + " Can't Run." & vbCrLf & "Try UnInstalling the program and Re-Install it again.", My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Application.Exit()

            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Creates the Logs, History and Setting folders if they are missing, logging each path it
    ''' looks for. The Archive folder under Logs is created only when Logs itself was missing, so an
    ''' existing Logs folder without Archive is left as is. Nothing here catches errors; a failed
    ''' creation throws to the caller.
    ''' </summary>
    Private Sub CheckApplicationWorkingFolder()
        Dim FileParth As String

        Utilities.WriteLoggerFile("mfrmMain", "CheckApplicationWorkingFolder", Nothing, 0, "LogFolder: " + LogsFolder, 0, True, False, "", False, False)
        FileParth = LogsFolder.Substring(0, LogsFolder.LastIndexOf("\"c))
        Utilities.WriteLoggerFile("mfrmMain", "CheckApplicationWorkingFolder", Nothing, 0, "Look for: " + FileParth, 0, True, False, "", False, False)
        If My.Computer.FileSystem.DirectoryExists(FileParth) = False Then
            My.Computer.FileSystem.CreateDirectory(FileParth)
            My.Computer.FileSystem.CreateDirectory(LogsFolder + "Archive")
        End If
        FileParth = HistoryFolder.Substring(0, HistoryFolder.LastIndexOf("\"c))
        Utilities.WriteLoggerFile("mfrmMain", "CheckApplicationWorkingFolder", Nothing, 0, "Look for: " + FileParth, 0, True, False, "", False, False)
        If My.Computer.FileSystem.DirectoryExists(FileParth) = False Then
            My.Computer.FileSystem.CreateDirectory(FileParth)
        End If
        FileParth = SettingFolder.Substring(0, SettingFolder.LastIndexOf("\"c))
        Utilities.WriteLoggerFile("mfrmMain", "CheckApplicationWorkingFolder", Nothing, 0, "Look for: " + FileParth, 0, True, False, "", False, False)
        If My.Computer.FileSystem.DirectoryExists(FileParth) = False Then
            My.Computer.FileSystem.CreateDirectory(FileParth)
        End If

    End Sub

    ''' <summary>
    ''' Picks the skin product type: tablesUpgrade by default, FarmNet only when the product name is
    ''' exactly "FarmNet". It loads the product icon from the skin folder for both the form and the
    ''' tray icon and sets menu visibility, then applies language texts. A missing icon file throws.
    ''' The error is logged, and the menu and language steps after it are skipped.
    ''' </summary>
    Private Sub LoadSkin()
        Dim productType As SKINS = SKINS.tablesUpgrade

        Try
            Utilities.WriteLoggerFile("mfrmMain", "LoadSkin", Nothing, 0, "Load application skin", 0, True, False, "", False, False)

            If My.Application.Info.ProductName = "FarmNet" Then
                productType = SKINS.FarmNet
            End If

            ' When run from a build output path containing "\bin", the shared skin path gets "_"
            ' and the enum's numeric value appended. This changes modConsts in place, so a second
            ' call would append the suffix again.
            If My.Application.Info.DirectoryPath.ToLower.Contains("\bin") Then
                modConsts.SpecialSkinFolder = SpecialSkinFolder & "_" & Val(productType)
            End If
            Dim ico As New Icon(SpecialSkinFolder + "\Icons\ProductIcon.ico")
            Icon = ico
            NotifyIcon1.Icon = ico

            If productType = SKINS.FarmNet Then
                CommunicationManualToolStripMenuItem.Visible = False
            End If

            ' The silo events item is hidden first and shown again only when the debug setting
            ' enables it, so it never stays visible from an earlier state.
            ShowSiloEventsLogToolStripMenuItem.Visible = False
            If config_set.DebugSet.EneableSiloEvents = True Then
                ShowSiloEventsLogToolStripMenuItem.Visible = True
            End If
            SetLanguageOfControlsText()
        Catch ex As Exception
            Utilities.WriteErrorToFile("mfrmMain", "LoadSkin", Nothing, 0, "In load application skin:" + vbCrLf + ex.ToString, 0, False, "", False)
        End Try

    End Sub

    ''' <summary>
    ''' Reads CompileDate.txt from the setting folder. Its text replaces the stored compile date
    ''' when no date is stored or when the file date is newer. Only config_set in memory changes;
    ''' nothing here saves it. For example, a file date of "05/06/2021 10:30" against a stored
    ''' "05/06/2021 09:45" matches on year, month and day. It is newer on hour (10 &gt; 9), so it is
    ''' stored. A missing file leaves everything unchanged.
    ''' </summary>
    Private Sub SetApplicationVersionCompileDate()
        Try
            Dim filePath As String = modConsts.SettingFolder + "CompileDate.txt"
            Dim idxsToChack() As String = {"year", "month", "day", "hour", "minut"}
            Dim isChange As Boolean = False

            If File.Exists(filePath) Then
                Dim parseContent As String = File.ReadAllText(filePath)
                Dim savedCompileDate As String = config_set.global_set.ApplicationVersionCompileDate

                If savedCompileDate <> "" Then
                    ' Parts are compared from year down to minute. The first part that differs
                    ' decides; if the file value is greater, the file is newer.
                    For index As Integer = 0 To idxsToChack.Length - 1
                        Dim NewestCompileDate As Integer = ParseCompileDate(parseContent, idxsToChack(index))

                        ' A stored value that starts with a non-digit loses its first four
                        ' characters. The test runs on every pass, so a value that still starts
                        ' with a non-digit loses four more.
                        If Not IsNumeric(savedCompileDate.Substring(0, 1)) Then
                            savedCompileDate = savedCompileDate.Substring(4)
                        End If

                        Dim savedCompileDateSplit As Integer = ParseCompileDate(savedCompileDate, idxsToChack(index))

                        If NewestCompileDate > savedCompileDateSplit Then
                            isChange = True
                            Exit For
                        ElseIf NewestCompileDate < savedCompileDateSplit Then
                            Exit For
                        End If
                    Next
                Else
                    isChange = True
                End If

                If isChange = True Then
                    config_set.global_set.ApplicationVersionCompileDate = parseContent
                End If
            End If
        Catch ex As Exception
            Utilities.WriteErrorToFile("mMfrmMain", "SetApplicationVersionCompileDate", Nothing, 0, ex.ToString, 0, False, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Expects "day/month/year hour:minute" with one space between date and time, and returns the
    ''' named part as an Integer. For example, "05/06/2021 10:30" with "month" gives 6. A missing
    ''' part, an extra space or a non-numeric part throws; the error is logged and 0 is returned. An
    ''' unknown part name falls through the Select and also returns 0.
    ''' </summary>
    Private Function ParseCompileDate(comile_date As String, date_part_to_return As String) As Integer
        Try
            Dim date_part As String = comile_date.TrimEnd.TrimStart.Split(" ")(0)
            Dim hour_part As String = comile_date.TrimEnd.TrimStart.Split(" ")(1)
            Dim day_part As String = date_part.Split("/")(0)
            Dim month_part As String = date_part.Split("/")(1)
            Dim year_part As String = date_part.Split("/")(2)
            Dim hour As String = hour_part.Split(":")(0)
            Dim minut As String = hour_part.Split(":")(1)

            Select Case date_part_to_return
                Case "day"
                    Return day_part
                Case "month"
                    Return month_part
                Case "year"
                    Return year_part
                Case "hour"
                    Return hour
                Case "minut"
                    Return minut
            End Select
        Catch ex As Exception
            Utilities.WriteErrorToFile("mMfrmMain", "ParseCompileDate", Nothing, 0, ex.ToString, 0, False, "", False)
            Return 0
        End Try

    End Function

    Public Function SetApplicationCaption(ByVal IsConnect As Boolean)
        Dim ApplicationVersion As String
        Try
            ApplicationVersion = My.Application.Info.Version.Major & "." & String.Format("{0:00}", My.Application.Info.Version.Minor) & "." & String.Format("{0:00}", My.Application.Info.Version.Revision)
            If My.Application.Info.Version.Build > 0 Then
                ApplicationVersion = ApplicationVersion & " (Build " & My.Application.Info.Version.Build & ")"
            End If
            Me.Text = My.Application.Info.Title & " - " & ApplicationVersion & " - " & mySite.NetworkTypeString(IsConnect)
        Catch ex As Exception

        End Try
        Return ApplicationVersion
    End Function

    ''' <summary>
    ''' Changes the layout only for Hebrew; for any other language it returns before SetLayoutByLang
    ''' is called.
    ''' </summary>
    Private Sub SetHebrewLayout()

        If config_set.global_set.languageIndex <> Lang.HEB Then
            Exit Sub
        End If

        Dim ctl As mfrmMain
        ctl = Me
        Call SetLayoutByLang(ctl)

    End Sub


    ''' <summary>
    ''' Assigns images from the image lists by fixed index. The indexes must match the order in the
    ''' lists: main-menu image 16 is not used here, and the auto-collect item shares image 10 with
    ''' the collect button. An index outside a list throws. The empty Catch then skips the remaining
    ''' assignments and the Refresh without logging.
    ''' </summary>
    Private Sub LoadControlsBackroundImages()

        Try

            Me.btnMainScreen.Image = Me.ImgListMainMenu.Images(0)
            Me.btnSetting.Image = Me.ImgListMainMenu.Images(1)
            Me.btnVision.Image = Me.ImgListMainMenu.Images(2)
            Me.btnRelay.Image = Me.ImgListMainMenu.Images(3)
            Me.btnRelayExtension.Image = Me.ImgListMainMenu.Images(4)
            Me.btnAlarm.Image = Me.ImgListMainMenu.Images(5)
            Me.btnHotKeys.Image = Me.ImgListMainMenu.Images(6)
            Me.btnSet.Image = Me.ImgListMainMenu.Images(7)
            Me.btnGraph.Image = Me.ImgListMainMenu.Images(8)
            Me.btnPrint.Image = Me.ImgListMainMenu.Images(9)
            Me.btnCollect.Image = Me.ImgListMainMenu.Images(10)
            Me.btnHistoryBrowse.Image = Me.ImgListMainMenu.Images(11)
            Me.btnCollectErrors.Image = Me.ImgListMainMenu.Images(12)
            Me.btnUploadSettings.Image = Me.ImgListMainMenu.Images(13)
            Me.btnDownloadSettings.Image = Me.ImgListMainMenu.Images(14)
            Me.btnSendTo.Image = Me.ImgListMainMenu.Images(15)
            Me.btnModem.Image = Me.ImgListMainMenu.Images(17)
            Me.btnInternet.Image = Me.ImgListMainMenu.Images(18)
            Me.btnHelp.Image = Me.ImgListMainMenu.Images(19)
            Me.btnExit.Image = Me.ImgListMainMenu.Images(20)
            Me.btnCommunicator.Image = Me.ImgListMainMenu.Images(21)

            SirenActivationToolStripMenuItem.Image = Me.ImgListMenuStrip.Images(0)
            ColorToolStripMenuItem.Image = Me.ImgListMenuStrip.Images(1)
            ShowApplicationLogFileToolStripMenuItem.Image = Me.ImgListMenuStrip.Images(12)
            CustomizeMainScreenToolStripMenuItem.Image = Me.ImgListMenuStrip.Images(2)
            NetworkSetupToolStripMenuItem.Image = Me.ImgListMenuStrip.Images(3)
            LanguageToolStripMenuItem.Image = Me.ImgListMenuStrip.Images(4)
            ExitToolStripMenuItem.Image = Me.ImgListMenuStrip.Images(5)
            FarmNameToolStripMenuItem.Image = Me.ImgListMenuStrip.Images(6)
            CollectMainScreenToolStripMenuItem.Image = Me.ImgListMenuStrip.Images(7)
            VisionSetupToolStripMenuItem.Image = Me.ImgListMenuStrip.Images(8)

            AutoCollectToolStripMenuItem.Image = Me.ImgListMainMenu.Images(10)
            FTPEMailToolStripMenuItem.Image = Me.ImgListMainMenu.Images(22)
            FTPToolStripMenuItem.Image = Me.ImgListMainMenu.Images(23)
            EMailToolStripMenuItem.Image = Me.ImgListMainMenu.Images(24)


            picCycleNone.Image = ilVentLevels.Images(0)
            picCycleContinue.Image = ilVentLevels.Images(1)
            picCycle.Image = ilVentLevels.Images(2)
            picCycleRotate.Image = ilVentLevels.Images(3)
            picTunnel.Image = ilVentLevels.Images(4)

            Me.Refresh()

        Catch ex As Exception

        End Try


    End Sub

End Class
'------------------------------------------------------------------------------
'End of File
'------------------------------------------------------------------------------
