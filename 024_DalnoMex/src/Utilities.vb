' Shared helpers that log through one cTeldaRo instance, lay out DataTables as text, and read
' language and main-screen parameter files. Logging follows an order: InitLogger builds a version
' string and creates LogObj, StartStopLogger switches it on or off, WriteLoggerFile and
' WriteErrorToFile build a bracketed line and pass it to LogObj, and CloseLogger drops the
' reference. StartStopLogger uses LogObj without a check, so InitLogger must have succeeded first,
' while both writers survive a missing logger. The table, CSV and language helpers work apart from
' the logger, though some report bad input through WriteErrorToFile. Shared lists and arrays at
' the end group controller types and map relay states to switch images.
#Region " Imports "

Imports System.Security
Imports System.Net.Sockets
Imports System.IO
Imports System.Threading
Imports System.Text
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.InteropServices

#End Region

#Region " Start of class Utilities"
Partial Public Class Utilities

    ''' <summary>
    ''' Passed to the cTeldaRo constructor in InitLogger as the log size limit.
    ''' </summary>
    Private Const MAX_LOG_FILE_SIZE As Long = 5000000
    ''' <summary>
    ''' Holds the path of the last offline file written by WriteOffLineFile and is rebuilt on every
    ''' call.
    ''' </summary>
    Private Shared OffLineFileName As String
    Private Shared LogObj As TeldaRo.cTeldaRo
    Private Shared mSearchedValue As Object
    ''' <summary>
    ''' When False, WriteLoggerFile drops every entry whose function name contains
    ''' SerialComm_PinChanged.
    ''' </summary>
    Public Shared show_serial_comm_event_handler_in_logger As Boolean

#Region " Cursors "

    ' public Declarations for Cursor functions
    Private Const IDC_APPSTARTING As UInt32 = 32650
    Private Const IDC_ARROW As UInt32 = 32512
    Private Const IDC_HAND As UInt32 = 32649
    Private Const IDC_CROSS As UInt32 = 32515
    Private Const IDC_HELP As UInt32 = 32651
    Private Const IDC_IBEAM As UInt32 = 32513
    Private Const IDC_NO As UInt32 = 32648
    Private Const IDC_SIZEALL As UInt32 = 32646
    Private Const IDC_SIZENESW As UInt32 = 32643
    Private Const IDC_SIZENS As UInt32 = 32645
    Private Const IDC_SIZENWSE As UInt32 = 32642
    Private Const IDC_SIZEWE As UInt32 = 32644
    Private Const IDC_UP As UInt32 = 32516
    Private Const IDC_WAIT As UInt32 = 32514
    Private Shared SavedCursor As Icon
    ''' <summary>
    ''' user32 SetSystemCursor swaps the system cursor with the given id, one of the IDC values
    ''' above, for the cursor behind the handle.
    ''' </summary>
    Private Declare Function SetSystemCursor Lib "user32.dll" ( _
    ByVal hCursor As System.IntPtr, ByVal id As Integer) As Boolean
    ''' <summary>
    ''' The ANSI LoadCursorFromFileA entry loads a cursor from a file and returns its handle, which
    ''' can then be passed to SetSystemCursor.
    ''' </summary>
    Private Declare Function LoadCursorFromFile Lib "user32.dll" Alias "LoadCursorFromFileA" ( _
    ByVal lpFileName As String) As System.IntPtr

#End Region

#Region " Init Log Code "

    ''' <summary>
    ''' Any failure is swallowed and leaves LogObj as Nothing, which WriteLoggerFile tolerates but
    ''' StartStopLogger does not.
    ''' </summary>
    Public Shared Sub InitLogger()
        Try
            Dim ver_str As String = String.Format("{0}.{1}.{2}", My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Application.Info.Version.Revision)

            ver_str = String.Format("{0:00}", My.Application.Info.Version.Major) & String.Format("{0:00}", My.Application.Info.Version.Minor) & String.Format("{0:00}", My.Application.Info.Version.Revision)
            ' Only this last assignment reaches the logger, as Major.MM.RR; version 3.4.7 gives
            ' "3.04.07".
            ver_str = String.Format("{0:0}", My.Application.Info.Version.Major) & "." & String.Format("{0:00}", My.Application.Info.Version.Minor) & "." & String.Format("{0:00}", My.Application.Info.Version.Revision)
            If My.Application.Info.Version.Build > 0 Then
                ' Build is turned into a string before formatting, so "00" has no effect: Build 5
                ' appends " Build 5", not " Build 05".
                ver_str += " Build " & String.Format("{0:00}", My.Application.Info.Version.Build.ToString)
            End If
            ' The log file is named after the product with a .Log extension, and LogsFolder with
            ' "Archive" appended is passed as the archive location.
            LogObj = New TeldaRo.cTeldaRo(My.Application.Info.ProductName & ".Log", LogsFolder, LogsFolder & "Archive", ver_str, MAX_LOG_FILE_SIZE)

        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region " Close logger object"

    ''' <summary>
    ''' Releases the logger reference, so later WriteLoggerFile calls write only to the debug output
    ''' until InitLogger runs again.
    ''' </summary>
    Public Shared Sub CloseLogger()
        LogObj = Nothing
    End Sub

#End Region

#Region " Start Stop Logger "

    Public Shared LoggerActive As Boolean = False
    ''' <summary>
    ''' Static initializers that read LogsFolder, so that value must be ready when the class is
    ''' first used.
    ''' </summary>
    Private Shared LoggerFileName As String = LogsFolder & My.Application.Info.ProductName & ".Log"
    Private Shared Archive As String = LogsFolder & "\Archive"
    Private Shared mSearchedValueParams As New List(Of Object)
    Public Shared Sub StartStopLogger(Optional ByVal start_stop As Boolean = True)
        ' The flag is set before the marker is written. The marker contains a run of asterisks, so
        ' WriteLoggerFile writes it unchanged, without the date header.
        LogObj.ActivateLogger = start_stop
        If start_stop Then
            Call WriteLoggerFile("", "", 0, 0, "************** START LOGGER (" & curr_time_mili_resolution() & ") **************")
        Else
            Call WriteLoggerFile("", "", 0, 0, "************** STOP LOGGER **************")
        End If

    End Sub

#End Region

#Region " Log application exit "
    ''' <summary>
    ''' Each banner is written with write_anyway True so it reaches the log even when the logger is
    ''' inactive. The asterisk runs make WriteLoggerFile skip its date header.
    ''' </summary>
    Public Shared Sub LogApplicationExit(ByVal ButtonOrMenu As String)
        Call WriteLoggerFile("", "", 0, 0, vbTab & "*************************************************************************************", 0, True)
        Call WriteLoggerFile("", "", 0, 0, vbTab & "********************   APPLICATION EXIT by:" & ButtonOrMenu.ToUpper & "(" & curr_time_mili_resolution() & ")  ********************", 0, True)
        Call WriteLoggerFile("", "", 0, 0, vbTab & "*************************************************************************************", 0, True)
    End Sub
#End Region

#Region " enable disable data update "

    Private Shared update_buffer_with_main_Screen_data As Boolean = True
    Private Shared keep_update_buffer_with_main_Screen_data As Boolean = True
    Private Shared History_cnt As UInt32 = 1
    ''' <summary>
    ''' Enabling sets both flags, but disabling clears only the keep flag and leaves
    ''' update_buffer_with_main_Screen_data as it was.
    ''' </summary>
    Public Shared Sub EnableDisableSavingMainScreenToBuffer(Optional ByVal enable_disable As Boolean = False)
        keep_update_buffer_with_main_Screen_data = enable_disable
        If enable_disable Then
            update_buffer_with_main_Screen_data = enable_disable
        End If
    End Sub

#End Region

#Region "write error to file"

    ''' <summary>
    ''' Kind of a logged comment, given to WriteErrorToFile in the place of the house number.
    ''' </summary>
    Public Enum CommentType As Byte
        _Error = 0
    End Enum

    ''' <summary>
    ''' Weight of a logged error, given to WriteErrorToFile in the place of the house number.
    ''' </summary>
    Public Enum ErrorLevel As Byte
        Minor = 0
    End Enum

    ''' <summary>
    ''' Each part is wrapped in a leading and a trailing comma, so adjacent parts give double
    ''' commas. Module "M" and function "F" give "[Date: …],[Module: M],,[Function: F],,[text],".
    ''' Zero or empty parts are left out.
    ''' </summary>
    Public Shared Sub WriteErrorToFile(Optional ByVal module_nm As String = "",
                                       Optional ByVal func_nm As String = "",
                                       Optional ByVal control_num As Byte = 0,
                                       Optional ByVal table_number As Integer = 0,
                                       Optional ByVal log_str As String = "",
                                       Optional ByVal attempt As Integer = 0,
                                       Optional ByVal ShowMiliSec As Boolean = False,
                                       Optional ByVal debugModule As String = "",
                                       Optional ByVal WriteToDebugModuleOnly As Boolean = False)

        Dim str As String = ""
        Dim mili_str As String = ""
        If ShowMiliSec Then
            ' Milliseconds are appended without padding, so 7 ms shows as ":7".
            mili_str = ":" & Now.Millisecond.ToString
        End If
        Try
            str = str & "[Date: " & My.Computer.Clock.LocalTime & mili_str & "]"
            If module_nm <> "" Then
                str = str & ",[Module: " & module_nm & "],"
            End If
            If func_nm <> "" Then
                str = str & ",[Function: " & func_nm & "],"
            End If
            If control_num > 0 Then
                str = str & ",[House: " & control_num & "],"
            End If
            If table_number > 0 Then
                str = str & ",[Table: " & table_number & "],"
            End If
            str = str & ",[" & log_str & "],"
            If attempt > 0 Then
                str = str & ",[Attempt: " & attempt & "],"
            End If
            ' Inside the Try, so a Nothing LogObj or a failing write is silently ignored.
            LogObj.WriteErrorToFile(str, debugModule, WriteToDebugModuleOnly)
        Catch ex As Exception
        Finally

        End Try

    End Sub

