' Copies controller configuration tables between controllers and an XML setting file, in both
' directions, and writes a plain-text report of each table's result. A Show method lists the
' SaveAndLoad-enabled controllers and opens a form. A Start method then prepares the setting file
' and sets the first state, and a worker thread runs DownloadStateMachine or UploadStateMachine,
' which loop over a state enum and call one step per state. The steps share cursor fields over the
' controller list and the table list, plus the XElement tree rooted at m_objSiteElement, and each
' step picks the next state through small guarded helpers. Pause, resume and abort arrive as
' EventManagerObj events whose handlers only rewrite the state fields, and CleanAll clears per-run
' state when a loop ends.
Imports System.IO
Imports System.Threading
Imports System.Xml.Serialization
Imports DalnoMex
Public Class clsSaveAndLoad
    Private Const SELECT_ALL_HOUSES As Integer = 0
    ''' <summary>
    ''' ReadOK and ReadFailed give names to the Boolean stored in SaveLoadGuiInfo.TableReadStatus
    ''' after each table read.
    ''' </summary>
    Private Const ReadOK As Boolean = True
    Private Const ReadFailed As Boolean = False
    ''' <summary>
    ''' Name of the table-definition database file. It is appended straight to m_strDBFolder, so
    ''' that folder must end with a path separator.
    ''' </summary>
    Private Const SAVE_AND_LOAD_DB_FILE As String = "SaveAndLoad.DB"

    Public Enum SaveANdLoadFamilys
        AC
        AC_BREEDER
        PP
        P_283
        P_403
        P_405
        RFS6
        RSW
        SMART
    End Enum

    Public Enum SaveAndLoadEvents
        DownloadDataFromControllerStart
        StartReadTable
        ReadTableFromControllerIsInProcess
        ReadTableDone
        StartSaveTableDataToFile
        ReadTableFromControllerFailed
        SaveingToFileIsInProcess
        DownloadDataFromControllerEnd
        UploadDataToControllerStart
        StartReadTableDataFromFile
        ReadTableFromFileIsInProcess
        ReadTableFromFileDone
        ReadTableFromFileFailed
        StartTransmitTableDataToContoller
        TransmitingDataToControllerIsInProcess
        TransmitingDataToControllerDone
        TransmitingDataToControllerFailed
        UploadDataToControllerEnd
    End Enum


    Public Enum SettingAttribute
        ID
        Type
        House
        Major_Version
        Minor_Version
        Revision_Version
    End Enum

    Private m_objProcessThread As Thread

    ''' <summary>
    ''' Protocol error codes that pause an upload instead of skipping the failed table. Against
    ''' ProtocolErrorsCodes, &amp;H80 is NackChecksum and &amp;H77 is NackTimeout, since NackAdd is
    ''' &amp;H74 and NackRange, NackBOF and NackTimeout count up by one from it.
    ''' </summary>
    Private _AbortProcessInProtocolErrors As New List(Of Byte)(New Byte() {&H80, &H77})
    Private _ProtocolErrorsListStr As String() = {
                                              "ProtocolErrorsCodes.NackAdd",
                                              "ProtocolErrorsCodes.NackBOF",
                                              "ProtocolErrorsCodes.NackHardware",
                                              "ProtocolErrorsCodes.NackRange",
                                              "ProtocolErrorsCodes.NackID",
                                              "ProtocolErrorsCodes.NackPassword",
                                              "ProtocolErrorsCodes.NackReadOnly",
                                              "ProtocolErrorsCodes.NackVersion",
                                              "ProtocolErrorsCodes.NackShiftOut(communicator request for modem resource)",
                                              "ProtocolErrorsCodes.NackUnknown",
                                              "ProtocolErrorsCodes.NackChecksum"
                                                  }




    ''' <summary>
    ''' Members without a value continue by one from the member before them: NackRange is &amp;H75,
    ''' NackBOF &amp;H76, NackTimeout &amp;H77, and so on up to NackBusy at &amp;H7F. Inserting a
    ''' member among them shifts every code after it.
    ''' </summary>
    Public Enum ProtocolErrorsCodes
        NackShiftOut = &HE
        NackUnknown = &H70
        NackAdd = &H74
        NackRange
        NackBOF
        NackTimeout
        NackID
        NackHardware
        NackReadOnly
        NackPassword
        NackVersion
        NackBlock
        NackHeader
        NackBusy
        NackIllegalReq = &H73
        NackChecksum = &H80
    End Enum


    ''' <summary>
    ''' Holds the code that TransmitTableDataFailed reads from m_ObjProtocolError.
    ''' </summary>
    Private m_enumProtocolErrorCode As ProtocolErrorsCodes
    ''' <summary>
    ''' Last object delivered by the ProtocolError event. TransmitTableDataFailed reads its
    ''' errorcode member late-bound, so the object must carry that member.
    ''' </summary>
    Private m_ObjProtocolError As Object
    Private m_strDBFolder As String
    Private m_strAssemblyName As String

    Private m_strTablesAssemblyName As String

    ''' <summary>
    ''' Form shown by DisplayForm and handled late-bound. It is m_objDownloadForm or
    ''' m_objUploadForm, or a new instance of one of their types.
    ''' </summary>
    Private m_objWorkingForm As Object

    Private m_objDownloadForm As frmNewSaveSetting
    Private m_objUploadForm As frmUploadSettingToController

    Private m_enumDownloadProcessState As DownloadProcessStates
    ''' <summary>
    ''' State that ResumeDownloadProcess restores after a pause.
    ''' </summary>
    Private m_enumDownloadProcessStateBeforeAbortRequst As DownloadProcessStates


    Private m_enumUploadProcessState As UploadProcessStates
    Private m_enumUploadProcessStateBeforeAbortRequst As UploadProcessStates
    ''' <summary>
    ''' The numeric order is part of the logic. _NEXT_DOWNLOAD_STATE adds one to move on, and every
    ''' guard treats a value below REQUEST_ABORT_PROCESS (11) as running. For example, ReadTable (4)
    ''' moves to ReadTableFromControllerIsInProcess (5), then to ReadTableDone (6), then to
    ''' AddTableSettingDataToFile (7). Reordering the members changes the flow.
    ''' </summary>
    Public Enum DownloadProcessStates
        PROCESS_IDLE
        StartDownloadDataFromController
        LoadTableListForSaving
        SetTableToProcess
        ReadTable
        ReadTableFromControllerIsInProcess
        ReadTableDone
        AddTableSettingDataToFile
        ReadTableFromControllerFailed
        SaveControllerDataToSettingFile
        DoneDownloadDataFromController
        REQUEST_ABORT_PROCESS
        ABORT_PROCESS
    End Enum

    ''' <summary>
    ''' Same ordering rule as DownloadProcessStates. LoadTableListForTrasmit (2) moves on to
    ''' SetTableToProcess (3), which moves on to TransmitTableDataToController (4). Values below
    ''' REQUEST_ABORT_PROCESS (8) count as running.
    ''' </summary>
    Public Enum UploadProcessStates
        PROCESS_IDLE
        StartUploadDataToController
        LoadTableListForTrasmit
        SetTableToProcess
        TransmitTableDataToController
        TransmitTableDataToControllerInProcess
        TransmitTableDataFailed
        DoneUploadDataToController
        REQUEST_ABORT_PROCESS
        ABORT_PROCESS
    End Enum

    ''' <summary>
    ''' In-memory root Site element of the setting file for the run. It is built or loaded before
    ''' each download and reloaded before each upload, and CleanAll sets it to Nothing.
    ''' </summary>
    Private m_objSiteElement As XElement
    ''' <summary>
    ''' Controller element being filled during a download or read during an upload. Each of its
    ''' Table children holds one table.
    ''' </summary>
    Private m_objControllerNodeElement As XElement

    Private m_objTableElementNode As XElement
    Private m_objTableDataElementNode As XElement

    Private m_strSaveAndLoadSettingFile As String
    Private m_strFarmName As String
    Private m_strSettingFileTargetFolder As String

    ''' <summary>
    ''' House numbers chosen for download. SetControllerObjectForDownloadProcess uses only the count
    ''' of this list and, when exactly one number is chosen, its first item.
    ''' </summary>
    Private m_intSiteControllerIDForProcess As New List(Of Integer)
    Private m_intControllerSettingIDForProcess As New List(Of Integer)

    ''' <summary>
    ''' TableName is the class name passed to CreateTableObj. TableKeyName is the name stored in,
    ''' and matched against, the setting file, and it also picks the menu caption shown for the
    ''' table.
    ''' </summary>
    Private Structure SaveAndLoadTableDefinition
        Public TableObj As SolnoLio.cTable
        Public TableName As String
        Public TableKeyName As String
        Public TableID As Integer
        Public TableOrder As Integer
    End Structure

    Private m_objControllerInProcessInfo As ControllerInfo

    ''' <summary>
    ''' Upload pairing from a site controller's ControlNumber to the house number stored in the
    ''' setting file. For example, an entry 3 to 5 sends house 5's stored tables to controller 3.
    ''' </summary>
    Private m_listIntUploadMap As New SortedList(Of Integer, Integer)
    ''' <summary>
    ''' SaveAndLoad-enabled site controllers, walked in order by the controller cursor.
    ''' StartUploadDataToControllerTables removes the ones without an upload-map entry.
    ''' </summary>
    Private m_listObjControllersInSiteToProcess As New LinkedList(Of cController)
    Private m_listIntIDsControllersAvailabelForDownlod As New List(Of Integer)
    ''' <summary>
    ''' Keyed by ControlNumber, so a repeated ControlNumber makes CreateExistControllerIDsList
    ''' throw.
    ''' </summary>
    Private m_listObjExistControllersInSiteInfo As New SortedList(Of Integer, ControllerInfo)
    ''' <summary>
    ''' House numbers found in the setting file for the site's controller types and their compatible
    ''' types. The same number can appear more than once.
    ''' </summary>
    Private m_listObjExistControllersIDsInFile As New List(Of Integer)
    ''' <summary>
    ''' Tables for the controller in process, in the order given by their Order attribute. The list
    ''' is rebuilt for each controller.
    ''' </summary>
    Private m_listObjTables As New LinkedList(Of SaveAndLoadTableDefinition)

    ''' <summary>
    ''' Hex text of the last table read, carried from ReadTableDone to
    ''' AddTableReadResultToSettingFile.
    ''' </summary>
    Private m_strTableBufferAsHexString As String


    ''' <summary>
    ''' Cursors over the controller list and the table list. Nothing means "before the first node"
    ''' when a step starts, and "past the last node" after the step has advanced.
    ''' </summary>
    Private m_objControllerToProcess As LinkedListNode(Of cController)
    Private m_objTableInProcess As LinkedListNode(Of SaveAndLoadTableDefinition)

    ''' <summary>
    ''' Progress info raised with the SaveLoad events so the form can show it.
    ''' </summary>
    Public Structure SaveLoadGuiInfo
        Public HouseNameInProcess As String
        Public HouseProcessStatus As Boolean
        Public NumberOfTablesToProcess As Integer
        Public TableNameInProcess As String
        Public TableReadStatus As Boolean
    End Structure

    Private m_objProceesGUIInfo As New SaveLoadGuiInfo

    Private Enum SaveLoadProcessType
        DownloadFromControllerToPC
        UploadFromPCToController
    End Enum

    ''' <summary>
    ''' Chooses which loop AbortProcess stops. Its CInt value (0 for download, 1 for upload) also
    ''' indexes the report title and report file name lists, so the enum order and the list order
    ''' must match.
    ''' </summary>
    Private m_enumProcessType As SaveLoadProcessType
    ''' <summary>
    ''' Hooks the pause, resume and abort events to the state-changing handlers, and the protocol
    ''' error event to HandleProtocolErrorEvent. LogFolder is joined to the sub-folder name without
    ''' a separator, so it must end with one. The farm name read here is replaced by the one passed
    ''' to either Show method.
    ''' </summary>
    Public Sub New(DBFolder As String, LogFolder As String)
        AddHandler EventManagerObj.SL_RequestAbortDownloadProcess, AddressOf RequestAbortDownloadProcess
        AddHandler EventManagerObj.SL_ResumeDownloadProcess, AddressOf ResumeDownloadProcess
        AddHandler EventManagerObj.SL_RequestAbortUploadProcess, AddressOf RequestAbortUploadProcess
        AddHandler EventManagerObj.SL_ResumeUploadProcess, AddressOf ResumeUploadProcess
        AddHandler EventManagerObj.SL_AbortDownloadProcess, AddressOf AbortDownloadProcess
        AddHandler EventManagerObj.SL_AbortUploadProcess, AddressOf AbortUploadProcess
        AddHandler EventManagerObj.ProtocolError, AddressOf HandleProtocolErrorEvent
        m_strDBFolder = DBFolder
        m_strReportFileFolder = LogFolder & "Save And Load Reports\"
        m_strFarmName = config_set.global_set.FarmName(config_set.comm_set.conn_type)
        m_strTableNameTitle = Language.Item("COMMON_Table") & " " & Language.Item("COMMON_Name")
        m_objDownloadForm = New frmNewSaveSetting
        m_objUploadForm = New frmUploadSettingToController
    End Sub

    ''' <summary>
    ''' Report files go under this folder, in one sub-folder per farm.
    ''' </summary>
    Private m_strReportFileFolder As String
    Private m_strReportFileName As String = "Report.text"
    Private m_strReportText As String
    ''' <summary>
    ''' Both lists are indexed by CInt(m_enumProcessType): item 0 for download, item 1 for upload.
    ''' </summary>
    Private m_listStrReportTitle As New List(Of String) From {"COMMON_SL_DownloadReportTitle", "COMMON_SL_UploadReportTitle"}
    Private m_listStrReportFileNameForProcess As New List(Of String) From {"COMMON_SL_Download", "COMMON_SL_Upload"}
    Private m_strTableNameTitle As String
    Private m_strStart As String
    ''' <summary>
    ''' Report frame widths. The header frame is 130 stars. A framed line is 10 stars, then text
    ''' padded to 120 columns in all, then 10 more stars, so it also comes to 130 characters when
    ''' its text fits.
    ''' </summary>
    Private m_strHeaderFrame As String = New String("*"c, 130)
    Private m_strFrame As String = New String("*"c, 10)
    Private m_strFrameSpace As String = New String(" "c, 110)
    Private m_strUnderLineHeader As String = New String("="c, 49)
    ''' <summary>
    ''' Path of the report for the current process type: the report folder, the farm name, then the
    ''' localized download or upload word followed by Report.text. WriteReportHeader and the
    ''' Add...ToReport methods append to this same path.
    ''' </summary>
    Public ReadOnly Property ReportFile As String
        Get
            Return m_strReportFileFolder & m_strFarmName & "\" & Language.Item(m_listStrReportFileNameForProcess.Item(CInt(m_enumProcessType))) & m_strReportFileName
        End Get
    End Property

    Public Property DBFolder As String
        Get
            Return m_strDBFolder
        End Get
        Set(value As String)
            m_strDBFolder = value
        End Set
    End Property

    Public Property AssemblyName As String
        Get
            Return m_strAssemblyName
        End Get
        Set(value As String)
            m_strAssemblyName = value
        End Set
    End Property

    ''' <summary>
    ''' Create Import/Export Setting File
    ''' </summary>
    ''' <returns></returns>
    Private Function CreateSiteElement() As Boolean
        Try
            ' Starts a new empty Site root tagged with the farm name and with the save date
            ' formatted as month, day and two-digit year joined by underscores.
            m_objSiteElement = New XElement("Site")
            m_objSiteElement.SetAttributeValue("FarmName", config_set.global_set.FarmName(config_set.comm_set.conn_type))
            m_objSiteElement.SetAttributeValue("SaveDate", Format(Now, "MM_dd_yy"))
            Return True

        Catch ex As Exception
            Utilities.WriteErrorToFile("clsSaveAndLoad", "CreateControllerSettingXMLFile", 0, 0, ex.ToString, 0, False, "", False)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Replaces m_objSiteElement with the root of the file at m_strSaveAndLoadSettingFile. On any
    ''' load or parse error it logs and returns False, leaving m_objSiteElement as it was.
    ''' </summary>
    Private Function LoadSettingFileToSiteElement() As Boolean
        Try
            Dim objSettingFile As XDocument = XDocument.Load(m_strSaveAndLoadSettingFile)
            m_objSiteElement = objSettingFile.Root
            Return True
        Catch ex As Exception
            Utilities.WriteErrorToFile("clsSaveAndLoad", "LoadSettingFileToSiteElement", 0, 0, ex.ToString, 0, False, "", False)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Only checks that the file at m_strSaveAndLoadSettingFile parses as XML. The loaded document
    ''' is not kept.
    ''' </summary>
    Private Function ValidSettingFILE() As Boolean
        Try
            Dim objSettingFile As XDocument = XDocument.Load(m_strSaveAndLoadSettingFile)
        Catch ex As Exception
            Utilities.WriteErrorToFile("SaveAndLoad", "ValidSettingFILE", 0, 0, ex.ToString, 0, False, "", False)
            Return False
        End Try
        Return True
    End Function


    ''' <summary>
    ''' Builds the ID text from the type, house and version parts; for example, type X, house 3 and
    ''' version 2.5.1 give X_3_2_5_1. Attributes, including the compatible types stored as
    ''' AvailableForTheFollowTypes, are written only on a new element. A reused element keeps the ID
    ''' and versions it was first saved with.
    ''' </summary>
    Private Function AddControllerElementToSiteElement() As Boolean
        Dim ControllerXMLID As String = ""
        Try
            ControllerXMLID &= m_objControllerInProcessInfo.strControllerType.ToString & "_"
            ControllerXMLID &= m_objControllerInProcessInfo.ControllerID & "_"
            ControllerXMLID &= m_objControllerInProcessInfo.ControllerVersionMajor & "_"
            ControllerXMLID &= m_objControllerInProcessInfo.ControllerVersionMinor & "_"
            ControllerXMLID &= m_objControllerInProcessInfo.ControllerVersionRevision.ToString

            ' SetControllerElement leaves m_objControllerNodeElement detached and without
            ' children. The attribute check below is what tells a new element from a reused one.
            SetControllerElement()
            If m_objControllerNodeElement.HasAttributes = False Then
                m_objControllerNodeElement.SetAttributeValue("ID", ControllerXMLID)
                m_objControllerNodeElement.SetAttributeValue("Type", m_objControllerInProcessInfo.strControllerType.ToString)
                m_objControllerNodeElement.SetAttributeValue("HouseNumber", m_objControllerInProcessInfo.ControllerID)
                m_objControllerNodeElement.SetAttributeValue("Major_Version", m_objControllerInProcessInfo.ControllerVersionMajor)
                m_objControllerNodeElement.SetAttributeValue("Minor_Version", m_objControllerInProcessInfo.ControllerVersionMinor)
                m_objControllerNodeElement.SetAttributeValue("Revision_Version", m_objControllerInProcessInfo.ControllerVersionRevision)
                m_objControllerNodeElement.SetAttributeValue("AvailableForTheFollowTypes", GetAvailableTypes(m_objControllerInProcessInfo.strControllerType))
            End If
        Catch ex As Exception
            Utilities.WriteErrorToFile("SaveAndLoad", "AddControllerToSettingFile", m_objControllerInProcessInfo.ControllerID, 0, ex.ToString, 0, False, "", False)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' This looks for a stored controller with the same Type, Major_Version and HouseNumber.
    ''' A match is detached from the site and its Table children are dropped, so this read replaces
    ''' its tables. AddControllerDataToSettingFile adds it back at the end of the site.
    ''' </summary>
    Private Sub SetControllerElement()

        ' An element without a Type or Major_Version attribute makes Attribute return Nothing and
        ' the query throw; the exception reaches the Try in AddControllerElementToSiteElement.
        ' HouseNumber is read with the @ axis, which gives Nothing when the attribute is missing.
        ' As a result, elements that carry only the House attribute never match here.
        Dim ControllerList = From el In m_objSiteElement.Elements
                             Where el.Attribute("Type").Value = m_objControllerInProcessInfo.strControllerType.ToString And
                             el.Attribute("Major_Version").Value = m_objControllerInProcessInfo.ControllerVersionMajor And
                             el.@HouseNumber = CStr(m_objControllerInProcessInfo.ControllerID)
                             Select el

        If ControllerList.Count > 0 Then
            m_objControllerNodeElement = ControllerList(0)
            m_objControllerNodeElement.Remove()
        Else
            m_objControllerNodeElement = New XElement("Controller")
        End If
        m_objControllerNodeElement.Elements.Remove()

    End Sub

    ''' <summary>
    ''' Adds to m_listObjExistControllersIDsInFile the house number of every stored controller whose
    ''' Type is ControllerType or one of its compatible types from GetAvailableTypes. An empty
    ''' compatible list still splits into one empty name, which matches only elements with an empty
    ''' Type. A stored element keeps its number in HouseNumber or, failing that, in House.
    ''' </summary>
    Private Sub GetMatchControllerFromSettingFileByControllerType(ControllerType As String)

        Dim ControllerList As IEnumerable(Of XElement)
        ' For a type A whose database entry lists B and C, the loop below looks at A, B and C in
        ' turn.
        Dim ControllerCompatibleTypes As New List(Of String) From {ControllerType}
        ControllerCompatibleTypes.AddRange(GetAvailableTypes(ControllerType).Split(";"c))
        For TypeIndex As Integer = 0 To ControllerCompatibleTypes.Count - 1
            Dim CompatibleType As String = ControllerCompatibleTypes(TypeIndex)
            ControllerList = From el In m_objSiteElement.Elements
                             Where el.Attribute("Type").Value = CompatibleType
                             Select el
            For IndexSame As Integer = 0 To ControllerList.Count - 1
                m_objControllerNodeElement = ControllerList(IndexSame)
                If m_objControllerNodeElement.@HouseNumber IsNot Nothing Then
                    m_listObjExistControllersIDsInFile.Add(CInt(m_objControllerNodeElement.@HouseNumber))
                ElseIf m_objControllerNodeElement.@House IsNot Nothing Then
                    m_listObjExistControllersIDsInFile.Add(CInt(m_objControllerNodeElement.@House))
                End If
            Next
        Next
        ' Leaves no matched element behind in the shared controller field.
        m_objControllerNodeElement = Nothing

    End Sub

    ''' <summary>
    ''' Finds the stored controller for the site controller in process through the upload map. The
    ''' mapped house number is matched against HouseNumber first, then against the House attribute.
    ''' The map is sure to have the key because StartUploadDataToControllerTables removed unmapped
    ''' controllers. If neither query matches, m_objControllerNodeElement stays Nothing and
    ''' StartUploadDataToController skips the controller.
    ''' </summary>
    Private Sub SetControllerElementFromSetting()
        Dim ControllerList As IEnumerable(Of XElement)
        m_objControllerNodeElement = Nothing
        Dim ControllerIDInFile As Integer = m_listIntUploadMap(m_objControllerToProcess.Value.ControlNumber)

        ControllerList = From el In m_objSiteElement.Elements
                         Where el.Attribute("HouseNumber").Value = ControllerIDInFile
                         Select el
        If ControllerList.Count > 0 Then
            m_objControllerNodeElement = ControllerList(0)
        Else
            ControllerList = From el In m_objSiteElement.Elements
                             Where el.Attribute("House").Value = ControllerIDInFile
                             Select el
            If ControllerList.Count > 0 Then
                m_objControllerNodeElement = ControllerList(0)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Reloads the setting file and gathers the house numbers it stores for the site's
    ''' SaveAndLoad-enabled controller types. A site controller whose ControllerID is already in the
    ''' gathered list skips its type lookup. False means the file could not be loaded or held no
    ''' matching controller.
    ''' </summary>
    Private Function GetControllersListFromXMLSettingFile() As Boolean
        Dim ErrorReadID As String = ""
        Dim ControllerElement As XElement = Nothing
        Try
            If LoadSettingFileToSiteElement() = False Then
                Return False
            End If
            m_listObjExistControllersIDsInFile.Clear()
            For IndexController As Integer = 0 To m_listObjExistControllersInSiteInfo.Count - 1
                Dim siteControllerInfo As ControllerInfo = m_listObjExistControllersInSiteInfo(m_listObjExistControllersInSiteInfo.Keys(IndexController))
                If m_listObjExistControllersIDsInFile.Contains(siteControllerInfo.ControllerID) = False Then
                    GetMatchControllerFromSettingFileByControllerType(siteControllerInfo.strControllerType)
                End If
            Next
            If m_listObjExistControllersIDsInFile.Count = 0 Then
                Return False
            End If
            Return True
        Catch EX As Exception
            Utilities.WriteErrorToFile("clsSaveAndLoad", "GetControllersListFromXMLSettingFile", 0, 0, EX.ToString, 0, False, "", False)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Looks up, in the current controller element, the first Table whose TableName equals the
    ''' table's key name and whose TableCommand equals the table's command as text.
    ''' m_objTableElementNode is Nothing when no Table matches.
    ''' </summary>
    Private Sub GetTableSettingData()
        Dim TableList As IEnumerable(Of XElement)
        Dim TableKeyName As String = m_objTableInProcess.Value.TableKeyName
        Dim TableCommand As String = CStr(m_objTableInProcess.Value.TableObj.TableCmd)
        m_objTableElementNode = Nothing

        TableList = From el In m_objControllerNodeElement.Elements
                         Where el.Attribute("TableName").Value = TableKeyName And
                         el.Attribute("TableCommand").Value = TableCommand
                         Select el
        If TableList.Count > 0 Then
            m_objTableElementNode = TableList(0)
        End If
    End Sub

    ''' <summary>
    ''' Pauses a download by saving the current state and setting REQUEST_ABORT_PROCESS. The loop
    ''' does nothing in that state, and the state blocks every guarded transition. A read in
    ''' progress is saved as ReadTable, so a resume reads that table again.
    ''' </summary>
    Private Sub RequestAbortDownloadProcess()
        m_enumDownloadProcessStateBeforeAbortRequst = m_enumDownloadProcessState
        'If Table Is in struggle to load data from controller then move state back ................
        If m_enumDownloadProcessStateBeforeAbortRequst = DownloadProcessStates.ReadTableFromControllerIsInProcess Then
            m_enumDownloadProcessStateBeforeAbortRequst = DownloadProcessStates.ReadTable
        End If
        m_enumDownloadProcessState = DownloadProcessStates.REQUEST_ABORT_PROCESS
    End Sub
    ''' <summary>
    ''' Returns to the state saved by the last pause request.
    ''' </summary>
    Private Sub ResumeDownloadProcess()
        m_enumDownloadProcessState = m_enumDownloadProcessStateBeforeAbortRequst
    End Sub

    ''' <summary>
    ''' ABORT_PROCESS makes the next loop pass call AbortProcess, which ends the run.
    ''' </summary>
    Private Sub AbortDownloadProcess()
        m_enumDownloadProcessState = DownloadProcessStates.ABORT_PROCESS
    End Sub
    Private Sub AbortUploadProcess()
        m_enumUploadProcessState = UploadProcessStates.ABORT_PROCESS
    End Sub

    ''' <summary>
    ''' Keeps only the latest protocol error. TransmitTableDataFailed reads it after a failed
    ''' transmit.
    ''' </summary>
    Private Sub HandleProtocolErrorEvent(objProtocolError As Object)
        m_ObjProtocolError = objProtocolError
    End Sub


