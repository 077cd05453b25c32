Imports System.Globalization
Imports System.Reflection

Partial Public Class Utilities
#Region "Length and Size getter"
    ''' <summary>
    ''' Similar to C++'s  sizeof()
    ''' </summary>
    ''' <param name="obj">The object you wish to get its size</param>
    ''' <returns>the size in bytes of the array or object you sent</returns>
    ''' <remarks></remarks>
    Public Shared Function obj_len(obj As Object) As String
        If obj Is Nothing Then Return 0
        Dim arr_type As Type = obj.GetType     'get the stucture / array type
        Dim type_size As Integer = 0

        If arr_type.IsPrimitive = True Then
            Return Len(obj).ToString
        End If
        If arr_type.IsArray = True Then
            Select Case arr_type.GetElementType.Name
                Case "Byte", "SByte"
                    type_size = 1
                Case "Short", "UShort", "Int16", "UInt16"
                    type_size = 2
                Case "Integer", "UInteger", "Int32", "UInt32", "Single"
                    type_size = 4
                Case "Int64", "UInt64", "Long", "ULong", "Double"
                    type_size = 8
                Case Else
                    If arr_type.GetElementType.IsValueType = True Then
                        For i As Integer = 0 To CType(obj, Array).Length - 1
                            ' The size of the last element is used for every element, so elements
                            ' are taken to share one size.
                            type_size = sizeof(CType(obj, Array)(i))   'get the size of the array by the total size of each element
                        Next
                    End If
            End Select
        End If

        Return type_size * CType(obj, Array).Length   'returns the length in bytes of one element multipled by the number of elements in the array

    End Function


    ''' <summary>
    ''' Similar to C++'s  sizeof()
    ''' </summary>
    ''' <param name="obj">The object you wish to get its size</param>
    ''' <returns>the size in bytes of the object you sent</returns>
    ''' <remarks></remarks>
    Public Shared Function sizeof(obj As Object) As Integer
        If obj Is Nothing Then Return 0
        Dim eltype As Type = obj.GetType     'get the stucture / array type
        Dim ItemSize As Integer = 0
        Dim ItemTotalSize As Integer = 0

        If eltype.IsPrimitive = True Then
            Return Len(obj).ToString
        End If

        If eltype.IsEnum = True Then
            Return Len(obj).ToString
        End If


        If eltype.GetFields.Length > 0 Then 'if this is an object
            For Each member As MemberInfo In eltype.GetFields     'member represents a member (field) in the stracture
                If member.GetType.IsPrimitive = True Then
                    ItemTotalSize = Len(member)
                ElseIf DirectCast(member, FieldInfo).FieldType.IsPrimitive = True Then
                    Dim TempObj As Object = DirectCast(member, FieldInfo).GetValue(obj)
                    ItemSize = Len(TempObj)
                    ' Boolean fields are counted as 1 byte, not the size that Len reports for
                    ' them.
                    If DirectCast(member, FieldInfo).GetValue(obj).GetType.Name = "Boolean" Then ItemSize = 1
                ElseIf DirectCast(member, FieldInfo).FieldType.IsArray = True Then 'if item is array
                    'recursive
                    Dim TempObj As Object = DirectCast(member, FieldInfo).GetValue(obj)
                    ItemSize = obj_len(TempObj)
                ElseIf DirectCast(member, FieldInfo).IsStatic = True Then
                    ItemSize = 0
                ElseIf DirectCast(member, FieldInfo).FieldType.IsNested = True Then
                    'recursive
                    Dim TempObj As Object = DirectCast(member, FieldInfo).GetValue(obj)
                    ItemSize = sizeof(TempObj)
                ElseIf DirectCast(member, FieldInfo).FieldType.IsAnsiClass = True Then
                    'recursive
                    Dim TempObj As Object = DirectCast(member, FieldInfo).GetValue(obj)
                    ItemSize = sizeof(TempObj)
                End If
                ItemTotalSize = ItemTotalSize + ItemSize
            Next
        End If

        Return ItemTotalSize

    End Function