#End Region

#Region " Reset Log "

    ''' <summary>
    ''' Delegates to LogObj.ResetLogger and swallows any error, including a logger that was never
    ''' created.
    ''' </summary>
    Public Shared Sub ResetLog()
        Try
            LogObj.ResetLogger()
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region " Save Data For Mellemex "

    ''' <summary>
    ''' Copies EfficeincyDB.xml into the Archive_Mellemex folder as EfficeincyDB_N.xml, where N is
    ''' one more than the count of .xml files already there. With two files present the copy is
    ''' EfficeincyDB_3.xml. CopyFile does not overwrite, so if that name is already taken it throws,
    ''' and nothing here catches it.
    ''' </summary>
    Public Shared Sub SaveDataForMellemex()
        Dim dir As String = My.Application.Info.DirectoryPath & "\VelvonoNet_History\Archive_Mellemex"
        If Not My.Computer.FileSystem.DirectoryExists(dir) Then
            ' CreateDirectory also creates missing parent folders, so the VelvonoNet_History
            ' folder need not exist yet.
            My.Computer.FileSystem.CreateDirectory(dir)
        End If

        Dim tempDirInfo As New System.IO.DirectoryInfo(dir)
        Dim filesArr() As System.IO.FileInfo = tempDirInfo.GetFiles("*.xml")
        If File.Exists(My.Application.Info.DirectoryPath & "\VelvonoNet_History\EfficeincyDB.xml") Then
            My.Computer.FileSystem.CopyFile(My.Application.Info.DirectoryPath & "\VelvonoNet_History\EfficeincyDB.xml", dir & "\EfficeincyDB_" & (filesArr.Length + 1).ToString & ".xml")
        End If
    End Sub

