' Enumerates WMI namespaces on a background thread, recording for each namespace the classes
' marked dynamic or static and their property names, and runs WQL queries into text reports.
' LoadNamespaces stores the start namespace and recursion flag in fields and starts a thread on
' QueryNamespaces. That method walks __namespace instances, fills one WMI_NameSpace per child
' through QueryNamespacesClasses and QueryWMIClassesProperties, and keeps the namespaces that have
' classes. Callers poll QueryStatus, which moves from RUNNING to DONE_OK or DONE_FAILED, then read
' results through WMI_Namespaces, WMI_NamespacesClasses and WMI_ClassProperties. RunQuery is
' separate and synchronous, taking either a built SELECT or one of QueryTemplates.
Imports System.Management

Public Class clsWMI
    ''' <summary>
    ''' Namespace path currently being scanned; QueryNamespaces swaps it to each child during
    ''' recursion and restores it afterwards.
    ''' </summary>
    Private _QueryNamespace As String
    Private _RecursiveSearch As Boolean
#Region "NamespacesClass"
    ''' <summary>
    ''' Namespaces found by the scan that have at least one class; appended by the query thread and
    ''' read by the public accessors.
    ''' </summary>
    Private _WMI_NameSpace As New List(Of WMI_NameSpace)()
    ''' <summary>
    ''' Holds one namespace path and its classes. Being a structure, copies taken from lists are
    ''' separate values, but they share the same NamespaceClasses list object.
    ''' </summary>
    Private Structure WMI_NameSpace
        Dim WMI_Namespace As String
        Dim NamespaceClasses As List(Of WMIClass)

        ''' <summary>
        ''' Name the Find predicate compares against; it is set just before each FindIndex or Find
        ''' call, since the predicate receives only the item.
        ''' </summary>
        Dim _SearchedValue As String

        Public Sub Init(_WMI_Namespace As String)
            WMI_Namespace = _WMI_Namespace
            NamespaceClasses = New List(Of WMIClass)()
        End Sub

        Public Sub AddClass(ClassName As String)
            Dim wcls As New WMIClass()
            wcls.Init(ClassName)
            NamespaceClasses.Add(wcls)
        End Sub

#Region "Acessors"
        Private Function Find(item As WMIClass) As Boolean
            If item.WMI_ClassName = _SearchedValue Then Return True Else Return False
        End Function

        ''' <summary>
        ''' Returns the position of the named class in NamespaceClasses, or -1 when absent, which
        ''' FindClass uses as its membership test.
        ''' </summary>
        Public ReadOnly Property ClassIndex(ByVal className As String) As Integer
            Get
                _SearchedValue = className
                Return NamespaceClasses.FindIndex(AddressOf Find)
            End Get
        End Property

        Public ReadOnly Property WMI_NamespaceClasses As String()
            Get
                Dim ls As New List(Of String)
                For Each wns As WMIClass In NamespaceClasses
                    ls.Add(wns.WMI_ClassName)
                Next
                Return ls.ToArray()
            End Get
        End Property

        ''' <summary>
        ''' The getter returns a copy of the named class's property names; for an absent name, Find
        ''' yields a default WMIClass whose list is Nothing, so the result is Nothing.
        ''' </summary>
        Public Property ClassProperties(ClassName As String) As String()
            Get
                _SearchedValue = ClassName
                Dim wcls As WMIClass = NamespaceClasses.Find(AddressOf Find)
                If wcls.WMI_ClassProperties IsNot Nothing Then
                    Return wcls.WMI_ClassProperties.ToArray()
                Else
                    Return Nothing
                End If
            End Get
            Set(value As String())
                _SearchedValue = ClassName
                ' The setter appends to the stored names rather than replacing them; an unknown
                ' class name is ignored.
                Dim i As Integer = NamespaceClasses.FindIndex(AddressOf Find)
                If i >= 0 Then
                    ' Indexing a List of structures returns a copy, so the copy is written back at
                    ' the same index i, keeping the class's position.
                    Dim wcls As WMIClass = NamespaceClasses(i)
                    wcls.WMI_ClassProperties.AddRange(value)
                    NamespaceClasses.RemoveAt(i)
                    NamespaceClasses.Insert(i, wcls)
                End If
            End Set
        End Property
#End Region

    End Structure
