' Collects farm sensor readings into a local log file and uploads that file to an FTP server on a
' fixed interval, and adds controller lookups for the houses image. SYDANIX_UploaderSetting holds
' the FTP, farm and folder settings. SYDANIX_CollectedData copies those settings, creates a log
' file with a header, and queues ten-line records from AddData. A background loop moves the queued
' records into the file, uploads the whole file with FTP STOR and, after a successful upload,
' starts a fresh file. StopUploading or Dispose cancels that loop; the SiteHousesImage members
' search the stored controllers by ID, type or version.
Option Explicit Off

#Region "Imports"

Imports System.Threading.Tasks
Imports System.Net
Imports System.Threading
Imports System.IO
Imports System.Collections.Concurrent
Imports DalnoMex

#End Region

Partial Class clsSite
#Region "Properties"
#Region "Public Types"
    ''' <summary>
    ''' Plain settings holder read by SYDANIX_CollectedData; the folder and FTP values are checked
    ''' with Utilities.ValidateFolderName on construction and on Copy.
    ''' </summary>
    Public Class SYDANIX_UploaderSetting
        Public FTPAddress As String
        Public FTPAuthenticationName As String
        Public FTPAuthenticationPassword As String
        Public FarmName As String
        Public HouseNumber As Integer
        Public LocalFolderForDataFiles As String
        Public RemoteFolderForDataFiles As String
        ''' <summary>
        ''' Stored in milliseconds, not minutes, and used directly as the Task.Delay length between
        ''' upload passes.
        ''' </summary>
        Public UploadIntervals As Integer

        Const ONE_MINUTE_IN_MILI_SEC As Integer = 60000

        ''' <summary>
        ''' Leaves every text field empty and HouseNumber at 0, so UploadCanStart rejects these
        ''' settings until they are filled in.
        ''' </summary>
        Public Sub New()
            Me.FTPAddress = ""
            Me.FTPAuthenticationName = ""
            Me.FTPAuthenticationPassword = ""
            Me.FarmName = ""
            ' Nothing assigned to an Integer is 0, the same value UploadCanStart reads as "house
            ' number not set".
            Me.HouseNumber = Nothing
            Me.LocalFolderForDataFiles = ""
            Me.RemoteFolderForDataFiles = ""
            Me.UploadIntervals = ONE_MINUTE_IN_MILI_SEC
        End Sub

        ''' <summary>
        ''' The interval argument is in minutes and is converted to milliseconds; every folder is
        ''' validated before it is stored.
        ''' </summary>
        Sub New(ByVal FTPAddress As String, ByVal FTPAuthenticationName As String, ByVal FTPAuthenticationPassword As String, ByVal FarmName As String,
                ByVal HouseNumber As Integer, ByVal LocalFolderForDataFiles As String, ByVal RemoteFolderForDataFiles As String, Optional UploadIntervalsInMinuts As Integer = 1)
            Utilities.ValidateFolderName(FTPAddress, False, True, False)
            Me.FTPAddress = FTPAddress
            Me.FTPAuthenticationName = FTPAuthenticationName
            Me.FTPAuthenticationPassword = FTPAuthenticationPassword
            Me.FarmName = FarmName
            Me.HouseNumber = HouseNumber
            ' The sub-folder name is appended with no separator, so any path separator must
            ' already end the passed folder.
            Me.LocalFolderForDataFiles = LocalFolderForDataFiles + "SYDANIX_FILES"
            Utilities.ValidateFolderName(Me.LocalFolderForDataFiles, True, True, False)

            Me.RemoteFolderForDataFiles = RemoteFolderForDataFiles
            Utilities.ValidateFolderName(Me.RemoteFolderForDataFiles, False, True, False)
            ' Worked example: UploadIntervalsInMinuts = 5 gives 5 * 60000 = 300000 ms between
            ' uploads; the default of 1 gives 60000.
            Me.UploadIntervals = UploadIntervalsInMinuts * ONE_MINUTE_IN_MILI_SEC
        End Sub

        ''' <summary>
        ''' Copies field by field after validating the source folders, so the receiver keeps no
        ''' reference to src.
        ''' </summary>
        Public Sub Copy(ByVal src As SYDANIX_UploaderSetting)
            Utilities.ValidateFolderName(src.FTPAddress, False, True, False)
            Me.FTPAddress = src.FTPAddress
            Me.FTPAuthenticationName = src.FTPAuthenticationName
            Me.FTPAuthenticationPassword = src.FTPAuthenticationPassword
            Me.FarmName = src.FarmName
            Me.HouseNumber = src.HouseNumber
            Utilities.ValidateFolderName(src.LocalFolderForDataFiles, True, True, False)
            Me.LocalFolderForDataFiles = src.LocalFolderForDataFiles
            Utilities.ValidateFolderName(src.RemoteFolderForDataFiles, False, True, False)
            Me.RemoteFolderForDataFiles = src.RemoteFolderForDataFiles
            ' Already in milliseconds in src, so it is taken as is and not scaled again.
            Me.UploadIntervals = src.UploadIntervals
        End Sub
    End Class


    ''' <summary>
    ''' Owns one local log file and one background upload loop per instance; AddData may be called
    ''' from any thread while the loop drains the queue.
    ''' </summary>
    Public Class SYDANIX_CollectedData
        Implements IDisposable

        ''' <summary>
        ''' Each record line carries the numeric value of its member, from Temperature = 0 to
        ''' WeigthtM = 9.
        ''' </summary>
        Private Enum SYDANIX_EXPORT_TAGS
            Temperature
            LitterTemperature
            CarbonMonoxide
            CarbonDioxide
            AmmoniaLevel
            PotentialHydrogenIn
            Humidity
            FeedWeight
            WaterCounter
            WeigthtM
        End Enum

        Private m_objUploaderSetting As SYDANIX_UploaderSetting
        Private m_strFileName As String
        Private m_strFileHeader As String
        ''' <summary>
        ''' Thread-safe hand-off between AddData callers and the upload loop; each entry is one
        ''' complete ten-line record.
        ''' </summary>
        Private m_listStrTheData As ConcurrentQueue(Of String)

        Private m_objUploaderTask As Task
        Private m_objUploaderTaskCancelToken As CancellationTokenSource

        Const SYDANIX_FILE_EXTENSION As String = ".LOG"

        Private m_strError As String
        Private Const NA = ", NA"

        ''' <summary>
        ''' Held for a whole upload pass, so the file appends, the upload and the file replacement
        ''' happen as one unit.
        ''' </summary>
        Private m_objSyncLock As New Object

        ''' <summary>
        ''' Copies the settings, creates the first log file, and starts the upload loop only if the
        ''' settings pass UploadCanStart.
        ''' </summary>
        Public Sub New(UploaderSetting As SYDANIX_UploaderSetting)
            m_strError = ""
            m_objUploaderSetting = New SYDANIX_UploaderSetting
            ' Working on a private copy keeps later changes to the caller's settings object out of
            ' this uploader.
            Me.m_objUploaderSetting.Copy(UploaderSetting)

            Try
                ' SYDANIX_CreateFile below replaces this name before any data is written. Only a
                ' file already at this name is deleted.
                m_strFileName = m_objUploaderSetting.LocalFolderForDataFiles + "FARM_" + Me.m_objUploaderSetting.FarmName + "_HOUSE_" +
                                    m_objUploaderSetting.HouseNumber.ToString + "_" + SYDANIX_GetTimeString() + SYDANIX_FILE_EXTENSION
            Catch ex As Exception

            End Try


            m_listStrTheData = New ConcurrentQueue(Of String)
            ' The file must exist before the loop starts, because each upload pass appends to
            ' m_strFileName.
            SYDANIX_CreateFile()

            ' When this check fails, m_strError holds the reason, no loop runs, and records queued
            ' by AddData are never drained.
            If UploadCanStart() = True Then
                StartUploadingTask()
            End If
        End Sub

        ''' <summary>
        ''' Formats one sample as ten lines, one per tag, and queues them as a single string;
        ''' nothing reaches disk until the next upload pass.
        ''' </summary>
        Public Sub AddData(ByVal Temperature As String, ByVal LitterTemperature As String, ByVal CarbonMonoxide As String,
                           ByVal CarbonDioxide As String, ByVal AmmoniaLevel As String, ByVal PotentialHydrogenIn As String,
                           ByVal Humidity As String, ByVal FeedWeight As String, ByVal WaterCounter As String, ByVal WeigthtM As String)
            Dim strTheData As String

            ' Only the time of day, in the current culture's short format, is stamped on each
            ' line; the date appears in the file header instead.
            Dim TimeNow As String = Now.ToShortTimeString + ",    "
            Temperature = TimeNow & SYDANIX_EXPORT_TAGS.Temperature & ", " & Temperature & vbCrLf
            ' LitterTemperature, CarbonMonoxide, AmmoniaLevel and PotentialHydrogenIn are always
            ' written as NA, whatever value is passed for them.
            LitterTemperature = TimeNow & SYDANIX_EXPORT_TAGS.LitterTemperature & ", NA" & vbCrLf
            CarbonMonoxide = TimeNow & SYDANIX_EXPORT_TAGS.CarbonMonoxide & ", NA" & vbCrLf
            CarbonDioxide = TimeNow & SYDANIX_EXPORT_TAGS.CarbonDioxide & ", " & CarbonDioxide & vbCrLf
            AmmoniaLevel = TimeNow & SYDANIX_EXPORT_TAGS.AmmoniaLevel & ", NA" & vbCrLf
            PotentialHydrogenIn = TimeNow & SYDANIX_EXPORT_TAGS.PotentialHydrogenIn & ", NA" & vbCrLf
            Humidity = TimeNow & SYDANIX_EXPORT_TAGS.Humidity & ", " & Humidity & vbCrLf
            FeedWeight = TimeNow & SYDANIX_EXPORT_TAGS.FeedWeight & ", " & FeedWeight & vbCrLf
            WaterCounter = TimeNow & SYDANIX_EXPORT_TAGS.WaterCounter & ", " & WaterCounter & vbCrLf
            WeigthtM = TimeNow & SYDANIX_EXPORT_TAGS.WeigthtM & ", " & WeigthtM & vbCrLf

            strTheData = Temperature + LitterTemperature + CarbonMonoxide +
                   CarbonDioxide + AmmoniaLevel + PotentialHydrogenIn + Humidity +
                   FeedWeight + WaterCounter + WeigthtM
            ' Enqueue needs no lock; the upload pass takes from the same queue.
            m_listStrTheData.Enqueue(strTheData)
        End Sub

        ''' <summary>
        ''' Cancels the loop and waits for its task, then clears both fields, which lets
        ''' StartUploadingTask create a new loop later.
        ''' </summary>
        Public Sub StopUploading()

            Utilities.WriteLoggerFile("SydaNixUploader", "StopUploading", SiteIDType.NON_SITE, 0, "STOP REQUESTED", 0, True, False, "", False, True)

            If m_objUploaderTask IsNot Nothing Then
                ' The Using block disposes the token source only after Wait returns, so the loop
                ' never sees a disposed source.
                Using m_objUploaderTaskCancelToken
                    m_objUploaderTaskCancelToken.Cancel()
                    m_objUploaderTask.Wait()
                End Using
                m_objUploaderTaskCancelToken = Nothing
                m_objUploaderTask = Nothing
            End If
        End Sub

        ''' <summary>
        ''' Checks the settings in a fixed order and records only the first missing item in
        ''' m_strError; the remote folder is not checked.
        ''' </summary>
        Private Function UploadCanStart() As Boolean
            If Me.m_objUploaderSetting Is Nothing Then
                m_strError = "Uploader Setting Not Define."
                Return False
            ElseIf m_objUploaderSetting.FarmName = "" Then
                m_strError = "Farm Name Not Set."
                Return False
            ElseIf m_objUploaderSetting.LocalFolderForDataFiles = "" Then
                m_strError = "Folder For Data Files Not Define."
                Return False
            ElseIf m_objUploaderSetting.FTPAddress = "" Then
                m_strError = "FTP Address Not Define."
                Return False
            ElseIf m_objUploaderSetting.FTPAuthenticationName = "" Then
                m_strError = "FTP Authentication Name Not Define."
                Return False
            ElseIf m_objUploaderSetting.FTPAuthenticationPassword = "" Then
                m_strError = "FTP Authentication Password Not Define."
                Return False
            ElseIf m_objUploaderSetting.HouseNumber = Nothing Then
                m_strError = "House Number Not Define."
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Starts at most one loop: the guard on m_objUploaderTask skips creation while a task is
        ''' recorded.
        ''' </summary>
        Private Sub StartUploadingTask()

            Utilities.WriteLoggerFile("SydaNixUploader", "StartUploadingTask", SiteIDType.NON_SITE, 0, "START UPLOADING TASK", 0, True, False, "", False, True)

            If m_objUploaderTask Is Nothing Then
                m_objUploaderTaskCancelToken = New CancellationTokenSource()
                m_objUploaderTask = Task.Run(Sub()
                                                 Try
                                                     UploadTask(m_objUploaderTaskCancelToken.Token)
                                                 Catch ex As Exception

                                                 End Try

                                                 ' Runs when the lambda ends; m_objUploaderTask is
                                                 ' still set at that point, so this call only writes
                                                 ' the log entry.
                                                 StartUploadingTask()
                                             End Sub)
            End If
        End Sub

        ''' <summary>
        ''' One pass: moves queued records into the local file, uploads the whole file, and on
        ''' success replaces it with a new, empty-bodied file.
        ''' </summary>
        Private Sub UploadToFTP(ByVal cancellationToken As CancellationToken)

            ' With an empty queue nothing is uploaded, so a file left from a failed upload is
            ' retried only after new data arrives.
            If m_listStrTheData.Count = 0 Then
                Return
            End If

            SyncLock m_objSyncLock
                Utilities.WriteLoggerFile("SydaNixUploader", "UploadToFTP", SiteIDType.NON_SITE, 0, "Update File {" & m_strFileName & "} With Data", 0, True, False, "", False, False)

                ' Only the records counted here are moved in this pass; records added during the
                ' loop stay queued for the next pass.
                Dim intNumberOfStringInFile = m_listStrTheData.Count

                For i As Integer = 1 To intNumberOfStringInFile
                    Dim strTheData As String
                    Try
                        If m_listStrTheData.TryDequeue(strTheData) Then
                            ' A failure to append one record is logged and that record is lost,
                            ' because it has already been dequeued.
                            File.AppendAllText(m_strFileName, strTheData)
                        End If
                    Catch ex As Exception
                        Utilities.WriteErrorToFile("SydaNixUploader", "UploadToFTP", SiteIDType.NON_SITE, 0, ex.ToString, 0, False, "", False)
                    End Try
                Next

                Dim theFileInfo = New FileInfo(m_strFileName)
                Dim strSiteFolderStructure As String = ""
                Dim strFTPAddress As String = ""
                Dim theFileFtpSource As FileStream = Nothing
                Dim theFtpStream As Stream = Nothing

                Try
                    strFTPAddress = ""
                    strSiteFolderStructure = ""

                    ' 1. Create FtpWebRequest for selected Uri.
                    Utilities.WriteLoggerFile("SydaNixUploader", "UploadToFTP", SiteIDType.NON_SITE, 0,
                                              "Try Connecting: {" & Me.m_objUploaderSetting.FTPAddress & strFTPAddress & "/" & m_objUploaderSetting.RemoteFolderForDataFiles & "} ", 0, True, False, "", False, False)
                    ' The remote path is FTPAddress + "/" + RemoteFolderForDataFiles + "/" + local
                    ' file name, so the uploaded name matches the local one.
                    Dim theFtpWebRequest = DirectCast(WebRequest.Create(Me.m_objUploaderSetting.FTPAddress + strFTPAddress & "/" & m_objUploaderSetting.RemoteFolderForDataFiles & "/" & theFileInfo.Name), FtpWebRequest)
                    theFtpWebRequest.Credentials = New NetworkCredential(Me.m_objUploaderSetting.FTPAuthenticationName.Normalize(), Me.m_objUploaderSetting.FTPAuthenticationPassword.Normalize())
                    theFtpWebRequest.KeepAlive = False
                    theFtpWebRequest.Method = "STOR"
                    theFtpWebRequest.UseBinary = True
                    ' The length covers the header and every record appended since the file was
                    ' created, because the whole file is sent each time.
                    theFtpWebRequest.ContentLength = theFileInfo.Length

                    theFtpWebRequest.Proxy = Nothing
                    theFileFtpSource = theFileInfo.OpenRead()
                    theFtpStream = theFtpWebRequest.GetRequestStream()
                    Dim theContent As Byte() = New Byte(CInt(theFtpWebRequest.ContentLength)) {}
                    ' Get file stream to upload to the ftp server
                    Dim numOfReadBytes As Integer = theFileFtpSource.Read(theContent, 0, CInt(theFtpWebRequest.ContentLength))
                    ' 5. Perform upload 
                    Utilities.WriteLoggerFile("SydaNixUploader", "UploadToFTP", SiteIDType.NON_SITE, 0, "Uploading File To Remote Location AT: {" & Me.m_objUploaderSetting.FTPAddress & strFTPAddress & "/" & m_objUploaderSetting.RemoteFolderForDataFiles, 0, True, False, "", False, False)
                    theFtpStream.Write(theContent, 0, CInt(theFtpWebRequest.ContentLength))
                    theFtpStream.Close()
                    theFileFtpSource.Close()

                    Utilities.WriteLoggerFile("SydaNixUploader", "UploadToFTP", SiteIDType.NON_SITE, 0, "File: {" & m_strFileName & " Successfully Uploaded", 0, True, False, "", False, True)
                    ' Reached only after a successful write; it deletes the uploaded file and
                    ' begins a new one, so the next upload starts from the header again.
                    SYDANIX_CreateFile()

                Catch ex As Exception
                    ' On failure, the local file is kept and new records keep being appended to
                    ' it, so the next pass uploads the same name with more content.
                    If theFtpStream IsNot Nothing Then theFtpStream.Close()
                    If theFileFtpSource IsNot Nothing Then theFileFtpSource.Close()

                    Utilities.WriteErrorToFile("SydaNixUploader", "UploadToFTP", SiteIDType.NON_SITE, 0, ex.ToString, 0, False, "", False)
                End Try

            End SyncLock
        End Sub

        ''' <summary>
        ''' Deletes the current file, then builds a new time-stamped name and writes the header into
        ''' it.
        ''' </summary>
        Private Sub SYDANIX_CreateFile()

            ' After a successful upload, this removes the file that was just sent.
            If File.Exists(m_strFileName) Then
                File.Delete(m_strFileName)
            End If

            ' Name layout: local folder, time string, "_Farm_", farm name, "_House_", house
            ' number, ".log"; this replaces the name set in the constructor.
            m_strFileName = Me.m_objUploaderSetting.LocalFolderForDataFiles & SYDANIX_GetTimeString() & "_Farm_" & Me.m_objUploaderSetting.FarmName & "_House_" + Me.m_objUploaderSetting.HouseNumber.ToString + ".log"
            BuildHeader()

            Utilities.WriteLoggerFile("SydaNixUploader", "UploadToFTP", SiteIDType.NON_SITE, 0, "Create The File: {" & m_strFileName & "}", 0, True, False, "", False, True)

            ' Clears any file already at the new name, for example one made within the same
            ' second, so the header starts a new file.
            If File.Exists(m_strFileName) Then
                File.Delete(m_strFileName)
            End If

            File.AppendAllText(m_strFileName, m_strFileHeader)

        End Sub

        ''' <summary>
        ''' Builds three sections, HEADER, VAR_INFO and DATA_VALUE; records appended later fall
        ''' under DATA_VALUE.
        ''' </summary>
        Private Sub BuildHeader()

            m_strFileHeader = "[HEADER]" & vbCrLf
            m_strFileHeader += "FILETYPE=DATALOG_TYPE_0" & vbCrLf
            m_strFileHeader += "SOURCE=Farm_" & Me.m_objUploaderSetting.FarmName & "_House_" + Me.m_objUploaderSetting.HouseNumber.ToString + vbCrLf
            ' The file's creation time in the current culture's format; record lines carry only
            ' the time of day.
            m_strFileHeader += "DATE=" & Now.ToString & vbCrLf
            m_strFileHeader += "TIMEZONE=" + SYDANIX_GetTimeZoneOffset() + vbCrLf & vbCrLf

            m_strFileHeader += "[VAR_INFO]" & vbCrLf
            m_strFileHeader += "// ID, MODE, PRECISION/PERIOD, EXPORT_TAG, UNIT" & vbCrLf
            m_strFileHeader += "1,  1,  900, Temperature, F" & vbCrLf
            m_strFileHeader += "2,  1,  900, LitterTemperature, F" & vbCrLf
            m_strFileHeader += "3,  1,  900, CarbonMonoxide, PPM" & vbCrLf
            m_strFileHeader += "4,  1,  900, CarbonDioxide, PPM" & vbCrLf
            m_strFileHeader += "5,  1,  900, AmmoniaLevel, PPM" & vbCrLf
            m_strFileHeader += "6,  1,  900, PotentialHydrogenIn, PH" & vbCrLf
            m_strFileHeader += "7,  1,  900, Humidity, %" & vbCrLf
            m_strFileHeader += "8,  1,  900, FeedWeight, Kg" & vbCrLf
            m_strFileHeader += "9,  1,  900, WaterCounter, Gal" & vbCrLf
            m_strFileHeader += "10,  1,  900, WeigthtM, Kg" & vbCrLf & vbCrLf
            m_strFileHeader += "[DATA_VALUE]" & vbCrLf
        End Sub

        ''' <summary>
        ''' Formats the local zone's standard offset as sign, hours and minutes for the TIMEZONE
        ''' header line.
        ''' </summary>
        Private Function SYDANIX_GetTimeZoneOffset() As String

            Dim theTimeZoneInfo = TimeZoneInfo.Local
            ' BaseUtcOffset ignores daylight saving, so the value does not change through the
            ' year.
            Dim theOffset = theTimeZoneInfo.BaseUtcOffset
            Dim sign = If(theOffset.TotalMinutes >= 0, "+", "")

            ' Worked example: +2:00 gives "+02:00"; -5:00 gets no "+" and formats Hours -5 as
            ' "-05", giving "-05:00".
            SYDANIX_GetTimeZoneOffset = String.Format("{0}{1:00}:{2:00}", sign, theOffset.Hours, theOffset.Minutes)
        End Function

        ''' <summary>
        ''' Strips separators and characters not allowed in file names from the current time text,
        ''' leaving a compact, culture-dependent string for file names.
        ''' </summary>
        Private Function SYDANIX_GetTimeString() As String
            Dim listOfStringsToRemove As New List(Of String)
            listOfStringsToRemove.AddRange({"\", "/", ",", ".", ":", " ", "?", Chr(34), "<", ">", "|"})

            Dim strDate As String = Now.ToString

            For Each strThe In listOfStringsToRemove
                strDate = strDate.Replace(strThe, "")
            Next
            Return strDate
        End Function

#Region "IDisposable Support"
        ''' <summary>
        ''' Set once the first Dispose call has run, so later calls do nothing.
        ''' </summary>
        Private disposedValue As Boolean ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    ' Stops and waits for the upload loop before the queue reference is dropped.
                    Me.StopUploading()
                    m_listStrTheData = Nothing
                End If
            End If
            Me.disposedValue = True
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

        ''' <summary>
        ''' Repeats upload, then wait, until the token is cancelled; cancellation and any other
        ''' exception end the loop after being logged.
        ''' </summary>
        Private Async Sub UploadTask(ByVal cancellationToken As CancellationToken)
            Try

                While True
                    ' Stops before a new pass starts once cancellation has been requested.
                    cancellationToken.ThrowIfCancellationRequested()


                    UploadToFTP(cancellationToken)

                    ' Cancelling during the wait throws TaskCanceledException, which is caught and
                    ' logged first, ahead of the catch for its base OperationCanceledException.
                    Await Task.Delay(m_objUploaderSetting.UploadIntervals, cancellationToken).ConfigureAwait(False)
                End While
            Catch ex As TaskCanceledException
                Utilities.WriteErrorToFile("SydaNixUploader", "UploadTask", SiteIDType.NON_SITE, 0, "TaskCanceledException" & vbCrLf & ex.ToString, 0, False, "", False)

            Catch ex As OperationCanceledException
                Utilities.WriteErrorToFile("SydaNixUploader", "UploadTask", SiteIDType.NON_SITE, 0, "OperationCanceledException" & vbCrLf & ex.ToString, 0, False, "", False)

            Catch ex As Exception
                Utilities.WriteErrorToFile("SydaNixUploader", "UploadTask", SiteIDType.NON_SITE, 0, ex.ToString, 0, False, "", False)
            End Try
        End Sub


    End Class

#End Region
#End Region


#Region "Structures"
    Private Partial Structure SiteHousesImage

        ''' <summary>
        ''' Records how many controllers to search, but always initializes storage for
        ''' MAXIMUM_CONTROLLER_NUM, then marks the image as new.
        ''' </summary>
        Public Sub StartNewImage(Optional ByVal NumberOfControllersToSearch As Byte = MAXIMUM_CONTROLLER_NUM)
            Me.NumberOfHousesToSearch = NumberOfControllersToSearch
            Me.Initialize(MAXIMUM_CONTROLLER_NUM)
            Me.NewImage = True
        End Sub

        ''' <summary>
        ''' Returns the stored screen index of the matching controller; if none matches, NewIndex is
        ''' returned as a Byte, and CByte throws when it is outside 0 to 255.
        ''' </summary>
        Public Function MainScreenIndex(ByVal ControllerID As Byte, Optional ByVal NewIndex As Integer = 1) As Byte
            If Me.HousesControllersAttribute.Count > 0 Then
                For Each cController In Me.HousesControllersAttribute
                    If ControllerID = cController.ControllerID Then
                        Return cController.MainScreenIndex
                    End If
                Next
            End If
            Return CByte(NewIndex) 'as project uses this function to add controllers to the List
        End Function

        ''' <summary>
        ''' The parameter has no type, so it is an Object and the comparison with ControllerID is
        ''' resolved at run time; returns Nothing when no controller matches.
        ''' </summary>
        Public Function ControllerImageAttribute(ByVal controllerID) As ControllerInfo
            If Me.HousesControllersAttribute.Count > 0 Then
                For Each cController In Me.HousesControllersAttribute
                    If controllerID = cController.ControllerID Then
                        Return cController
                    End If
                Next
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Linear search that returns at the first controller of the requested type; an empty list
        ''' gives False.
        ''' </summary>
        Public Function ControllerTypeExistInImage(ByVal CheckedControllerType As Integer) As Boolean

            For Each chtr In HousesControllersAttribute
                If chtr.strControllerType = CheckedControllerType Then
                    Return True
                End If
            Next
            Return False
        End Function

        Public Function ControllerVersionExistInImage(ByVal ControllerVersion As Integer()) As Boolean
            ' The three parts are joined with dots, so {1,23,4} gives "1.23.4". The array needs at
            ' least three elements.
            Dim strVersionNum = ControllerVersion(0).ToString & "." & ControllerVersion(1).ToString & "." & ControllerVersion(2).ToString
            Return Me.ControllersVersions.Contains(strVersionNum)
        End Function
    End Structure

#End Region

End Class
