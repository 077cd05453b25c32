' Shared helpers for the Utilities class: range checks on values converted to Single, array
' comparison, and CSV dumps of a main-screen DataTable and of alarm data. Array comparisons and
' relay lookups pass their target through the shared field mSearchedValue, which is set just
' before Array.Exists or Array.FindIndex calls one of the predicate functions, so a search must
' set it and finish before another search sets it again. CollectMainScreen and CollectForZORTEX
' build one delimited line per call and append it to a file, writing field names first when the
' file is new or was deleted as too short; CSVCollectFileExist makes that decision for the ZORTEX
' files. has_valid_value normalizes a ByRef value against an invalid marker and a default, and an
' extension module wraps it for typed values.
Imports System.IO
Imports System.Runtime.CompilerServices

Partial Public Class Utilities

    ''' <summary>
    ''' Converts all three arguments to Single and treats both bounds as inclusive: against 0..10, 5
    ''' and 10 give True and 10.5 gives False. A conversion failure, such as a non-numeric string,
    ''' lands in the Catch and gives False instead of an error.
    ''' </summary>
    Public Shared Function CheckMinMaxValue(Value As Object, minVal As Object, maxVal As Object) As Boolean
        Try
            If CSng(Value) < CSng(minVal) Or CSng(Value) > CSng(maxVal) Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Uses the same inclusive Single comparison as CheckMinMaxValue but reports which side failed:
    ''' with 0..10, -1 gives BelowMin, 11 gives OverMax, and 0 or 10 give InRange. There is no Try,
    ''' so a value that cannot convert to Single raises to the caller.
    ''' </summary>
    Public Shared Function CheckValueLimit(Value As Object, minVal As Object, maxVal As Object) As BelowMinOrOverMax

        If CSng(Value) < CSng(minVal) Then Return BelowMinOrOverMax.BelowMin
        If CSng(Value) > CSng(maxVal) Then Return BelowMinOrOverMax.OverMax
        Return BelowMinOrOverMax.InRange

    End Function

    ''' <summary>
    ''' Compares as Single but returns the original argument object, not the converted number; on a
    ''' tie Val1 is returned, so GetMaxValue("3", 3.0) returns the string "3".
    ''' </summary>
    Public Shared Function GetMaxValue(Val1 As Object, Val2 As Object) As Object
        If CSng(Val1) < CSng(Val2) Then Return Val2
        If CSng(Val1) > CSng(Val2) Then Return Val1
        Return Val1
    End Function

    ''' <summary>
    ''' Builds "str min...max" and shows it with a warning icon and an empty caption, so "Range"
    ''' with 0 and 10 shows "Range 0...10".
    ''' </summary>
    Public Shared Sub ShowMinMaxMsg(str As String, minval As Object, maxval As Object)
        Dim msg As String

        msg = str & " " & minval & "..." & maxval
        MessageBox.Show(msg, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End Sub

    ''' <summary>
    ''' Reports through file_error one of three codes: "NOT_EXIST" when the path is missing,
    ''' "IN_USE" when opening fails, and "OK" otherwise; the Boolean is True only with "OK".
    ''' </summary>
    Public Shared Function Check_File(ByVal file As String, ByRef file_error As String) As Boolean
        If My.Computer.FileSystem.FileExists(file) Then
            Try
                Dim free_num As Short
                free_num = FreeFile()
                ' Opening for read/write with LockReadWrite needs exclusive access, so another
                ' open handle makes this throw; the handle is closed at once, and any exception
                ' here, not just a sharing conflict, is reported as IN_USE.
                FileOpen(free_num, file, OpenMode.Binary, OpenAccess.ReadWrite, OpenShare.LockReadWrite)
                FileClose(free_num)
                file_error = "OK"
                Return True
            Catch

                file_error = "IN_USE"
                Return False
            End Try
        Else
            file_error = "NOT_EXIST"
            Return False
        End If
    End Function

    ''' <summary>
    ''' Walks back from the last character with 1-based Mid while it is a space, then keeps the
    ''' first i characters: "ab  " stops at i = 2 and returns "ab". Only spaces are removed, not
    ''' tabs or other whitespace.
    ''' </summary>
    Public Shared Function RemoveRightSpaces(from_string As String) As String
        Try
            Dim temp_str As String
            Dim i As Integer

            temp_str = from_string
            i = temp_str.Length
            ' For an empty or all-space string i reaches 0 and Mid raises, so the Catch returns
            ' the input unchanged.
            Do While Mid(from_string, i, 1) = " "
                i = i - 1
            Loop
            temp_str = Mid(from_string, 1, i)
            Return temp_str
        Catch ex As Exception
            Return from_string
        End Try
    End Function


    ''' <summary>
    ''' Compares bytes in order; different lengths give False at once, and the loop stops at the
    ''' first mismatch. Two empty arrays give True.
    ''' </summary>
    Public Shared Function ArraysTheSame(ByVal array1() As Byte, ByVal array2() As Byte) As Boolean
        Dim i As Integer
        ArraysTheSame = True
        If array1.Length = array2.Length Then
            For i = 0 To array1.Length - 1
                If array1(i) <> array2(i) Then
                    ArraysTheSame = False
                    Exit For
                End If
            Next
        Else
            ArraysTheSame = False
        End If

    End Function

    ''' <summary>
    ''' Elements are compared with late-bound &lt;&gt;, so numeric values of different types, such
    ''' as 1 and 1.0, count as equal.
    ''' </summary>
    Public Shared Function ArraysTheSame(ByVal array1() As Object, ByVal array2() As Object) As Boolean
        Dim i As Integer

        ArraysTheSame = True
        If array1.Length = array2.Length Then
            For i = 0 To array1.Length - 1
                If array1(i) <> array2(i) Then
                    ArraysTheSame = False
                    Exit For
                End If
            Next
        Else
            ArraysTheSame = False
        End If
    End Function

    ''' <summary>
    ''' Order-insensitive check: lengths must match and every element of array1 must be found in
    ''' array2 by FindItemInArray, so strings match ignoring case. Duplicates are not counted, so
    ''' {"a","a"} and {"A","b"} are alike because both "a" entries find "A".
    ''' </summary>
    Public Shared Function ArraysAlike(ByVal array1() As Object, ByVal array2() As Object) As Boolean
        Dim i As Integer

        ArraysAlike = True
        ' Nothing is handled first because Length below needs an array; exactly one Nothing gives
        ' False, and both Nothing gives True.
        If (array1 Is Nothing) And Not (array2 Is Nothing) Then
            Return False
        ElseIf Not (array1 Is Nothing) And (array2 Is Nothing) Then
            Return False
        ElseIf (array1 Is Nothing) And (array2 Is Nothing) Then
            'both nothing are alike
            Return True
        End If

        If array1.Length = array2.Length Then
            For i = 0 To array1.Length - 1
                ' FindItemInArray reads its target from this shared field, so it is set before
                ' each Array.Exists call.
                mSearchedValue = array1(i)
                If Not Array.Exists(array2, AddressOf FindItemInArray) Then
                    ArraysAlike = False
                    Exit For
                End If
            Next
        Else
            ArraysAlike = False
        End If
    End Function

    ''' <summary>
    ''' Maps each controller model to the main-screen layout it uses; all seven AC2000 variants
    ''' share the AC2000 layout. A type not listed leaves the function without a Return, so it
    ''' yields the enum's zero value.
    ''' </summary>
    Public Shared Function GetControllerMainScreenType(ByVal control_type As ControllerType) As CONTROLLERS_MAIN_SCREEN_TYPES

        Select Case control_type
            Case ControllerType.AC2000_PIG, ControllerType.AC2000_BROILER, ControllerType.AC2000_BREEDER, ControllerType.AC2000_HP_BROILER, ControllerType.AC2000_PLUS_BREEDER, ControllerType.AC2000_PLUS_BROILER, ControllerType.AC2000_PLUS_PIG
                Return CONTROLLERS_MAIN_SCREEN_TYPES.AC2000
            Case ControllerType.PLATINUM_PLUS
                Return CONTROLLERS_MAIN_SCREEN_TYPES.PLATINUM_2_23
            Case ControllerType.PLATINUM_PRO
                Return CONTROLLERS_MAIN_SCREEN_TYPES.PLATINUM_PRO
            Case ControllerType.PLATINUM_PIGS
                Return CONTROLLERS_MAIN_SCREEN_TYPES.PLATINUM_PIGS
            Case ControllerType.PLATINUM_2_82
                Return CONTROLLERS_MAIN_SCREEN_TYPES.PLATINUM_2_82
            Case ControllerType.SMART
                Return CONTROLLERS_MAIN_SCREEN_TYPES.SMART
            Case ControllerType.RFS6
                Return CONTROLLERS_MAIN_SCREEN_TYPES.RFS6
            Case ControllerType.RSC2_BRE
                Return CONTROLLERS_MAIN_SCREEN_TYPES.RSC2BRE
            Case ControllerType.RSC2_BRO
                Return CONTROLLERS_MAIN_SCREEN_TYPES.RSC2BRO

        End Select

    End Function

    Public Shared Sub CollectMainScreen(ByVal farm_name As String, ByVal collect_dir As String, ByVal flock_number As Integer, ByVal selected_house_ID As Integer, ByVal control_name As String, ByVal main_screen_grid_dt As DataTable, ByVal ControllerColumnIndexInMainGrid As Byte)
        'This function dump to file all main screen parameters

        Dim file_name As String
        Dim i As Integer
        Dim j As Integer = 0
        Dim target_file As String
        Dim s As System.Text.Encoding
        Dim write_header As Boolean = False
        Dim seperator As String = ","

        Try
            s = System.Text.Encoding.Default
            Dim nfi As Object = New System.Globalization.NumberFormatInfo
            ' nfi is an Object, so CurrentInfo is resolved late-bound and gives the current
            ' culture's number format. Where decimals are written with a comma, fields are split
            ' with ";" so a number like 1,5 stays in one field.
            If nfi.CurrentInfo.NumberDecimalSeparator = "," Then
                seperator = ";"
            Else
                seperator = ","
            End If
            ' Six fixed columns come before the grid's parameter names; the data line starts with
            ' the six matching values, and the date and time both come from DateTime.Now at this
            ' call.
            Dim header As String = "Farm Name" & seperator & "Collect Date" & seperator & "Collect Time" & seperator & "House Name" & seperator & "House Number" & seperator & "Flock Number" & seperator
            Dim main_screen_data As String = farm_name & seperator & DateTime.Now.ToShortDateString & seperator & DateTime.Now.ToLongTimeString & seperator & control_name & seperator & selected_house_ID.ToString & seperator & flock_number.ToString & seperator
            ' Each farm, flock and house combination gets its own file in a subfolder named after
            ' the farm, and repeated collects append rows to it.
            file_name = "Farm-" & farm_name & " Flock-" & flock_number & " House-" & control_name & " Main_Screen_Data.csv"

            If Right(collect_dir, 1) <> "\" Then collect_dir = collect_dir & "\"

            ' CreateDirectory does not fail when the folder already exists, so it runs on every
            ' call.
            My.Computer.FileSystem.CreateDirectory(collect_dir & farm_name)
            target_file = collect_dir & farm_name & "\" & file_name

            If My.Computer.FileSystem.FileExists(target_file) Then
                Dim read_fd As StreamReader
                Dim header_line As String

                read_fd = File.OpenText(target_file)
                header_line = read_fd.ReadLine()
                read_fd.Close()
                ' An existing file keeps its header only when its first line splits into more than
                ' three fields by the current separator. An empty file, or one whose header has
                ' three fields or fewer, is deleted and a full header is written again; a file
                ' made with "," and read under a ";" culture splits into one field and is
                ' recreated.
                If header_line Is Nothing OrElse header_line.Split(seperator).Length <= 3 Then
                    My.Computer.FileSystem.DeleteFile(target_file)
                    write_header = True
                End If
            Else
                write_header = True
            End If

            If write_header Then
                'add the param names as first line
                For i = 0 To main_screen_grid_dt.Rows.Count() - 2
                    header = header + main_screen_grid_dt.Rows(i)(0)
                    header = header & seperator
                Next
                header += main_screen_grid_dt.Rows(i)(0)    'do not add coma to last name in header
            Else
                ' An existing, valid file already has its header, so only the data line is
                ' appended.
                header = ""
            End If

            j = 0
            ' Each row holds one parameter, and this controller's value is in column
            ' ControllerColumnIndexInMainGrid; DBNull cells leave an empty field so that later
            ' values stay under their names.
            For i = 0 To main_screen_grid_dt.Rows.Count() - 2
                If Not (main_screen_grid_dt.Rows(i)(ControllerColumnIndexInMainGrid) Is DBNull.Value) Then
                    main_screen_data = main_screen_data + main_screen_grid_dt.Rows(i)(ControllerColumnIndexInMainGrid)
                End If
                main_screen_data = main_screen_data & seperator
            Next

            ' Uses i = Rows.Count - 1 left by the loop; with no rows i is -1, Rows(-1) raises, and
            ' the Catch logs it. A DBNull last cell writes a separator where the value would go.
            If main_screen_grid_dt.Rows(i)(ControllerColumnIndexInMainGrid) Is DBNull.Value Then
                main_screen_data = main_screen_data + seperator
            Else
                main_screen_data = main_screen_data + main_screen_grid_dt.Rows(i)(ControllerColumnIndexInMainGrid)
            End If

            If header <> "" Then
                ' Append mode adds to the file, header first when needed, each line ending in CRLF
                ' and written in the system's default encoding.
                My.Computer.FileSystem.WriteAllText(target_file, header & vbCrLf, True, s)
            End If

            My.Computer.FileSystem.WriteAllText(target_file, main_screen_data & vbCrLf, True, s)
        Catch ex As Exception
            ' Failures, including IO errors and bad row access, are logged through
            ' WriteErrorToFile and not raised, so the caller gets no signal.
            WriteErrorToFile("Utilities", "CollectMainScreen", 0, 0, ex.ToString, 0, False, "", False)
        End Try

    End Sub

    ''' <summary>
    ''' Writes to the fixed names MainScreenData.csv and AlarmData.csv in target_dir, always using
    ''' "," whatever the culture. With AlarmsOnly False it appends one main-screen row, and with
    ''' AlarmsOnly True it writes only alarms; both files share the eight leading fields, including
    ''' FileVersion and UserMail.
    ''' </summary>
    Public Shared Sub CollectForZORTEX(ByVal farm_name As String, ByVal target_dir As String, ByVal flock_number As Integer, ByVal selected_house_ID As Integer, ByVal control_name As String, ByVal main_screen_grid_dt As DataTable, ControllerAlarmData As Object,
                                  ByVal FileVersion As String, UserMail As String, Optional ByVal AlarmsOnly As Boolean = False)
        'This Function is used for ZORTEX
        Dim MainScreenFileName, AlarmFileName, ZortexCollectFileHeader, zortex_collect_data As String
        Dim i As Integer
        Dim header As String
        Dim alarms_data As String
        Dim s As System.Text.Encoding
        Dim write_header As Boolean = False
        Const CommaSeperator As String = ","

        ZortexCollectFileHeader = "File Version,User Mail,Farm Name,Collect Date,Collect Time,House Name,House Number,Flock Number,"
        zortex_collect_data = FileVersion & "," & UserMail & "," & farm_name & "," & System.DateTime.Now.ToShortDateString & "," & System.DateTime.Now.ToLongTimeString & "," & control_name & "," & selected_house_ID.ToString & "," & flock_number.ToString & ","
        s = System.Text.Encoding.Default
        If Right(target_dir, 1) <> "\" Then target_dir = target_dir & "\"
        MainScreenFileName = target_dir & "MainScreenData.csv"
        AlarmFileName = target_dir & "AlarmData.csv"

        My.Computer.FileSystem.CreateDirectory(target_dir)

        ' header is Nothing until here; it gets the fixed field names only when
        ' CSVCollectFileExist reports the main file missing or deleted for lacking a valid data
        ' row, so a valid file never gets a second header.
        If Not AlarmsOnly And Not CSVCollectFileExist(MainScreenFileName) Then
            header = ZortexCollectFileHeader
        End If

        ' With DeleteExist True, CSVCollectFileExist deletes any existing alarm file and returns
        ' False, so every alarms-only call starts a fresh file with its header.
        If AlarmsOnly AndAlso Not CSVCollectFileExist(AlarmFileName, True) Then
            alarms_data = ZortexCollectFileHeader
        End If

        ' A header left Nothing compares equal to "" in VB, so this runs only when a header was
        ' started above. It uses the same last-row technique as CollectMainScreen, but here the
        ' names line ends in CRLF.
        If Not AlarmsOnly And header <> "" Then
            'add the param names as first line
            For i = 0 To main_screen_grid_dt.Rows.Count() - 2
                header = header + main_screen_grid_dt.Rows(i)(0)
                header = header & CommaSeperator
            Next
            header += main_screen_grid_dt.Rows(i)(0) + vbCrLf    'do not add coma to last name in header
        End If

        If AlarmsOnly And alarms_data <> "" Then
            alarms_data = alarms_data & "Alarm Status,Alarm Code,Alarm Description" & vbCrLf
        End If

        ' The value column is chosen by selected_house_ID, the same number written under House
        ' Number, and the row follows any header built above.
        If Not AlarmsOnly Then
            header = header & zortex_collect_data
            For i = 0 To main_screen_grid_dt.Rows.Count() - 2
                If Not (main_screen_grid_dt.Rows(i)(selected_house_ID) Is DBNull.Value) Then
                    header = header + main_screen_grid_dt.Rows(i)(selected_house_ID)
                End If
                header = header & CommaSeperator
            Next
            If main_screen_grid_dt.Rows(i)(selected_house_ID) Is DBNull.Value Then
                header = header + CommaSeperator
            Else
                header = header + main_screen_grid_dt.Rows(i)(selected_house_ID)
            End If

            My.Computer.FileSystem.WriteAllText(MainScreenFileName, header & vbCrLf, True, s)
        End If

        If AlarmsOnly Then
            ' Writes one line for each alarm from 1 to AlarmCount, each prefixed with the shared
            ' collect fields; status and description are read at index i and the code at i - 1.
            For i = 1 To ControllerAlarmData.AlarmCount
                alarms_data = alarms_data & zortex_collect_data & ControllerAlarmData.AlarmStatus(i).ToString() & "," & ControllerAlarmData.AlarmCode(i - 1).ToString & "," & ControllerAlarmData.AlarmString(i).ToString & vbCrLf
            Next
            ' Append is True, but the file was deleted above, so afterwards it holds only this
            ' call's header and alarms.
            My.Computer.FileSystem.WriteAllText(AlarmFileName, alarms_data, True, s)
        End If
    End Sub

    ' This function returns true if the File string exist and is not free or if it contains 
    ' only the title or delete_exist is set to true, it will delete the file
    Public Shared Function CSVCollectFileExist(ByVal NameOfFileToCheck As String, Optional ByVal DeleteExist As Boolean = False) As Boolean
        ' The first line is taken as the header and the second as the first data row. True comes
        ' back only when the file exists, its second line splits into more than three comma
        ' fields, and DeleteExist is False; every other case that finds the file deletes it, so a
        ' file with only a header line is removed and False is returned.
        If My.Computer.FileSystem.FileExists(NameOfFileToCheck) Then
            Dim read_fd As StreamReader
            Dim header_line As String

            read_fd = File.OpenText(NameOfFileToCheck)
            header_line = read_fd.ReadLine()
            If IsNothing(header_line) Then
                read_fd.Close()
                My.Computer.FileSystem.DeleteFile(NameOfFileToCheck)
                Return False
            Else
                header_line = read_fd.ReadLine()
                read_fd.Close()
                If header_line Is Nothing OrElse header_line.Split(",").Length <= 3 Then
                    My.Computer.FileSystem.DeleteFile(NameOfFileToCheck)
                    Return False
                Else
                    If DeleteExist Then
                        My.Computer.FileSystem.DeleteFile(NameOfFileToCheck)
                        Return False
                    End If
                End If
            End If
        Else
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' msg is ByVal, so the list of forbidden characters appended to it reaches only the tooltip.
    ''' For any of the nine characters the tooltip shows just below the control (5 px in, Height + 5
    ''' px down) for 10 seconds and True is returned; other characters return False and leave the
    ''' tooltip alone.
    ''' </summary>
    Public Shared Function CheckFolderCharacter(ch As Char, msg As String, con As Control, ByRef tool_tip As ToolTip) As Boolean
        Dim add_msg As Boolean = False

        Select Case ch
            Case "\", "/", ":", "<", ">", "|", "*", "?", Chr(34)
                msg = msg + "       \ / : ? """ & " < > | "
                add_msg = True
                tool_tip.Active = True
                tool_tip.Show(msg, con, 5, con.Height + 5, 10000)
        End Select

        Return add_msg
    End Function

    ''' <summary>
    ''' Wraps the shared target that FindItemInArray, FindPartOfItemInArray and FindRelay compare
    ''' against; the setter holds syncLockObj while assigning.
    ''' </summary>
    Public Shared Property SearchedValue() As Object
        Get
            Return mSearchedValue
        End Get
        Set(value As Object)
            SyncLock syncLockObj
                mSearchedValue = value
            End SyncLock
        End Set
    End Property

    ''' <summary>
    ''' Follows the same pattern as SearchedValue for a shared list kept in mSearchedValueParams.
    ''' </summary>
    Public Shared Property SearchedValueParams() As List(Of Object)
        Get
            Return mSearchedValueParams
        End Get
        Set(value As List(Of Object))
            SyncLock syncLockObj
                mSearchedValueParams = value
            End SyncLock
        End Set
    End Property


    ''' <summary>
    ''' Sets the shared target, then Array.FindIndex returns the index of the first element that
    ''' FindRelay accepts, or -1 when none does.
    ''' </summary>
    Public Shared Function RelayIndex(RelaysList As Object(), Relay As Object) As Integer
        Dim res_index As Integer = -1

        mSearchedValue = Relay

        res_index = Array.FindIndex(RelaysList, AddressOf FindRelay)

        Return res_index
    End Function

    Public Shared Function RelayExist(RelaysList As Object(), Relay As Object) As Boolean

        If RelayIndex(RelaysList, Relay) = -1 Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Nothing entries never match; others use late-bound =, so values of different numeric types
    ''' compare by value.
    ''' </summary>
    Private Shared Function FindRelay(item As Object) As Boolean
        If item Is Nothing Then
            Return False
        ElseIf item = mSearchedValue Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Returns True when value is usable after the call, possibly replaced through ByRef by
    ''' defualt_value, and False when it is missing with no default to fall back on. Nothing becomes
    ''' the default when one is given, and an empty value likewise takes the default or gives False.
    ''' </summary>
    Public Shared Function has_valid_value(ByRef value As Object, Optional invalid_val As Object = Nothing, _
                                           Optional defualt_value As Object = Nothing) As Boolean
        'default value is used in case there is valid value but equals to invalid val
        If value Is Nothing Then
            If Not (defualt_value Is Nothing) Then
                value = defualt_value
                Return True
            Else
                Return False
            End If
        End If

        ' Without an invalid marker, any value with non-empty text is accepted, and a default only
        ' replaces a zero: value 0 with default 5 becomes 5 and returns True, while "abc" with
        ' default 5 stays "abc" and returns True.
        If invalid_val Is Nothing And value.ToString() <> "" Then
            Try 'if value can be parsed to the default value enum or Numeric, then no need to check for boundaries
                '      any valid number can be converted to number, zero cannot be intrepted as invalid
                'if value is something other than number, default value will be used

                If Not defualt_value Is Nothing Then

                    ' For a non-enum default the test is textual, so "0" is replaced but "00" is
                    ' not; for an enum default, Val compares the two numerically.
                    If Not defualt_value.GetType().IsEnum Then
                        If value.ToString() = "0" And defualt_value.ToString() <> "0" Then value = defualt_value
                    Else
                        If Val(value) = 0 And Val(defualt_value) <> 0 Then value = defualt_value
                    End If
                End If


                Return True
            Catch ex As Exception
                Return False
            End Try
        End If

        ' With a marker, equality is late-bound: value -1 against invalid -1 with default 0
        ' becomes 0 and returns True; without a default it returns False; any other value returns
        ' True unchanged.
        If Not invalid_val Is Nothing Then
            If value = invalid_val Then

                If Not defualt_value Is Nothing Then
                    value = defualt_value
                    Return True
                Else
                    Return False
                End If
            Else
                Return True
            End If
        End If

        ' Reached only with no marker and a value whose text is empty, so a given default replaces
        ' it and gives True, and no default gives False.
        If value Is Nothing And defualt_value Is Nothing Then Return False
        If value.ToString() = "" And defualt_value Is Nothing Then Return False
        If value Is Nothing And Not (defualt_value Is Nothing) Then
            value = defualt_value
            Return True
        End If


        If value.ToString() = "" And Not (defualt_value Is Nothing) Then
            value = defualt_value
            Return True
        End If

        If value = 0 And Not (defualt_value Is Nothing) Then
            value = defualt_value
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Compares case-insensitively with mSearchedValue, whose ToLower is called late-bound, so the
    ''' target must hold a String.
    ''' </summary>
    Public Shared Function FindItemInArray(item As String) As Boolean

        If item Is Nothing Then Return False
        Select Case item.GetType().Name
            Case "String"
                If item.ToLower = mSearchedValue.ToLower() Then Return True
            Case Else
                If item = mSearchedValue Then Return True
        End Select
        Return False
    End Function

    ''' <summary>
    ''' Chooses the match rule by the item's runtime type name: strings ignore case, combo_def
    ''' compares its grid_row, SiteCollectDefinition its FarmName, and objects with a cTable base
    ''' compare TableName; anything else uses late-bound =. Every branch compares against the shared
    ''' mSearchedValue.
    ''' </summary>
    Public Shared Function FindItemInArray(item As Object) As Boolean
        Dim Banana As combo_def

        If item Is Nothing Then Return False
        Select Case item.GetType().Name
            Case "String"
                If item.ToLower = mSearchedValue.ToLower() Then Return True
            Case "combo_def"
                Banana = item
                If Banana.grid_row = mSearchedValue Then Return True
            Case "SiteCollectDefinition"
                If item.FarmName = mSearchedValue Then Return True
            Case Else
                ' A cTable-derived item that fails the name test returns False here, so it never
                ' reaches the = comparison below.
                If IsVelvonoTableObject(item) Then
                    If item.TableName = mSearchedValue Then Return True
                    Return False
                End If

                If item = mSearchedValue Then Return True
        End Select
        Return False
    End Function

    ''' <summary>
    ''' Starts from the direct base type, so an object whose own class is cTable gives False. The
    ''' chain is walked until BaseType is Nothing and matched by simple Name only, so a class called
    ''' cTable in any namespace counts; "NONE" selects the default cTable, and each level checked is
    ''' written to Debug output.
    ''' </summary>
    Public Shared Function IsVelvonoTableObject(obj As Object, Optional ByVal RequiredBaseClassName As String = "NONE") As Boolean
        Dim objBaseType As Type

        objBaseType = obj.GetType().BaseType
        Dim inherit_cnt As Integer = 1
        If RequiredBaseClassName = "NONE" Then RequiredBaseClassName = "cTable"
        Try
            Do While Not objBaseType Is Nothing
                If objBaseType.Name = RequiredBaseClassName Then Return True
                Debug.WriteLine("objType name: {0} , {1}", objBaseType.Name, inherit_cnt)
                objBaseType = objBaseType.BaseType
                inherit_cnt += 1
            Loop
            Return False

        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Tests for a substring ignoring case: with target "fan", "Fan 1" and "exhaust fan" both
    ''' match.
    ''' </summary>
    Public Shared Function FindPartOfItemInArray(item As String) As Boolean

        If item Is Nothing Then Return False
        Select Case item.GetType().Name
            Case "String"
                Return item.ToLower.Contains(mSearchedValue.ToLower())
            Case Else
        End Select
        Return False
    End Function

    'returns the current value
    Public Shared Function increase(ByRef value As Short) As Short
        ' Post-increment: value 3 returns 3 and leaves value at 4.
        Increase = value
        value += 1
    End Function

    'decrease value by 1 to a minimum of min_value
    'retirns the current value
    Public Shared Function decrease(ByRef value As Short, Optional ByVal min_value As Short = 0) As Short
        ' Value 3 returns 3 and leaves 2; value 0 with min 0 returns 0 and stays 0.
        decrease = value
        value -= 1
        If value < min_value Then value = min_value
    End Function

    ''' <summary>
    ''' Returns the value before doubling: 5 returns 5 and leaves value at 10.
    ''' </summary>
    Public Shared Function mul2(ByRef value As Integer) As Integer
        mul2 = value
        value = value * 2
    End Function

End Class

Namespace Extensions
    ''' <summary>
    ''' In its own namespace, which DalnoMex alone imports, so that the other parts' unqualified
    ''' calls of Utilities.has_valid_value don't meet it.
    ''' </summary>
    Public Module UtilitiesValueExtensions
        ''' <summary>
        ''' Utilities.has_valid_value called on the value itself; the default it takes is written back.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension()>
        Public Function has_valid_value(Of T)(ByRef value As T, Optional invalid_val As Object = Nothing, Optional defualt_value As Object = Nothing) As Boolean
            ' Boxing lets the Object-typed ByRef parameter of Utilities.has_valid_value replace
            ' the value; the result is then converted back to T and written to the caller's
            ' variable even when it is unchanged.
            Dim boxed As Object = value
            has_valid_value = Utilities.has_valid_value(boxed, invalid_val, defualt_value)
            value = CType(boxed, T)
        End Function
    End Module
End Namespace

Public Module UtilitiesExtensions
    ''' <summary>
    ''' Lets a LinkedList take a collection initializer: each item goes to the end.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub Add(Of T)(list As LinkedList(Of T), item As T)
        ' A collection initializer calls Add once per item in order, so From {a, b, c} gives the
        ' list a, b, c.
        list.AddLast(item)
    End Sub
End Module