#End Region

    ''' <summary>
    ''' Namespace name for the outer Find; typed Object but always assigned a String here.
    ''' </summary>
    Private _SearchedValue As Object

    Private _QueryThread As Threading.Thread

    Private Structure WMIClass
        Public WMI_ClassName As String
        Public WMI_ClassProperties As List(Of String)

        Public Sub Init(_WMI_ClassName As String)
            WMI_ClassName = _WMI_ClassName
            WMI_ClassProperties = New List(Of String)()
        End Sub
    End Structure

#Region "Event DoneQuery"
    Public Delegate Sub DoneQueryEventHandler(ByVal Successed As Boolean)
    Public Event DoneQuery As DoneQueryEventHandler

#End Region

#Region "QueryStatus"
    ''' <summary>
    ''' Status of the background scan. Every scan loop checks for RUNNING, so setting it to any
    ''' other value stops the walk early.
    ''' </summary>
    Enum QUERY_STATUS
        IDLE
        RUNNING
        DONE_OK
        DONE_FAILED
    End Enum

    Private _QueryStatus As QUERY_STATUS

#End Region
    Property QueryStatus() As QUERY_STATUS
        Get
            Return _QueryStatus
        End Get
        Set(ByVal value As QUERY_STATUS)
            _QueryStatus = value
        End Set
    End Property

    Private _QueryStr As String

#Region "Query Templates"
    ReadOnly Property QueryTemplates As String()
        Get
            Return _QueryTemplates
        End Get
    End Property

    ''' <summary>
    ''' Ready-made WQL for modems and serial or COM devices, usable as the query argument of
    ''' RunQuery; LIKE with % matches any text around Modem or (COM.
    ''' </summary>
    Private _QueryTemplates As String() = {"SELECT * FROM Win32_POTSModem", _
     "SELECT * FROM Win32_SerialPort", _
     "SELECT * FROM Win32_POTSModem " & vbCrLf & _
     " WHERE " & vbCrLf & _
     " PNPDeviceID like '%MODEM%' or " & vbCrLf & _
     " DeviceID LIKE '%Modem%' or " & vbCrLf & _
     " Name LIKE '%Modem%'  or " & vbCrLf & _
     " Caption LIKE '%Modem%' or " & vbCrLf & _
     " DeviceType LIKE '%Modem%'", _
     "SELECT * FROM Win32_PnPEntity", _
     "SELECT * FROM Win32_PnPEntity " & vbCrLf & _
     " WHERE " & vbCrLf & _
     " Service = 'Ser2pl' or " & vbCrLf & _
     " Service = 'Serial'  or " & vbCrLf & _
     " Name like '%(COM%' "}

#End Region

    Public Sub New()
        Me.QueryStatus = QUERY_STATUS.IDLE
    End Sub

    Public ReadOnly Property WMI_Namespaces As String()
        Get
            Dim ls As New List(Of String)
            For Each wns In _WMI_NameSpace
                ls.Add(wns.WMI_Namespace)
            Next

            Return ls.ToArray()
        End Get
    End Property
    ''' <summary>
    ''' Looks up a namespace by its full path, such as root\CIMV2, and returns its class names. An
    ''' unknown path gives a default structure whose list is Nothing, so Nothing is returned.
    ''' </summary>
    Public ReadOnly Property WMI_NamespacesClasses(WMI_Namespace As String) As String()
        Get
            _SearchedValue = WMI_Namespace
            Dim wns As WMI_NameSpace = _WMI_NameSpace.Find(AddressOf Find)
            If wns.NamespaceClasses IsNot Nothing Then
                Return wns.WMI_NamespaceClasses
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Searches all namespaces for the class name through FindClass and returns its property names
    ''' from the first namespace containing it, or Nothing when no namespace has it.
    ''' </summary>
    Public ReadOnly Property WMI_ClassProperties(WMI_ClassName As String) As String()
        Get
            _SearchedValue = WMI_ClassName
            Dim wcls As WMI_NameSpace = FindClass(WMI_ClassName)
            If wcls.NamespaceClasses IsNot Nothing Then
                Return wcls.ClassProperties(WMI_ClassName)
            Else
                Return Nothing
            End If
        End Get
    End Property

#Region "BETA - NameSpace Classes Query"
    ''' <summary>
    ''' Adds to the namespace every class that carries a dynamic or static qualifier, together with
    ''' its property names. ByRef makes the additions land in the caller's structure. Any exception,
    ''' including one from a single class's property lookup, silently ends the scan of this
    ''' namespace and keeps the classes gathered so far.
    ''' </summary>
    Private Sub QueryNamespacesClasses(ByRef WMI_Namespace As WMI_NameSpace)
        Dim MngScope As ManagementScope
        Dim oSearcher As ManagementObjectSearcher
        Dim MngQuery As ObjectQuery
        Dim clo As ManagementObjectCollection
        Dim cloEn As ManagementObjectCollection.ManagementObjectEnumerator

        Try

            ' meta_class returns class definitions rather than instances, so each result is cast
            ' to ManagementClass.
            MngQuery = New ObjectQuery("select * from meta_class")

            MngScope = New ManagementScope(WMI_Namespace.WMI_Namespace)

            oSearcher = New System.Management.ManagementObjectSearcher(MngScope, MngQuery)
            clo = oSearcher.Get()
            cloEn = clo.GetEnumerator

            While cloEn.MoveNext _
                AndAlso Me.QueryStatus = QUERY_STATUS.RUNNING

                Dim _mngClass As ManagementClass = CType(cloEn.Current, ManagementClass)

                'We have to test weather we have classes
                Dim _qd As QualifierDataCollection.QualifierDataEnumerator = _mngClass.Qualifiers.GetEnumerator()
                Dim _IsStatic As Boolean
                While _qd.MoveNext() _
                    AndAlso Me.QueryStatus = QUERY_STATUS.RUNNING
                    Dim qdp As QualifierData = _qd.Current()

                    _IsStatic = (qdp.Name.Equals("dynamic") Or qdp.Name.Equals("static"))

                    If _IsStatic Then
                        ' The class is recorded before its properties are fetched, and the
                        ' ClassProperties setter then appends the names to that new entry.
                        WMI_Namespace.AddClass(_mngClass("__CLASS"))
                        WMI_Namespace.ClassProperties(_mngClass("__CLASS")) = QueryWMIClassesProperties(WMI_Namespace.WMI_Namespace, _mngClass("__CLASS"))
                    End If

                End While
            End While

        Catch ex As Exception
        Finally
            ' Variables not yet assigned when an exception occurs are Nothing, so each one is
            ' disposed only if it was created.
            If cloEn IsNot Nothing Then cloEn.Dispose()
            If clo IsNot Nothing Then clo.Dispose()
            If oSearcher IsNot Nothing Then oSearcher.Dispose()
        End Try

    End Sub
    ''' <summary>
    ''' Reads one class definition and returns its property names in the order the Properties
    ''' collection gives them. ObjectGetOptions sets no context, a TimeSpan.MaxValue timeout and
    ''' amended qualifiers. Errors are not caught here and propagate to the caller.
    ''' </summary>
    Private Function QueryWMIClassesProperties(WMI_NameSpace As String, WMI_Class As String) As String()
        Dim MngOptions As System.Management.ObjectGetOptions
        Dim _MngClass As ManagementClass
        Dim ls As List(Of String)

        MngOptions = New System.Management.ObjectGetOptions(Nothing, TimeSpan.MaxValue, True)
        _MngClass = New ManagementClass(WMI_NameSpace, WMI_Class, MngOptions)
        ls = New List(Of String)
        _MngClass.Options.UseAmendedQualifiers = True

        For Each property_data As PropertyData In _MngClass.Properties

            ls.Add(property_data.Name)
        Next
        Return ls.ToArray()
    End Function
    ''' <summary>
    ''' Returns the first namespace whose class list contains the name; Return Nothing yields a
    ''' default WMI_NameSpace with a Nothing list, which callers test.
    ''' </summary>
    Private Function FindClass(ClassName As String) As WMI_NameSpace
        For Each wns In _WMI_NameSpace
            If wns.ClassIndex(ClassName) >= 0 Then
                Return wns
            End If
        Next

        Return Nothing
    End Function

#Region "Accessors"

    Private Function Find(item As WMI_NameSpace) As Boolean
        If item.WMI_Namespace = _SearchedValue Then Return True Else Return False
    End Function

#End Region
#End Region

    ''' <summary>
    ''' Runs on the query thread. Lists the __namespace instances directly under _QueryNamespace,
    ''' builds each child's full path, collects its classes and keeps the child only if any were
    ''' found.
    ''' </summary>
    Private Sub QueryNamespaces()
        Dim GetMngSche As ManagementClass
        Dim MngScope As ManagementScope
        Dim MngPath As ManagementPath
        Dim clo As ManagementObjectCollection
        Dim cloEn As ManagementObjectCollection.ManagementObjectEnumerator

        Try

            Me.QueryStatus = QUERY_STATUS.RUNNING
            MngPath = New ManagementPath("__namespace")

            MngScope = New ManagementScope(_QueryNamespace)

            GetMngSche = New System.Management.ManagementClass(MngScope, MngPath, Nothing)
            clo = GetMngSche.GetInstances()
            cloEn = clo.GetEnumerator

            Dim _mo As System.Management.ManagementObject

            While cloEn.MoveNext _
                AndAlso Me.QueryStatus = QUERY_STATUS.RUNNING

                _mo = CType(cloEn.Current, ManagementObject)

                Dim wns As New WMI_NameSpace()
                Dim _ChildNamespace As String = _QueryNamespace & "\" & _mo("Name").ToString

                wns.Init(_ChildNamespace)

                'Query namespace classes
                QueryNamespacesClasses(wns)

                'Check if has any classes
                If wns.NamespaceClasses.Count > 0 Then
                    Me._WMI_NameSpace.Add(wns)
                End If

                ' Each child's path is its name appended to _QueryNamespace. For example, "root" followed
                ' by child "CIMV2" gives "root\CIMV2", which the recursive call then scans.
                If _RecursiveSearch Then
                    Dim _ParentNamespace As String = _QueryNamespace
                    _QueryNamespace = _ChildNamespace
                    ' The nested call ends by setting DONE_OK, so the status is turned back to
                    ' RUNNING for this loop to continue; a nested DONE_FAILED is left in place and
                    ' ends this loop as well.
                    QueryNamespaces()
                    _QueryNamespace = _ParentNamespace
                    If Me.QueryStatus = QUERY_STATUS.DONE_OK Then Me.QueryStatus = QUERY_STATUS.RUNNING
                End If

            End While

            Me.QueryStatus = QUERY_STATUS.DONE_OK

        Catch ex As Exception
            ' Failure to open or enumerate the namespace is reported only through the status and
            ' is not thrown from the thread.
            Me.QueryStatus = QUERY_STATUS.DONE_FAILED
        End Try

    End Sub

    ''' <summary>
    ''' Produces a select-all query; for example, Win32_SerialPort gives SELECT * FROM
    ''' Win32_SerialPort.
    ''' </summary>
    Private Function BuildQuery(ByVal class_to_query As String, Optional proprties As String() = Nothing) As String

        BuildQuery = "SELECT * FROM " & class_to_query

        If proprties IsNot Nothing Then


        End If


    End Function

    ''' <summary>
    ''' Returns at once while the scan runs on a new thread. RUNNING is set before Start, so a
    ''' caller polling QueryStatus right after this call never sees IDLE or an earlier DONE state.
    ''' </summary>
    Sub LoadNamespaces( _
                        Optional ByVal WMI_Namespace As String = "root", Optional RecursiveSearch As Boolean = False)

        _QueryNamespace = WMI_Namespace
        _RecursiveSearch = RecursiveSearch
        _QueryThread = New Threading.Thread(AddressOf QueryNamespaces)
        Me.QueryStatus = QUERY_STATUS.RUNNING
        _QueryThread.Start()

    End Sub

    ''' <summary>
    ''' Runs a WQL query synchronously and returns a text report. With no query, a select-all on the
    ''' class is used; class_to_query is ignored when a query is given.
    ''' </summary>
    Public Function RunQuery(ByVal namespace_to_query As String, ByVal class_to_query As String, _
                          Optional ByVal query As String = Nothing, Optional ByVal properties As Object = Nothing) As String

        Dim report As String = ""
        Dim wmi_object As ManagementObject

        If query Is Nothing Then query = BuildQuery(class_to_query)
        Dim searcher As New ManagementObjectSearcher(namespace_to_query, query)
        Dim wmi_objects As ManagementObjectCollection = Nothing

        Try

            wmi_objects = searcher.Get()
            For Each wmi_object In wmi_objects

                ' Each object's block starts with two dash lines and ends with two blank lines.
                report = report & "-----------------------------------" & vbCrLf
                report = report & "-----------------------------------" & vbCrLf

                ' properties is late-bound, so any collection with a Count and string items can be
                ' passed, and each key is printed as key: value. Otherwise Name and Caption are
                ' printed.
                If properties IsNot Nothing AndAlso properties.count > 0 Then

                    For Each key As String In properties
                        report += key + ": " + wmi_object(key) + vbCrLf

                    Next
                Else

                    report += "Name : " + wmi_object("Name") + vbCrLf
                    report += "Caption : " + wmi_object("Caption") + vbCrLf
                End If


                report = report + vbCrLf + vbCrLf
                wmi_object.Dispose()


            Next

            Return report

        Catch ex2 As Exception

            ' Query errors are returned as text starting with Error: instead of being thrown, so
            ' callers must check the report.
            Return "Error: " + ex2.ToString()

        Finally
            If wmi_objects IsNot Nothing Then wmi_objects.Dispose()
            searcher.Dispose()
        End Try
    End Function


End Class