#Region "DOWNLOAD PROCESS"

    ''' <summary>
    ''' Runs on the worker thread until the state becomes PROCESS_IDLE, calling one step per pass.
    ''' States with an empty Case, REQUEST_ABORT_PROCESS among them, do nothing, so during a pause
    ''' the loop keeps passing until a resume or abort handler changes the state. Unlike the upload
    ''' loop, it does not sleep between passes. CleanAll runs once the loop exits, whether the run
    ''' finished or was aborted.
    ''' </summary>
    Private Sub DownloadStateMachine()
        While m_enumDownloadProcessState <> DownloadProcessStates.PROCESS_IDLE
            Select Case m_enumDownloadProcessState
                Case DownloadProcessStates.StartDownloadDataFromController
                    StartDownloadDataFromController()
                Case DownloadProcessStates.LoadTableListForSaving
                    SetTablesObjectForDownload()
                Case DownloadProcessStates.SetTableToProcess
                    SetNextTableToDownload()
                Case DownloadProcessStates.ReadTable
                    ReadTable()
                Case DownloadProcessStates.ReadTableFromControllerIsInProcess
                Case DownloadProcessStates.ReadTableDone
                    ReadTableDone()
                Case DownloadProcessStates.ReadTableFromControllerFailed
                Case DownloadProcessStates.AddTableSettingDataToFile
                    AddTableReadResultToSettingFile()
                Case DownloadProcessStates.SaveControllerDataToSettingFile
                    AddControllerDataToSettingFile()
                Case DownloadProcessStates.DoneDownloadDataFromController
                    DoneDownloadDataFromController()
                Case DownloadProcessStates.REQUEST_ABORT_PROCESS
                Case DownloadProcessStates.ABORT_PROCESS
                    AbortProcess()
            End Select
        End While
        CleanAll()
    End Sub

#Region "Download Process State Machine Events "

    ''' <summary>
    ''' Advances to the next enum member only while running. After a pause or abort request the
    ''' state is left alone, so a step that finishes late cannot overwrite REQUEST_ABORT_PROCESS or
    ''' ABORT_PROCESS.
    ''' </summary>
    Private Sub _NEXT_DOWNLOAD_STATE()
        If m_enumDownloadProcessState < DownloadProcessStates.REQUEST_ABORT_PROCESS Then
            m_enumDownloadProcessState += 1
        End If
    End Sub

    ''' <summary>
    ''' The jump helpers below use the same guard: each sets its fixed state only while the value is
    ''' below REQUEST_ABORT_PROCESS.
    ''' </summary>
    Private Sub _START_DOWNLOAD_STATE()
        If m_enumDownloadProcessState < DownloadProcessStates.REQUEST_ABORT_PROCESS Then
            m_enumDownloadProcessState = DownloadProcessStates.StartDownloadDataFromController
        End If
    End Sub


    Private Sub _SAVE_CONTROLLER_DATA()
        If m_enumDownloadProcessState < DownloadProcessStates.REQUEST_ABORT_PROCESS Then
            m_enumDownloadProcessState = DownloadProcessStates.SaveControllerDataToSettingFile
        End If
    End Sub

    Private Sub _GET_NEXT_TABLE_TO_DOWNLOAD()
        If m_enumDownloadProcessState < DownloadProcessStates.REQUEST_ABORT_PROCESS Then
            m_enumDownloadProcessState = DownloadProcessStates.SetTableToProcess
        End If
    End Sub

    Private Sub _PROCESS_FINISHED()
        If m_enumDownloadProcessState < DownloadProcessStates.REQUEST_ABORT_PROCESS Then
            m_enumDownloadProcessState = DownloadProcessStates.DoneDownloadDataFromController
        End If
    End Sub

    ''' <summary>
    ''' Goes idle from any state except REQUEST_ABORT_PROCESS. This lets AbortProcess end the loop
    ''' from ABORT_PROCESS, while a paused run stays paused.
    ''' </summary>
    Private Sub _STATE_IDLE()
        If (m_enumDownloadProcessState <> DownloadProcessStates.REQUEST_ABORT_PROCESS) Then
            m_enumDownloadProcessState = DownloadProcessStates.PROCESS_IDLE
        End If
    End Sub

    Private Sub _STATE_ERROR()

    End Sub

    Private Sub _STATE_ABORT()
        If m_enumDownloadProcessState < DownloadProcessStates.REQUEST_ABORT_PROCESS Then
            m_enumDownloadProcessState = DownloadProcessStates.REQUEST_ABORT_PROCESS
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Moves the controller cursor on. With no controller left, the run finishes. Otherwise the
    ''' report gets a controller header, the controller element is prepared in the site tree, and
    ''' the next state loads the table list.
    ''' </summary>
    Private Sub StartDownloadDataFromController()
        SetControllerObjectForDownloadProcess()
        If m_objControllerToProcess Is Nothing Then
            _PROCESS_FINISHED()
        Else
            AddControllerHeaderToReport()
            AddControllerElementToSiteElement()
            _NEXT_DOWNLOAD_STATE()
        End If
    End Sub

    Private Sub SetTablesObjectForDownload()
        LoadTableListForProcessing()
        EventManagerObj.Raise_Event(clsEventsManager.Events.SaveLoad_StartProcessForController, m_objProceesGUIInfo)
        _NEXT_DOWNLOAD_STATE()
    End Sub

    ''' <summary>
    ''' Shared by download and upload. m_objTableInProcess is not reset here. It is already Nothing,
    ''' either because the previous controller's walk ended past the last table or because CleanAll
    ''' cleared it.
    ''' </summary>
    Private Sub LoadTableListForProcessing()
        Utilities.WriteLoggerFile("SaveAndLoad", "LoadTableListForProcessing", m_objControllerInProcessInfo.ControllerID, 0, "Get and Create tables object for update" & m_objControllerInProcessInfo.ControllerID, 0, True, False, "", False, True)
        m_listObjTables.Clear()
        CreateTablesListForProcess()
        m_objProceesGUIInfo.HouseNameInProcess = m_objControllerToProcess.Value.NameItem
        m_objProceesGUIInfo.NumberOfTablesToProcess = m_listObjTables.Count
    End Sub

    ''' <summary>
    ''' Starts at the first table when the cursor is Nothing, otherwise moves to the next table.
    ''' Past the last table the cursor becomes Nothing, which callers read as the end of the current
    ''' controller.
    ''' </summary>
    Private Sub SetNextTableObject()
        If (m_objTableInProcess Is Nothing) Then
            m_objTableInProcess = m_listObjTables.First
        Else
            m_objTableInProcess = m_objTableInProcess.Next
        End If
    End Sub


    ''' <summary>
    ''' At the end of the table list, the filled controller element is saved; if no element was
    ''' prepared, nothing is saved and the next controller starts. Otherwise the table's name is
    ''' written to the report and the form is told before ReadTable runs.
    ''' </summary>
    Private Sub SetNextTableToDownload()
        SetNextTableObject()
        If (m_objTableInProcess Is Nothing) Then
            If (m_objControllerNodeElement IsNot Nothing) Then
                _SAVE_CONTROLLER_DATA()
            Else
                _START_DOWNLOAD_STATE()
            End If
        Else
            'Initialize Get Table Res Info
            m_objProceesGUIInfo.TableNameInProcess = m_objControllerToProcess.Value.SubMenuLangaugeNameBySubMenuKey(m_objTableInProcess.Value.TableKeyName)
            AddTableInfoToReport()
            EventManagerObj.Raise_Event(clsEventsManager.Events.SaveLoad_StartTableProcess, m_objProceesGUIInfo)
            _NEXT_DOWNLOAD_STATE()
        End If

    End Sub

    ''' <summary>
    ''' Appends the controller element to the site and writes the whole file after every controller,
    ''' so controllers finished before an abort stay saved. The next controller then starts.
    ''' </summary>
    Private Sub AddControllerDataToSettingFile()
        m_objSiteElement.Add(m_objControllerNodeElement)
        m_objSiteElement.Save(m_strSaveAndLoadSettingFile)
        _START_DOWNLOAD_STATE()
    End Sub


    ''' <summary>
    ''' The first advance sets ReadTableFromControllerIsInProcess before ReadData runs, so a pause
    ''' request during the read is saved as ReadTable. A good read advances again, to ReadTableDone.
    ''' A failed read is reported and jumps to the next table, so the failed table leaves no Table
    ''' element. When a pause arrived during the read, all of these transitions are skipped.
    ''' </summary>
    Private Sub ReadTable()
        _NEXT_DOWNLOAD_STATE()
        If m_objTableInProcess.Value.TableObj.ReadData(m_objControllerInProcessInfo.ControllerID, 0) Then
            _NEXT_DOWNLOAD_STATE()
            m_objProceesGUIInfo.TableReadStatus = ReadOK
            AddTableOperationResultInfoToReport(Language.Item("COMMON_SECCESS").ToString.ToUpper)
        Else
            AddTableOperationResultInfoToReport(Language.Item("COMMON_Failed").ToString.ToUpper)
            m_objProceesGUIInfo.TableReadStatus = ReadFailed
        End If
        AddNoteToReport("")
        EventManagerObj.Raise_Event(clsEventsManager.Events.SaveLoad_TableDownloadProcessDoneForController, m_objProceesGUIInfo)
        If m_objProceesGUIInfo.TableReadStatus = ReadFailed Then
            _GET_NEXT_TABLE_TO_DOWNLOAD()
        End If
    End Sub

    ''' <summary>
    ''' Converts the table's read buffer to hex text for AddTableReadResultToSettingFile, the next
    ''' state.
    ''' </summary>
    Private Sub ReadTableDone()
        m_strTableBufferAsHexString = m_objTableInProcess.Value.TableObj.ConvertTableBufferToHexString
        _NEXT_DOWNLOAD_STATE()
    End Sub
    ''' <summary>
    ''' Adds one Table element carrying name, command and version attributes, with the hex data as a
    ''' Data child. An upload later matches on TableName and TableCommand, and skips a table whose
    ''' stored TableVersion differs.
    ''' </summary>
    Private Sub AddTableReadResultToSettingFile()
        m_objTableElementNode = New XElement("Table")
        m_objTableElementNode.SetAttributeValue("TableName", m_objTableInProcess.Value.TableKeyName)
        m_objTableElementNode.SetAttributeValue("TableCommand", m_objTableInProcess.Value.TableObj.TableCmd)
        m_objTableElementNode.SetAttributeValue("TableVersion", m_objTableInProcess.Value.TableObj.Table_Version)
        m_objTableDataElementNode = New XElement("Data", m_strTableBufferAsHexString)
        m_objTableElementNode.Add(m_objTableDataElementNode)
        m_objControllerNodeElement.Add(m_objTableElementNode)
        _GET_NEXT_TABLE_TO_DOWNLOAD()
    End Sub

    ''' <summary>
    ''' Ends whichever loop is running, as chosen by m_enumProcessType. It raises the same
    ''' all-devices-done event as a normal finish.
    ''' </summary>
    Private Sub AbortProcess()
        If (m_enumProcessType = SaveLoadProcessType.DownloadFromControllerToPC) Then
            _STATE_IDLE()
        Else
            _UPLOAD_STATE_IDLE()
        End If
        EventManagerObj.Raise_Event(clsEventsManager.Events.SaveLoad_ProcessForAllDevicesDone, Nothing)
    End Sub

    ''' <summary>
    ''' Ends the loop and tells the form that the whole run is over.
    ''' </summary>
    Private Sub DoneDownloadDataFromController()
        _STATE_IDLE()
        EventManagerObj.Raise_Event(clsEventsManager.Events.SaveLoad_ProcessForAllDevicesDone, Nothing)
    End Sub

