' Appends timestamped error and info lines to a text log file and moves the file into an archive
' folder once it grows past a size limit. Each write first checks the size and archives the file
' if it is at or over LoggerMaxSize, then appends one line, so that line starts a new file. Every
' line also goes to the debug output. Exceptions while formatting or writing a line are swallowed.
Imports System.IO.Ports
Imports System.Text

Public Class Logger

#Region "Constructors"
#End Region

#Region "Public And Internal Methods"
    ''' <summary>
    ''' Builds the line from bracketed fields, leaving out module, function, house and table when
    ''' they are empty or zero, while the message field is always present. Each optional field ends
    ''' with a comma and the next one starts with one, so func_nm "Open" and log_str "x" give [ERROR
    ''' MSG:],[Date: ...],[Function: Open],,[x],.
    ''' </summary>
    Friend Sub WriteErrorToLog(Optional module_nm As String = "", Optional func_nm As String = "", Optional control_num As Byte = 0, Optional table_number As Integer = 0, Optional log_str As String = "", Optional attempt As Integer = 0)
        If LoggerFileToBig() Then MoveLoggerFileToArchive()

        Dim strError = ""
        Dim msecs As String = ":" & Now.Millisecond.ToString
        Try
            strError = "[ERROR MSG:],[Date: " & My.Computer.Clock.LocalTime & msecs & "]"

            If module_nm <> "" Then
                strError &= ",[Module: " & module_nm & "],"
            End If

            If func_nm <> "" Then
                strError &= ",[Function: " & func_nm & "],"
            End If

            If control_num > 0 Then
                strError &= ",[House: " & control_num & "],"
            End If

            If table_number > 0 Then
                strError &= ",[Table: " & table_number & "],"
            End If

            strError &= ",[" & log_str & "],"

            If attempt > 0 Then
                strError &= ",[Attempt: " & attempt & "],"
            End If

            My.Computer.FileSystem.WriteAllText(LoggerFileName, strError & vbCrLf, True, m_objTextEncoding)

            System.Diagnostics.Debug.WriteLine(strError)

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same field order as WriteErrorToLog, but with no trailing commas and with the message
    ''' unbracketed after ", ". EmphasisMsg wraps the message in star banner lines that span several
    ''' lines of the file.
    ''' </summary>
    Friend Sub WriteInfoToLog(Optional module_nm As String = "", Optional func_nm As String = "", Optional control_num As Byte = 0, Optional table_number As Integer = 0, Optional log_str As String = "", Optional attempt As Integer = 0, Optional write_anyway As Boolean = False, Optional WriteToDebugModuleOnly As Boolean = False, Optional EmphasisMsg As Boolean = False)
        If LoggerFileToBig() Then MoveLoggerFileToArchive()

        Dim strError As String = "[INFO MSG:] "
        Dim msecs As String = ":" & Now.Millisecond.ToString

        Try
            If EmphasisMsg Then log_str = vbCrLf & "**************************************************************************************" & vbCrLf & "************              " & log_str & "              ************" & vbCrLf & "**************************************************************************************" & vbCrLf

            strError &= "[Date: " & My.Computer.Clock.LocalTime & msecs & "]"

            If module_nm <> "" Then strError &= ",[Module: " & module_nm & "]"
            If func_nm <> "" Then strError &= ",[Function: " & func_nm & "]"
            If control_num > 0 Then strError &= ",[House: " & control_num & "]"

            If table_number > 0 Then strError += ",[Table: " & IIf(table_number = 0, "", table_number) & "]"

            strError &= ", " & log_str

            If attempt > 0 Then strError &= ",[Attempt: " & attempt & "]"

            My.Computer.FileSystem.WriteAllText(LoggerFileName, strError & vbCrLf, True, m_objTextEncoding)

            System.Diagnostics.Debug.WriteLine(strError)

        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "Privte Methods"
    ''' <summary>
    ''' At or above LoggerMaxSize counts as too big, so with the default 5000000 a file of exactly
    ''' 5000000 bytes is archived before the next write. A missing file is never too big.
    ''' </summary>
    Private Function LoggerFileToBig() As Boolean
        If Not My.Computer.FileSystem.FileExists(LoggerFileName) Then Return False

        Dim objFileInfo = My.Computer.FileSystem.GetFileInfo(LoggerFileName)

        If objFileInfo.Length < LoggerMaxSize Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Creates the archive folder if it is missing. The starting number counts every file whose
    ''' full path contains Communication_, whatever its extension.
    ''' </summary>
    Private Function MoveLoggerFileToArchive() As Boolean
        Try
            Dim objInfo As IO.FileInfo = My.Computer.FileSystem.GetFileInfo(LoggerFileName)

            If Not My.Computer.FileSystem.DirectoryExists(m_strLoggerArchive) Then My.Computer.FileSystem.CreateDirectory(m_strLoggerArchive)

            Dim lstFiles = My.Computer.FileSystem.GetFiles(m_strLoggerArchive)

            Dim intFileCounter As Integer = 1

            For Each file In lstFiles
                If file.Contains("Communication_") Then
                    intFileCounter += 1
                End If
            Next

            Do While My.Computer.FileSystem.FileExists(m_strLoggerArchive & "\Communication_" & intFileCounter & ".Log")
                intFileCounter += 1
            Loop

            ' The number starts at one more than the count of matching files and is raised until the
            ' name is free: with three archived logs the new one becomes Communication_4.Log. On any
            ' error the log stays where it is.
            objInfo.MoveTo(m_strLoggerArchive & "\Communication_" & intFileCounter & ".Log")

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
#End Region

#Region "Properties"
    ''' <summary>
    ''' A relative name resolves against the process's current directory until LoggerPath puts a
    ''' folder in front of it.
    ''' </summary>
    Public Property LoggerFileName As String = "Communication.log"
    Public Property m_strLoggerPath As String = My.Application.Info.DirectoryPath
    Public Property LoggerMaxSize As Integer = 5000000
    Private m_objTextEncoding As System.Text.Encoding = Encoding.Default
    ''' <summary>
    ''' Computed once from the initial m_strLoggerPath when the object is built, so setting
    ''' LoggerPath later does not move the archive folder.
    ''' </summary>
    Private m_strLoggerArchive As String = m_strLoggerPath & "\Archive"

    ''' <summary>
    ''' On the first set the value is joined to the default name exactly as given. On later sets a
    ''' missing trailing backslash is added first and the name is rebuilt from Communication.log, so
    ''' setting D:\Logs gives D:\Logs\Communication.log.
    ''' </summary>
    Public Property LoggerPath As String
        Get
            Return m_strLoggerPath
        End Get
        Set(value As String)
            If LoggerFileName = "Communication.log" Then
                LoggerFileName = value & LoggerFileName
            Else
                If value.LastIndexOf("\"c) <> value.Length - 1 Then
                    value &= "\"
                End If

                LoggerFileName = value & "Communication.log"
            End If

            m_strLoggerPath = value
        End Set
    End Property

#End Region

End Class
