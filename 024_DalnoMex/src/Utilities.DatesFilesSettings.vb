' Turns a collection interval into milliseconds, seconds, hours or a future time, and packs or
' unpacks dates in 16-bit day, month and year fields, with the year counted from 2000 or, in the
' DOS variants, from 1980. Byte helpers switch between signed and unsigned readings, hex text and
' zero-terminated text. The move, copy, delete and create-folder helpers act on files and folders
' and log failures through WriteErrorToFile. The XML helpers share one setting-file layout:
' CreateControllerSettingXMLFile makes the root, AddControllerToSettingFile adds Controller
' elements in a fixed attribute order, and the loading and listing methods read those attributes
' back by position, so that order must stay in step.
Imports System.IO
Imports System.Security
Imports System.Xml


Partial Public Class Utilities


    ''' <summary>
    ''' Turns a collection interval into milliseconds, seconds, hours or a DateTime lying that
    ''' interval after a chosen reference time. The first Select fixes the interval in seconds and
    ''' in hours, and the second Select only picks the unit, so both values must agree for each
    ''' interval.
    ''' </summary>
    Public Shared Function ConvertCollectTimeResulotion(TimeIntervals As COLLECT_RESULOTION, returnFormat As COLLECT_RESULOTION_TIME_FORMAT,
                                                  referenceTime As REFERENCE_TIME, Optional selectTime As DateTime = Nothing,
                                                  Optional ReturnValueAsDate As Boolean = False) As Object
        ' Starts at the seconds in one minute; every case multiplies it by the interval's length
        ' in minutes, e.g. Four_Hours gives 60 * 240 = 14400 seconds.
        Dim time_in_sec As Integer = 60
        ' Holds the same interval in hours, written out as constants, so One_Minute is 1/60 and
        ' Ten_Minutes is 1/6; InHour returns it as a Single.
        Dim time_in_hours As Single


        Dim time_in_time As DateTime = Now
        Dim ret_val As Object = 0

        Select Case TimeIntervals
            Case COLLECT_RESULOTION.One_Minute
                time_in_sec = time_in_sec * 1
                time_in_hours = 0.01666666666666667
            Case COLLECT_RESULOTION.Five_Minutes
                time_in_sec = time_in_sec * 5
                time_in_hours = 0.08333333333333333
            Case COLLECT_RESULOTION.Ten_Minutes
                time_in_sec = time_in_sec * 10
                time_in_hours = 0.16666666666666666
            Case COLLECT_RESULOTION.Fifteen_Minutes
                time_in_sec = time_in_sec * 15
                time_in_hours = 0.25
            Case COLLECT_RESULOTION.Thirty_Minutes
                time_in_sec = time_in_sec * 30
                time_in_hours = 0.5
            Case COLLECT_RESULOTION.One_Hour
                time_in_sec = time_in_sec * 60
                time_in_hours = 1
            Case COLLECT_RESULOTION.Two_Hours
                time_in_sec = time_in_sec * 120
                time_in_hours = 2
            Case COLLECT_RESULOTION.Four_Hours
                time_in_sec = time_in_sec * 240
                time_in_hours = 4
            Case COLLECT_RESULOTION.Eight_Hours
                time_in_sec = time_in_sec * 480
                time_in_hours = 8
            Case COLLECT_RESULOTION.Ten_Hours
                time_in_sec = time_in_sec * 600
                time_in_hours = 10
            Case COLLECT_RESULOTION.Twelve_Hours
                time_in_sec = time_in_sec * 720
                time_in_hours = 12
            Case COLLECT_RESULOTION.OnceADay
                time_in_sec = time_in_sec * 1440
                time_in_hours = 24
            ' Any value not listed is treated as one day, the same as OnceADay.
            Case Else
                time_in_sec = time_in_sec * 1440
                time_in_hours = 24
        End Select

        ' Example: Fifteen_Minutes is 900 seconds, so InMiliSecoconds gives 900000, InSecoconds
        ' 900 and InHour 0.25; a format not listed leaves ret_val at 0.
        Select Case returnFormat
            Case COLLECT_RESULOTION_TIME_FORMAT.InMiliSecoconds
                ret_val = time_in_sec * 1000
            Case COLLECT_RESULOTION_TIME_FORMAT.InSecoconds
                ret_val = time_in_sec
            Case COLLECT_RESULOTION_TIME_FORMAT.InHour
                ret_val = time_in_hours
            Case COLLECT_RESULOTION_TIME_FORMAT.InTime
                Select Case referenceTime
                    Case REFERENCE_TIME.Customize
                        ret_val = Nothing
                        ' selectTime is a DateTime value, so IsNothing reports False even when the
                        ' argument is omitted; an omitted selectTime is then 1 January 0001 and
                        ' the result is that date plus the interval.
                        If IsNothing(selectTime) = False Then ret_val = DateAdd(DateInterval.Second, time_in_sec, selectTime)
                    Case REFERENCE_TIME.Midnight
                        ' Midnight and Noon anchor on today's date, e.g. Fifteen_Minutes with Noon
                        ' gives today at 12:15:00; a reference time not listed leaves ret_val at
                        ' 0.
                        ret_val = DateAdd(DateInterval.Second, time_in_sec, New Date(Now.Year, Now.Month, Now.Day, 0, 0, 0))
                    Case REFERENCE_TIME.Noon
                        ret_val = DateAdd(DateInterval.Second, time_in_sec, New Date(Now.Year, Now.Month, Now.Day, 12, 0, 0))
                    Case REFERENCE_TIME.Now
                        ret_val = DateAdd(DateInterval.Second, time_in_sec, Now)
                    Case REFERENCE_TIME.JAN1_2000
                        ret_val = DateAdd(DateInterval.Second, time_in_sec, New Date(2000, 1, 1, 0, 0, 0))
                End Select

        End Select
        ' With ReturnValueAsDate = True, a non-InTime result is the interval added to Now,
        ' whatever its unit. By default the number itself is returned.
        If returnFormat <> COLLECT_RESULOTION_TIME_FORMAT.InTime And ReturnValueAsDate = True Then ret_val = DateAdd(DateInterval.Second, time_in_sec, Now)
        ' The result is boxed: an Integer for the first two formats, a Single for InHour, and a
        ' Date for InTime or whenever ReturnValueAsDate turns the number into a time.
        Return ret_val
    End Function

    ''' <summary>
    ''' Unpacks a 16-bit date laid out as seven year bits, four month bits and five day bits, with
    ''' the year counted from 2000; it is the bit-level inverse of Convert_Date_To_Unsign. A day of
    ''' 0, a month of 0 or above 12, or a day past the month's end makes the Date constructor throw.
    ''' </summary>
    Public Shared Function FromIntToDate(ByRef Num As Short) As Date

        Dim date_day As Short = Num And (31)                  ' בדיקת ימים
        Dim date_month As Short = (Num >> 5) And (15) ' בדיקת חודשים
        ' Shifting a negative Short keeps the sign bits, but the mask leaves only the seven year
        ' bits, so a set top bit just means a year field of 64 or more.
        Dim date_year As Short = (Num >> 9) And (127) ' בדיקת שנים

        date_year += 2000
        Dim ret_dae As New Date(date_year, date_month, date_day)

        Return ret_dae


    End Function
    ''' <summary>
    ''' Convert from 2 Unsign Bytes Format of DATE in a cell to DATE
    ''' 
    ''' Unsign Bytes Format  ->  Y Y Y Y Y Y Y M M M M D D D D D 
    ''' 
    ''' When :
    ''' 		YYYYYY - Year (Offset from DOS year 0 to 7Fh) - ((Offset from REAL year 2000 to 0  ---> DOS year 20 to (127 + 20 )))
    '''         MMMM - Month (1 to 12)
    '''         DDDDD - Day of month (1 to 31)
    ''' </summary>
    ''' <param name="Num"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function FromIntToDate_DosFormat(ByRef Num As Short) As Date

        Dim date_day As Short = Num And &H1F                  ' בדיקת ימים
        Dim date_month As Short = (Num >> 5) And &HF ' בדיקת חודשים
        Dim date_year As Short = (Num >> 9) And &H7F ' בדיקת שנים

        ' Subtracting 20 and adding 2000 means a year field counts from 1980: a field of 44 gives
        ' 2024, and fields below 20 give years before 2000.
        date_year -= 20
        date_year += 2000
        Dim ret_dae As Date = New Date(date_year, date_month, date_day)

        ' The date goes out as short-date text in the current culture and is parsed back with
        ' CDate, so only the calendar day is kept.
        Return CDate(ret_dae.ToShortDateString)


    End Function

    Public Shared Function Convert_UShort_To_Date(ByRef Sign_Data As UInt16) As Date
        ' For 12389: Mult_512 = 24, Var_Month = 3, Var_Year = 12389 Mod 32 = 5, the day: 5 March
        ' 2024, the inverse of Convert_Date_To_Unsign, whatever the culture's date order.
        Dim Mult_512 As Object = Fix(Sign_Data / 512)
        ' Taking 512 * Mult_512 away leaves the low nine bits; dividing by 32 and truncating keeps
        ' the four month bits.
        Dim Var_Month As Object = Fix((Sign_Data - (512 * Mult_512)) / 32)
        ' Var_Year gets the low five bits, which hold the day of the month.
        Dim Var_Year As Byte = Sign_Data Mod 32
        Return New Date(2000 + Mult_512, Var_Month, Var_Year)
    End Function

    ''' <summary>
    ''' Packs a date as (Year - 2000) * 512 + Month * 32 + Day, matching FromIntToDate and
    ''' Convert_UShort_To_Date. Only years 2000 to 2063 fit the Int16 result; later years overflow
    ''' the conversion and earlier years give a negative year part.
    ''' </summary>
    Public Shared Function Convert_Date_To_Unsign(ByRef Sign_Data As Date) As Int16

        Dim Date_Unsign As Integer = (Sign_Data.Year - 2000) * 512
        Dim Month_Unsign As Integer = Sign_Data.Month * 32
        Dim Day_Unsign As Integer = Sign_Data.Day
        Month_Unsign = Sign_Data.Month * 32
        Day_Unsign = Sign_Data.Day
        Return (Date_Unsign + Month_Unsign + Day_Unsign)

    End Function
    Public Shared Function Convert_Date_To_DOS(ByRef Sign_Data As Date) As Int16

        ' Adding 20 makes the year field count from 1980, the reverse of FromIntToDate_DosFormat;
        ' 5 March 2024 packs as 44 * 512 + 3 * 32 + 5 = 22629. The Int16 result holds years up to
        ' 2043.
        Dim Dos_Format As Integer = ((Sign_Data.Year - 2000 + 20) << 9)
        Dim Month_Unsign As Integer = (Sign_Data.Month << 5)
        Dim Day_Unsign As Integer = Sign_Data.Day
        Return (Dos_Format + Month_Unsign + Day_Unsign)

    End Function
    ''' <summary>
    ''' Reads a byte as a signed value: 129 to 255 become -127 to -1 (e.g. 200 gives -56), while 1
    ''' to 128 come back unchanged; zero leaves through Exit Function, whose default Int16 result is
    ''' 0.
    ''' </summary>
    Public Shared Function UnSign_to_Sign_Byte(ByRef Sign As Byte) As Int16
        If Sign = 0 Then
            Exit Function
        Else
            Dim plus_256 As Integer = 256

            If Sign > 128 Then
                Return Sign - plus_256

            Else
                Return Sign
            End If
        End If

    End Function
    ''' <summary>
    ''' Maps a negative value to its unsigned byte form by adding 256, e.g. -56 gives 200; zero and
    ''' positive values pass through, so inputs above 255 are not reduced.
    ''' </summary>
    Public Shared Function Sign_to_Unsign_Byte(ByRef Sign As Int16) As Integer
        Dim magnitude As Int16
        Dim plus_256 As Integer = 256
        If Sign < 0 Then
            magnitude = Math.Abs(Sign)

            Return plus_256 - magnitude
        Else
            Return Sign

        End If
    End Function
    ''' <summary>
    ''' Works like Sign_to_Unsign_Byte over 16 bits: -1 gives 65536 - 1 = 65535, and non-negative
    ''' values pass through.
    ''' </summary>
    Public Shared Function Sign_to_Unsign_Int(ByRef Sign As Int16) As Integer
        Dim magnitude As Int16
        Dim plus_65536 As Integer = 256 * 256
        If Sign < 0 Then
            magnitude = Math.Abs(Sign)

            Return plus_65536 - magnitude
        Else
            Return Sign

        End If
    End Function


    ''' <summary>
    ''' Parses a string of hex pairs into bytes, e.g. "0AFF" gives {10, 255}. Each pair goes to
    ''' CByte as an &amp;H literal, so a non-hex character throws. An odd trailing character is
    ''' skipped, and a string shorter than two characters returns the initial one-element array
    ''' holding 0.
    ''' </summary>
    Public Shared Function HexToBytes(ByVal hex_str As String) As Byte()

        ' Allocate space for the result.
        Dim ReturnBytes(0) As Byte

        Dim i_byte As Integer = 0

        ' Process the input string byte by byte.
        For i As Integer = 0 To hex_str.Length - 2 Step 2
            ' Expand the result array.
            ReDim Preserve ReturnBytes(i_byte)
            ReturnBytes(i_byte) = CByte("&H" & hex_str(i) & hex_str(i + 1))
            i_byte += 1
        Next i

        Return ReturnBytes
    End Function

    ''' <summary>
    ''' Writes each byte as two upper-case hex digits, padding single digits with a leading zero, so
    ''' {10, 255} becomes "0AFF", which HexToBytes turns back; an empty array gives an empty string.
    ''' </summary>
    Public Shared Function BytesToHex(ByVal bytes_array() As Byte) As String
        Dim ReturnHexStr As String = ""
        Dim ByteHexStr As String

        For i_idx As Integer = 0 To bytes_array.Length - 1
            ByteHexStr = Hex(bytes_array(i_idx))
            If Len(ByteHexStr) = 1 Then ByteHexStr = "0" & ByteHexStr
            ReturnHexStr &= ByteHexStr
        Next i_idx

        Return ReturnHexStr
    End Function
    ''' <summary>
    ''' Builds the same text as the BytesToHex function but hands it, with tbl_command, to
    ''' WriteOffLineFile instead of returning it.
    ''' </summary>
    Public Shared Sub BytesToHex(ByVal bytes_array() As Byte, tbl_command As Int32)
        Dim ReturnHexStr As String = ""
        Dim ByteHexStr As String

        For i_idx As Integer = 0 To bytes_array.Length - 1
            ByteHexStr = Hex(bytes_array(i_idx))
            If Len(ByteHexStr) = 1 Then ByteHexStr = "0" & ByteHexStr
            ReturnHexStr &= ByteHexStr
        Next i_idx

        WriteOffLineFile(ReturnHexStr, tbl_command)
    End Sub


    ''' <summary>
    ''' Reads a zero-terminated byte buffer as text: bytes are taken up to the first 0, each
    ''' converted with Chr, and the result trimmed, so {65, 66, 32, 0, 67} gives "AB". Chr maps
    ''' bytes above 127 through the current ANSI code page.
    ''' </summary>
    Public Shared Function CharsArrayToString(ByVal arr() As Byte) As String
        Dim ReturnBytes As String = ""


        For i_idx As Integer = 0 To arr.Length - 1
            If arr(i_idx) = 0 Then Exit For
            ReturnBytes &= Chr(arr(i_idx))
        Next i_idx

        Return (ReturnBytes.Trim)
    End Function


    ''' <summary>
    ''' move the file type from source folder to destination folder
    ''' </summary>
    ''' <param name="srcDirectory">Source file</param>
    ''' <param name="destDirectory">Destination Folder</param>
    ''' <param name="fileType">File Types to copy</param>
    ''' <param name="searchType">Search type : FileIO.SearchOption.SearchTopLevelOnly or FileIO.SearchOption.SearchAllSubDirectories</param>
    ''' <remarks></remarks>
    Public Shared Sub MoveFiles(ByVal srcDirectory As String, ByVal destDirectory As String, ByVal fileType As String, searchType As FileIO.SearchOption)
        Try
            ' GetFiles matches fileType as a wildcard pattern; with SearchAllSubDirectories, files
            ' from every subfolder land directly in destDirectory.
            For Each foundFile As String In My.Computer.FileSystem.GetFiles(srcDirectory, searchType, fileType)
                Dim myFile As New FileInfo(foundFile)
                Try
                    ' The name is appended to destDirectory as is, so destDirectory needs its
                    ' trailing backslash, which ValidateFolderName adds by default. The True
                    ' overwrites a file of the same name, so same-named files from different
                    ' subfolders replace each other in turn.
                    My.Computer.FileSystem.MoveFile(foundFile, destDirectory & myFile.Name, True)
                Catch exDir As Exception
                    ' A failure on one file is logged and the loop goes on with the next; only an
                    ' error in listing the files reaches the outer Catch and ends the move.
                    WriteErrorToFile("Functions", "MoveFiles", 0, 0, exDir.ToString, 0, False, "", False)
                End Try

            Next
        Catch ex As Exception
            WriteErrorToFile("Functions", "MoveFiles", 0, 0, ex.ToString, 0, False, "", False)
        End Try

    End Sub

    ''' <summary>
    ''' Copy file type in source folder to destiantion folder
    ''' </summary>
    ''' <param name="srcDirectory">Working Folder</param>
    ''' <param name="destDirectory">Destination Folder</param>
    ''' <param name="fileType">File to Copy</param>
    ''' <param name="searchType">Search Type</param>
    ''' <remarks></remarks>
    Public Shared Sub CopyFiles(ByVal srcDirectory As String, ByVal destDirectory As String, ByVal fileType As String, searchType As FileIO.SearchOption)
        Try
            ' Unlike MoveFiles there is no per-file Try, so the first file that fails to copy ends
            ' the loop and later files are not copied.
            For Each foundFile As String In My.Computer.FileSystem.GetFiles(srcDirectory, searchType, fileType)
                Dim myFile As New FileInfo(foundFile)
                ' An existing target file is overwritten, as MoveFiles does.
                My.Computer.FileSystem.CopyFile(foundFile, destDirectory & myFile.Name, True)

            Next
        Catch ex As Exception
            WriteErrorToFile("Functions", "CopyFiles", 0, 0, ex.ToString, 0, False, "", False)

        End Try

    End Sub


    ''' <summary>
    ''' Delete Specific File in a given Folder
    ''' </summary>
    ''' <param name="srcDirectory">Specific Folder</param>
    ''' <param name="fileType">File</param>
    ''' <param name="searchType">Search Type</param>
    ''' <remarks></remarks>
    Public Shared Sub DeleteFiles(ByVal srcDirectory As String, ByVal fileType As String, searchType As FileIO.SearchOption)
        Try
            ' As in CopyFiles, the first failed delete is logged and ends the loop.
            For Each foundFile As String In My.Computer.FileSystem.GetFiles(srcDirectory, searchType, fileType)
                Dim myFile As New FileInfo(foundFile)
                My.Computer.FileSystem.DeleteFile(foundFile)

            Next
        Catch ex As Exception
            WriteErrorToFile("Functions", "DeleteFiles", 0, 0, ex.ToString, 0, False, "", False)

        End Try

    End Sub

    Public Shared Sub CreateDirectory(ByVal DirectoryName As String)
        Try
            ' Drops one trailing backslash before the existence check. An empty name also passes
            ' this test, since -1 equals Length - 1, and its Substring call then throws into the
            ' Catch, which logs it.
            If DirectoryName.LastIndexOf("\"c) = DirectoryName.Length - 1 Then
                DirectoryName = DirectoryName.Substring(0, DirectoryName.Length - 1)
            End If

            If My.Computer.FileSystem.DirectoryExists(DirectoryName) = False Then
                My.Computer.FileSystem.CreateDirectory(DirectoryName)
            End If
        Catch ex As Exception
            WriteErrorToFile("Functions", "CreateDirectory", 0, 0, ex.ToString, 0, False, "", False)

        End Try

    End Sub

    ''' <summary>
    ''' Climbs NumberOfLevelsUp parents from StartupFolder and stays put once the root is reached,
    ''' e.g. C:\a\b\c with 2 gives C:\a and with 5 gives C:\. Zero or a negative count returns the
    ''' start folder. Unlike the other helpers it is an instance method.
    ''' </summary>
    Private Function GetUpFolder(StartupFolder As String, NumberOfLevelsUp As Integer) As DirectoryInfo
        Dim theDI As DirectoryInfo
        Dim skipCheckOrAdd As Boolean
        theDI = New DirectoryInfo(StartupFolder)
        skipCheckOrAdd = True        ' Initialize this only once.

        For i As Integer = 0 To NumberOfLevelsUp - 1
            If theDI.Parent IsNot Nothing Then
                theDI = theDI.Parent
            End If
        Next

        Return theDI
    End Function
    ''' <summary>
    ''' Normalizes a folder path in place through ByRef and reports whether it passed the length
    ''' checks; it does not check that the folder exists. Names shorter than four characters fail,
    ''' so a bare drive root such as C:\ returns False.
    ''' </summary>
    Public Shared Function ValidateFolderName(ByRef FolderName As String, Optional CreateFolderIfNotExist As Boolean = False,
                                                   Optional AddTrailingSlash As Boolean = True, Optional RemoveTrailingSlash As Boolean = False) As Boolean

        If FolderName = "" Then Return False
        If FolderName.Length < 4 Then Return False

        ' Only one option can act per call: a path without a trailing backslash can only gain one,
        ' and a path with one can only lose it, so "D:\data" stays unchanged when AddTrailingSlash
        ' is False.
        If FolderName.LastIndexOf("\") <> FolderName.Length - 1 Then
            If AddTrailingSlash Then FolderName += "\"
        Else
            If FolderName.LastIndexOf("\") = FolderName.Length - 1 Then
                If RemoveTrailingSlash Then FolderName = FolderName.Substring(0, FolderName.Length - 1)
            End If
        End If

        If CreateFolderIfNotExist Then
            ' Directory.CreateDirectory builds every missing level and does nothing for an
            ' existing folder; its exceptions are not caught here and reach the caller.
            Directory.CreateDirectory(FolderName)
        End If

        Return True

    End Function
    ''' <summary>
    ''' Writes a fresh file holding num_of_tables + 1 table elements, numbered 0 to num_of_tables
    ''' because the loop bound is inclusive; each holds Vers, Length and Data set to "0". A negative
    ''' count leaves only the memoryTables root. An existing file is overwritten, and errors reach
    ''' the caller.
    ''' </summary>
    Public Shared Sub CreatXmlTablesFile(file_path As String, num_of_tables As Integer)

        Dim xmlDoc As New XmlDocument
        Dim ChildElement(2) As XmlElement
        Dim ChilTextNode(2) As XmlText

        xmlDoc.LoadXml("<?xml version='1.0' ?><memoryTables></memoryTables>")

        Dim ParentElement As XmlElement
        For i_idx As Integer = 0 To num_of_tables
            ParentElement = xmlDoc.CreateElement("table")
            ParentElement.SetAttribute("tableNum", i_idx.ToString)
            xmlDoc.DocumentElement.AppendChild(ParentElement)

            ChildElement(0) = xmlDoc.CreateElement("Vers")
            ChildElement(1) = xmlDoc.CreateElement("Length")
            ChildElement(2) = xmlDoc.CreateElement("Data")

            ChilTextNode(0) = xmlDoc.CreateTextNode("0")
            ChilTextNode(1) = xmlDoc.CreateTextNode("0")
            ChilTextNode(2) = xmlDoc.CreateTextNode("0")

            ParentElement.AppendChild(ChildElement(0))
            ' LastChild is the element just appended, so each text node lands in its own child;
            ' each append must stay paired with the text append that follows it.
            ParentElement.LastChild.AppendChild(ChilTextNode(0))

            ParentElement.AppendChild(ChildElement(1))
            ParentElement.LastChild.AppendChild(ChilTextNode(1))

            ParentElement.AppendChild(ChildElement(2))
            ParentElement.LastChild.AppendChild(ChilTextNode(2))


        Next

        xmlDoc.Save(file_path)
    End Sub
    ''' <summary>
    ''' Starts a new setting file with only a Site_Settings root, which AddControllerToSettingFile
    ''' later fills with Controller elements. SecurityElement.Escape turns quotes, ampersands and
    ''' angle brackets in farm_name into entities, so the name cannot end the quoted attribute.
    ''' Returns False after logging if the file cannot be written.
    ''' </summary>
    Public Shared Function CreateControllerSettingXMLFile(file_path As String, farm_name As String) As Boolean
        Try
            Dim xmlDoc As New XmlDocument

            xmlDoc.LoadXml("<?xml version='1.0' ?><Site_Settings Farm_Name='" + SecurityElement.Escape(farm_name) + "' SaveDate='" + Format(Now, "MM_dd_yy") + "'></Site_Settings>")
            xmlDoc.Save(file_path)
            Return True
        Catch ex As Exception
            WriteErrorToFile("Functions", "CreateControllerSettingXMLFile", 0, 0, ex.ToString, 0, False, "", False)
            Return False
        End Try


    End Function
    ''' <summary>
    ''' Finds the first Controller element whose House attribute equals House_number and returns it
    ''' through house_setting_data. That parameter holds the node on success, or "File Not Found" or
    ''' the exception text on failure. A file without a matching Controller still returns True, with
    ''' house_setting_data set to Nothing.
    ''' </summary>
    Public Shared Function LoadHouseSettingFromFile(setting_file As String, House_number As Integer, ByRef house_setting_data As Object) As Boolean

        Try
            Dim docSetting As New XmlDocument
            ' With no resolver, external resources the file refers to are not fetched during Load.
            docSetting.XmlResolver = Nothing
            If My.Computer.FileSystem.FileExists(setting_file) = False Then
                house_setting_data = "File Not Found"
                WriteErrorToFile("Functions", "OpenSettingFile", 0, 0, house_setting_data & vbTab & setting_file, 0, False, "", False)
                Return False
            End If


            docSetting.Load(setting_file)
            Dim srch_xpath As String = "//Controller[@House='" & House_number & "']"
            house_setting_data = docSetting.SelectSingleNode(srch_xpath)

            Return True
        Catch ex As Exception

            house_setting_data = ex.ToString
            WriteErrorToFile("Functions", "OpenSettingFile", 0, 0, ex.ToString, 0, False, "", False)
            Return False
        End Try


    End Function
    ''' <summary>
    ''' Adds a compatibility check to the lookup: the found Controller's attributes are compared
    ''' with controller_info, the reason for a failure comes back in error_type, and the mismatched
    ''' values come back in src and target. When no Controller matches House_number it returns False
    ''' and leaves error_type as the caller passed it.
    ''' </summary>
    Public Shared Function LoadHouseSettingFromFile(setting_file As String, House_number As Integer, ByRef house_setting_data As Object,
                                                    controller_info As Object, Optional ByRef error_type As DOWNLOAD_UPLOAD_SETTING_MESSAGES = DOWNLOAD_UPLOAD_SETTING_MESSAGES.None,
                                                    Optional ByRef src As String = "", Optional ByRef target As String = "") As Boolean

        Try
            Dim docSetting As New XmlDocument
            docSetting.XmlResolver = Nothing
            If My.Computer.FileSystem.FileExists(setting_file) = False Then
                error_type = DOWNLOAD_UPLOAD_SETTING_MESSAGES.File_Not_Found
                WriteErrorToFile("Functions", "OpenSettingFile", 0, 0, error_type.ToString & vbTab & setting_file, 0, False, "", False)
                Return False
            End If


            docSetting.Load(setting_file)
            Dim srch_xpath As String = "//Controller[@House='" & House_number & "']"
            house_setting_data = docSetting.SelectSingleNode(srch_xpath)
            If house_setting_data Is Nothing = False Then
                srch_xpath = "@*"
                ' @* returns the attributes in document order, which
                ' CheckSettingSelectedControllerInfo reads by position.
                Dim setting_profile As XmlNodeList = CType(house_setting_data, XmlElement).SelectNodes(srch_xpath)
                error_type = CheckSettingSelectedControllerInfo(controller_info, setting_profile, src, target)
                If error_type <> DOWNLOAD_UPLOAD_SETTING_MESSAGES.None Then Return False Else Return True
            End If
            Return False

        Catch ex As Exception
            error_type = DOWNLOAD_UPLOAD_SETTING_MESSAGES.General_Error
            WriteErrorToFile("Functions", "OpenSettingFile", 0, 0, ex.ToString, 0, False, "", False)
            Return False
        End Try


    End Function

    ''' <summary>
    ''' Compares the setting file's Controller attributes with the target controller by position:
    ''' index 1 is Type, 3 is Major_Version and 4 is Minor_Version, the order
    ''' AddControllerToSettingFile writes them in. Revision is not compared. target_controller_info
    ''' is late bound, so its members are resolved at run time.
    ''' </summary>
    Private Shared Function CheckSettingSelectedControllerInfo(target_controller_info As Object, setting_controller_info As XmlNodeList,
                                                        Optional ByRef src As String = "", Optional ByRef target As String = "") As DOWNLOAD_UPLOAD_SETTING_MESSAGES

        Try
            If setting_controller_info(1).InnerText = target_controller_info.ControllerType = False Then
                src = setting_controller_info(1).InnerText
                target = CStr(target_controller_info.ControllerType)
                Return DOWNLOAD_UPLOAD_SETTING_MESSAGES.Controller_Type_Mismatch
            End If

            ' Example: a file at 3.12 checked against a controller at 3.14 sets src to "3.12" and
            ' target to "3.14" and returns Controller_Ver_Mismatch. The type check runs first, so
            ' a type mismatch is reported even when the versions also differ.
            If (setting_controller_info(3).InnerText = target_controller_info.ControllerVersionMajor And setting_controller_info(4).InnerText = target_controller_info.ControllerVersionMinor) = False Then
                src = setting_controller_info(3).InnerText & "." & setting_controller_info(4).InnerText
                target = target_controller_info.ControllerVersionMajor & "." & target_controller_info.ControllerVersionMinor

                Return DOWNLOAD_UPLOAD_SETTING_MESSAGES.Controller_Ver_Mismatch
            End If

            Return DOWNLOAD_UPLOAD_SETTING_MESSAGES.None

        Catch ex As Exception

            ' Any failure, including an attribute list too short to index, ends here as
            ' General_Error.
            WriteErrorToFile("Functions", "OpenSettingFile", 0, 0, ex.ToString, 0, False, "", False)
            Return DOWNLOAD_UPLOAD_SETTING_MESSAGES.General_Error

        End Try

    End Function
    ''' <summary>
    ''' Replaces or adds this controller's entry in an existing setting file. The ID joins type, ID,
    ''' major, minor and revision with underscores, so a controller whose ControllerType text is T1,
    ''' with ID 3 and version 1.2.5, gets "T1_3_1_2_5". CheckSettingSelectedControllerInfo and
    ''' GetControllersListFromXMLSettingFile read the attributes by position, relying on the order
    ''' set below.
    ''' </summary>
    Public Shared Function AddControllerToSettingFile(file_path As String, controller_info As Object) As Boolean


        Dim xmlDoc As New XmlDocument
        Dim ChildElement As XmlElement
        Dim section_name As String = ""
        Try
            section_name &= controller_info.ControllerType.ToString & "_"
            section_name += controller_info.ControllerID & "_"
            section_name += controller_info.ControllerVersionMajor & "_"
            section_name += controller_info.ControllerVersionMinor & "_"
            section_name += controller_info.ControllerVersionRevision.ToString

            Dim srch_xpath As String = "//Controller[@ID='" & section_name & "']"

            xmlDoc.XmlResolver = Nothing
            xmlDoc.Load(file_path)
            ChildElement = CType(xmlDoc.SelectSingleNode(srch_xpath), XmlElement)
            ' Removing the old element first keeps one entry per ID; the new one is then appended
            ' last, so an update moves the controller to the end of the root.
            If ChildElement Is Nothing = False Then xmlDoc.DocumentElement.RemoveChild(ChildElement)

            ChildElement = xmlDoc.CreateElement("Controller")
            ChildElement.SetAttribute("ID", section_name)
            ChildElement.SetAttribute("Type", controller_info.ControllerType.ToString)
            ChildElement.SetAttribute("House", controller_info.ControllerID)
            ChildElement.SetAttribute("Major_Version", controller_info.ControllerVersionMajor)
            ChildElement.SetAttribute("Minor_Version", controller_info.ControllerVersionMinor)
            ChildElement.SetAttribute("Revision_Version", controller_info.ControllerVersionRevision)
            xmlDoc.DocumentElement.AppendChild(ChildElement)
            xmlDoc.Save(file_path)
            Return True

        Catch ex As Exception
            WriteErrorToFile("Functions", "AddControllerToSettingFile", controller_info.ControllerID, 0, ex.ToString, 0, False, "", False)
            Return False

        End Try

    End Function
    ''' <summary>
    ''' This Module will Return List of all Controllers ID in XML Setting File (if exist , if not list will include only one element).
    ''' </summary>
    ''' <param name="file_path"></param>
    ''' <param name="controllers_list"></param>
    ''' <remarks></remarks>
    Public Shared Sub GetControllersListFromXMLSettingFile(file_path As String, ByRef controllers_list As List(Of Integer))

        ' Appends the House attribute of every Controller element to the caller's list without
        ' clearing it, reading it as the third attribute in the order AddControllerToSettingFile
        ' writes. A file without Controller elements adds nothing; load, parse and conversion
        ' errors are not caught and reach the caller.
        Dim xmlDoc As New XmlDocument
        Dim xmlnd As XmlNodeList
        Dim selectors As String = ""
        Dim srch_xpath As String = "//Controller"
        xmlDoc.XmlResolver = Nothing
        xmlDoc.Load(file_path)
        xmlnd = xmlDoc.SelectNodes(srch_xpath)

        For Each node As XmlNode In xmlnd

            controllers_list.Add(CInt(node.Attributes(2).Value))

        Next


    End Sub



End Class