#End Region

#Region "Upload to Controller Rutine"

    ''' <summary>
    ''' Advances the download controller cursor. With more than one selected ID, the walk covers
    ''' every controller in m_listObjControllersInSiteToProcess from the first node. With exactly
    ''' one, the first call finds the controller whose ControlNumber equals that ID and the next
    ''' call ends the walk. If that ID is not in the list, the cursor stays Nothing and the run
    ''' finishes.
    ''' </summary>
    Private Sub SetControllerObjectForDownloadProcess()
        If (m_objControllerToProcess Is Nothing) Then
            If (m_intSiteControllerIDForProcess.Count > 1) Then
                m_objControllerToProcess = m_listObjControllersInSiteToProcess.First
            Else
                For Each Item As cController In m_listObjControllersInSiteToProcess
                    If (Item.ControlNumber = m_intSiteControllerIDForProcess.Item(0)) Then
                        m_objControllerToProcess = m_listObjControllersInSiteToProcess.Find(Item)
                    End If
                Next
            End If
        Else
            If (m_intSiteControllerIDForProcess.Count > 1) Then
                m_objControllerToProcess = m_objControllerToProcess.Next
            Else
                m_objControllerToProcess = Nothing
            End If
        End If
        If (m_objControllerToProcess IsNot Nothing) Then
            ' The info field is refreshed only when a controller is found. At the end of the walk
            ' it keeps the last controller's info.
            m_objControllerInProcessInfo = m_objControllerToProcess.Value.ControllerInfo
        End If
    End Sub
#Region "Upload Process State Machine Rutine"
    ''' <summary>
    ''' Same loop shape as DownloadStateMachine, but with a half-second sleep after every pass,
    ''' including passes that wait in REQUEST_ABORT_PROCESS. The done state logs, raises the
    ''' all-devices-done event and goes idle inline.
    ''' </summary>
    Private Sub UploadStateMachine()
        While (m_enumUploadProcessState <> UploadProcessStates.PROCESS_IDLE)
            Select Case m_enumUploadProcessState
                Case UploadProcessStates.StartUploadDataToController
                    StartUploadDataToController()
                Case UploadProcessStates.LoadTableListForTrasmit
                    SetTablesObjectForUpload()
                Case UploadProcessStates.SetTableToProcess
                    SetNextTableToUpdate()
                Case UploadProcessStates.TransmitTableDataToController
                    TransmitTableDataToController()
                Case UploadProcessStates.TransmitTableDataToControllerInProcess
                Case UploadProcessStates.TransmitTableDataFailed
                    TransmitTableDataFailed()
                Case UploadProcessStates.DoneUploadDataToController
                    Utilities.WriteLoggerFile("SaveAndLoad", "StartUploadDataToController", 0, 0, "D O N E     U P L O A D     P R O C E S S", 0, True, False, "", False, True)
                    EventManagerObj.Raise_Event(clsEventsManager.Events.SaveLoad_ProcessForAllDevicesDone, Nothing)
                    _UPLOAD_STATE_IDLE()
                Case UploadProcessStates.REQUEST_ABORT_PROCESS
                Case UploadProcessStates.ABORT_PROCESS
                    AbortProcess()
            End Select
            Thread.Sleep(500)
        End While
        CleanAll()
    End Sub

    ''' <summary>
    ''' Advances by one enum member only while running, as the download helpers do. The fixed-state
    ''' helpers below use the same guard.
    ''' </summary>
    Private Sub _NEXT_UPLOAD_STATE()
        If m_enumUploadProcessState < UploadProcessStates.REQUEST_ABORT_PROCESS Then
            m_enumUploadProcessState += 1
        End If
    End Sub

    Private Sub _START_UPLOAD_STATE()
        If m_enumUploadProcessState < UploadProcessStates.REQUEST_ABORT_PROCESS Then
            m_enumUploadProcessState = UploadProcessStates.StartUploadDataToController
        End If
    End Sub

    Private Sub _GET_NEXT_TABLE_TO_UPDATE()
        If m_enumUploadProcessState < UploadProcessStates.REQUEST_ABORT_PROCESS Then
            m_enumUploadProcessState = UploadProcessStates.SetTableToProcess
        End If
    End Sub

    Private Sub _UPLOAD_PROCESS_FINISHED()
        If m_enumUploadProcessState < UploadProcessStates.REQUEST_ABORT_PROCESS Then
            m_enumUploadProcessState = UploadProcessStates.DoneUploadDataToController
        End If
    End Sub

    ''' <summary>
    ''' Goes idle unless paused, so ABORT_PROCESS can end the loop through AbortProcess.
    ''' </summary>
    Private Sub _UPLOAD_STATE_IDLE()
        If (m_enumUploadProcessState <> UploadProcessStates.REQUEST_ABORT_PROCESS) Then
            m_enumUploadProcessState = UploadProcessStates.PROCESS_IDLE
        End If

    End Sub


    Private Sub _UPLOAD_STATE_ERROR()

    End Sub

    ''' <summary>
    ''' Used by TransmitTableDataFailed to pause after a serious protocol error. Unlike
    ''' RequestAbortUploadProcess, it does not store the resume state itself.
    ''' </summary>
    Private Sub _UPLOAD_STATE_ABORT()
        If m_enumUploadProcessState < UploadProcessStates.REQUEST_ABORT_PROCESS Then
            m_enumUploadProcessState = UploadProcessStates.REQUEST_ABORT_PROCESS
        End If
    End Sub


#End Region

    ''' <summary>
    ''' Pauses an upload: it saves the state to resume and sets REQUEST_ABORT_PROCESS. That state's
    ''' Case does nothing, so the loop waits with its half-second sleep until a resume or an abort.
    ''' </summary>
    Private Sub RequestAbortUploadProcess()
        ' An upload already paused (by a protocol error) keeps the state it resumes to.
        If m_enumUploadProcessState >= UploadProcessStates.REQUEST_ABORT_PROCESS Then Exit Sub
        m_enumUploadProcessStateBeforeAbortRequst = m_enumUploadProcessState
        'If Table Is in struggle to load data to controller then move state back ................
        If m_enumUploadProcessStateBeforeAbortRequst = UploadProcessStates.TransmitTableDataToControllerInProcess Then
            m_enumUploadProcessStateBeforeAbortRequst = UploadProcessStates.TransmitTableDataToController
        End If
        m_enumUploadProcessState = UploadProcessStates.REQUEST_ABORT_PROCESS
    End Sub

    ''' <summary>
    ''' Restores the state saved by RequestAbortUploadProcess or by TransmitTableDataFailed.
    ''' </summary>
    Private Sub ResumeUploadProcess()
        m_enumUploadProcessState = m_enumUploadProcessStateBeforeAbortRequst
    End Sub

    ''' <summary>
    ''' Stores the path and loads the file, filling m_listObjExistControllersIDsInFile. Returns
    ''' False when the file cannot be read or holds no compatible controller.
    ''' </summary>
    Public Function ParseSettingFileForUpload(Optional ByVal SettingFile As String = "") As Boolean
        m_strSaveAndLoadSettingFile = SettingFile
        Return GetControllersListFromXMLSettingFile()
    End Function

    ''' <summary>
    ''' Moves to the next controller. If its mapped house is missing from the file, it logs and
    ''' stays in the start state, so the next pass tries the following controller. Otherwise the
    ''' next state loads that controller's table list.
    ''' </summary>
    Private Sub StartUploadDataToController()
        PrepareControllerToUpdate()
        If (m_objControllerToProcess Is Nothing) Then
            _UPLOAD_PROCESS_FINISHED()
        Else
            Utilities.WriteLoggerFile("SaveAndLoad", "StartUploadDataToController", m_objControllerInProcessInfo.ControllerID, 0, "S T A R T     U P L O A D     T O     H O U S E     " & m_objControllerInProcessInfo.ControllerID, 0, True, False, "", False, True)
            AddControllerHeaderToReport()
            SetControllerElementFromSetting()
            If m_objControllerNodeElement Is Nothing Then
                Utilities.WriteErrorToFile("SaveAndLoad", "StartUploadDataToController", m_objControllerInProcessInfo.ControllerID, 0, "The requested controller set for upload(" & m_listIntUploadMap(m_objControllerToProcess.Value.ControlNumber) & "), didn't found in Setting file", 0, False, "", False)
                _START_UPLOAD_STATE()
            Else
                _NEXT_UPLOAD_STATE()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Unlike the download cursor, this one walks every controller left in the list after the
    ''' upload-map pruning.
    ''' </summary>
    Private Sub PrepareControllerToUpdate()
        If (m_objControllerToProcess Is Nothing) Then
            m_objControllerToProcess = m_listObjControllersInSiteToProcess.First
        Else
            m_objControllerToProcess = m_objControllerToProcess.Next
        End If
        If (m_objControllerToProcess IsNot Nothing) Then
            m_objControllerInProcessInfo = m_objControllerToProcess.Value.ControllerInfo
        End If
    End Sub



    ''' <summary>
    ''' Builds the table list, clears the form's progress, and moves on to SetTableToProcess.
    ''' </summary>
    Private Sub SetTablesObjectForUpload()
        LoadTableListForProcessing()
        'Notify GUI to clear all progress bar and show
        EventManagerObj.Raise_Event(clsEventsManager.Events.SaveLoad_StartUploadProcessForController, m_objProceesGUIInfo)

        _NEXT_UPLOAD_STATE()
    End Sub


