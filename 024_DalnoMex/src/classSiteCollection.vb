' Reads and writes controller table data in XML setting files, serializes objects to and from XML
' files, and loads a busy cursor, alongside a string-keyed collection with one-based positional
' access and a language variant of it. Most setting-file helpers share one layout: Controller
' elements whose ID joins type and version parts with underscores, holding Table elements with a
' table_cmd attribute and Table_Version, Table_Length and Table_Data children in that order.
' WriteValueToDataTag appends these and ReadDataTagValue finds them. Another pair works on
' elements with a tableNum attribute and a Data child. MyCol keeps two dictionaries that must
' change together.
Imports System.Collections.ObjectModel

Partial Public Class Utilities

    ''' <summary>
    ''' Members are numbered from 0 in declared order, so Serial is 1 and Zigbee3x is 11; the names
    ''' after it are aliases reusing earlier values, so TCP_IP, Ethernet and Internet are equal, and
    ''' turning such a value back into text may give any of its names.
    ''' </summary>
    Public Enum TransportDevices
        None
        Serial
        Modem
        Internet
        Demo
        OffLine
        DebugOnline
        FromFile
        GPRS_CELLULAR
        MODEM_INTERNET_
        Platinum_Connection
        Zigbee3x
        SERIAL_PORT_ = Serial
        SerialPort = Serial
        LocalSerial = Serial
        Comm = Serial
        MODEM_ = Modem
        RemoteSerial = Modem
        TCP_IP = Internet
        Ethernet = Internet
        DEMO_ = Demo
    End Enum

    Public Enum CONTROLLER_SWITCH_MODE As Byte
        AUTO = 0
        MANUAL = 1
    End Enum

    Public Enum RELAY_SWITCH_IMG_POSITION As Byte
        SwitchUp = 0
        SwitchCenter = 1
        SwitchDown = 2
    End Enum

    Public Enum CursorType
        BusyCursor
        ArrowCursor
        DefaultCursor
    End Enum

    ''' <summary>
    ''' Numbered 0 to 5 in declared order; ID, Type and Major_Version match attribute names used in
    ''' the XPath queries below.
    ''' </summary>
    Public Enum SettingAttribute
        ID
        Type
        House
        Major_Version
        Minor_Version
        Revision_Version
    End Enum

    ''' <summary>
    ''' Loads the setting file once, then for each controller queries every Controller element whose
    ''' Type and Major_Version attributes match it, and adds the value of that element's third
    ''' attribute (index 2) to controllers_list unless already present. Controllers are read by late
    ''' binding, so each item must expose ControllerData with ControllerType and
    ''' ControllerVersionMajor. Numbers already in the caller's list stay; an empty site list leaves
    ''' it unchanged, and a load failure reaches the caller.
    ''' </summary>
    Public Shared Sub GetControllersListFromXMLSettingFile(ByVal file_path As String,
                                                           ByVal site_controllers_info As List(Of Object),
                                                           ByRef controllers_list As List(Of Integer))

        Dim doc As New Xml.XmlDocument
        Dim NodeList As Xml.XmlNodeList
        Dim ControllerID As String = ""
        Dim XMLSearchID As String


        doc.Load(file_path)

        For Each controller As Object In site_controllers_info
            ' Example: type text ABC with major version 3 gives //Controller[@Type='ABC' and
            ' @Major_Version='3']; minor and revision are not matched, so several versions can be
            ' returned.
            XMLSearchID = "//Controller[@Type='" & controller.ControllerData.ControllerType.ToString & "' and @Major_Version='" & controller.ControllerData.ControllerVersionMajor & "']"
            NodeList = doc.SelectNodes(XMLSearchID)
            For Each Node As Xml.XmlNode In NodeList
                ' The attribute text is converted to Integer for the list, so a non-numeric value
                ' throws here; the Contains check keeps each number once even when several
                ' Controller elements share it.
                If controllers_list.Contains(Node.Attributes(2).Value) = False Then
                    controllers_list.Add(Node.Attributes(2).Value)
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' Appends one Table element to the Controller whose ID equals the controller's type and three
    ''' version numbers joined with underscores, then saves the file in place. Existing Table
    ''' elements with the same table_cmd are left alone, so repeated calls add further entries. Any
    ''' exception, including no matching Controller, is logged and gives False without saving.
    ''' </summary>
    Public Shared Function WriteValueToDataTag(ByVal table_name As String,
                                               ByVal TableCommandID As Byte,
                                               ByVal table_version As TableVersion,
                                               ByVal TotalTableDataSize As UShort,
                                               ByVal data_value As String,
                                               ByVal file_path As String,
                                               ByVal controller_info As Object) As Boolean


        Dim doc As New Xml.XmlDocument
        Dim ControllerID As String = ""


        Try
            ' Example: type ABC with versions 2, 1 and 5 gives ABC_2_1_5, the same form the
            ' string-array ReadDataTagValue overload rebuilds from its parts.
            ControllerID &= controller_info.ControllerType.ToString & "_"
            ControllerID += controller_info.ControllerVersionMajor & "_"
            ControllerID += controller_info.ControllerVersionMinor & "_"
            ControllerID &= controller_info.ControllerVersionRevision.ToString

            doc.Load(file_path)

            Dim TableNodeList As Xml.XmlNodeList = doc.SelectNodes("//Controller")
            Dim ControllerNode As Xml.XmlElement, TableNode As Xml.XmlElement
            Dim dataNode(2) As Xml.XmlElement
            Dim textNode(2) As Xml.XmlText
            Dim XMLSearchID As String = "//Controller[@ID='" & ControllerID & "']"
            ' SelectSingleNode gives Nothing when no Controller has this ID; the AppendChild below
            ' then throws into the Catch, so the file is not rewritten.
            ControllerNode = doc.SelectSingleNode(XMLSearchID)

            'create an element
            TableNode = doc.CreateElement("Table")
            TableNode.SetAttribute("table_name", table_name)
            TableNode.SetAttribute("table_cmd", TableCommandID)

            ControllerNode.AppendChild(TableNode)

            'create a child element
            dataNode(0) = doc.CreateElement("Table_Version")
            dataNode(1) = doc.CreateElement("Table_Length")
            dataNode(2) = doc.CreateElement("Table_Data")


            'create a text node
            textNode(0) = doc.CreateTextNode(CShort(table_version))
            textNode(1) = doc.CreateTextNode(TotalTableDataSize.ToString)
            textNode(2) = doc.CreateTextNode(data_value)

            ' LastChild is the element just appended, so each text node lands in its own child;
            ' Table_Data goes in last, which lets ReadDataTagValue read it back through LastChild.
            TableNode.AppendChild(dataNode(0))
            'adds a child ElementNode to element_node
            TableNode.LastChild.AppendChild(textNode(0))

            TableNode.AppendChild(dataNode(1))
            'adds a child ElementNode to element_node
            TableNode.LastChild.AppendChild(textNode(1))


            TableNode.AppendChild(dataNode(2))
            TableNode.LastChild.AppendChild(textNode(2))

            'simply saves the document 
            doc.Save(file_path)

            Return True
        Catch ex As Exception
            WriteErrorToFile("Functions", "WriteValueToDataTag", controller_info.ControllerID, TableCommandID, ex.ToString, 0, False, "", False)
            Return False
        End Try


    End Function

    ''' <summary>
    ''' Rewrites the Data value of the first element directly under the root element whose tableNum
    ''' attribute matches table_number. The whole document is loaded before the file is deleted,
    ''' since what is written back comes only from that in-memory copy; the file is then recreated
    ''' with the system default encoding and indented formatting. Exceptions are not caught here.
    ''' </summary>
    Public Shared Sub WriteValueToDataTag(ByVal table_number As Byte,
                                          ByVal data_value As String,
                                          ByVal file_path As String)

        Dim encoder As System.Text.Encoding = System.Text.Encoding.Default
        Dim indexer As Integer = 0

        Dim doc As New Xml.XmlDocument
        doc.Load(file_path)

        Dim nav As Xml.XPath.XPathNavigator = doc.CreateNavigator

        'Delete the file if it exists.
        IO.File.Delete(file_path)

        Dim new_xml_stream As New Xml.XmlTextWriter(file_path, encoder)
        new_xml_stream.Formatting = Xml.Formatting.Indented
        new_xml_stream.WriteStartDocument()

        ' The navigator starts at the document node; this moves it onto the root element so
        ' SelectChildren lists that element's element children.
        nav.MoveToChild(Xml.XPath.XPathNodeType.Element)

        Dim iter As Xml.XPath.XPathNodeIterator = nav.SelectChildren(Xml.XPath.XPathNodeType.Element)
        Dim table_num_att As String
        While iter.MoveNext
            table_num_att = iter.Current.GetAttribute("tableNum", iter.Current.NamespaceURI)
            ' table_number is compared as text ignoring case, so 5 matches tableNum='5' but not
            ' '05'; a missing attribute reads as an empty string and never matches.
            If (StrComp(table_num_att, table_number, CompareMethod.Text) = 0) Then
                iter.Current.MoveToFirstChild()
                ' Steps through siblings until one named Data, at most 11 moves. MoveToNext stays
                ' put on the last sibling, so a Table with no Data runs until indexer reaches 11.
                ' Example: Data as third child stops at indexer 2 and is written; Data reached
                ' only after ten moves leaves indexer at 10 and is reported as missing.
                While StrComp(iter.Current.Name, "Data", CompareMethod.Text) <> 0 And indexer < 11
                    iter.Current.MoveToNext()
                    indexer += 1
                End While
                If (indexer < 10) Then
                    ' SetValue changes the loaded document itself, which is what WriteSubtree
                    ' later saves.
                    iter.Current.SetValue(data_value)
                Else
                    MessageBox.Show("Could not find the data tag", "System error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
                iter.Current.MoveToParent()
                Exit While
            End If
        End While

        ' Moving to the root makes WriteSubtree write the complete document, not only the matched
        ' element.
        iter.Current.MoveToRoot()
        iter.Current.WriteSubtree(new_xml_stream)
        new_xml_stream.Close()

    End Sub

    ''' <summary>
    ''' Reads the Data value using the same tableNum search and step limit as the table_number
    ''' overload of WriteValueToDataTag. Returns an empty string when no element matches, and also
    ''' after the message box when no Data child is found within the limit.
    ''' </summary>
    Public Shared Function ReadDataTagValue(ByVal table_number As Short,
                                            ByVal file_path As String) As String

        Dim table_data As String = ""
        Dim indexer As Integer = 0
        Dim encoder As System.Text.Encoding = System.Text.Encoding.Default

        Dim doc As New Xml.XmlDocument
        doc.Load(file_path)

        Dim nav As Xml.XPath.XPathNavigator = doc.CreateNavigator
        ' MoveToFirstChild goes to the document node's first child, which is the root element only
        ' when no other node comes before it.
        nav.MoveToFirstChild()


        Dim iter As Xml.XPath.XPathNodeIterator = nav.SelectChildren(Xml.XPath.XPathNodeType.Element)
        Dim table_num_att As String
        While iter.MoveNext
            table_num_att = iter.Current.GetAttribute("tableNum", iter.Current.NamespaceURI)
            If (StrComp(table_num_att, table_number, CompareMethod.Text) = 0) Then
                iter.Current.MoveToFirstChild()
                While StrComp(iter.Current.Name, "Data", CompareMethod.Text) <> 0 And indexer < 11
                    iter.Current.MoveToNext()
                    indexer += 1
                End While
                If (indexer < 10) Then
                    ' Value gives the joined text of the Data node and all its descendants.
                    table_data = iter.Current.Value
                Else
                    MessageBox.Show("Could not find the data tag", "System error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
                Exit While
            End If
        End While

        Return table_data

    End Function

    ''' <summary>
    ''' Joins the parts of controller_info with underscores into a Controller ID, then returns the
    ''' text of the last child of the first Table under that Controller whose table_cmd attribute,
    ''' Table_Version text and Table_Length text all match. For tables appended by
    ''' WriteValueToDataTag that last child is Table_Data. When nothing matches, the error text set
    ''' first is returned; a load failure is not caught.
    ''' </summary>
    Public Shared Function ReadDataTagValue(ByVal table_cmd As Short,
                                            ByVal table_version As TableVersion,
                                            ByVal TotalTableDataSize As Integer,
                                            ByVal controller_info() As String,
                                            ByVal file_path As String,
                                            ByVal controller_setting_to_load As Integer) As String

        Dim doc As New Xml.XmlDocument
        Dim ControllerID As String = ""
        Dim TableSearchID As String
        Dim TableNode As Xml.XmlElement
        Dim look_for As Short

        ReadDataTagValue = "ERROR: Incorrect Data"
        ' Example: {"ABC","2","1","5"} gives ABC_2_1_5; an underscore goes in only before the
        ' second and later parts, and an empty array leaves the ID empty.
        For look_for = 0 To controller_info.Length - 1
            If ControllerID <> "" Then
                ControllerID &= "_"
            End If
            ControllerID &= controller_info(look_for)
        Next

        doc.Load(file_path)

        TableSearchID = "//Controller[@ID='" & ControllerID & "']"
        ' Here table_cmd is an attribute test, while Table_Version and Table_Length compare the
        ' text of child elements, as WriteValueToDataTag stores them.
        TableSearchID &= "/Table[@table_cmd='" & table_cmd & "' and "
        TableSearchID &= "Table_Version='" & table_version & "' and "
        TableSearchID &= "Table_Length ='" & TotalTableDataSize & "']"
        TableNode = doc.SelectSingleNode(TableSearchID)

        If Not TableNode Is Nothing Then
            ReadDataTagValue = TableNode.LastChild.InnerText
        End If

    End Function

    ''' <summary>
    ''' Looks up a Table among the direct children of the Controller node passed as
    ''' controller_setting and returns its Table_Data text only when its Table_Version text equals
    ''' table_version. Failures return an empty string and set error_type: Table_Not_Found when no
    ''' Table has this table_cmd, Table_Ver_Mismatch with the stored version in src, General_Error
    ''' on any exception. On success error_type and src keep whatever the caller passed in.
    ''' </summary>
    Public Shared Function ReadDataTagValue(ByVal table_cmd As Short,
                                            ByVal table_version As TableVersion,
                                            ByVal TotalTableDataSize As Integer,
                                            ByVal controller_setting As Object,
                                            Optional ByRef error_type As DOWNLOAD_UPLOAD_SETTING_MESSAGES = DOWNLOAD_UPLOAD_SETTING_MESSAGES.None,
                                           Optional ByRef src As String = "") As String

        Dim table_data As String = ""
        Dim ControllerNode As Xml.XmlElement
        Dim result As String = ""


        Try


            ' The assignment casts to XmlElement, so a value that is not an element throws and is
            ' reported as General_Error.
            ControllerNode = controller_setting
            ' The path is relative, so only Table children of this node are searched; with several
            ' matches the first one is used.
            Dim TableSearchID As String = "Table[@table_cmd='" & table_cmd & "']"
            Dim TableNode As Xml.XmlElement
            Dim nodes As Xml.XmlNodeList
            TableNode = controller_setting.SelectSingleNode(TableSearchID)
            nodes = controller_setting.SelectNodes(TableSearchID)

            If Not TableNode Is Nothing Then
                ' Only the first Table_Version and Table_Data descendants are read; if either is
                ' absent, Item(0) gives Nothing, InnerText throws, and the result is
                ' General_Error.
                If TableNode.GetElementsByTagName("Table_Version").Item(0).InnerText = table_version Then
                    table_data = TableNode.GetElementsByTagName("Table_Data").Item(0).InnerText
                Else
                    src = TableNode.GetElementsByTagName("Table_Version").Item(0).InnerText
                    error_type = DOWNLOAD_UPLOAD_SETTING_MESSAGES.Table_Ver_Mismatch
                End If
            Else
                error_type = DOWNLOAD_UPLOAD_SETTING_MESSAGES.Table_Not_Found
            End If

            Return table_data

        Catch ex As Exception
            error_type = DOWNLOAD_UPLOAD_SETTING_MESSAGES.General_Error
            WriteErrorToFile("Functions", "ReadDataTagValue", 0, 0, ex.ToString, 0, False, "", False)
            Return ""
        End Try


    End Function

    ''' <summary>
    ''' Writes obj through an XmlSerializer for ObjType to file_name with .xml appended, so settings
    ''' becomes settings.xml, overwriting any existing file. Errors are logged with the file name
    ''' and not passed on to the caller.
    ''' </summary>
    Public Shared Sub SerializeObjectToXMLFile(ObjType As Type, obj As Object, file_name As String)
        Try
            Dim x As New Xml.Serialization.XmlSerializer(ObjType)
            Using objStreamWriter As New IO.StreamWriter(file_name & ".xml")
                x.Serialize(objStreamWriter, obj)
                objStreamWriter.Close()
            End Using
        Catch ex As Exception
            WriteErrorToFile("clsXml", "SerializeObjectToXMLFile", 0, 0, "In Saving " & file_name & " in " & ex.ToString, 0, False, "", False)
        End Try

    End Sub
    ''' <summary>
    ''' Reads file_name plus .xml back into obj with an XmlSerializer for ObjType and returns True.
    ''' A missing file or unreadable content is logged and gives False, leaving obj as it was. The
    ''' log prefers the inner exception's message because XmlSerializer wraps document errors in an
    ''' outer exception whose message carries little detail.
    ''' </summary>
    Public Shared Function DeserializeXMLFileToObject(ObjType As Type, ByRef obj As Object, file_name As String) As Boolean
        Try
            Dim x As New Xml.Serialization.XmlSerializer(ObjType)
            Using objStreamReader As New IO.FileStream(file_name & ".xml", IO.FileMode.Open)
                obj = x.Deserialize(objStreamReader)
                objStreamReader.Close()
            End Using
            Return True
        Catch ex As Exception
            WriteErrorToFile("clsXml", "DeserializeXMLFileToObject", 0, 0, "In Reading " & file_name & " in " & If(ex.InnerException IsNot Nothing, ex.InnerException.Message, ex.Message), 0, False, "", False)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Loads busyCursor.cur from the Cursors folder under modConsts.SpecialSkinFolder and wraps its
    ''' handle in a Cursor; any failure is logged and falls back to Cursors.Default.
    ''' </summary>
    Public Shared Function SetBusyCursor() As Cursor
        Dim ptrCursor As IntPtr
        Dim lpFileName As String

        lpFileName = modConsts.SpecialSkinFolder & "\Cursors\" & "busyCursor.cur"

        Try
            ptrCursor = LoadCursorFromFile(lpFileName)
        Catch ex As Exception
            ' No user32 here (Mono): the default cursor, as for a file that fails to load.
            WriteErrorToFile("Functions", "SetBusyCursor", 0, 0, "Error loading cursor from file.", 0, False, "", False)
            Return Cursors.Default
        End Try
        ' The default cursor is kept in SavedCursor on every call, including when the
        ' file fails to load.
        SavedCursor = System.Drawing.Icon.FromHandle(Cursors.Default.Handle)
        ' A zero handle means the file could not be loaded even though no exception was raised.
        If ptrCursor = IntPtr.Zero Then
            WriteErrorToFile("Functions", "SetBusyCursor", 0, 0, "Error loading cursor from file.", 0, False, "", False)
            Return Cursors.Default
        Else
            Return New Cursor(ptrCursor)
        End If
    End Function

    ''' <summary>
    ''' Returns the system default cursor, the same fallback SetBusyCursor uses.
    ''' </summary>
    Public Shared Function SetDefaultCursor() As Cursor
        Return Cursors.Default
    End Function

End Class

''' <summary>
''' base collection object, work as dictionary.
''' </summary>
''' <remarks></remarks>
Public Class MyCol
    Implements IDisposable
    ''' <summary>
    ''' Col holds the items and Key_Col maps each key to itself. Every add and remove is applied to
    ''' both in the same order, which keeps their positions aligned so the one-based Item(index) and
    ''' GetKey(index) refer to the same entry.
    ''' </summary>
    Protected Col As New Dictionary(Of String, Object)
    Private Key_Col As New Dictionary(Of String, String)
    Protected m_enumDisplayLanguage As Lang

    Public Sub New(ByVal SelectedLangauge As Lang)
        m_enumDisplayLanguage = SelectedLangauge
    End Sub

    Public Property CurrentSelectedLanguage() As Lang
        Get
            Return m_enumDisplayLanguage
        End Get
        Set(value As Lang)
            m_enumDisplayLanguage = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the live dictionary, so changes made through it bypass Key_Col and can break the
    ''' alignment that GetKey and GetIndex rely on.
    ''' </summary>
    Public ReadOnly Property TheCollection() As Dictionary(Of String, Object)
        Get
            Return Col
        End Get
    End Property
    ''' <summary>
    ''' returns amount of records in collection.
    ''' </summary>
    ''' <remarks></remarks>
    Public Function Count() As Integer
        Return Col.Count
    End Function
    ''' <summary>
    ''' remove by key from collection.
    ''' </summary>
    ''' <remarks></remarks>
    Public Function Remove(ByRef Key As String) As Boolean
        ' Dictionary.Remove ignores an absent key, so removing a missing key still returns True; a
        ' Nothing key throws.
        Col.Remove(Key)
        Key_Col.Remove(Key)
        Return True
    End Function
    ''' <summary>
    ''' add a new records to collection
    ''' </summary>
    ''' <remarks></remarks>
    Public Function Add(ByRef Item As Object, ByRef Key As String) As Boolean
        Try
            ' Replacing goes through Remove and Add on both dictionaries so Col and Key_Col stay
            ' in step.
            If Col.ContainsKey(Key) Then
                Col.Remove(Key)
                Key_Col.Remove(Key)
            End If
            Col.Add(Key, Item)
            Key_Col.Add(Key, Key)

            Return True
        Catch ex As Exception

            ' The Catch shows the key and item, logs the exception and still returns True, as the
            ' success path does.
            MessageBox.Show("{Add}Error in Language file !" & vbCrLf & "(key: " & Key & "  item: " & Item.ToString & ")", My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Utilities.WriteErrorToFile("MyCol", "Add", 0, 0, "key: " & Key & "  item: " & Item.ToString & vbTab & ex.ToString, 0, False, "", False)
            Return True
        End Try

    End Function


    ''' <summary>
    ''' Assigning through the indexer does not throw for a missing key, so a Nothing key is the
    ''' usual way to reach the Catch.
    ''' </summary>
    Public Function update(ByVal Item As Object, ByVal Key As String) As Boolean
        Try

            ' Col and Key_Col are both set, so an existing key is replaced and a new key is added.
            Col(Key) = Item
            Key_Col(Key) = Key
            Return True
        Catch ex As Exception
            MessageBox.Show("{Update}Error in Language file !" & vbCrLf & "(key: " & Key & "  item: " & Item.ToString & ")", My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Utilities.WriteErrorToFile("MyCol", "update", 0, 0, "key: " & Key & "  item: " & Item.ToString & vbTab & ex.ToString, 0, False, "", False)
            Return True
        End Try
    End Function

    ''' <summary>
    ''' returns values of specific key.
    ''' </summary>
    ''' <remarks></remarks>
    Public Function GetItem(ByVal Key As String) As Object
        Try

            ' A missing key raises KeyNotFoundException, turned into the placeholder "---" rather
            ' than the empty string Item(key) returns.
            Return Col.Item(Key)
        Catch ex As Exception

            Return "---"
        End Try
    End Function
    ''' <summary>
    ''' clear the collection.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub RemoveAll()
        Col.Clear()
        Key_Col.Clear()
    End Sub
    ''' <summary>
    ''' returns by key the key column.
    ''' </summary>
    ''' <remarks></remarks>
    Function GetKey(ByVal key As String) As String
        ' Key_Col stores each key as its own value, so this returns key unchanged when present and
        ' throws KeyNotFoundException when absent.
        Return Key_Col.Item(key)
    End Function
    ''' <summary>
    ''' returns by index the key column.
    ''' </summary>
    ''' <remarks></remarks>
    Function GetKey(ByVal index As Integer) As String
        ' ElementAt is zero-based, so the one-based index n returns the n-th entry in insertion order.
        If index = 0 Then Return "" 'There isn't 0 index.
        ' An index below 0 or above Count makes ElementAt throw ArgumentOutOfRangeException.
        Return Key_Col.ElementAt(index - 1).Value
    End Function
    ''' <summary>
    ''' returns index of a key.
    ''' </summary>
    ''' <remarks></remarks>
    Function GetIndex(ByVal key As String) As String
        ' Scans Key_Col in order and returns the one-based position, or -1 when absent; the
        ' declared String return turns a key in second place into "2".
        Dim l As Integer
        For l = 1 To Key_Col.Count
            If Key_Col.ElementAt(l - 1).Value = key Then Return l
        Next
        Return -1
    End Function
    ''' <summary>
    ''' check if a key in the collection by in the datatable.
    ''' </summary>
    ''' <remarks></remarks>
    Public Function Contains(ByVal key As String, Optional ByRef index As Integer = -1) As Boolean
        ' index is set only when the key is found, taking GetIndex's text back as an Integer; on a
        ' miss it keeps the caller's value.
        If Col.ContainsKey(key) Then index = GetIndex(key)
        Return Col.ContainsKey(key)
    End Function

    ''' <summary>
    ''' returns by index the values column. (to use in next version a better method {IEnumerator}. not in framework 3.5 and above only.)
    ''' </summary>
    ''' <remarks></remarks>
    Default Public Overridable ReadOnly Property Item(ByVal index As Integer) As Object
        Get
            ' Index 0 gives an empty string; other indexes are one-based, so 1 is the first item,
            ' and values outside 1 to Count throw.
            If index = 0 Then Return "" 'There isn't 0 index.
            Return Col.ElementAt(index - 1).Value
        End Get
    End Property
    ''' <summary>
    ''' returns by key the values column.
    ''' </summary>
    ''' <remarks></remarks>
    Default Public Overridable ReadOnly Property Item(ByVal key As String) As Object
        Get
            Try
                ' A missing key returns an empty string before any exception can occur, so the
                ' Catch handles only other failures, such as a Nothing key.
                If Not Col.ContainsKey(key) Then Return ""
                Return Col.Item(key)
            Catch ex As Exception
                Utilities.WriteErrorToFile("MyCol", "Item", 0, 0, "Searched Key:" & key & vbCrLf & ex.ToString, 0, False, "", False)
                Return ""
            End Try
        End Get
    End Property
    ''' <summary>
    ''' RequestedLangauge is ignored here; LanguageCollection overrides this to pick the string for
    ''' that language.
    ''' </summary>
    Default Public Overridable ReadOnly Property Item(ByVal key As String, ByVal RequestedLangauge As Lang) As Object
        Get
            Try
                If Not Col.ContainsKey(key) Then Return ""
                Return Col.Item(key)
            Catch ex As Exception
                Utilities.WriteErrorToFile("MyCol", "Item", 0, 0, "Searched Key:" & key & vbCrLf & ex.ToString, 0, False, "", False)
                Return ""
            End Try
        End Get
    End Property
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' The guard makes a second Dispose do nothing.
        If Not Me.disposedValue Then
            If disposing Then
            End If

            ' After this, most later calls throw NullReferenceException, while members with a
            ' Catch, such as Item(key) and GetItem, return their fallback instead.
            Col = Nothing
            Key_Col = Nothing
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class

''' <summary>
''' Holds ControllerLanguage values under text keys and overrides the indexers to return one of
''' their KeyLanguagesStr strings. Lookups by index or key return entry 2 when it is not empty and
''' otherwise entry 1; lookups with a Lang return that entry directly, even when empty.
''' </summary>
Public Class LanguageCollection
    Inherits MyCol
    ''' <summary>
    ''' Keys already reported as missing, so each missing key is logged once per instance however
    ''' often it is requested.
    ''' </summary>
    Private m_listMissingKeys As New List(Of String)
    Public Sub New(ByVal SelectedLangauge As Lang)
        MyBase.New(SelectedLangauge)
    End Sub
    Default Public Overrides ReadOnly Property Item(ByVal index As Integer) As Object
        Get

            If index = 0 Then Return "" 'There isn't 0 index.
            Dim t, y As ControllerLanguage
            ' There is no Catch here, so an index outside 1 to Count, or a value that is not a
            ' ControllerLanguage, throws to the caller.
            t = Col.ElementAt(index - 1).Value
            y = t
            ' In VB a Nothing string equals "", so an entry 2 left as Nothing also falls back to
            ' entry 1.
            If y.KeyLanguagesStr(2) = "" Then
                Return y.KeyLanguagesStr(1)
            Else
                Return y.KeyLanguagesStr(2)
            End If


        End Get
    End Property
    Default Public Overrides ReadOnly Property Item(ByVal key As String) As Object
        Get
            Try

                Dim t, y As ControllerLanguage
                ' A missing key raises KeyNotFoundException, handled below by logging once and
                ' returning an empty string.
                t = Col.Item(key)
                y = t
                If y.KeyLanguagesStr(2) = "" Then
                    Return y.KeyLanguagesStr(1)
                Else
                    Return y.KeyLanguagesStr(2)
                End If
            Catch ex As Exception
                If Not m_listMissingKeys.Contains(key) Then
                    m_listMissingKeys.Add(key)
                    Utilities.WriteErrorToFile("MyCol", "ItemA", 0, 0, "Searched Key:" & key & vbCrLf & ex.ToString, 0, False, "", False)
                End If

                Return ""
            End Try
        End Get
    End Property
    Default Public Overrides ReadOnly Property Item(ByVal key As String, ByVal RequestedLangauge As Lang) As Object
        Get
            Try

                Dim t, y As ControllerLanguage
                t = Col.Item(key)
                y = t

                Return y.KeyLanguagesStr(RequestedLangauge)

            Catch ex As Exception
                If Not m_listMissingKeys.Contains(key) Then
                    m_listMissingKeys.Add(key)
                    Utilities.WriteErrorToFile("MyCol", "ItemB", 0, 0, "Searched Key:" & key & vbCrLf & ex.ToString, 0, False, "", False)
                End If

                Return ""
            End Try
        End Get
    End Property
End Class