#End Region

    ''' <summary>
    ''' This steps through a record one field per call. LastReturnedFields keeps tokens such as
    ''' "name," or "name" plus an index plus ",", and each call returns the first field whose token
    ''' is not yet there. It returns Nothing once every field has been used.
    ''' </summary>
    Public Shared Function GetNextValueFromRecord(objRecord As Object, ByRef LastReturnedFields As String, ByRef NextIndexToReturn As Integer, ByRef valName As String) As Object
        Dim value_to_return As Object = Nothing
        Dim NextField As String = ""
        For Each member As MemberInfo In objRecord.GetType.GetFields  'member represent member in Record
            ' valName is set for each member visited, so after a return it names the field whose
            ' value was returned.
            valName = member.Name
            If DirectCast(member, FieldInfo).FieldType.IsPrimitive = True Then 'check if its number, Point, etc', they should come first
                NextField = member.Name + ","
                value_to_return = DirectCast(member, FieldInfo).GetValue(objRecord)
            ElseIf DirectCast(member, FieldInfo).FieldType.IsArray Then 'if not its likely an array that needs to be split to members
                If LastReturnedFields.Contains(member.Name + NextIndexToReturn.ToString + ",") = False Then 'check if member already worked on, otherwise skip it
                    Dim temp_object As Object = DirectCast(member, FieldInfo).GetValue(objRecord)
                    If NextIndexToReturn < CType(temp_object, Array).Length - 1 Then 'check that you read all items in temp_object
                        ' The index is advanced before reading, so the element returned is at the
                        ' incoming index plus one. After the last element is read the index goes
                        ' back to -1.
                        NextIndexToReturn += 1
                        value_to_return = CType(temp_object, Array)(NextIndexToReturn)
                        NextField = member.Name + (NextIndexToReturn - 1).ToString + ","
                        If NextIndexToReturn + 1 = CType(temp_object, Array).Length Then
                            NextIndexToReturn = -1
                        End If
                    End If
                End If
            End If
            If LastReturnedFields.Contains(NextField) = False Then  'check if member already worked on, otherwise skip it
                LastReturnedFields &= NextField
                Return value_to_return
            End If
        Next
        Return Nothing  'none has been found, return null
    End Function
    ''' <summary>
    ''' gets a structure with arrays of other stuctures and build the record members to be added as DataColumn to a datatable
    ''' </summary>
    ''' <param name="objRecord">an instance of the object structure you built</param>
    ''' <param name="EmptyDataTable">an DataTable (with our with no columns) (this is a ByRef parameter)</param>
    ''' <param name="NestedTypeName">in case of recurtion, the index is determined by the record name + it's array cell, i.e. BLOCKs1</param>
    ''' <remarks>if I got two arrays of structers, then I want the columns to be mixed index</remarks>
    Public Shared Sub AddColumnsFromRecordMembersToDataTable(ByVal objRecord As Object, ByRef EmptyDataTable As DataTable, Optional ByVal NestedTypeName As String = "")
        Dim ColName As String = ""
        For Each member As MemberInfo In objRecord.GetType.GetFields  'member represent member in Record
            If DirectCast(member, FieldInfo).FieldType.IsPrimitive = True Then 'check if its number, Point, etc', they should come first
                ColName = member.Name
                If NestedTypeName <> "" Then ColName = NestedTypeName & "_" & member.Name  'the name of the column needs to be the name of the record + name of the record member
                Dim NewColumn As DataColumn
                ' Primitive members become String columns. Names containing "day"
                ' (case-insensitive) and "RecordIndex" keep the field's own type.
                If ColName <> "GrowthDay" And ColName <> "RecordIndex" And ColName.ToLower <> "day" And ColName.ToLower.Contains("day") = False Then
                    NewColumn = New DataColumn(ColName, System.Type.GetType("System.String"))
                Else
                    NewColumn = New DataColumn(ColName, DirectCast(member, FieldInfo).FieldType)
                End If

                EmptyDataTable.Columns.Add(NewColumn)
            ElseIf DirectCast(member, FieldInfo).FieldType.IsArray Then 'if not its likely an array that needs to be split to members
                Dim temp_object As Object = DirectCast(member, FieldInfo).GetValue(objRecord)
                ' The element type is taken from element 0, so array members must be non-empty and
                ' element 0 must not be Nothing.
                Dim temp_type = CType(temp_object, Array)(0).GetType
                If temp_type.IsValueType = True Then     'must skip reference type
                    For i As Integer = 0 To CType(temp_object, Array).Length - 1
                        ' Indexes in column names are one-based, e.g. the first element of BLOCKs
                        ' gives the prefix "BLOCKs_1".
                        ColName = member.Name & "_" & (i + 1).ToString  'based on the name and index
                        AddColumnsFromRecordMembersToDataTable(CType(temp_object, Array)(i), EmptyDataTable, ColName)
                    Next
                Else 'case of string array
                    For i As Integer = 0 To CType(temp_object, Array).Length - 1
                        ColName = member.Name + "_" & (i + 1).ToString  'based on the name and index
                        If NestedTypeName <> "" Then ColName = NestedTypeName & "_" & ColName
                        Dim NewColumn As New DataColumn(ColName, System.Type.GetType("System.String"))
                        EmptyDataTable.Columns.Add(NewColumn)
                    Next
                End If

            End If
        Next
        objRecord = Nothing
    End Sub

    'used to define a combo to grid to set values to the combo before assiging it
    Public Shared Sub define_grid_cell_combo(ByVal row_in_grid As Integer, ByVal num_of_combo_items As Integer, ByVal combo_name As String, ByRef combo_rows As Object, _
                                             Optional ByVal combo_type As Type = Nothing, Optional ByVal combo_values As Object = Nothing)
        Dim combo As New combo_def
        Dim i As Integer = 0

        combo.grid_row = row_in_grid
        combo.name = combo_name
        If combo_type IsNot Nothing Then combo.type = combo_type
        ' A count of -1 means one combo row per value of the enum combo.type, so combo.type must
        ' be an enum in that case.
        If num_of_combo_items = -1 Then
            num_of_combo_items = System.Enum.GetValues(combo.type).Length  'by defaults
        End If
        combo.nof_combo_rows = num_of_combo_items
        combo.ComboAlreadyAddedToGrid = False       'when first defined, it is not added to the combo
        If combo_values IsNot Nothing Then combo.combo_values = combo_values
        ' New combos are always appended at the end of combo_rows.
        combo_rows.Insert(combo_rows.Count, combo)
    End Sub

    'used to get the value of a cell in a grid based on the name written inthe cell and not based on the placement of the cell
    'assuming name of the cell is a the cell on the left (cell 3)
    Public Shared Function GetValueFromGridByName(dg_table As datagridTable, ByVal param_name As String, Optional ByVal param_index As Integer = 0, Optional ByRef param_row_number As Integer = 0, Optional ByVal DefaultValue As Object = Nothing) As Object
        ' Rows are found by the name in Column3. When the name appears more than once, param_index
        ' picks among them and must be less than the match count.
        Dim rows() As DataRow = dg_table.GetDataTable.Select("Column3='" & param_name & "'")
        Dim return_value As Object = Nothing

        If rows.Length = 0 Then
            return_value = DefaultValue
        Else
            ' The value comes from the column at index 1 and the row number from the column at
            ' index 3.
            return_value = rows(param_index).Item(1)
            param_row_number = rows(param_index).Item(3)
        End If

        Return return_value
    End Function
    'used to get the value of a cell in a grid based on the name written inthe cell and not based on the placement of the cell
    'assuming name of the cell is a the cell on the left (cell 3)
    Public Shared Function GetRowNumFromGridByName(dg_table As datagridTable, ByVal param_name As String, Optional ByVal param_index As Integer = 0, Optional ByVal DefaultValue As Object = Nothing) As Object
        Dim rows() As DataRow = dg_table.GetDataTable.Select("Column3='" & param_name & "'")
        Dim return_value As Object = Nothing

        ' When no row carries the name, DefaultValue is returned and nothing is looked up.
        If rows.Length = 0 Then
            return_value = DefaultValue
        Else
            return_value = rows(param_index).Item(3)
        End If

        Return return_value
    End Function

    Public Shared Function row_is_combo(row_num As Integer, combo_rows As List(Of Object)) As Boolean
        mSearchedValue = row_num

        If combo_rows.Exists(AddressOf FindItemInArray) = True Then Return True

        Return False
    End Function