#End Region

#Region "WriteLoggerFile"

    ''' <param name="write_anyway">Write into Log file even if the logger is
    ''' inactive (used to write the program start/stop events).</param>
    Public Shared Sub WriteLoggerFile(Optional ByVal module_nm As String = "",
                                       Optional ByVal func_nm As String = "",
                                       Optional ByVal control_num As Byte = 0,
                                       Optional ByVal table_number As Integer = 0,
                                       Optional ByVal log_str As String = "",
                                       Optional ByVal attempt As Integer = 0,
                                       Optional ByVal write_anyway As Boolean = False,
                                       Optional ByVal ShowMiliSec As Boolean = False,
                                       Optional ByVal debugModule As String = "",
                                       Optional ByVal WriteToDebugModuleOnly As Boolean = False,
                                       Optional ByVal EmphasisMsg As Boolean = False)

        ' Entries for table 2 are dropped, whether given as the number or as " table 2 " in the
        ' text. The surrounding spaces keep "table 21" from matching.
        If (table_number = &H2 Or log_str.ToLower.Contains(" table 2 ")) Then Return

        ' Same filter for table 121: &H79 is 121, the same number as in the text form.
        If (table_number = &H79 Or log_str.ToLower.Contains(" table 121 ")) Then Return

        If Not show_serial_comm_event_handler_in_logger Then
            If func_nm.Contains("SerialComm_PinChanged") Then
                Return
            End If
        End If
        ' Every normal entry starts with this tag.
        Dim str As String = "[INFO MSG:] "
        Dim mili_str As String = ""
        If ShowMiliSec Then
            mili_str = ":" & Now.Millisecond.ToString
        End If
        Try
            ' Text holding twenty or more asterisks in a row is taken as a banner and written as
            ' is, with no tag, date or other parts.
            If Not log_str.Contains("********************") Then
                str = str & "[Date: " & My.Computer.Clock.LocalTime & mili_str & "]"
                If module_nm <> "" Then
                    str = str & ",[Module: " & module_nm & "]"
                End If
                If func_nm <> "" Then
                    str = str & ",[Function: " & func_nm & "]"
                End If
                If control_num > 0 Then
                    str = str & ",[House: " & control_num & "]"
                End If
                If table_number > 0 Then
                    ' The enclosing check already excludes 0, so this always prints the number.
                    str += ",[Table: " & IIf(table_number = 0, "", table_number) & "]"
                End If
                str = str & ", " & log_str
                If attempt > 0 Then
                    str = str & ",[Attempt: " & attempt & "]"
                End If
            Else
                str = log_str
            End If

            If EmphasisMsg Then
                Dim msg As String = "**************************************************************************************"
                ' Puts the message between two asterisk lines, each line on its own CRLF and
                ' starting with a tab, and closes with a trailing CRLF.
                str = String.Format("{0}{1}{2}{0}{1}{3}{0}{1}{2}{0}", vbCrLf, vbTab, msg, str)
            End If


            ' With no logger the entry still goes to the debug output below, so nothing is lost
            ' while debugging.
            If Not LogObj Is Nothing Then
                LogObj.WriteLoggerFile(str, write_anyway, debugModule, WriteToDebugModuleOnly)
            End If
            System.Diagnostics.Debug.WriteLine(str)

        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "WriteOffLineFile"

    ''' <summary>
    ''' Appends one line to OfflineFolder &amp; "&lt;tbl_id&gt;_Data.txt"; tbl_id 7 gives
    ''' "7_Data.txt". AppendAllText creates the file if it is missing. IO errors are not caught
    ''' here.
    ''' </summary>
    Public Shared Sub WriteOffLineFile(ByVal str As String, ByVal tbl_id As Integer)
        OffLineFileName = ""
        OffLineFileName = OfflineFolder & CStr(tbl_id) & "_Data.txt"
        File.AppendAllText(OffLineFileName, str & vbCrLf)
    End Sub

#End Region

#Region " Str History DataTable functions "

    ''' <summary>
    ''' Builds a text grid in which every cell is the longest column name plus six characters wide.
    ''' Values are centred, and cells are joined by col_seperator. A line of "=" follows the header
    ''' and closes the table. tbl_str is overwritten, not appended to.
    ''' </summary>
    Public Shared Sub ConvertFastHistoryDBTableToString(ByVal tbl As DataTable, _
                                                        ByRef tbl_str As String, _
                                                        Optional ByVal col_seperator As Char = "|"c)
        Dim i As Integer
        Dim col_index As Integer
        Dim single_row_str As String = ""
        Dim single_row_str_for_delimeter_length As String = ""
        Dim spaces_for_col_name_start_length As Integer
        Dim spaces_for_col_name_end_length As Integer
        Dim start_spaces As String = ""
        Dim end_spaces As String = ""
        Dim str_for_delimeter_len As String = ""
        tbl_str = ""

        Dim longest_col_name_size As Short = CalcLongestColumnNameSize(tbl.Columns)
        ' Columns "Id" and "Temp" give a width of 10: "Id" gets 4+4 spaces and "Temp" gets 3+3.
        longest_col_name_size = longest_col_name_size + 6
        For col_index = 0 To tbl.Columns.Count - 1
            spaces_for_col_name_start_length = longest_col_name_size - tbl.Columns(col_index).ColumnName.Length
            GetStartAndEndColumnSpace(spaces_for_col_name_start_length, start_spaces, end_spaces)
            single_row_str_for_delimeter_length = start_spaces & tbl.Columns(col_index).ColumnName & end_spaces
            If single_row_str <> "" Then
                single_row_str = single_row_str & col_seperator
            End If
            single_row_str = single_row_str & single_row_str_for_delimeter_length
        Next
        tbl_str = tbl_str & single_row_str & vbCrLf
        single_row_str = ""

        ' The "=" line is as long as tbl_str at this point, which is the header plus its CRLF. The
        ' "Id"/"Temp" header is 21 characters, so the line has 23 "=" characters.
        For delimiter_index As Short = 0 To tbl_str.Length - 1
            single_row_str += "="
            str_for_delimeter_len += "="
        Next
        tbl_str = tbl_str & single_row_str & vbCrLf

        Dim j As Integer

        'if software reporets NULL pointer on DBNull, its because tbl.Rows(i)(col_index).ToString is Nothing. 
        'Thats happens when trying to reach the item located in Row i and cell col_index.
        For i = 0 To tbl.Rows.Count - 1
            'write each line data name
            single_row_str = ""

            For col_index = 0 To tbl.Columns.Count - 1
                ' DBNull and empty values both become a blank cell of full width, keeping the
                ' columns aligned.
                If tbl.Rows(i)(col_index) Is DBNull.Value Then
                    single_row_str_for_delimeter_length = ""
                    For j = 1 To longest_col_name_size
                        single_row_str_for_delimeter_length += " "
                    Next

                Else
                    If tbl.Rows(i)(col_index).ToString <> "" Then
                        'calculate the cell length

                        spaces_for_col_name_start_length = longest_col_name_size - tbl.Rows(i)(col_index).ToString.Length
                        start_spaces = ""
                        end_spaces = ""
                        ' Fewer than six spare spaces means the value is longer than the longest
                        ' column name. It is cut to that length and padded with three spaces each
                        ' side: with width 10, "123456" becomes "   1234   ".
                        If spaces_for_col_name_start_length < 6 Then
                            single_row_str_for_delimeter_length = "   " & tbl.Rows(i)(col_index).ToString.Substring(0, longest_col_name_size - 6) & "   "
                        Else
                            'Calculate the cell start and end space amount
                            GetStartAndEndColumnSpace(spaces_for_col_name_start_length, start_spaces, end_spaces)
                            single_row_str_for_delimeter_length = start_spaces & tbl.Rows(i)(col_index).ToString & end_spaces
                        End If

                    Else
                        'if the cell has nothing in it, fill it with spaces according to "longest_col_name_size"
                        single_row_str_for_delimeter_length = ""
                        For j = 1 To longest_col_name_size
                            single_row_str_for_delimeter_length += " "
                        Next

                    End If

                End If


                If single_row_str <> "" Then
                    single_row_str = single_row_str & col_seperator
                End If
                single_row_str = single_row_str & single_row_str_for_delimeter_length

            Next
            tbl_str = tbl_str & single_row_str & vbCrLf
        Next
        ' The closing line reuses the "=" run built for the header, followed by a blank line.
        tbl_str = tbl_str & str_for_delimeter_len & vbCrLf & vbCrLf

    End Sub

    ''' <summary>
    ''' Calculates how much spaces are needed in order to gain a beatifull extanded frame for the column names
    ''' </summary>
    ''' <param name="TotalSpaceLength">Describes how many spaces needed in a cell</param>
    Public Shared Sub GetStartAndEndColumnSpace(ByVal TotalSpaceLength As Integer, _
                                                ByRef start_spaces As String, _
                                                ByRef end_spaces As String)
        Dim i As Integer
        start_spaces = ""
        end_spaces = ""
        If TotalSpaceLength Mod 2 = 0 Then
            For i = 1 To TotalSpaceLength / 2
                start_spaces += " "
                end_spaces += " "
            Next

        Else
            For i = 1 To Fix(TotalSpaceLength / 2)
                start_spaces += " "
                end_spaces += " "
            Next
            start_spaces += " "
        End If

    End Sub

    ''' <summary>
    ''' calculate the longest column name size in a specific table
    ''' </summary>
    ''' <returns>The length of the longest column</returns>
    Private Shared Function CalcLongestColumnNameSize(ByVal Cols As DataColumnCollection) As Integer
        ' Returns 0 for a table with no columns, which makes every cell six characters wide.
        Dim i As Integer
        Dim max_col_name As Short = 0
        For i = 0 To Cols.Count - 1
            If Cols(i).ColumnName.Length > max_col_name Then
                max_col_name = Cols(i).ColumnName.Length
            End If
        Next

        Return max_col_name
    End Function

