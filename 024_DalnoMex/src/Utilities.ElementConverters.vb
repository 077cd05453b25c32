' Converts typed values to and from byte buffers exchanged with controllers, and finds the XML
' command set and the per-command size and version that match a controller's firmware. The
' ElementConverter methods pick a width from the runtime type of the boxed value they receive: 2
' bytes for Short or UShort, 4 for Integer, UInteger or Single, and 1 for Byte. They read or write
' that many bytes at Index, and the variants taking Index ByRef advance it, so successive calls
' walk a packed record field by field. GetControllerCommandsData loads ControllersCommands.DB and
' returns one version element, inside which GetCommandData then looks up a single command.
' DisposeObject and HasMethod do the reflection-based cleanup used by both lookups, and the
' remaining helpers test controller families, debugger state, grid event handlers and user input.
Imports System.ComponentModel
Imports System.IO
Imports System.Management
Imports System.Reflection
Imports System.Text
Imports System.Windows.Forms
Imports System.Xml.Linq
Imports Microsoft.Win32
Imports TeldaRo.Logger

Partial Public Class Utilities


    ''' <summary>
    ''' Methods that handle with Big Endian/Little Endian
    ''' </summary>
    Public Shared Sub ElementConverter(ByRef Buff As Byte(), ByRef Data As Object, ConvertDirection As DataDirection, ByRef Index As Integer, IsBigEndian As Boolean)
        ' Data must hold a value of the wanted type on entry, because only its runtime type
        ' selects the conversion; on return it holds the decoded value. Exceptions are caught and
        ' ignored inside this method.
        Dim i, Endianess, ConvertedSize As Integer
        Dim ConvertBuffer() As Byte
        Try
            ' Only the starting position is checked. An Index at or past the end sets Data to the
            ' Integer 0, whatever type it held, and leaves Index unchanged.
            If Index >= Buff.Length Then
                Data = 0
                Exit Sub
            End If

            If IsBigEndian Then
                ' A type not listed here leaves ConvertedSize at 0, which gives an empty
                ' ConvertBuffer and copies no bytes.
                If (TypeOf (Data) Is Short) Or (TypeOf (Data) Is UShort) Then
                    ConvertedSize = 2
                ElseIf (TypeOf (Data) Is Integer) Or (TypeOf (Data) Is UInteger) Then
                    ConvertedSize = 4
                ElseIf TypeOf (Data) Is Single Then
                    ConvertedSize = 4
                ElseIf TypeOf (Data) Is Byte Then
                    ConvertedSize = 1
                End If
                ReDim ConvertBuffer(ConvertedSize - 1)

                If (ConvertDirection = DataDirection.DATA_TO_PC) Then    'to pc
                    Endianess = 0
                    ' Copies the field into ConvertBuffer in reverse, so BitConverter, which
                    ' decodes in the host's byte order (little-endian on usual Windows hardware),
                    ' sees the least significant byte first. Example: bytes 12 34 at Index become
                    ' 34 12, which ToInt16 reads as &H1234.
                    For i = Index + ConvertedSize - 1 To Index Step -1
                        ConvertBuffer(Endianess) = Buff(i)
                        Endianess += 1
                    Next

                    If (TypeOf (Data) Is Short) Then
                        Data = BitConverter.ToInt16(ConvertBuffer, 0)
                        Index += 2
                    ElseIf (TypeOf (Data) Is UShort) Then
                        Data = BitConverter.ToUInt16(ConvertBuffer, 0)
                        Index += 2
                    ElseIf (TypeOf (Data) Is Integer) Then
                        Data = BitConverter.ToInt32(ConvertBuffer, 0)
                        Index += 4
                    ElseIf (TypeOf (Data) Is UInteger) Then
                        Data = BitConverter.ToUInt32(ConvertBuffer, 0)
                        Index += 4
                    ElseIf (TypeOf (Data) Is Single) Then
                        Data = BitConverter.ToSingle(ConvertBuffer, 0)
                        Index += 4
                    ElseIf (TypeOf (Data) Is Byte) Then
                        ' A single byte needs no reordering, so it is read straight from Buff.
                        Data = Buff(Index)
                        Index += 1
                    End If
                Else                                                          'to controller
                    ' GetBytes is late-bound here, so its overload is chosen by the boxed value's
                    ' runtime type: a Short yields 2 bytes and a Single 4. The bytes are written
                    ' last to first, so &H1234, which GetBytes gives as 34 12, goes out as 12 34.
                    ConvertBuffer = BitConverter.GetBytes(Data)
                    Endianess = 0
                    For i = ConvertedSize - 1 To 0 Step -1
                        Buff(Index + Endianess) = ConvertBuffer(i)
                        Endianess += 1
                    Next
                    Index += ConvertedSize
                End If
            Else                                                             'Little Endian
                ' Little-endian data already matches the host order, so BitConverter reads
                ' directly at Index with no staging copy.
                If (ConvertDirection = DataDirection.DATA_TO_PC) Then  'to pc
                    If (TypeOf (Data) Is Short) Then
                        Data = BitConverter.ToInt16(Buff, Index)
                        Index += 2
                    ElseIf (TypeOf (Data) Is UShort) Then
                        Data = BitConverter.ToUInt16(Buff, Index)
                        Index += 2
                    ElseIf (TypeOf (Data) Is Integer) Then
                        Data = BitConverter.ToInt32(Buff, Index)
                        Index += 4
                    ElseIf (TypeOf (Data) Is UInteger) Then
                        Data = BitConverter.ToUInt32(Buff, Index)
                        Index += 4
                    ElseIf (TypeOf (Data) Is Single) Then
                        Data = BitConverter.ToSingle(Buff, Index)
                        Index += 4
                    ElseIf (TypeOf (Data) Is Byte) Then
                        Data = Buff(Index)
                        Index += 1
                    End If
                Else
                    ' Writing needs the width worked out here, whereas the read branch gets it
                    ' implicitly from the BitConverter call.
                    If (TypeOf (Data) Is Short) Or (TypeOf (Data) Is UShort) Then
                        ConvertedSize = 2
                    ElseIf (TypeOf (Data) Is Integer) Or (TypeOf (Data) Is UInteger) Then
                        ConvertedSize = 4
                    ElseIf TypeOf (Data) Is Single Then
                        ConvertedSize = 4
                    ElseIf TypeOf (Data) Is Byte Then
                        ConvertedSize = 1
                    End If
                    ReDim ConvertBuffer(ConvertedSize - 1)
                    ConvertBuffer = BitConverter.GetBytes(Data)
                    ' Bytes go out in the order GetBytes produced them, least significant first.
                    ' Buff must already have ConvertedSize bytes free from Index.
                    For i = 0 To ConvertedSize - 1
                        Buff(Index + i) = ConvertBuffer(i)
                    Next
                    Index += ConvertedSize
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Little-endian only, with Index passed by value and defaulting to 1. It converts at a fixed
    ''' offset and never reports a new position, so a caller reading several fields must compute
    ''' each offset itself. Exceptions are caught and ignored.
    ''' </summary>
    Public Shared Sub ElementConverter(ByRef Buff As Byte(), ByRef Data_Type As Object, ConvertDirection As DataDirection, Optional Index As Integer = 1)
        Dim i, ConvertedSize As Integer
        Dim ConvertBuffer() As Byte

        Try
            If (ConvertDirection = DataDirection.DATA_TO_PC) Then    'to pc
                If (TypeOf (Data_Type) Is Short) Then
                    Data_Type = BitConverter.ToInt16(Buff, Index)
                ElseIf (TypeOf (Data_Type) Is UShort) Then
                    Data_Type = BitConverter.ToUInt16(Buff, Index)
                ElseIf (TypeOf (Data_Type) Is Integer) Then
                    Data_Type = BitConverter.ToInt32(Buff, Index)
                ElseIf (TypeOf (Data_Type) Is UInteger) Then
                    Data_Type = BitConverter.ToUInt32(Buff, Index)
                ElseIf (TypeOf (Data_Type) Is Single) Then
                    Data_Type = BitConverter.ToSingle(Buff, Index)
                ElseIf (TypeOf (Data_Type) Is Byte) Then
                    Data_Type = Buff(Index)
                End If
            Else
                If (TypeOf (Data_Type) Is Short) Or (TypeOf (Data_Type) Is UShort) Then
                    ConvertedSize = 2
                ElseIf (TypeOf (Data_Type) Is Integer) Or (TypeOf (Data_Type) Is UInteger) Then
                    ConvertedSize = 4
                ElseIf (TypeOf (Data_Type) Is Single) Then
                    ConvertedSize = 4
                ElseIf (TypeOf (Data_Type) Is Byte) Then
                    ConvertedSize = 1
                End If
                ReDim ConvertBuffer(ConvertedSize - 1)
                ConvertBuffer = BitConverter.GetBytes(Data_Type)
                For i = 0 To ConvertedSize - 1
                    Buff(Index + i) = ConvertBuffer(i)
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same little-endian conversion as the overload above, but it advances Index and has no
    ''' exception handling, so a short buffer raises to the caller. Enum values are handed to
    ''' ElementConverterE.
    ''' </summary>
    Public Shared Sub ElementConverterA(ByRef Buff As Byte(), ByRef Data_Type As Object, ConvertDirection As DataDirection, ByRef Index As Integer)
        Dim i, ConvertedSize As Integer
        Dim ConvertBuffer() As Byte

        If Data_Type.GetType.IsEnum Then
            ElementConverterE(Buff, Data_Type, ConvertDirection, Index)
        Else
            If (ConvertDirection = DataDirection.DATA_TO_PC) Then    'to pc
                If (TypeOf (Data_Type) Is Short) Then
                    Data_Type = BitConverter.ToInt16(Buff, Index)
                    Index += 2
                ElseIf (TypeOf (Data_Type) Is UShort) Then
                    Data_Type = BitConverter.ToUInt16(Buff, Index)
                    Index += 2
                ElseIf (TypeOf (Data_Type) Is Integer) Then
                    Data_Type = BitConverter.ToInt32(Buff, Index)
                    Index += 4
                ElseIf (TypeOf (Data_Type) Is UInteger) Then
                    Data_Type = BitConverter.ToUInt32(Buff, Index)
                    Index += 4
                ElseIf (TypeOf (Data_Type) Is Single) Then
                    Data_Type = BitConverter.ToSingle(Buff, Index)
                    Index += 4
                ElseIf (TypeOf (Data_Type) Is Byte) Then
                    Data_Type = Buff(Index)
                    Index += 1
                ElseIf Data_Type.GetType.Name = "Boolean" Then
                    ' A Boolean is read as one byte, so Data_Type comes back as a Byte rather than
                    ' a Boolean.
                    Data_Type = Buff(Index)
                    Index += 1
                End If
            Else                                                             'to controller
                If (TypeOf (Data_Type) Is Short) Or (TypeOf (Data_Type) Is UShort) Then
                    ConvertedSize = 2
                ElseIf (TypeOf (Data_Type) Is Integer) Or (TypeOf (Data_Type) Is UInteger) Then
                    ConvertedSize = 4
                ElseIf (TypeOf (Data_Type) Is Single) Then
                    ConvertedSize = 4
                ElseIf (TypeOf (Data_Type) Is Byte) Or (Data_Type.GetType.Name = "Boolean") Then
                    ConvertedSize = 1
                End If
                ReDim ConvertBuffer(ConvertedSize - 1)
                ConvertBuffer = BitConverter.GetBytes(Data_Type)
                For i = 0 To ConvertedSize - 1
                    Buff(Index + i) = ConvertBuffer(i)
                Next
                Index += ConvertedSize
            End If
        End If
    End Sub

    ''' <summary>
    ''' Advances Index by the width of the value's type without touching any buffer, which skips a
    ''' field. Types other than the six listed leave Index unchanged.
    ''' </summary>
    Public Shared Sub ElementConverterB(Data_Type As Object, ByRef Index As Integer)
        If (TypeOf (Data_Type) Is Short) Then
            Index += 2
        ElseIf (TypeOf (Data_Type) Is UShort) Then
            Index += 2
        ElseIf (TypeOf (Data_Type) Is Integer) Then
            Index += 4
        ElseIf (TypeOf (Data_Type) Is UInteger) Then
            Index += 4
        ElseIf (TypeOf (Data_Type) Is Single) Then
            Index += 4
        ElseIf (TypeOf (Data_Type) Is Byte) Then
            Index += 1
        End If
    End Sub

    Public Shared Sub ElementConverterE(ByRef Buff As Byte(), ByRef Data_Type As Object, ConvertDirection As DataDirection, ByRef Index As Integer)
        Dim ConvertBuffer() As Byte
        Dim i, ConvertedSize As Integer
        ' Enums are converted by their underlying integral type, matched by its lower-cased name;
        ' for example, an enum declared As Byte matches "byte". After a read, Data_Type holds a
        ' plain number rather than the enum, and underlying types not listed leave it unchanged.
        ' No exception is caught here.
        Dim UndrlyingName As Type = System.Enum.GetUnderlyingType(Data_Type.GetType)
        If (ConvertDirection = DataDirection.DATA_TO_PC) Then    'to pc
            Select Case UndrlyingName.Name.ToLower
                Case "byte"
                    Data_Type = Buff(Index)
                Case "sbyte"
                    Data_Type = Buff(Index)
                Case "int32"
                    Data_Type = BitConverter.ToInt32(Buff, Index)
                Case "uint32"
                    Data_Type = BitConverter.ToUInt32(Buff, Index)
                Case "int16"
                    Data_Type = BitConverter.ToInt16(Buff, Index)
                Case "uint16"
                    Data_Type = BitConverter.ToUInt16(Buff, Index)
            End Select
            Index += Len(Data_Type)
        Else
            ' Writing copies the GetBytes output, least significant byte first, for Len(Data_Type)
            ' bytes, and Index advances by the same count.
            ReDim ConvertBuffer(Len(Data_Type) - 1)
            ConvertedSize = Len(Data_Type)
            ConvertBuffer = BitConverter.GetBytes(Data_Type)
            For i = 0 To ConvertedSize - 1
                Buff(Index + i) = ConvertBuffer(i)
            Next
            Index += ConvertedSize
        End If
    End Sub

    ''' <summary>
    ''' Returns the Command data from Database\ControllersCommands.DB
    ''' </summary>
    ''' <param name="ControllerCommandsSet">Reference to an XElement that represents the commands set</param>
    ''' <param name="ControlType">Controller type - Enum - ControllerType</param>
    ''' <param name="major">Firmware major version</param>
    ''' <param name="minor">Firmware minor version</param>
    ''' <param name="revision">Firmware revision version</param>
    ''' <param name="memoryVersion">memmory version where available</param>
    ''' <returns>Return the appropriate commands set</returns>
    Public Shared Function GetControllerCommandsData(ByRef ControllerCommandsSet As XElement, ControlType As ControllerType, major As Short, minor As Short, revision As Short, memoryVersion As Integer)
        ' The incoming ControllerCommandsSet is returned unchanged when no element matches or
        ' loading fails, so the caller's previous set survives.
        Dim doc As XElement
        Dim cmdsVers As List(Of Integer)
        Dim Versions As List(Of String)
        Dim VersionToCheck As Integer
        Dim vers As String
        Dim ds As String = ""
        Dim commandsData As IEnumerable(Of XElement) = Nothing
        Dim blnRevIsString As Boolean = False

        ' For AC-family controllers, the revision is left out of the version number built below.
        If ALL_AC.Contains(ControlType) Then
            blnRevIsString = True
        End If

        WriteLoggerFile("Utilities", "GetControllerCommandsData", 0, 0, $"ControlType={ControlType.ToString()}, major={major}, minor={minor}, revision={revision} ", 0, True, False, "", False, False)

        Try

            ' DBFolder is concatenated directly, so it must end with a path separator.
            doc = XElement.Load(DBFolder & "ControllersCommands.DB")

            ' Types 1101 to 1120 that have a memory version and firmware major 5 or higher are
            ' looked up under the PLATINUM_PRO section instead of their own.
            If ControlType > 1100 And ControlType < 1121 And memoryVersion > 0 And major >= 5 Then
                ControlType = ControllerType.PLATINUM_PRO
            End If

            ' Each child of the controller's section is named like Version_05.02.07. Dropping the
            ' prefix and the dots yields an integer, here 50207, which is used for ordering and
            ' comparison.
            Dim VersionsCol = (From el In doc.Elements(ControlType.ToString()).Elements() Select CInt(el.Name.ToString.Replace("Version_", "").Replace(".", "")))
            Dim VersionsNamesCol = (From el In doc.Elements(ControlType.ToString()).Elements() Select VersionName = el.Name.ToString)

            cmdsVers = VersionsCol.ToList()
            Versions = VersionsNamesCol.ToList()
            ' Both lists are sorted by version number, so Versions(i) names the entry for
            ' cmdsVers(i) whatever order the file lists them in.
            cmdsVers.Sort()
            Versions = Versions.OrderBy(Function(n) CInt(n.Replace("Version_", "").Replace(".", ""))).ToList()

            If memoryVersion < 1 Then
                ' Builds two digits per part for comparison with those integers: major 5, minor 2
                ' and revision 7 give "050207", which is 50207. With blnRevIsString, the third
                ' part formats as empty, so 5.2 gives 502.
                vers = String.Format("{0:00}", major) & String.Format("{0:00}", minor) & String.Format("{0:00}", IIf(blnRevIsString, "", revision))
                VersionToCheck = CInt(vers)
                ' Scans from the highest version down and takes the first one not above the
                ' firmware. With entries 50100 and 50300, firmware 50207 selects 50100. If every
                ' entry is higher, ds stays empty and no element matches.
                For i As Integer = cmdsVers.Count - 1 To 0 Step -1
                    If cmdsVers(i) <= VersionToCheck Then
                        ds = Versions(i)
                        VersionToCheck = cmdsVers(i)
                        Exit For
                    End If
                Next
                commandsData = (From el In doc.Elements(ControlType.ToString()).Elements() Where el.Name = ds Select el)
            Else
                ' Looks for the element named "Version_" plus memoryVersion, e.g. Version_7, and
                ' steps down through lower versions until one is found.
                For i As Integer = memoryVersion To 0 Step -1
                    ' If no Version_i exists all the way down to Version_0, commandsData ends
                    ' empty and ControllerCommandsSet keeps its incoming value.
                    ds = "Version_" & i
                    commandsData = (From el In doc.Elements(ControlType.ToString()).Elements() Where el.Name = ds Select el)
                    If commandsData.Any() Then
                        Exit For
                    End If
                Next
            End If
            If commandsData.Count > 0 Then
                ' When several elements share the name, only the first is used.
                ControllerCommandsSet = commandsData(0)
            End If
            DisposeObject(commandsData)
        Catch ex As Exception
            WriteErrorToFile("Utilities", "GetControllerCommandsData", 0, 0, ex.ToString(), 0, False, "", False)
        End Try
        ' Cleanup runs whether or not loading succeeded, and each object may still be Nothing if
        ' the Try failed early.
        If cmdsVers IsNot Nothing Then cmdsVers.Clear()
        If Versions IsNot Nothing Then Versions.Clear()
        ' RemoveAll detaches the chosen version element from doc but keeps that element's own
        ' children, so the returned element stays usable after doc is emptied.
        If doc IsNot Nothing Then doc.RemoveAll()
        DisposeObject(cmdsVers)
        DisposeObject(Versions)
        DisposeObject(doc)

        Return ControllerCommandsSet
    End Function

    ''' <summary>
    ''' Return specific command data version and Size
    ''' </summary>
    ''' <param name="Command">Command - Byte</param>
    ''' <param name="commandVersion">Command version</param>
    ''' <param name="commandSize">Command Size</param>
    ''' <param name="ControllerCommandsData">XElement - with all command versions and Size according to firmware</param>
    Public Shared Sub GetCommandData(Command As Byte, ByRef commandVersion As Byte, ByRef commandSize As Short, ControllerCommandsData As XElement)
        Dim commandDetails As IEnumerable(Of XElement) = Nothing

        Try
            ' Command elements are named "Command_" plus the command byte in decimal, so command
            ' 12 looks for Command_12, which carries Size and Version children. With no match,
            ' both ByRef outputs keep the caller's values. A non-numeric Version is logged after
            ' commandSize may already have been set.
            commandDetails = (From el In ControllerCommandsData.Elements() Where el.Name = "Command_" & Command Select el)
            If commandDetails.Count > 0 Then
                commandSize = CShort(commandDetails(0).<Size>.Value)
                commandVersion = CByte(commandDetails(0).<Version>.Value)
            End If
        Catch ex As Exception
            WriteErrorToFile("Utilities", "GetCommandData", 0, 0, ex.ToString(), 0, False, "", False)
        End Try
        DisposeObject(commandDetails)
    End Sub

    ''' <summary>
    ''' Find out if VB6 application run from Vb.net IDE (Like Msgbox....)
    ''' </summary>
    Public Shared Function RunFromVSDebugger() As Boolean
        ' True whenever any debugger is attached to the process, not only Visual Studio.
        If System.Diagnostics.Debugger.IsAttached Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Dispose any type of object without memory leakage
    ''' </summary>
    ''' <param name="obj">Object reference</param>
    Public Shared Sub DisposeObject(ByRef obj As Object)
        ' Empties obj, disposes it, then sets the caller's reference to Nothing. Arrays are
        ' zeroed; types named List`1, SortedList`2 or DataTable, or with Dictionary in the name,
        ' are cleared through a late-bound Clear. Failures in either stage are ignored, and the
        ' reference is set to Nothing in every case.
        Dim objType As Type
        If obj IsNot Nothing Then
            objType = obj.GetType
            Try
                If objType.IsArray Then
                    Array.Clear(obj, 0, obj.length)
                End If
                If (objType.Name = "List`1") Or (objType.Name = "SortedList`2") Or (objType.Name = "DataTable") Or objType.Name.Contains("Dictionary") Then
                    obj.clear()
                End If
            Catch ex As Exception

            End Try
        End If
        Try
            If obj IsNot Nothing Then
                ' Dispose is called late-bound, and only when a public method of that name exists
                ' on the runtime type.
                If HasMethod(obj, "Dispose") Then
                    obj.Dispose()
                End If
            End If
        Catch ex As Exception
        End Try
        obj = Nothing
    End Sub

    ''' <summary>
    ''' Check if object has a method.
    ''' </summary>
    ''' <typeparam name="T">Object</typeparam>
    ''' <param name="oObject">Object</param>
    ''' <param name="MethodName">Method name to search for</param>
    ''' <returns>Boolean</returns>
    Public Shared Function HasMethod(Of T)(ByVal oObject As T, ByVal MethodName As String) As Boolean

        If oObject Is Nothing OrElse String.IsNullOrEmpty(MethodName) Then
            Return False
        End If

        ' GetMethod searches public methods only and throws AmbiguousMatchException when the name
        ' is overloaded; DisposeObject wraps its call in a Try.
        Return oObject.GetType().GetMethod(MethodName) IsNot Nothing

    End Function

    ''' <summary>
    ''' Find out if VB application run from Vb.net IDE
    ''' </summary>
    Public Shared Function IsAppRunsFrom_VS_IDE() As Boolean
        ' Same test as RunFromVSDebugger.
        If System.Diagnostics.Debugger.IsAttached Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Shared Function RemoveMainTableGridCellClickEventHandlers(eventSource As Object) As Integer
        ' Walks eventSource's type and its base types for any non-public field whose name contains
        ' "cellclick" in any case, and uses that field's value as the key into the component's
        ' non-public Events list to get the attached handlers. eventSource must be a DataGridView,
        ' because each handler is removed through its CellClick event.
        Dim intCounter As Integer = 0
        Dim type As Type = eventSource.[GetType]()

        Do
            Dim fields As FieldInfo() = type.GetFields(BindingFlags.Instance Or BindingFlags.[Static] Or BindingFlags.[NonPublic])

            For Each field In fields
                ' Debug.WriteLine produces output only in builds where DEBUG is defined.
                Debug.WriteLine(field.Name)
                If field.Name.ToLower.Contains("CellClick".ToLower) Then

                    Dim eventList As EventHandlerList = DirectCast(eventSource.[GetType]().[GetProperty]("Events", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.FlattenHierarchy).GetValue(eventSource, Nothing), EventHandlerList)
                    Dim eventHandlers As [Delegate] = eventList(field.GetValue(eventSource))

                    If eventHandlers IsNot Nothing Then
                        Dim invokationsList As [Delegate]() = eventHandlers.GetInvocationList()

                        For Each eh As [Delegate] In invokationsList
                            RemoveHandler DirectCast(eventSource, DataGridView).CellClick, DirectCast(eh, DataGridViewCellEventHandler)
                            intCounter += 1
                        Next
                        ' Returns after the first field that has handlers, giving the number
                        ' removed; 0 means none were found anywhere in the hierarchy.
                        Return intCounter
                    End If
                End If
            Next
            type = type.BaseType
        Loop While type IsNot Nothing
        Return intCounter
    End Function

    Public Shared Function IsPLatinumFamily(ByVal TypeOfController As ControllerType) As Boolean
        ' And binds tighter than Or, so this tests membership in ALL_PLATINUMS or a type value
        ' from 1101 to 1120.
        If ALL_PLATINUMS.Contains(TypeOfController) Or TypeOfController > 1100 And TypeOfController < 1121 Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Shared Function IsACFamily(ByVal TypeOfController As ControllerType) As Boolean
        ' Uses the same ALL_AC list that makes GetControllerCommandsData drop the revision.
        If ALL_AC.Contains(TypeOfController) Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Shared Function ValidateEmail(ByVal email As String) As Boolean
        ' Only checks that "@" and "." both appear somewhere, in any order, so "a.b@c" passes.
        ' email must not be Nothing, since there is no null check.
        If (Not email.Contains("@")) Then Return False
        If (email.IndexOf(".") < 0) Then Return False
        Return True
    End Function

    Public Shared Function check_if_controller_manual_file_exist(ByVal controller As ControllerType) As Boolean

        Dim controller_manual As String = ManualsFolder

        Select Case controller

            ' 1100 To 1121 is inclusive at both ends. The file name is appended directly to
            ' ManualsFolder, so that path must end with a separator.
            Case ControllerType.PLATINUM_PLUS, ControllerType.PLATINUM_PRO, 1100 To 1121
                Return (File.Exists(controller_manual & "2.23 Manual.pdf"))

            Case ControllerType.PLATINUM_2_82
                Return (File.Exists(controller_manual & "2.83 Manual.pdf"))

            Case ControllerType.AC2000_HP_BROILER, ControllerType.AC2000_BROILER, ControllerType.AC2000_PLUS_BROILER, ControllerType.AC2000_PLUS_PIG, ControllerType.AC2000_PIG
                Return (File.Exists(controller_manual & "AC 2000 PLUS SE Broiler .pdf"))

            Case ControllerType.AC2000_BREEDER, ControllerType.AC2000_PLUS_BREEDER
                Return (File.Exists(controller_manual & "AC 2000 PLUS SE Broiler .pdf"))

            Case Else
                Return False
        End Select

    End Function

    Public Shared Function CheckMinus(ByVal Value As Object) As Boolean
        Dim sign As String

        ' DBNull counts as a failure.
        If IsDBNull(Value) = True Then
            Return False
        End If

        ' Right converts Value to a string and looks only at its final character, so "5-" gives
        ' False. True means there is no trailing minus sign.
        sign = Microsoft.VisualBasic.Right(Value, 1)
        If sign = "-" Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Returns a number from string.
    ''' </summary>
    ''' <param name="InputString">String to extract number from</param>
    ''' <returns>If returns -1 then no number or error occured</returns>
    Public Shared Function GetNumberFromString(ByVal InputString As String) As Integer
        Dim chars As Char()
        Dim nums As Char()
        Try
            ' Numeric input goes through Val as a whole. Val yields a Double, which the Integer
            ' return rounds, so "3.7" returns 4.
            If IsNumeric(InputString) Then
                Return Val(InputString)
            End If
            chars = InputString.ToCharArray()
            ' Otherwise every numeric character is kept and joined in order, so "ab12c3" gives
            ' 123, and a string with no digits gives -1. A Nothing input, or a result too large
            ' for Integer, lands in the Catch and also returns -1.
            nums = chars.Where(Function(w) IsNumeric(w)).ToArray
            InputString = String.Join("", {New String(nums)})
            If InputString = "" Then
                Return -1
            End If
            Return Val(InputString)
        Catch ex As Exception
            Return -1
        End Try

    End Function

    Public Shared Function CheckPercentageValue(ByVal Value As Object) As Boolean
        ' Checks run in order: DBNull, empty text, a trailing minus or non-numeric text, then
        ' CheckMinMaxValue with bounds 0 and 100. The first check that fails returns False.
        If IsDBNull(Value) = True Then
            Return False
        End If
        If Value.ToString = "" Then
            Return False
        End If
        If CheckMinus(Value) = False Or IsNumeric(Value) = False Then
            Return False
        End If

        If CheckMinMaxValue(Value, 0, 100) = False Then
            Return False
        End If

        Return True
    End Function

End Class