#Region "Version"
    Public Shared Function GetLastVersionPart(ByVal version_part As VersionPart, ByVal version_part_value As Int16, ByRef controller_exist_versions_tables As List(Of String), Optional ByVal get_last As Boolean = False) As Int16
        Dim ver_candidate As String
        Dim ver_remain As New List(Of String)
        Dim return_version_part As Int16 = version_part_value
        ' VersionPartIndex must be filled before this is called. It holds, for each version part,
        ' the start position of a two-digit number in the version names.
        Dim LastIndex As Int16 = VersionPartIndex(version_part)

        ' This takes the last entry of the list as the answer and narrows the ByRef list to that
        ' single entry.
        If get_last = True Then
            ver_candidate = controller_exist_versions_tables(controller_exist_versions_tables.Count - 1)
            return_version_part = Val(ver_candidate.Substring(LastIndex, 2))
            ver_remain.Add(controller_exist_versions_tables(controller_exist_versions_tables.Count - 1))
            controller_exist_versions_tables = ver_remain
            Return return_version_part
        End If

        If controller_exist_versions_tables.Count = 1 Then  'only one option is left, so lets save time and use this option'
            If LastIndex >= controller_exist_versions_tables(0).Length Then Return 0
            return_version_part = Val(controller_exist_versions_tables(0).Substring(LastIndex, 2))
            Return return_version_part
        End If

        ' Candidates too short to hold this part are kept. Candidates whose two digits differ from
        ' the requested value are dropped.
        For Each ver_candidate In controller_exist_versions_tables          'going over the candidates
            If LastIndex >= ver_candidate.Length Then   'reached end of string
                ver_remain.Add(ver_candidate)
                Continue For
            End If
            If Val(ver_candidate.Substring(LastIndex, 2)) = version_part_value Then     'remove all candiates that not contain the value
                ver_remain.Add(ver_candidate)
            End If
        Next

        ' The candidate list is replaced only when something matched, so a failed search leaves it
        ' unchanged for the lower retry.
        If ver_remain.Count > 0 Then    'save to version candidate ony if we have at list one match
            controller_exist_versions_tables = ver_remain
        End If

        ' Each retry tries the next lower value and stops at 0. If nothing ever matches, the value
        ' that was asked for is returned.
        If ver_remain.Count = 0 Then        'if not found any match, try the next lower version number
            If version_part_value > 0 Then
                return_version_part = GetLastVersionPart(version_part, version_part_value - 1, controller_exist_versions_tables)
            End If
        End If

        Return return_version_part

    End Function
    Public Shared Function GetLastVersionInVersionRange(version_major As Byte, version_minor As Byte, version_revision As Byte, controller_exist_versions_tables As List(Of String)) As String
        Dim ret_ver_string As String
        Dim minor_changed As Boolean = False
        Dim tmp_version_major As Int16 = GetLastVersionPart(VersionPart.ControllerMajor, version_major, controller_exist_versions_tables)

        ' If the major version had to fall back to a lower one, the minor and revision are taken
        ' from the last remaining candidate rather than from the requested values.
        If tmp_version_major <> version_major Then minor_changed = True

        version_major = tmp_version_major
        version_minor = GetLastVersionPart(VersionPart.ControllerMinor, version_minor, controller_exist_versions_tables, minor_changed)
        version_revision = GetLastVersionPart(VersionPart.ControllerRevision, version_revision, controller_exist_versions_tables, minor_changed)

        ' Each part is two digits, e.g. major 3, minor 1, revision 7 give "03_01_07".
        ret_ver_string = String.Format("{0:00}", version_major) & "_" & String.Format("{0:00}", version_minor) & "_" & String.Format("{0:00}", version_revision)
        Return ret_ver_string
    End Function