#End Region

#Region "RemoveCSVAddedQuotationMarks"

    ''' <summary>
    ''' Only fields that contain a comma lose their quote characters. Trim removes every leading and
    ''' trailing quote, so "\"a,b\"" becomes "a,b", while a quoted field with no comma stays
    ''' unchanged.
    ''' </summary>
    Public Shared Sub RemoveCSVAddedQuotationMarks(ByRef fields() As String)
        ' Checking all fields first skips the loop when no field has a comma.
        If fields.Any(Function(line) line.Contains((Utilities.SIGN_COMMA))) Then
            For i = 0 To fields.Length - 1
                If fields(i).Contains((Utilities.SIGN_COMMA)) Then
                    fields(i) = fields(i).Trim(Utilities.SIGN_QUOTEMARK)
                End If
            Next
        End If
    End Sub

#End Region

#Region "loading_international_file"

    ''' <summary>
    ''' Reads a tab-separated file in which column 0 is the key and index_lng, as an integer, picks
    ''' the translation column. Each item holds the key, column 1 and the chosen column. A missing
    ''' file shows an error box and returns an empty collection.
    ''' </summary>
    Public Shared Function Load_International_Msg(ByVal index_lng As Lang, ByVal file_path As String) As LanguageCollection
        Dim tab_line() As String
        Dim files_exists As Boolean
        Dim my_controller_language As ControllerLanguage
        Dim my_language_collection As New LanguageCollection(index_lng)

        files_exists = My.Computer.FileSystem.FileExists(file_path)
        If files_exists Then
            Dim read_lng_Lines As List(Of String) = File.ReadAllLines(file_path).ToList
            For Each line In read_lng_Lines
                Try
                    tab_line = line.Split(vbTab)
                    my_controller_language = New ControllerLanguage(index_lng)

                    my_controller_language.key = tab_line(0)
                    my_controller_language.KeyLanguagesStr.Add(tab_line(0))
                    my_controller_language.KeyLanguagesStr.Add(tab_line(1))
                    ' A line with fewer columns than index_lng needs throws here. The outer Catch
                    ' logs it, and the line is skipped.
                    my_controller_language.KeyLanguagesStr.Add(tab_line(index_lng))

                    Try
                        ' The key doubles as the collection key. If Add fails, the failure is
                        ' logged as a duplicate, and the entry added first is kept.
                        my_language_collection.Add(my_controller_language, tab_line(0))
                    Catch ex As Exception
                        WriteErrorToFile("Utilities", "Load_International_Msg", 0, 0, "Duplicate key value(" & tab_line(0) & ") found in language File")
                    End Try
                Catch ex As Exception
                    WriteErrorToFile("Utilities", "Load_International_Msg", 0, 0, ex.ToString)
                End Try
            Next
        Else
            MessageBox.Show("Could not find a language file", My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

        Return my_language_collection
    End Function


#End Region

#Region "Monitor Main Screen File"

    ''' <summary>
    ''' Reads the parameter rows that sit between a MainScreenStart row and a MainScreenEnd row.
    ''' Each row's key and name go into ParameterDefinition with a running grid index. The object is
    ''' then added to ListOfParametersDefinition and its name to ListOfParametersNames. The file is
    ''' read once to find the encoding, once to find the delimiter, and once for the data.
    ''' </summary>
    Public Shared Sub LoadControllerMainScreenParameterFromCSVFile(ByVal file_path As String, _
                                                                   ByRef ListOfParametersDefinition As List(Of Object), _
                                                                   ByVal ParameterDefinition As MainScreenParameterExtendDefinition, _
                                                                   ByRef ListOfParametersNames As List(Of String))
        Dim files_exists As Boolean
        Dim main_screen_parameters_found As Boolean = False
        Dim currLineIndex As Integer = 0

        Dim delimiters As String = ","

        Dim enc As Text.Encoding = System.Text.Encoding.Default

        ' Opening throws if the file is missing, so the FileExists check below only runs for an
        ' existing file.
        Dim file = New System.IO.FileStream(file_path, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
        Dim fields As String()
        If (file.CanSeek) Then
            Dim bom As Byte() = New Byte(4) {}
            file.Read(bom, 0, 4)
            ' Any of the listed byte-order marks selects Encoding.Unicode; anything else falls
            ' back to the system default.
            If (((bom(0) = &HEF And bom(1) = &HBB And bom(2) = &HBF) _
                        Or (bom(0) = &HFF And bom(1) = &HFE)) _
                        Or (bom(0) = &HFE And bom(1) = &HFF)) _
                        Or (bom(0) = 0 And bom(1) = 0 And bom(2) = &HFE And bom(3) = &HFF) Then
                enc = System.Text.Encoding.Unicode
            Else
                enc = System.Text.Encoding.Default
            End If
        End If
        file.Close()

        Using csvTextFieldParser As New FileIO.TextFieldParser(file_path, enc)
            csvTextFieldParser.SetDelimiters(delimiters)
            fields = csvTextFieldParser.ReadFields

            ' A first record with one field means no comma was found, so tab is tried instead.
            If fields.Length = 1 Then
                delimiters = vbTab
            End If
        End Using

        files_exists = My.Computer.FileSystem.FileExists(file_path)
        If files_exists Then
            Using MyReader = New FileIO.TextFieldParser(file_path, enc)
                MyReader.SetDelimiters(delimiters)
                ' The first record is consumed here and never treated as data.
                fields = MyReader.ReadFields

                If fields.Length = 1 Then
                    ' The chosen delimiter still gives one field, so the data rows are not read.
                    MessageBox.Show("There is a delimiter problem in the file")
                Else
                    While Not MyReader.EndOfData
                        Try
                            fields = MyReader.ReadFields
                            If fields(0) = "MainScreenEnd" Then
                                ' Returning inside the Using still disposes the parser.
                                Return
                            End If
                            ' The flag is tested before the MainScreenStart check below, so the
                            ' marker row itself is never added as a parameter.
                            If main_screen_parameters_found Then
                                ' If the key does not convert or column 1 is missing, the row is
                                ' skipped by the empty Catch and currLineIndex does not advance.
                                ParameterDefinition.Key = CType(fields(0), MainScreenParametersKeys)
                                ParameterDefinition.Name = fields(1)
                                ParameterDefinition.DisplayStatus = True
                                ParameterDefinition.IndexInGrid = currLineIndex
                                currLineIndex += 1
                                ' The same ParameterDefinition instance is filled and added on
                                ' every row.
                                ListOfParametersDefinition.Add(ParameterDefinition)
                                ListOfParametersNames.Add(ParameterDefinition.Name)
                            End If
                            If fields(0) = "MainScreenStart" Then
                                main_screen_parameters_found = True
                            End If
                        Catch ex As Exception

                        End Try
                    End While
                End If
            End Using

        Else

        End If

    End Sub

    ''' <summary>
    ''' Reads the first four bytes and so moves the stream position past them. Returns Unicode when
    ''' a listed mark matches, else Nothing, so the caller must supply its own default.
    ''' </summary>
    Private Shared Function SetFileEncoding(ByVal file As FileStream) As Text.Encoding

        Dim enc As Text.Encoding = Nothing

        Dim bom As Byte() = New Byte(4) {}
        file.Read(bom, 0, 4)
        If (((bom(0) = &HEF And bom(1) = &HBB And bom(2) = &HBF) _
                        Or (bom(0) = &HFF And bom(1) = &HFE)) _
                        Or (bom(0) = &HFE And bom(1) = &HFF)) _
                        Or (bom(0) = 0 And bom(1) = 0 And bom(2) = &HFE And bom(3) = &HFF) Then
            enc = System.Text.Encoding.Unicode
        End If

        Return enc
    End Function

#End Region

#Region " Check Availability Of Record "

    'This function aims to indicate whether there is a required parameter in the lines collection
    'it also returns the line number in which it appears.
    Public Shared Function SearchStringInLines(ByVal SearchedString As String,
                                               ByVal Lines As List(Of String),
                                               Optional ByVal SearchTheWholeString As Boolean = False) As Integer

        Dim str As String
        ' Stays -1 when no line matches or when an exception is logged.
        Dim line_index As Integer = -1
        Try
            If SearchTheWholeString Then
                ' FirstOrDefault gives Nothing when nothing matches, and IndexOf(Nothing) then
                ' gives -1. A Nothing line or a Nothing search string makes Contains throw, which
                ' the Catch logs.
                str = Lines.FirstOrDefault(Function(line) line = SearchedString)
            Else
                str = Lines.FirstOrDefault(Function(line) line.Contains(SearchedString))
            End If
            ' FirstOrDefault returns the first matching line, so IndexOf finds that same position
            ' even when later lines are equal to it.
            line_index = Lines.IndexOf(str)
        Catch ex As Exception
            WriteErrorToFile("Utilities", "SearchStringInLines", 0, 0, ex.ToString)
        End Try

        Return line_index
    End Function

#End Region


#Region " Choose representive languages "

    ''' <summary>
    ''' Result is cleared and refilled with one list per tab-separated line, holding that line's
    ''' columns from lang_index to the end.
    ''' </summary>
    Public Shared Sub GetLangaugeStringForDevices(ByVal LangauesLine As List(Of String), _
         ByRef Result As List(Of List(Of String)), Optional ByVal IncludeKeyAndEnglish As Boolean = False)

        Dim lang_index As Short = 2
        If IncludeKeyAndEnglish Then
            ' Starting at 0 also brings in column 0, the key, and column 1; this is the "key and
            ' English" case.
            lang_index = 0
        End If
        Result.Clear()
        For Each line In LangauesLine
            Dim ControllerLanguages As New List(Of String)
            Dim lang_languages() As String = line.Split(vbTab)
            ' The upper bound is the count of distinct Lang values (aliases counted once), inclusive. With 5 members, each
            ' line needs columns 0 to 5, giving 4 strings from column 2 or 6 from column 0. A
            ' shorter line throws, and nothing here catches it.
            For j = lang_index To [Enum].GetValues(GetType(Lang)).Cast(Of Lang).Distinct.Count
                ControllerLanguages.Add(lang_languages(j))
            Next
            Result.Add(ControllerLanguages)
        Next


    End Sub


#End Region


    ''' <summary>
    ''' Public shared state read and set by other parts of the class.
    ''' </summary>
    Public Shared InDemoMode As Boolean = False

    Public Shared DEMO_Data As New DataSet
    Private Shared VersionPartIndex As Byte() = {0, 2, 4}

    Public Shared ALL_PLATINUMS As New List(Of ControllerType) From {ControllerType.PLATINUM_PLUS, ControllerType.PLATINUM_PRO, ControllerType.PLATINUM_PIGS, _
                                                                    ControllerType.PLATINUM_PLUS_LAYERS_PRECISION, ControllerType.PLATINUM_PLUS_PRO_LAYER_PRECISION, _
                                                                    ControllerType.PLATINUM_PLUS_BREEDER_PRECISION, ControllerType.PLATINUM_PLUS_BREEDER_STANDARD, _
                                                                    ControllerType.PLATINUM_PLUS_BROILER_PRECISION, ControllerType.PLATINUM_PLUS_BROILER_STANDARD}

    Public Shared ALL_PP_BROILER As New List(Of ControllerType) From {ControllerType.PLATINUM_PLUS, ControllerType.PLATINUM_PRO, _
                                                                     ControllerType.PLATINUM_PLUS_LAYERS_PRECISION, ControllerType.PLATINUM_PLUS_PRO_LAYER_PRECISION, _
                                                                     ControllerType.PLATINUM_PLUS_BROILER_PRECISION, ControllerType.PLATINUM_PLUS_BROILER_STANDARD}


    Public Shared ALL_PP_BREEDER As New List(Of ControllerType) From {ControllerType.PLATINUM_PLUS_BREEDER_PRECISION, ControllerType.PLATINUM_PLUS_BREEDER_STANDARD}

    Public Shared ALL_AC As New LinkedList(Of ControllerType) From {ControllerType.AC2000_BREEDER, ControllerType.AC2000_BREEDER, ControllerType.AC2000_BROILER, ControllerType.AC2000_HP_BROILER, ControllerType.AC2000_PLUS_BREEDER, _
                                                                   ControllerType.AC2000_PLUS_PIG, ControllerType.AC2000_PIG, ControllerType.AC2000_PLUS_BROILER}

    ''' <summary>
    ''' A fixed value kept for IO readings; it is a shared field, not a constant, so it can be
    ''' changed at run time.
    ''' </summary>
    Public Shared NOT_CONNECTED_IO As Integer = &HFFFF00

    ''' <summary>
    ''' 60000 milliseconds; like the other shared fields here it is writable, not a constant.
    ''' </summary>
    Public Shared ONE_MINUTE_IN_MILI_SEC As Integer = 1000 * 60 'one minute in mili seconds

    Public Shared ONE_MINUTE_IN_SEC As Integer = 60

    ''' <summary>
    ''' Used by RemoveCSVAddedQuotationMarks as the character to trim and the character to test for.
    ''' </summary>
    Public Shared SIGN_QUOTEMARK As Char = """"c
    Public Shared SIGN_COMMA As Char = ","c

    Private Shared syncLockObj As New Object

    'The variable points at the image switch status starting at the higher switch position. The higher switch is connected to the AC unit. the lower one is connected to the fans.
    'The additional dimention points at the Raw AC switch value received from IO board, while the third one indicates fan status. 
    Public Shared RelaySwitchStateConvertor As RELAY_SWITCH_IMG_POSITION(,) = {{RELAY_SWITCH_IMG_POSITION.SwitchDown, RELAY_SWITCH_IMG_POSITION.SwitchDown}, {RELAY_SWITCH_IMG_POSITION.SwitchCenter, RELAY_SWITCH_IMG_POSITION.SwitchUp}}
    ''' <summary>
    ''' Same layout as the table above, but with first index 1 the second index gives SwitchUp for 0
    ''' and SwitchCenter for 1.
    ''' </summary>
    Public Shared RelaySwitchStateEmergencyConvertor As RELAY_SWITCH_IMG_POSITION(,) = {{RELAY_SWITCH_IMG_POSITION.SwitchDown, RELAY_SWITCH_IMG_POSITION.SwitchDown}, {RELAY_SWITCH_IMG_POSITION.SwitchUp, RELAY_SWITCH_IMG_POSITION.SwitchCenter}}
    ''' <summary>
    ''' Indexes 0 and 1 give SwitchUp, and indexes 2 and 3 give SwitchDown.
    ''' </summary>
    Public Shared RelayWinchOddSwitchStateConvertor As RELAY_SWITCH_IMG_POSITION() = {RELAY_SWITCH_IMG_POSITION.SwitchUp, RELAY_SWITCH_IMG_POSITION.SwitchUp, RELAY_SWITCH_IMG_POSITION.SwitchDown, RELAY_SWITCH_IMG_POSITION.SwitchDown}

    ''' <summary>
    ''' Holds the same four values as the odd-winch array, so odd and even winches show the same
    ''' image for each index.
    ''' </summary>
    Public Shared RelayWinchEvenSwitchStateConvertor As RELAY_SWITCH_IMG_POSITION() = {RELAY_SWITCH_IMG_POSITION.SwitchUp, RELAY_SWITCH_IMG_POSITION.SwitchUp, RELAY_SWITCH_IMG_POSITION.SwitchDown, RELAY_SWITCH_IMG_POSITION.SwitchDown}


End Class
#End Region