#Region "Transmit Table state Machine"

    ''' <summary>
    ''' At the end of the table list, the form is told this controller is done and the start state
    ''' picks the next controller. Otherwise the table is logged, reported and announced before
    ''' TransmitTableDataToController runs.
    ''' </summary>
    Private Sub SetNextTableToUpdate()
        SetNextTableObject()
        If (m_objTableInProcess Is Nothing) Then
            EventManagerObj.Raise_Event(clsEventsManager.Events.SaveLoad_UploadDataToControllerDone, m_objProceesGUIInfo)
            _START_UPLOAD_STATE()
        Else
            'Initialize Get Table Res Info
            m_objProceesGUIInfo.TableNameInProcess = m_objControllerToProcess.Value.SubMenuLangaugeNameBySubMenuKey(m_objTableInProcess.Value.TableKeyName)
            AddTableInfoToReport()
            Utilities.WriteLoggerFile("SaveAndLoad", "SetNextTableToUpdate", m_objControllerInProcessInfo.ControllerID, m_objTableInProcess.Value.TableID, "", 0, True, False, "", False, False)
            EventManagerObj.Raise_Event(clsEventsManager.Events.SaveLoad_StartTableUploadProcess, m_objProceesGUIInfo)
            _NEXT_UPLOAD_STATE()
        End If
    End Sub
    ''' <summary>
    ''' A table missing from the setting file, or stored with a different TableVersion, is skipped
    ''' without being sent. A matching table is decoded from its Data text into the table's buffer
    ''' and transmitted. Success moves to the next table; failure moves to TransmitTableDataFailed,
    ''' where the last protocol error decides what happens.
    ''' </summary>
    Private Sub TransmitTableDataToController()
        GetTableSettingData()
        If (m_objTableElementNode IsNot Nothing) Then
            Utilities.WriteLoggerFile("SaveAndLoad", "TransmitTableDataToController", m_objControllerInProcessInfo.ControllerID, m_objTableInProcess.Value.TableID, " Match Table found in setting file ", 0, True, False, "", False, False)
            ' For example, a stored TableVersion of 3 against a table version of 4 logs the
            ' mismatch and skips the table.
            If m_objTableElementNode.@TableVersion <> m_objTableInProcess.Value.TableObj.Table_Version Then
                Utilities.WriteErrorToFile("SaveAndLoad", "TransmitTableDataToController", m_objControllerInProcessInfo.ControllerID, m_objTableInProcess.Value.TableID, " Target Table version(" & m_objTableInProcess.Value.TableObj.Table_Version & ") didn't match to the table version(" & m_objTableElementNode.@TableVersion & ") in setting ", 0, False, "", False)
                _GET_NEXT_TABLE_TO_UPDATE()
            Else
                ' This is set only while no pause or abort is pending. RequestAbortUploadProcess
                ' rewinds this state to TransmitTableDataToController, so a resumed upload sends the
                ' table again.
                If m_enumUploadProcessState < UploadProcessStates.REQUEST_ABORT_PROCESS Then
                    m_enumUploadProcessState = UploadProcessStates.TransmitTableDataToControllerInProcess
                End If
                ' The Data child's text is the hex string written by
                ' AddTableReadResultToSettingFile during a download.
                m_objTableInProcess.Value.TableObj.ConvertSettingHexStringToByteBuffer(m_objTableElementNode.<Data>.Value)
                If (m_objTableInProcess.Value.TableObj.TransmitData(m_objControllerInProcessInfo.ControllerID, 0)) Then
                    Utilities.WriteLoggerFile("SaveAndLoad", "TransmitTableDataToController", m_objControllerInProcessInfo.ControllerID, m_objTableInProcess.Value.TableID, " Transmit Table Data SUCCEDDED ", 0, True, False, "", False, False)
                    AddTableOperationResultInfoToReport(Language.Item("COMMON_SECCESS").ToString.ToUpper)
                    _GET_NEXT_TABLE_TO_UPDATE()
                Else
                    Utilities.WriteErrorToFile("SaveAndLoad", "TransmitTableDataToController", m_objControllerInProcessInfo.ControllerID, m_objTableInProcess.Value.TableID, " Transmit Table Data Failed", 0, False, "", False)
                    AddTableOperationResultInfoToReport(Language.Item("COMMON_Failed").ToString.ToUpper)
                    If m_enumUploadProcessState < UploadProcessStates.REQUEST_ABORT_PROCESS Then
                        m_enumUploadProcessState = UploadProcessStates.TransmitTableDataFailed
                    End If
                End If
                AddNoteToReport("")
                'Notify GUI that table was Load to controller
                EventManagerObj.Raise_Event(clsEventsManager.Events.SaveLoad_TableUploadProcessDoneForController, m_objProceesGUIInfo)

            End If
        Else
            Utilities.WriteLoggerFile("SaveAndLoad", "TransmitTableDataToController", m_objControllerInProcessInfo.ControllerID, m_objTableInProcess.Value.TableID, " Match Table NOT FOUND in setting file ", 0, True, False, "", False, False)
            _GET_NEXT_TABLE_TO_UPDATE()
        End If
    End Sub

    ''' <summary>
    ''' Reads the code of the last protocol error. NackChecksum (&amp;H80) or NackTimeout (&amp;H77)
    ''' sets the resume point to TransmitTableDataToController and pauses the upload, so a resume
    ''' sends the same table again. Any other code skips the table. A resume point is not
    ''' overwritten when a pause is already pending.
    ''' </summary>
    Private Sub TransmitTableDataFailed()

        m_enumProtocolErrorCode = CInt(m_ObjProtocolError.errorcode)
        If (_AbortProcessInProtocolErrors.Contains(m_enumProtocolErrorCode)) Then
            If m_enumUploadProcessState < UploadProcessStates.REQUEST_ABORT_PROCESS Then
                m_enumUploadProcessStateBeforeAbortRequst = UploadProcessStates.TransmitTableDataToController
            End If
            _UPLOAD_STATE_ABORT()
        Else
            _GET_NEXT_TABLE_TO_UPDATE()
        End If
    End Sub

#End Region


#End Region

    ''' <summary>
    ''' Loads the database file on every call. A load failure is thrown to the caller, while an
    ''' error in the query gives an empty string. For the matching element under AvailabelTypes, the
    ''' names of all its descendants, grandchildren included, are joined with semicolons; for
    ''' example, children Y and Z give Y;Z. No match gives an empty string.
    ''' </summary>
    Private Function GetAvailableTypes(ByVal ControllerType As String) As String
        Dim db_xml As XElement = XElement.Load(m_strDBFolder & SAVE_AND_LOAD_DB_FILE)
        Dim Typelist As IEnumerable(Of XElement)
        Dim AvailableTypes As String = ""
        Try
            Typelist = From el In db_xml.<AvailabelTypes>.Elements
                                        Where el.Name.ToString = ControllerType Select el
            If (Typelist.Count > 0) Then
                For i = 0 To Typelist.Count - 1
                    For j = 0 To Typelist.ElementAt(i).Descendants.Count - 1
                        If AvailableTypes <> "" Then
                            AvailableTypes &= ";"
                        End If
                        AvailableTypes &= Typelist.ElementAt(i).Descendants.ElementAt(j).Name.ToString
                    Next
                Next
            Else
                Return ""
            End If
        Catch ex As Exception
            Return ""
        End Try
        Return AvailableTypes

    End Function


    ''' <summary>
    ''' Runs when either loop exits. It drops the site tree, so each start must load or build it
    ''' again. It sets the table cursor to Nothing, so the next run starts at the first table. The
    ''' controller list, controller cursor and upload map are left for the Start methods to reset.
    ''' </summary>
    Private Sub CleanAll()
        m_objSiteElement = Nothing
        m_objControllerNodeElement = Nothing
        m_objTableDataElementNode = Nothing
        m_objTableElementNode = Nothing
        m_objTableInProcess = Nothing
        m_listIntIDsControllersAvailabelForDownlod.Clear()
        m_listObjExistControllersIDsInFile.Clear() 'Collection of List that contain Site controllers Info that was save in SaveAndLoad DB (example: List of RFS6 Series_3 controllers) 
        'When upload to Controller(From PC to Controller) Frame shoes list of  controllers ID of the selected type !!!
        m_listObjTables.Clear()
    End Sub


    ''' <summary>
    ''' Read saveAndLoad DB files and get definition for data tables that systemmay save in setting file
    ''' and loade from setting file.
    ''' </summary>
    ''' <returns></returns>
    Private Function LoadTableNamesFromDatabase(RequestedControllersFamilys As List(Of String)) As List(Of XElement)
        ' Families missing from SaveAndLoadTables add nothing, so the returned list can be empty
        ' but is never Nothing.
        Dim db_xml As XElement = XElement.Load(m_strDBFolder & SAVE_AND_LOAD_DB_FILE)
        Dim SortedTablelist As New List(Of XElement)

        For Each SelectedFamily As String In RequestedControllersFamilys
            SortedTablelist.AddRange(db_xml.<SaveAndLoadTables>.Elements(SelectedFamily).Elements.ToArray)
        Next

        ' Tables from all families are merged and then ordered by their Order attribute. List.Sort
        ' does not keep the input order of elements with equal Order values.
        SortedTablelist.Sort(AddressOf xElementSort)
        Return SortedTablelist
    End Function

    ''' <summary>
    ''' Compares Order numerically, so Order 2 sorts before Order 10, where a text compare would put
    ''' 10 first. A missing Order is read as Nothing, which Convert.ToInt32 turns into 0.
    ''' </summary>
    Private Function xElementSort(ByVal a As XElement, ByVal b As XElement) As Integer

        If Convert.ToInt32(a.@Order) > Convert.ToInt32(b.@Order) Then
            Return 1
        ElseIf Convert.ToInt32(b.@Order) > Convert.ToInt32(a.@Order) Then
            Return -1
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' The form is late-bound. A disposed form is replaced by a new instance of the same type, and
    ''' a visible form is restored if minimized and brought to the front. The properties are set on
    ''' every call; the file's controller IDs are passed only for an upload.
    ''' </summary>
    Private Sub DisplayForm()
        If m_objWorkingForm.IsDisposed Then
            m_objWorkingForm = Activator.CreateInstance(m_objWorkingForm.GetType())

        End If
        If (m_objWorkingForm.Visible) Then
            If m_objWorkingForm.WindowState = FormWindowState.Minimized Then
                m_objWorkingForm.WindowState = FormWindowState.Normal
            End If
            m_objWorkingForm.BringToFront()
        End If
        m_objWorkingForm.SaveLoadManager = Me
        m_objWorkingForm.SettingFileTargetFolder = m_strSettingFileTargetFolder
        m_objWorkingForm.ExistControllersInSiteIDs = m_listIntIDsControllersAvailabelForDownlod
        If (m_enumProcessType = SaveLoadProcessType.UploadFromPCToController) Then
            m_objWorkingForm.ExistControllersIDsInFile = m_listObjExistControllersIDsInFile
        End If
        m_objWorkingForm.Focus()
        m_objWorkingForm.Show()
    End Sub

    ''' <summary>
    ''' Rebuilds, from the enabled controllers, the ID list for the form and the info list keyed by
    ''' ControlNumber. SortedList.Add throws if two controllers share a ControlNumber.
    ''' </summary>
    Private Sub CreateExistControllerIDsList()
        m_listObjExistControllersInSiteInfo.Clear()
        m_listIntIDsControllersAvailabelForDownlod.Clear()
        For Each SiteController As cController In m_listObjControllersInSiteToProcess
            If SiteController.SaveAndLoadEnabeld Then
                m_listIntIDsControllersAvailabelForDownlod.Add(SiteController.ControlNumber)
                m_listObjExistControllersInSiteInfo.Add(SiteController.ControlNumber, SiteController.ControllerInfo)
            End If
        Next
    End Sub

    ''' <summary>
    ''' The file is Name.set under LastSiteDownloadFolder. A missing file, or one that does not
    ''' load, starts an empty Site tree, and the file on disk is replaced when the first controller
    ''' is saved. A file that loads is extended, and stored controllers with the same type, major
    ''' version and house are replaced.
    ''' </summary>
    Private Sub CreateControllerSettingFile(SettingFileName As String)
        m_strSaveAndLoadSettingFile = config_set.global_set.LastSiteDownloadFolder & "\" & SettingFileName & ".set"
        If (IO.File.Exists(m_strSaveAndLoadSettingFile) = False) Then
            CreateSiteElement()
        ElseIf LoadSettingFileToSiteElement() = False Then
            CreateSiteElement()
        End If
    End Sub