#End Region

    ''' <summary>
    ''' merges the shortest list into the longest list
    ''' </summary>
    ''' <param name="TargetLongestA">this is the target list longest string(passed by ref)</param>
    ''' <param name="TargetShortedB">this is the target list shortest string(passed by ref) in case that input A is longer than input B it will switch the values</param>
    ''' <param name="CommonList">this is the output list with all the mayches</param>
    Public Shared Sub SetTheLongestList(ByRef TargetLongestA As List(Of Object), ByRef TargetShortedB As List(Of Object), ByRef CommonList As List(Of Object))
        Dim TempList As List(Of Object)

        If CommonList Is Nothing Then CommonList = New List(Of Object)

        ' The lists are swapped when the second is longer, so the caller's ByRef variables end up
        ' holding the longer list in TargetLongestA.
        If TargetShortedB.Count > TargetLongestA.Count Then      'then switch the values
            TempList = TargetLongestA
            TargetLongestA = TargetShortedB
            TargetShortedB = TempList
        End If

        ' CommonList is made the same list object as TargetLongestA, so every item added below
        ' also lands in TargetLongestA. For example, A={1,2,3} and B={3,4} give A = CommonList =
        ' {1,2,3,4}. Any earlier content of CommonList is dropped.
        CommonList = TargetLongestA     'add to the output all members of the longest list

        For MemberIndex As Integer = 0 To TargetShortedB.Count - 1  'docus on the shortest
            ' Items are matched with Contains, which uses Equals. Because the target list grows
            ' during the loop, a value repeated in the shorter list is added only once.
            If TargetLongestA.Contains(TargetShortedB(MemberIndex)) = False Then    'the must simpler way of doing this but still does the trick as long as each of the elements has a unique value in the list
                CommonList.Add(TargetShortedB(MemberIndex))
            End If
        Next
    End Sub
    ''' <summary>
    ''' merges the shortest array into the longest array
    ''' </summary>
    ''' <param name="TargetLongestA">this is the target list longest string(passed by ref)</param>
    ''' <param name="TargetShortedB">this is the target list shortest string(passed by ref) in case that input A is longer than input B it will switch the values</param>
    ''' <param name="CommonList">this is the output list with all the mayches</param>
    Public Shared Sub SetTheLongestList(ByRef TargetLongestA() As Object, ByRef TargetShortedB() As Object, ByRef CommonList() As Object)
        ' The arrays are copied into new lists, so the caller's two input arrays are never swapped
        ' or changed; only CommonList is written.
        Dim TargetLongestAList As New List(Of Object)(TargetLongestA)
        Dim TargetShortedBList As New List(Of Object)(TargetShortedB)
        Dim CommonListList As New List(Of Object)

        SetTheLongestList(TargetLongestAList, TargetShortedBList, CommonListList)
        CommonList = CommonListList.ToArray

    End Sub

    ''' <summary>
    ''' split the string into list, than cut the items that overlapped then join again
    ''' </summary>
    ''' <param name="TargetLongestA"></param>
    ''' <param name="TargetShortedB"></param>
    ''' <param name="CommonList"></param>
    ''' <param name="Delimiter">usually is ";"</param>
    Public Shared Sub SetTheLongestList(ByRef TargetLongestA As String, ByRef TargetShortedB As String, ByRef CommonList As String, Delimiter As String)

        ' An empty input string still splits into one empty item, which then takes part in the
        ' merge.
        Dim TargetLongestAList As New List(Of Object)(TargetLongestA.Split(Delimiter))
        Dim TargetShortedBList As New List(Of Object)(TargetShortedB.Split(Delimiter))
        Dim CommonListList As New List(Of Object)

        SetTheLongestList(TargetLongestAList, TargetShortedBList, CommonListList)

        TargetLongestA = ""
        For Each st As String In TargetLongestAList
            If TargetLongestA <> "" Then TargetLongestA &= Delimiter
            TargetLongestA &= st
        Next

        TargetShortedB = ""
        For Each st As String In TargetShortedBList
            If TargetShortedB <> "" Then TargetShortedB &= Delimiter
            TargetShortedB &= st
        Next

        ' CommonList is not cleared first, so the merged items are appended to whatever text it
        ' already holds. For example, "a;b;c" and "c;d" with ";" into an empty CommonList give
        ' "a;b;c;d".
        For Each st As String In CommonListList
            If CommonList <> "" Then CommonList &= Delimiter
            CommonList &= st
        Next

    End Sub

#Region "Time related Functions"

    Public Shared Function FromMinutesToMiliSec(NumberOfMinutes As Integer) As Integer
        Dim MiliSecondes As Integer = 0
        MiliSecondes = ONE_MINUTE_IN_MILI_SEC * NumberOfMinutes
        Return MiliSecondes
    End Function


    Public Shared Function FromMinutesToSeconds(NumberOfMinutes As Integer) As Integer
        Dim Seconds As Integer = 0
        Seconds = ONE_MINUTE_IN_SEC * NumberOfMinutes
        Return Seconds
    End Function

    Public Shared Function GetGegionalDateFormat() As String

        'Gets the DateTimeFormatInfo of the current culture.
        Dim dateFormatPattern As DateTimeFormatInfo = CultureInfo.CurrentCulture.DateTimeFormat

        ' The result is month-first when the short date pattern puts "m/d" first, and day-first
        ' otherwise.
        If dateFormatPattern.ShortDatePattern.ToLower.Contains("m/d") Then
            Return "MM/dd/yyyy"
        End If

        Return "dd/MM/yyyy"

    End Function


    Public Shared Function FromNumToTime(Time As Object)
        Dim TempTime As String
        Dim tempHour As Integer
        Dim tempMinute As Integer

        ' Integer division gives the hours and Mod gives the minutes, e.g. 125 gives "02:05".
        ' Hours of 24 or more are not wrapped.
        tempHour = Time \ 60
        tempMinute = Fix(Time) Mod 60

        If tempHour < 10 Then
            ' Str puts a leading space before positive numbers, which is why every piece is
            ' trimmed.
            TempTime = "0" & Trim(Str(tempHour))
        Else : TempTime = Str(tempHour)
        End If

        If tempMinute < 10 Then
            TempTime = Trim(TempTime) & ":" & ("0" & Trim(Str(tempMinute)))
        Else : TempTime = Trim(TempTime) & ":" & Trim(Str(tempMinute))
        End If

        Return Trim(TempTime)

    End Function

    Public Shared Function FromNumToTime(Time As Short) As String
        Dim TempTime As String
        Dim tempHour As Integer
        Dim tempMinute As Integer

        tempHour = Time \ 60
        tempMinute = Fix(Time) Mod 60

        If tempHour < 10 Then
            TempTime = "0" & Trim(Str(tempHour))
        Else : TempTime = Str(tempHour)
        End If

        If tempMinute < 10 Then
            TempTime = Trim(TempTime) & ":" & ("0" & Trim(Str(tempMinute)))
        Else : TempTime = Trim(TempTime) & ":" & Trim(Str(tempMinute))
        End If

        Return Trim(TempTime)

    End Function

    Public Shared Function FromDosTimeFormatToTime(Time As Int64, part_to_show As Date_Part) As Object
        ' DOS packed timestamp layout: bits 0-4 seconds field, 5-10 minutes, 11-15 hours, 16-20
        ' day, 21-24 month, 25-31 years since 1980. For example, a year field of 40, month 6 and
        ' day 15 give 15\6\2020.
        Dim Second As Short = (Time And &H1F) * 2
        Dim Minute As Short = (Time >> 5) And &H3F
        Dim Hour As Short = (Time >> 11) And &H1F
        Dim day As Short = (Time >> 16) And &H1F
        Dim month As Object = (Time >> 21) And &HF
        Dim year As Object = ((Time >> 25) And &H7F) + 1980
        Dim Second_string As String
        Dim Month_string As String
        Dim Hour_string As String
        Dim Minute_string As String
        Dim day_string As String
        Dim temp As String = ""


        ' A zero timestamp means no date was set and gives an empty string for every part.
        If Time = 0 Then Return ""

        ' Date range checks are applied only for parts whose enum value is above 1.
        If part_to_show > 1 Then
            If year <= 0 Then Return ""
            If month >= 13 Or month <= 0 Then Return ""
            If day > 31 Or day <= 0 Then Return ""
        End If


        ' A padding string is "0" only for single-digit values; otherwise it stays Nothing and
        ' adds nothing to the text. For example, hour 9 and minute 5 give "09:05".
        If Second.ToString.Length = 1 Then Second_string = "0"
        If Minute.ToString.Length = 1 Then Minute_string = "0"
        If Hour.ToString.Length = 1 Then Hour_string = "0"
        If day.ToString.Length = 1 Then day_string = "0"
        If month.ToString.Length = 1 Then Month_string = "0"

        Select Case part_to_show
            Case Date_Part.All
                temp = CStr(day) & "\" & month & "\" & year & " " & Hour & ":" & Minute & ":" & Second
            Case Date_Part.Date_only  'date only
                ' The range checks do not compare the day with the month's length, so a day such
                ' as 30 in month 2 makes New Date throw.
                Dim tempDate As New Date(year, month, day)
                temp = CStr(tempDate)
            Case Date_Part.Day_Only  'day number of the month only
                temp = CStr(day)
            Case Date_Part.Day_Time  'day and time of the month only
                temp = CStr(day) & " " & Hour_string & CStr(Hour) & ":" & Minute_string & CStr(Minute) & ":" & Second_string & CStr(Second)
            Case Date_Part.Day_Time_Without_Seconds  'day and time of the month and internally no seconds
                temp = CStr(day) & " " & Hour_string & CStr(Hour) & ":" & Minute_string & CStr(Minute)
            Case Date_Part.Time_Only  'Time Only
                temp = Hour_string & CStr(Hour) & ":" & Minute_string & CStr(Minute) & ":" & Second_string & CStr(Second)
            Case Date_Part.Time_Without_Seconds  'Time without seconds
                temp = Hour_string & CStr(Hour) & ":" & Minute_string & CStr(Minute)
            Case Date_Part.Year  'Year Only
                temp = CStr(year)
            Case Date_Part.Year_Month  'month and year
                temp = month & "\" & year
        End Select

        Return temp

    End Function

    Public Shared Function FromDosTimeFormatToTime(Time As Int64) As Object
        'http://stackoverflow.com/questions/141296/file-date-modified-of-device-representation

        Dim Second As Short = Time And &H1F
        Dim Minute As Short = (Time >> 5) And &H3F
        Dim Hour As Short = (Time >> 11) And &H1F
        Dim day As Short = (Time >> 16) And &H1F
        Dim month As Object = (Time >> 21) And &HF
        Dim year As Object = ((Time >> 25) And &H7F) + 1980
        Dim Second_string As String
        Dim Month_string As String
        Dim Hour_string As String
        Dim Minute_string As String
        Dim day_string As String
        Dim temp As String = ""

        ' This overload has no zero check, so a zero timestamp gives "00:00".
        If Minute.ToString.Length = 1 Then Minute_string = "0"
        If Hour.ToString.Length = 1 Then Hour_string = "0"
        If day.ToString.Length = 1 Then day_string = "0"
        If month.ToString.Length = 1 Then Month_string = "0"

        temp = Hour_string & CStr(Hour) & ":" & Minute_string & CStr(Minute)


        Return temp

    End Function


#End Region

End Class
