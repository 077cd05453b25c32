' Keeps farm connection lists in the XML file FarmList.DB in DBFolder, held in a DataSet of four
' tables named after the enumConnectionModeListType members, each with the FIELDS_NAMES_STRING
' columns and an auto-numbered RecordID key. LoadDB fills the DataSet from the file. Setting
' ActiveList copies one table into a working table, and SetCurrentRecord picks or creates the
' current row in it. The field properties read and write that row, and SaveRecord copies the whole
' working table back into the DataSet and rewrites the file. ActiveList must be set first, and a
' current row exists only once that list had rows or SetCurrentRecord() has created one.
Imports System.IO
Imports Communication
Imports DalnoMex
Imports DalnoMex.ControllerInfo
Imports DalnoMex.ThreadSafeObjects
Imports DalnoMex.Utilities
Imports DalnoMex.modConsts


Public Class clsFarmListDB
    'Class to read DB from FarmList.DB

    Private m_strFarmListFileName As String
    ''' <summary>
    ''' Master copy mirrored to the file; the working table reaches it only through SaveRecord.
    ''' </summary>
    Private m_dsFarmList As DataSet

    ''' <summary>
    ''' Each member name is also a table name in the DataSet and in the XML file, so a renamed
    ''' member no longer matches its stored table.
    ''' </summary>
    Public Enum enumConnectionModeListType
        CompleteList
        ModemList
        IChipInternetList
        DirectInternetList
    End Enum

    ''' <summary>
    ''' Working copy of the selected list; edits, additions and removals stay here until SaveRecord
    ''' copies it back.
    ''' </summary>
    Private m_dtActiveConnectionList As New DataTable
    ''' <summary>
    ''' Holds the rows matched by the last RecordID lookup in SetCurrentRecord.
    ''' </summary>
    Private m_arrayDrFarmListRecords() As DataRow
    ''' <summary>
    ''' The row every field property reads and writes; it can be left pointing at a row already
    ''' removed from the table, which RowIsDeleted detects.
    ''' </summary>
    Private m_drCurrentRecord As DataRow

    Private Enum enumRecordEditState
        NewRecord
        EditRecord
    End Enum

    Private m_enumActiveList As enumConnectionModeListType
    Private m_enumCurrentRecordState As enumRecordEditState

    ''' <summary>
    ''' Index ID-1 holds the name of controller ID, kept in step with the PrimaryControllersNames
    ''' string.
    ''' </summary>
    Private m_listStrCurrentRecordControllersNames As New List(Of String) 'Store the names of all controllers in the site
    ''' <summary>
    ''' Ordered like enumFieldNames, whose values are used as indexes here, so both lists must
    ''' change together; index 0 is the key column made by SetTablePrimeryKey.
    ''' </summary>
    Private FIELDS_NAMES_STRING() As String = {"RecordID", "Account_Name", "Account_Pwd", "Farm_Name", "iChip_SN", "Baute_Rate", "Controller_Type", "Farm_Phone",
        "NumberOfControllersInSite", "SiteControllersIDImage", "SiteControllersIDImageAttribute", "PRIMARY_controllers_names", "RecordDate", "DirectIP", "DirectPort", "AccountID",
        "SensorDBServerIP", "SensorDBAccountName", "SensorDBAccountPWD", "NewRowIndicator"}

    Public Enum enumFieldNames
        RecordID
        AccountName
        AccountPwd
        FarmName
        iChipSN
        BauteRate
        ControllerType
        FarmPhone
        NumberOfControllersInSite
        HousesIDImage
        HousesAttribImage
        PrimaryControllersNames
        RecordDate
        DirectIP
        DirectPort
        AccountID
        SensorDBServerIP
        SensorDBAccountName
        SensorDBAccountPWD
        NewRowIndicator
    End Enum


    ''' <summary>
    ''' Rows whose NewRowIndicator is still "True" were created by SetCurrentRecord() and never
    ''' saved. The walk runs from the last row down, so each removal, which also rewrites the file,
    ''' does not shift rows not yet visited.
    ''' </summary>
    Public WriteOnly Property ActiveList() As enumConnectionModeListType
        Set(ByVal value As enumConnectionModeListType)
            DisposeObject(m_dtActiveConnectionList)
            m_enumActiveList = value
            'When items are deleted from the table, Table index changes.
            'The only way to maintain record id is to reload the DB table from DS, so we delete empty rows from previous operations
            'before we start working on a list to make the RecordID fields to be compatible with the rows index.
            If m_dsFarmList.Tables.Contains(value.ToString) Then
                ' A copy, so edits leave the DataSet table untouched until SaveRecord replaces it.
                m_dtActiveConnectionList = m_dsFarmList.Tables.Item(value.ToString).Copy
                For i As Integer = m_dtActiveConnectionList.Rows.Count - 1 To 0 Step -1
                    m_drCurrentRecord = m_dtActiveConnectionList.Rows(i)
                    If CurrentRowIsEmpty Then
                        DeleteRecord()
                    End If
                Next
                ' Rows.Count is used as a Boolean, true for any remaining row. On an empty list
                ' the current record is left as it was before the switch.
                If m_dtActiveConnectionList.Rows.Count Then
                    SaveRecord()
                    ' The walk leaves the first row current (SetCurrentRecord then returns for it), so
                    ' its house names are read here, as SetCurrentRecord reads another row's.
                    If Not RowIsDeleted() Then ParseCurrentRecordControllersNames()
                End If
            End If
        End Set
    End Property

    Public ReadOnly Property NofRecordsInActiveList() As Integer
        Get
            Return m_dtActiveConnectionList.Rows.Count
        End Get
    End Property

    ''' <summary>
    ''' Names start as "1" to MAXIMUM_CONTROLLER_NUM so ControllerName works before any record is
    ''' parsed; the DataSet gets its four empty tables, but no current row exists yet.
    ''' </summary>
    Public Sub New()
        'Create list with all 64 controller names
        For i As Integer = 1 To MAXIMUM_CONTROLLER_NUM Step 1
            m_listStrCurrentRecordControllersNames.Add(i)
        Next
        m_enumCurrentRecordState = enumRecordEditState.EditRecord
        m_dsFarmList = New DataSet
        InitDatabase()
    End Sub

    ''' <summary>
    ''' Rebuilds the DataSet from FarmList.DB, then writes it back, so the file exists and carries
    ''' every current column even when it was missing or older.
    ''' </summary>
    Public Sub LoadDB()

        Dim bOK As Boolean = False
        Dim bAddModemConnectionRecord As Boolean = False
        Dim bAddNetworkConnectionRecord As Boolean = False

        Try
            m_strFarmListFileName = DBFolder & "FarmList.DB"
            If File.Exists(m_strFarmListFileName) Then
                ' Empties the tables from construction or an earlier load before ReadXml adds the
                ' file's rows.
                If m_dsFarmList.Tables.Count Then InitDatabase()
                m_dsFarmList.ReadXml(m_strFarmListFileName)
            End If
            ' A file written before a field existed lacks its column; adding it here keeps the
            ' field properties from failing on a missing column.
            For Each Table As DataTable In m_dsFarmList.Tables
                For Each strField As String In FIELDS_NAMES_STRING
                    If Not Table.Columns.Contains(strField) Then Table.Columns.Add(strField)
                Next
            Next
            m_dsFarmList.WriteXml(m_strFarmListFileName)
            ' A separate Try, so a failure removing FarmList.mdb is only logged and does not skip
            ' anything else.
            Try
                If File.Exists(DBFolder & "FarmList.mdb") Then File.Delete(DBFolder & "FarmList.mdb")
            Catch ex As Exception
                WriteErrorToFile("clsFarmListDB", "LoadDB", 0, 0, ex.ToString, 0, False, "", False)
            End Try

        Catch ex As Exception

            ' Any read or write failure, such as malformed XML, is only logged; LoadDB returns
            ' normally with whatever the DataSet then holds.
            WriteErrorToFile("clsFarmListDB", "LoadDB", 0, 0, ex.ToString, 0, False, "", False)

        End Try
    End Sub

    ''' <summary>
    ''' Clears the DataSet to four empty tables, each keyed on RecordID, with the other columns
    ''' untyped and so holding strings.
    ''' </summary>
    Private Sub InitDatabase()
        m_dsFarmList.Reset()
        m_dsFarmList.Tables.Add(New DataTable(enumConnectionModeListType.ModemList.ToString))
        m_dsFarmList.Tables.Add(New DataTable(enumConnectionModeListType.CompleteList.ToString))
        m_dsFarmList.Tables.Add(New DataTable(enumConnectionModeListType.DirectInternetList.ToString))
        m_dsFarmList.Tables.Add(New DataTable(enumConnectionModeListType.IChipInternetList.ToString))

        For iTableIndex As Integer = 0 To m_dsFarmList.Tables.Count - 1
            SetTablePrimeryKey(iTableIndex)
            For i As Integer = 0 To FIELDS_NAMES_STRING.Length - 1
                ' i = 0 is skipped because SetTablePrimeryKey already added the key column.
                If i Then m_dsFarmList.Tables.Item(iTableIndex).Columns.Add(FIELDS_NAMES_STRING(i))
            Next
        Next
    End Sub

    ''' <summary>
    ''' Makes RecordID the table's first column, an Int32 primary key that is unique, never null and
    ''' numbered from 1 upward.
    ''' </summary>
    Private Sub SetTablePrimeryKey(ByVal TableIndex As Short)
        Dim ColPrimeryKey As New DataColumn(FIELDS_NAMES_STRING(0), Type.GetType("System.Int32"))
        Dim arrayPrimerykeys(0) As DataColumn

        arrayPrimerykeys(0) = ColPrimeryKey
        m_dsFarmList.Tables.Item(TableIndex).Columns.Add(ColPrimeryKey)
        ColPrimeryKey.Dispose()
        m_dsFarmList.Tables.Item(TableIndex).PrimaryKey = arrayPrimerykeys
        m_dsFarmList.Tables.Item(TableIndex).Columns(FIELDS_NAMES_STRING(0)).AllowDBNull = False
        m_dsFarmList.Tables.Item(TableIndex).Columns(FIELDS_NAMES_STRING(0)).AutoIncrement = True
        m_dsFarmList.Tables.Item(TableIndex).Columns(FIELDS_NAMES_STRING(0)).AutoIncrementSeed = 1
        m_dsFarmList.Tables.Item(TableIndex).Columns(FIELDS_NAMES_STRING(0)).Unique = True

    End Sub

    Private Sub ConvertOldImageFormat(ByVal OldImage As String)

        If OldImage = "" Then Exit Sub
        Dim val64 As ULong = Val(OldImage)
        Dim bitValue As ULong
        Dim valShifted As ULong

        Dim strNumbers As String = ""
        valShifted = val64

        Dim iPosition As Integer

        While valShifted > 0
            Dim bRangeFound As Boolean = True
            If val64 >> iPosition > 0 Then
                While (bRangeFound)
                    bitValue = 1
                    bitValue = valShifted And bitValue

                    If bitValue = 1 Then
                        iPosition += 1
                        If strNumbers <> "" Then strNumbers &= ","
                        strNumbers &= iPosition
                        bRangeFound = False

                    Else
                        If iPosition >= 64 Then
                            bRangeFound = False
                        Else
                            valShifted >>= 1
                            iPosition += 1
                        End If
                    End If
                End While
            End If

            valShifted >>= 1
        End While

    End Sub

    ''' <summary>
    ''' Fills a fresh row: every field but the key empty, and NewRowIndicator "True", so
    ''' CurrentRowIsEmpty holds until SaveRecord.
    ''' </summary>
    Private Sub InitializeRecord()
        For i As Integer = 0 To FIELDS_NAMES_STRING.Length - 1
            If i Then m_drCurrentRecord(FIELDS_NAMES_STRING(i)) = ""
            If i = enumFieldNames.NewRowIndicator Then m_drCurrentRecord(FIELDS_NAMES_STRING(i)) = "True"
        Next
        RecordDate = Now.ToString
        ' While the row is flagged, the getters hide stored values, so NumberOfControllersInSite
        ' reads 0 here although 1 is stored.
        NumberOfControllersInSite = 1
        'Assume one controller in site. Set the controllers names to be a sequence of 1,2,3...64
        ' (not the names of the record current before, which the list still holds).
        m_listStrCurrentRecordControllersNames = Enumerable.Range(1, MAXIMUM_CONTROLLER_NUM).Select(Function(i) CStr(i)).ToList()
        PrimaryControllersNames = SetControllerNames()
    End Sub

    ''' <summary>
    ''' Serializes the names list as "1-name1@2-name2@...@64-name64", always 64 entries with no
    ''' trailing "@", so the list must hold at least 64 names; ParseCurrentRecordControllersNames
    ''' reverses it.
    ''' </summary>
    Private Function SetControllerNames() As String
        Dim i As Integer
        For i = 1 To 63 Step 1
            SetControllerNames &= i & "-" & m_listStrCurrentRecordControllersNames(i - 1) & "@"
        Next
        ' After the loop i is 64, which gives the last entry without a separator.
        SetControllerNames &= i & "-" & m_listStrCurrentRecordControllersNames(i - 1)


    End Function

    ''' <summary>
    ''' Rebuilds the names list from the current row's string: split at "@", then remove "i-" from
    ''' entry i, e.g. "1-Barn@2-Shed" gives Barn and Shed. The list gets as many entries as the
    ''' string has, so an empty string gives one empty name and ControllerName for higher IDs
    ''' indexes past the end.
    ''' </summary>
    Private Sub ParseCurrentRecordControllersNames()
        Dim SitControllersNames As String = m_drCurrentRecord.Item(FIELDS_NAMES_STRING(enumFieldNames.PrimaryControllersNames))

        m_listStrCurrentRecordControllersNames.Clear()
        'Build ControllerList from site controllers names: 1-name1@2-Name2@......
        m_listStrCurrentRecordControllersNames.AddRange(SitControllersNames.Split("@"))

        Dim Count As Integer = m_listStrCurrentRecordControllersNames.Count

        For i As Integer = 1 To Count
            ' Replace removes every "i-" in the entry, so entry 2 "2-Zone 2-B" becomes "Zone B".
            m_listStrCurrentRecordControllersNames(i - 1) = m_listStrCurrentRecordControllersNames(i - 1).Replace(i & "-", "")
        Next
    End Sub

    ''' <summary>
    ''' True when the current row was marked Deleted or removed (Detached), as DeleteRecord leaves
    ''' it; both branches test the current row.
    ''' </summary>
    Private Function RowIsDeleted(Optional ByVal RecordID As Integer = -1) As Boolean

        If RecordID = -1 Then
            'Check current record
            If (m_drCurrentRecord.RowState = DataRowState.Deleted) Or (m_drCurrentRecord.RowState = DataRowState.Detached) Then Return True
        Else
            'Check record id 
            If (m_drCurrentRecord.RowState = DataRowState.Deleted) Or (m_drCurrentRecord.RowState = DataRowState.Detached) Then Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' InitializeRecord fills the row before Rows.Add attaches it to the working table; it reaches
    ''' the file only when SaveRecord next runs.
    ''' </summary>
    Private Sub CreateNewRow()
        m_drCurrentRecord = m_dtActiveConnectionList.NewRow
        m_enumCurrentRecordState = enumRecordEditState.NewRecord
        InitializeRecord()
        m_dtActiveConnectionList.Rows.Add(m_drCurrentRecord)
    End Sub

    ''' <summary>
    ''' With no ID or a negative one, creates and selects a new row. Otherwise selects the row with
    ''' that RecordID and reloads its names; an ID not in the list leaves the current record
    ''' unchanged.
    ''' </summary>
    Public Sub SetCurrentRecord(Optional ByVal RecordID As Integer = -1)

        If RecordID < 0 Then
            CreateNewRow()
            Exit Sub
        End If
        ' Requires a current record. Selecting the row already current returns without parsing its
        ' names again; a current row deleted or purged is not read.
        If Not RowIsDeleted() AndAlso m_drCurrentRecord.Item(FIELDS_NAMES_STRING(0)) = RecordID Then Exit Sub
        ' The filter compares the Int32 key with a quoted literal, which the DataTable expression
        ' converts, e.g. ID 7 gives RecordID='7'.
        m_arrayDrFarmListRecords = m_dtActiveConnectionList.Select("RecordID='" & RecordID & "'")
        If m_arrayDrFarmListRecords.Length Then
            m_enumCurrentRecordState = enumRecordEditState.EditRecord
            m_drCurrentRecord = m_arrayDrFarmListRecords(0)
            ParseCurrentRecordControllersNames()
        End If
    End Sub

    ''' <summary>
    ''' Builds a separate table for display with only the requested columns, in the order given, all
    ''' as strings, and one row per working-table row, unsaved new rows included. For example,
    ''' GetActiveListData(FarmName, RecordID) yields columns Farm_Name and RecordID. Passing the
    ''' same field twice makes Columns.Add throw.
    ''' </summary>
    Public Function GetActiveListData(ByVal ParamArray SelectColumnsForDisplay() As enumFieldNames) As DataTable
        'Receive columns to display in DataGrid from Caller
        Dim dtActiveList As New DataTable
        Dim NewRow As DataRow

        For i As Integer = 0 To SelectColumnsForDisplay.Length - 1
            dtActiveList.Columns.Add(FIELDS_NAMES_STRING(SelectColumnsForDisplay(i)))
        Next

        For i As Integer = 0 To m_dtActiveConnectionList.Rows.Count - 1

            NewRow = dtActiveList.NewRow

            For j As Short = 0 To dtActiveList.Columns.Count - 1
                NewRow.Item(dtActiveList.Columns(j).ColumnName) = m_dtActiveConnectionList.Rows(i).Item(dtActiveList.Columns(j).ColumnName)
            Next
            dtActiveList.Rows.Add(NewRow)
        Next
        Return dtActiveList.Copy
    End Function

    ''' <summary>
    ''' Removes the current row by default, or the row with the given RecordID, then saves at once;
    ''' an ID not in the list leaves DrSearchResult empty, and indexing it throws.
    ''' </summary>
    Public Sub DeleteRecord(Optional ByVal RecordIDToDelete As Integer = -1)

        Dim DrDelete As DataRow
        Dim DrSearchResult() As DataRow
        DrDelete = m_drCurrentRecord

        If RecordIDToDelete <> -1 Then
            DrSearchResult = m_dtActiveConnectionList.Select("RecordID='" & RecordIDToDelete & "'")
            DrDelete = DrSearchResult(0)
        End If

        ' Rows.Remove detaches the row rather than marking it Deleted, and the change is written
        ' to the file immediately. After a default delete the current record still points at the
        ' detached row, which SaveRecord and SetCurrentRecord skip through RowIsDeleted.
        m_dtActiveConnectionList.Rows.Remove(DrDelete)
        SaveRecord()

    End Sub

    ''' <summary>
    ''' Copies every column of the current record into RecordData by column name, so RecordData must
    ''' already have those columns, and the record wanted must first be made current with
    ''' SetCurrentRecord. Returns False with no current record, otherwise whether the working table
    ''' has any columns.
    ''' </summary>
    Public Function GetRecord(ByVal RecordID As Integer, ByRef RecordData As DataRow) As Boolean
        If m_drCurrentRecord Is Nothing Then Return False
        For Ctr As Integer = 0 To m_dtActiveConnectionList.Columns.Count - 1
            RecordData.Item(m_dtActiveConnectionList.Columns(Ctr).ColumnName) = m_drCurrentRecord.Item(m_dtActiveConnectionList.Columns(Ctr).ColumnName)
        Next
        Return m_dtActiveConnectionList.Columns.Count > 0

    End Function

    ''' <summary>
    ''' Clears NewRowIndicator on the current row only, so that row stops counting as empty and
    ''' survives the next ActiveList purge; another unsaved new row is written still flagged "True"
    ''' and is purged later. The working table then replaces the DataSet table of the same name and
    ''' the file is rewritten.
    ''' </summary>
    Public Sub SaveRecord()

        If Not RowIsDeleted() Then
            If CurrentRowIsEmpty Then
                m_drCurrentRecord.Item(FIELDS_NAMES_STRING(enumFieldNames.NewRowIndicator)) = "False"
            End If
        End If

        m_dsFarmList.Tables.Remove(m_dtActiveConnectionList.TableName)
        m_dsFarmList.Tables.Add(m_dtActiveConnectionList.Copy)
        If m_strFarmListFileName = String.Empty Then
            m_strFarmListFileName = modConsts.DBFolder & "FarmList.DB"
        End If
        m_dsFarmList.WriteXml(m_strFarmListFileName)
    End Sub

    ''' <summary>
    ''' Returns -1 for an unsaved new row, although that row already holds a key value.
    ''' </summary>
    Public ReadOnly Property RecordID() As Integer
        Get
            If CurrentRowIsEmpty Then Return -1
            Return m_drCurrentRecord.Item(FIELDS_NAMES_STRING(enumFieldNames.RecordID))
        End Get
    End Property

    ''' <summary>
    ''' Like the other text getters, returns "" while the current row is an unsaved new row, even
    ''' after a value was set; the setters always write through and need a current row.
    ''' </summary>
    Public Property AccountName() As String
        Get
            If CurrentRowIsEmpty Then Return ""
            Return m_drCurrentRecord.Item(FIELDS_NAMES_STRING(enumFieldNames.AccountName))
        End Get
        Set(ByVal value As String)
            m_drCurrentRecord.Item(FIELDS_NAMES_STRING(enumFieldNames.AccountName)) = value
        End Set
    End Property
    Public Property AccountPwd() As String
        Get
            If CurrentRowIsEmpty Then Return ""
            Return m_drCurrentRecord.Item(FIELDS_NAMES_STRING(enumFieldNames.AccountPwd))
        End Get
        Set(ByVal value As String)
            m_drCurrentRecord.Item(FIELDS_NAMES_STRING(enumFieldNames.AccountPwd)) = value
        End Set
    End Property

    Public Property FarmName() As String
        Get
            If CurrentRowIsEmpty Then Return ""
            Return m_drCurrentRecord.Item(FIELDS_NAMES_STRING(enumFieldNames.FarmName))
        End Get
        Set(ByVal value As String)
            m_drCurrentRecord.Item(FIELDS_NAMES_STRING(enumFieldNames.FarmName)) = value
        End Set
    End Property

    Public Property iChipSN() As String
        Get
            If CurrentRowIsEmpty Then Return ""
            Return m_drCurrentRecord.Item(FIELDS_NAMES_STRING(enumFieldNames.iChipSN))
        End Get
        Set(ByVal value As String)
            m_drCurrentRecord.Item(FIELDS_NAMES_STRING(enumFieldNames.iChipSN)) = value
        End Set
    End Property

    Public Property BauteRate() As String
        Get
            If CurrentRowIsEmpty Then Return ""
            Return m_drCurrentRecord.Item(FIELDS_NAMES_STRING(enumFieldNames.BauteRate))
        End Get
        Set(ByVal value As String)
            m_drCurrentRecord.Item(FIELDS_NAMES_STRING(enumFieldNames.BauteRate)) = value
        End Set
    End Property

    Public Property ControllerType() As String
        Get
            If CurrentRowIsEmpty Then Return ""
            Return m_drCurrentRecord.Item(FIELDS_NAMES_STRING(enumFieldNames.ControllerType))
        End Get
        Set(ByVal value As String)
            m_drCurrentRecord.Item(FIELDS_NAMES_STRING(enumFieldNames.ControllerType)) = value
        End Set
    End Property

    Public Property FarmPhone() As String
        Get
            If CurrentRowIsEmpty Then Return ""
            Return m_drCurrentRecord.Item(FIELDS_NAMES_STRING(enumFieldNames.FarmPhone))
        End Get
        Set(ByVal value As String)
            m_drCurrentRecord.Item(FIELDS_NAMES_STRING(enumFieldNames.FarmPhone)) = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as text in an untyped column and converted back to Integer on read, so a non-numeric
    ''' stored value throws.
    ''' </summary>
    Public Property NumberOfControllersInSite() As Integer
        Get
            If CurrentRowIsEmpty Then Return 0
            Return m_drCurrentRecord.Item(FIELDS_NAMES_STRING(enumFieldNames.NumberOfControllersInSite))
        End Get
        Set(ByVal value As Integer)
            m_drCurrentRecord.Item(FIELDS_NAMES_STRING(enumFieldNames.NumberOfControllersInSite)) = value
        End Set
    End Property

    ''' <summary>
    ''' Controller IDs as a comma list, e.g. "3,7,12" reads as bytes 3, 7 and 12, and an empty field
    ''' gives an empty list. Each entry is converted to Byte, so a value above 255 or a non-number
    ''' throws. Unlike the text fields, this also reads an unsaved new row.
    ''' </summary>
    Public Property SiteControllersIDImage() As List(Of Byte)
        Get
            Dim IDs As New List(Of Byte) 'List of Id
            If m_drCurrentRecord.Item(FIELDS_NAMES_STRING(enumFieldNames.HousesIDImage)) <> "" Then

                Dim IdTable() As String = m_drCurrentRecord.Item(FIELDS_NAMES_STRING(enumFieldNames.HousesIDImage)).ToString.Split(",")

                For i As Integer = 0 To IdTable.Length - 1
                    IDs.Add(IdTable(i))
                Next
            End If
            Return IDs
        End Get
        Set(ByVal value As List(Of Byte))
            Dim IdList As String = ""

            ' Writes the inverse form; an empty list stores "".
            For Each ID As String In value
                If IdList <> "" Then IdList &= ","
                IdList &= ID
            Next

            m_drCurrentRecord.Item(FIELDS_NAMES_STRING(enumFieldNames.HousesIDImage)) = IdList
        End Set
    End Property

    ''' <summary>
    ''' Parses the attribute image into one ControllerInfo per bracketed entry: a
    ''' DalnoMex.ControllerType and three integer version parts. With AttachControllerID the nth
    ''' entry takes the nth SiteControllersIDImage value, so the ID image needs at least as many
    ''' entries. Example: "[1,2,3,4];[5,0,1,2]" gives two entries with MainScreenIndex 1 and 2.
    ''' </summary>
    Default Public Property SiteControllersAttributeImage(ByVal AttachControllerID As Boolean) As List(Of ControllerInfo)
        Get
            Dim ControllersInfo As New List(Of ControllerInfo)
            Dim strAttributes As String
            Dim Info As ControllerInfo
            Dim listAttributes As New List(Of String)
            Dim listFields As New List(Of String)
            Dim IDs As List(Of Byte)
            Dim Index As Short = 0

            If m_drCurrentRecord.Item(FIELDS_NAMES_STRING(enumFieldNames.HousesAttribImage)) <> "" Then
                'Attribute image: [Type,Major,Minor,Revision];[Type,Major,Minor,Revision]...
                strAttributes = m_drCurrentRecord.Item(FIELDS_NAMES_STRING(enumFieldNames.HousesAttribImage)).ToString.Replace("[", "").Replace("]", "")
                listAttributes.AddRange(strAttributes.Split(";"))
                If AttachControllerID Then IDs = SiteControllersIDImage
                For Each strAttribute As String In listAttributes
                    listFields.Clear()
                    listFields.AddRange(strAttribute.ToString.Split(","))
                    Info.strControllerType = CStr([Enum].Parse(GetType(DalnoMex.ControllerType), listFields(0)))
                    If AttachControllerID Then
                        Info.ControllerID = IDs(Index)
                        Index += 1
                    End If
                    Info.ControllerVersionMajor = CInt(listFields(1))
                    Info.ControllerVersionMinor = CInt(listFields(2))
                    Info.ControllerVersionRevision = CInt(listFields(3))
                    ' The image keeps the houses in the order the scan found them, the order
                    ' AddControllerFoundInScan numbered their main screen columns.
                    Info.MainScreenIndex = ControllersInfo.Count + 1
                    ControllersInfo.Add(Info)
                Next
            End If
            Return ControllersInfo
        End Get
        Set(ByVal value As List(Of ControllerInfo))
            ' Writes only type and version parts as "[t,ma,mi,r]" joined by ";"; IDs are kept in
            ' the separate ID image and MainScreenIndex is rebuilt from the order on read.
            Dim strInfo As String = ""
            Dim strImage As String = ""

            For Each Info As ControllerInfo In value
                strInfo = Info.strControllerType & ","
                strInfo = strInfo & Info.ControllerVersionMajor & ","
                strInfo = strInfo & Info.ControllerVersionMinor & ","
                strInfo &= Info.ControllerVersionRevision
                If strImage <> "" Then strImage &= ";"
                strImage = strImage & "[" & strInfo & "]"
            Next

            m_drCurrentRecord.Item(FIELDS_NAMES_STRING(enumFieldNames.HousesAttribImage)) = strImage
        End Set
    End Property

    ''' <summary>
    ''' The serialized form that SetControllerNames builds and ParseCurrentRecordControllersNames
    ''' reads; setting it directly does not refresh the names list.
    ''' </summary>
    Public Property PrimaryControllersNames() As String
        Get
            If CurrentRowIsEmpty Then Return ""
            Return m_drCurrentRecord.Item(FIELDS_NAMES_STRING(enumFieldNames.PrimaryControllersNames))
        End Get
        Set(ByVal value As String)
            m_drCurrentRecord.Item(FIELDS_NAMES_STRING(enumFieldNames.PrimaryControllersNames)) = value
        End Set
    End Property

    ''' <summary>
    ''' ControllerID is 1-based. Setting a name updates the list, rebuilds PrimaryControllersNames
    ''' and writes the file at once, e.g. ControllerName(3) = "Barn" stores "3-Barn" as the third
    ''' entry. The setter ignores IDs below 1; the getter has no such check.
    ''' </summary>
    Public Property ControllerName(ControllerID As Integer) As String
        Get
            Return m_listStrCurrentRecordControllersNames(ControllerID - 1)
        End Get
        Set(value As String)
            If ControllerID < 1 Then Return
            m_listStrCurrentRecordControllersNames(ControllerID - 1) = value
            PrimaryControllersNames = SetControllerNames()
            SaveRecord()
        End Set
    End Property
    ''' <summary>
    ''' Set at creation from Now.ToString, so its format follows the current culture.
    ''' </summary>
    Public Property RecordDate() As String
        Get
            If CurrentRowIsEmpty Then Return ""
            Return m_drCurrentRecord.Item(FIELDS_NAMES_STRING(enumFieldNames.RecordDate))
        End Get
        Set(ByVal value As String)
            m_drCurrentRecord.Item(FIELDS_NAMES_STRING(enumFieldNames.RecordDate)) = value
        End Set
    End Property

    Public Property DirectIP() As String
        Get
            If CurrentRowIsEmpty Then Return ""
            Return m_drCurrentRecord.Item(FIELDS_NAMES_STRING(enumFieldNames.DirectIP))
        End Get
        Set(ByVal value As String)
            m_drCurrentRecord.Item(FIELDS_NAMES_STRING(enumFieldNames.DirectIP)) = value
        End Set
    End Property

    Public Property DirectPort() As String
        Get
            If CurrentRowIsEmpty Then Return ""
            Return m_drCurrentRecord.Item(FIELDS_NAMES_STRING(enumFieldNames.DirectPort))
        End Get
        Set(ByVal value As String)
            m_drCurrentRecord.Item(FIELDS_NAMES_STRING(enumFieldNames.DirectPort)) = value
        End Set
    End Property


    ''' <summary>
    ''' An empty value maps to "0" both ways, so a new row reads "0"; this field has no unsaved-row
    ''' check.
    ''' </summary>
    Public Property AccountID() As String
        Get
            If m_drCurrentRecord.Item(FIELDS_NAMES_STRING(enumFieldNames.AccountID)) = "" Then Return "0"
            Return m_drCurrentRecord.Item(FIELDS_NAMES_STRING(enumFieldNames.AccountID))
        End Get
        Set(ByVal value As String)
            If value = "" Then value = "0"
            m_drCurrentRecord.Item(FIELDS_NAMES_STRING(enumFieldNames.AccountID)) = value
        End Set
    End Property

    Public Property SensorDBServerIP() As String
        Get
            If CurrentRowIsEmpty Then Return ""
            Return m_drCurrentRecord.Item(FIELDS_NAMES_STRING(enumFieldNames.SensorDBServerIP))
        End Get
        Set(ByVal value As String)
            m_drCurrentRecord.Item(FIELDS_NAMES_STRING(enumFieldNames.SensorDBServerIP)) = value
        End Set
    End Property

    Public Property SensorDBAccountName() As String
        Get
            If CurrentRowIsEmpty Then Return ""
            Return m_drCurrentRecord.Item(FIELDS_NAMES_STRING(enumFieldNames.SensorDBAccountName))
        End Get
        Set(ByVal value As String)
            m_drCurrentRecord.Item(FIELDS_NAMES_STRING(enumFieldNames.SensorDBAccountName)) = value
        End Set
    End Property

    Public Property SensorDBAccountPWD() As String
        Get
            If CurrentRowIsEmpty Then Return ""
            Return m_drCurrentRecord.Item(FIELDS_NAMES_STRING(enumFieldNames.SensorDBAccountPWD))
        End Get
        Set(ByVal value As String)
            m_drCurrentRecord.Item(FIELDS_NAMES_STRING(enumFieldNames.SensorDBAccountPWD)) = value
        End Set
    End Property

    ''' <summary>
    ''' Empties both images together so IDs and attributes stay paired; nothing is written until
    ''' SaveRecord.
    ''' </summary>
    Public Sub ClearImage()

        m_drCurrentRecord.Item(FIELDS_NAMES_STRING(enumFieldNames.HousesIDImage)) = ""
        m_drCurrentRecord.Item(FIELDS_NAMES_STRING(enumFieldNames.HousesAttribImage)) = ""

    End Sub

    ''' <summary>
    ''' True only while NewRowIndicator is "True", that is from CreateNewRow until SaveRecord runs
    ''' with the row current; it throws when there is no current row.
    ''' </summary>
    Public ReadOnly Property CurrentRowIsEmpty() As Boolean
        Get
            Return IIf(m_drCurrentRecord.Item(FIELDS_NAMES_STRING(enumFieldNames.NewRowIndicator)) = "True", True, False)
        End Get
    End Property
End Class