#Region "Gui functions for Dilog update and events manager "

    Private Sub UpdateGui()
        m_objWorkingForm.UpdateFormInfoLablesAndProgressBar()
    End Sub


    Private Sub WriteToReport()

    End Sub

    ''' <summary>
    ''' This builds m_listObjTables for the current controller from the families in
    ''' SaveAndLoadWhereClauseQuery. Table classes are searched in the comma-separated
    ''' TablesAssemblyName. An exception ends the loop and is logged, so the list then holds only
    ''' the tables added before it.
    ''' </summary>
    Private Sub CreateTablesListForProcess()
        Try
            'Parse Table file to get all families PP.DAT/SX Etc....
            Dim AssemgliesNames As String = m_objControllerToProcess.Value.TablesAssemblyName
            ' Split does not trim, so names in TablesAssemblyName must have no spaces around the
            ' commas to match referenced assembly names.
            Dim AssemblysToSearchForObject As String() = AssemgliesNames.Split(","c)
            ' Each entry is the name of a family element under SaveAndLoadTables in the database.
            Dim SqlFamiliesWhereClause As List(Of String) = m_objControllerToProcess.Value.SaveAndLoadWhereClauseQuery

            '1. Get List of Table for the given family of controllers 
            Dim TableListXML As List(Of XElement)
            Dim DefTable As SaveAndLoadTableDefinition
            'Get all Tables definition for Table families
            Utilities.WriteLoggerFile("SaveAndLoad", "CreateTablesListForProcess", m_objControllerInProcessInfo.ControllerID, 0,
                                      "Query to receive table list:" & String.Format("[AssemblyNames:{0}],[SQlWhereQueryForFamily:{1}]", AssemgliesNames, SqlFamiliesWhereClause), 0, True, False, "", False, False)
            TableListXML = LoadTableNamesFromDatabase(SqlFamiliesWhereClause)
            If (TableListXML IsNot Nothing) Then
                Utilities.WriteLoggerFile("SaveAndLoad", "CreateTablesListForProcess", m_objControllerInProcessInfo.ControllerID, 0,
                                          "Query to receive table list: Succeeded: " & String.Format("{0} Tables found]", TableListXML.Count), 0, True, False, "", False, False)
                For Each tableDefX As XElement In TableListXML
                    DefTable = New SaveAndLoadTableDefinition
                    ' Name is the table's class name and KeyName is the name the setting file
                    ' stores. Each definition gets its own new table object, initialized with the
                    ' controller's preferences and language collection.
                    DefTable.TableName = tableDefX.@Name
                    DefTable.TableKeyName = tableDefX.@KeyName
                    Utilities.WriteLoggerFile("SaveAndLoad", "CreateTablesListForProcess", m_objControllerInProcessInfo.ControllerID, 0,
                                              String.Format("Create ""{0}"",(""{1}"") Table object]", DefTable.TableKeyName, DefTable.TableName), 0, True, False, "", False, False)
                    DefTable.TableObj = CType(CreateTableObj(AssemblysToSearchForObject, DefTable.TableName), SolnoLio.cTable)
                    DefTable.TableObj.InitializeTable(m_objControllerToProcess.Value.TablesPreferencesInitiatorObj, Nothing)
                    DefTable.TableObj.LangCollection = m_objControllerToProcess.Value.LanguageControl
                    m_listObjTables.AddLast(DefTable)
                Next
            Else
                Utilities.WriteErrorToFile("SaveAndLoad", "CreateTablesListForProcess", m_objControllerInProcessInfo.ControllerID, 0,
                                          "Query to receive table list: Failed! Move State back to _START_UPLOAD_STATE", 0, False, "", False)
                _START_UPLOAD_STATE()
            End If

        Catch ex As Exception
            Utilities.WriteErrorToFile("SaveAndLoad", "CreateTablesListForProcess", m_objControllerInProcessInfo.ControllerID, 0, ex.ToString, 0, False, "", False)
        End Try

    End Sub

    ''' <summary>
    ''' This looks for the type named TableName (not nested) in each listed assembly the
    ''' executing assembly references. Only the first reference with a matching name is tried. It
    ''' returns the first instance created, or Nothing.
    ''' </summary>
    Private Function CreateTableObj(ByVal AssemblysToSearchForObject As String(), ByVal TableName As String) As Object
        For Each SingleAssemblyToFind As String In AssemblysToSearchForObject
            For Each RefAssemItem As Reflection.AssemblyName In System.Reflection.Assembly.GetExecutingAssembly.GetReferencedAssemblies
                If (RefAssemItem.Name = SingleAssemblyToFind) Then
                    Dim assemblyFull As System.Reflection.Assembly = System.Reflection.Assembly.Load(RefAssemItem)
                    ' A part's tables stand under its root namespace, which is not always the assembly's name ("RSW2 Tables" holds RSW2_Tables): the type is taken by its name.
                    Dim tableType As Type = assemblyFull.GetTypes().FirstOrDefault(Function(t) t.Name = TableName AndAlso Not t.IsNested)
                    Dim objtable As Object = If(tableType Is Nothing, Nothing, Activator.CreateInstance(tableType))
                    If (objtable IsNot Nothing) Then
                        Return objtable
                    End If
                    Exit For
                End If
            Next
        Next
        Return Nothing

    End Function

#End Region


    ''' <summary>
    ''' Appends a framed header for a new run to the report: a title line, then the farm name, the
    ''' start time and the setting file path. Each framed line is 130 characters when its text fits.
    ''' Title lines use 41 + 79 + 10 columns, and value lines use 14 + 27 + 79 + 10. Longer text is
    ''' not cut, so such a line grows.
    ''' </summary>
    Private Sub WriteReportHeader()
        Dim Path As String = m_strReportFileFolder & m_strFarmName

        m_strReportText = String.Format("{0}{1}{2,-120}{2}{1}{2,-41}{3,-79}{2}{1}{2,-41}{4,-79}{2}{1}{2,-120}{2}{1}",
                                         m_strHeaderFrame, vbCrLf, m_strFrame, Language.Item(m_listStrReportTitle.Item(CInt(m_enumProcessType))), m_strUnderLineHeader)

        Dim reportValues As New List(Of String) From {m_strFarmName, Now.ToString, m_strSaveAndLoadSettingFile}

        Dim titles As New List(Of String) From {Language.Item("COMMON_Farm_Name") & ":",
                                                Language.Item("COMMON_StartTime") & ":",
                                                Language.Item("COMMON_Result") & " " & Language.Item("COMMON_Menu_File0") & ":"}

        For i = 0 To reportValues.Count - 1
            m_strReportText &= String.Format("{0,-14}{1,-27}{2,-79}{0}{3}", m_strFrame, titles(i), reportValues(i), vbCrLf)
        Next
        m_strReportText &= String.Format("{0,-120}{0}{1}{2}{1}", m_strFrame, vbCrLf, m_strHeaderFrame)

        ' A new farm folder is created. When the folder already exists, three line breaks go
        ' before the header to separate it from earlier runs appended to the same file.
        If Directory.Exists(Path) = False Then
            Directory.CreateDirectory(Path)
        Else
            m_strReportText = String.Format("{0}{0}{0}{1}", vbCrLf, m_strReportText)
        End If
        My.Computer.FileSystem.WriteAllText(Path & "\" & Language.Item(m_listStrReportFileNameForProcess.Item(CInt(m_enumProcessType))) & m_strReportFileName, m_strReportText, True)

    End Sub
    ''' <summary>
    ''' Writes the per-controller block: the house name, the type with underscores shown as spaces,
    ''' and the version with minor and revision padded to two digits, so 2, 5 and 1 give 2.05.01.
    ''' The 49-character underline is right-aligned in 89 columns, which puts 40 spaces before it,
    ''' the same indent as the rows. Three 39-wide column headings follow, each underlined to its
    ''' own length.
    ''' </summary>
    Private Sub AddControllerHeaderToReport()

        Dim Frame As String = New String(" "c, 40)

        Dim titles As New List(Of String) From {m_strTableNameTitle,
                                                 Language.Item(m_listStrReportFileNameForProcess.Item(CInt(m_enumProcessType))) & " " & Language.Item("COMMON_result"),
                                                 Language.Item("COMMON_Remark")}

        Dim FrameLength As New List(Of String) From {New String("="c, titles(0).Length), New String("="c, titles(1).Length), New String("="c, titles(2).Length)}

        m_strReportText = String.Format("{0}{0}{1,89}{0}", vbCrLf, m_strUnderLineHeader)

        Dim Buffer As New List(Of String) From {m_objControllerToProcess.Value.NameItem,
                                                m_objControllerInProcessInfo.strControllerType.Replace("_", " "),
                                                $"{m_objControllerInProcessInfo.ControllerVersionMajor}.{m_objControllerInProcessInfo.ControllerVersionMinor:00}.{m_objControllerInProcessInfo.ControllerVersionRevision:00}"}
        Dim BufferTitles As New List(Of String) From {Language.Item("COMMON_House") & ":",
                                                      Language.Item("COMMON_ControllerType") & ":",
                                                      Language.Item("COMMON_ControllerVersion") & ":"}

        For i = 0 To Buffer.Count - 1
            m_strReportText &= String.Format("{0}{1,-28}{2,-22}{3}", Frame, BufferTitles(i), Buffer(i), vbCrLf)
        Next
        m_strReportText &= String.Format("{1,89}{0}{0}", vbCrLf, m_strUnderLineHeader)

        m_strReportText &= String.Format("{0,-39}{1,-39}{2}{3}", titles(0), titles(1), titles(2), vbCrLf)
        m_strReportText &= String.Format("{0,-39}{1,-39}{2}{3}", FrameLength(0), FrameLength(1), FrameLength(2), vbCrLf)
        My.Computer.FileSystem.WriteAllText(m_strReportFileFolder & m_strFarmName & "\" & Language.Item(m_listStrReportFileNameForProcess.Item(CInt(m_enumProcessType))) & m_strReportFileName, m_strReportText, True)

    End Sub
    ''' <summary>
    ''' Each table's report line is built in pieces: the name padded to 39 here, the result padded
    ''' to 39 by AddTableOperationResultInfoToReport, and then AddNoteToReport, which ends the line.
    ''' </summary>
    Private Sub AddTableInfoToReport()
        m_strReportText = String.Format("{0,-39}", m_objProceesGUIInfo.TableNameInProcess)
        My.Computer.FileSystem.WriteAllText(m_strReportFileFolder & m_strFarmName & "\" & Language.Item(m_listStrReportFileNameForProcess.Item(CInt(m_enumProcessType))) & m_strReportFileName, m_strReportText, True)

    End Sub
    Private Sub AddTableOperationResultInfoToReport(TableProcessResult As String)
        m_strReportText = String.Format("{0,-39}", TableProcessResult)
        My.Computer.FileSystem.WriteAllText(m_strReportFileFolder & m_strFarmName & "\" & Language.Item(m_listStrReportFileNameForProcess.Item(CInt(m_enumProcessType))) & m_strReportFileName, m_strReportText, True)
    End Sub

    Private Sub AddNoteToReport(Note As String)
        m_strReportText = String.Format("{0}{1}", Note, vbCrLf)
        My.Computer.FileSystem.WriteAllText(m_strReportFileFolder & m_strFarmName & "\" & Language.Item(m_listStrReportFileNameForProcess.Item(CInt(m_enumProcessType))) & m_strReportFileName, m_strReportText, True)
    End Sub

    ''' <summary>
    ''' Prepares a download: keeps only SaveAndLoad-enabled controllers, builds the ID lists and
    ''' shows the download form. The transfer itself starts in StartDownloadControllerTablesToPC.
    ''' </summary>
    Public Sub ShowDownloadDataFromControllerToPCForm(LastDownlodTargetFolder As String, FarmName As String, ExistControllerInSite As LinkedList(Of cController))
        m_enumProcessType = SaveLoadProcessType.DownloadFromControllerToPC
        m_strFarmName = FarmName
        m_strSettingFileTargetFolder = LastDownlodTargetFolder
        m_listObjControllersInSiteToProcess.Clear()
        For Each Item As cController In ExistControllerInSite
            If Item.SaveAndLoadEnabeld Then
                m_listObjControllersInSiteToProcess.AddLast(Item)

            End If
        Next
        CreateExistControllerIDsList()
        m_objWorkingForm = m_objDownloadForm
        DisplayForm()
    End Sub

    ''' <summary>
    ''' Same preparation for an upload, using the upload form. That form receives the same list
    ''' object that ParseSettingFileForUpload clears and fills later.
    ''' </summary>
    Public Sub ShowUploadDataFromPCToControllerForm(LastDownlodTargetFolder As String, FarmName As String, ExistControllerInSite As LinkedList(Of cController))
        m_enumProcessType = SaveLoadProcessType.UploadFromPCToController
        m_strFarmName = FarmName
        m_strSettingFileTargetFolder = LastDownlodTargetFolder
        m_listObjControllersInSiteToProcess.Clear()
        For Each Item As cController In ExistControllerInSite
            If Item.SaveAndLoadEnabeld Then
                m_listObjControllersInSiteToProcess.AddLast(Item)
            End If
        Next
        CreateExistControllerIDsList()
        m_objWorkingForm = m_objUploadForm
        DisplayForm()
    End Sub


    ''' <summary>
    ''' LastSiteDownloadFolder is set before CreateControllerSettingFile, which builds the file path
    ''' from it. The controller cursor is reset so the walk starts at the first node. The state is
    ''' set before the thread starts, because the loop exits at once while the state is
    ''' PROCESS_IDLE.
    ''' </summary>
    Public Sub StartDownloadControllerTablesToPC(SelectedControllerForDownloadID As List(Of Integer), SettingFileTargetFolder As String, SettingFileName As String)
        m_objControllerToProcess = Nothing
        config_set.global_set.LastSiteDownloadFolder = SettingFileTargetFolder
        CreateControllerSettingFile(SettingFileName)
        m_intSiteControllerIDForProcess.Clear()
        m_intSiteControllerIDForProcess.AddRange(SelectedControllerForDownloadID.ToArray)
        m_objProcessThread = New Thread(AddressOf DownloadStateMachine)
        WriteReportHeader()
        _START_DOWNLOAD_STATE()
        'Notify GUI!!!!
        EventManagerObj.Raise_Event(clsEventsManager.Events.SaveLoad_SaveProcessStart, Nothing)
        Utilities.WriteLoggerFile("SaveAndLoad", "StartUploadDataToController", 0, 0, "S T A R T     D O W N L O A D     P R O C E S S", 0, True, False, "", False, True)
        m_objProcessThread.Start()
    End Sub

    ''' <summary>
    ''' Prunes the controller list to the controllers that have an upload-map entry. They are
    ''' collected first because a linked list cannot be changed while For Each walks it. The setting
    ''' file is then reloaded from the path stored by the last ParseSettingFileForUpload or
    ''' CreateControllerSettingFile call, since CleanAll drops the site tree after each run.
    ''' </summary>
    Public Sub StartUploadDataToControllerTables(UploadMap As SortedList(Of Integer, Integer))
        m_objControllerToProcess = Nothing
        m_listIntUploadMap = UploadMap
        'Just Leave in list only Controllers that Controller's id is available In Setting file 
        Dim ControllersToRemove As New List(Of cController)
        For Each Item In m_listObjControllersInSiteToProcess
            If (m_listIntUploadMap.Keys.Contains(Item.ControlNumber) = False) Then
                ControllersToRemove.Add(Item)
            End If
        Next
        For Each Item In ControllersToRemove
            m_listObjControllersInSiteToProcess.Remove(Item)
        Next

        CreateExistControllerIDsList()
        ParseSettingFileForUpload(m_strSaveAndLoadSettingFile)
        m_objProcessThread = New Thread(AddressOf UploadStateMachine)
        WriteReportHeader()
        ' As in the download start, the state is set before the thread starts so the loop does not
        ' end at once.
        _START_UPLOAD_STATE()

        Utilities.WriteLoggerFile("SaveAndLoad", "StartUploadDataToController", 0, 0, "S T A R T     U P L O A D     P R O C E S S", 0, True, False, "", False, True)
        EventManagerObj.Raise_Event(clsEventsManager.Events.SaveLoad_SaveProcessStart, Nothing)
        m_objProcessThread.Start()

    End Sub

End Class
