' Keeps a small database in an XML file. The constructor builds the file path and reads every
' table into one DataSet, and each public method then works on that in-memory DataSet. Most
' methods first check that the table exists and then point the shared m_dtWorkingTable field at it
' through SetWorkingTable, so that field is reused from call to call. Methods that create tables,
' insert rows, update rows or delete rows write the whole DataSet back to the file with its
' schema; DeleteTable does not. Failures inside methods are logged through
' Utilities.WriteErrorToFile and returned as False, Nothing or a partial list, while a failed load
' is kept for IsValidDB and ErrorMessage.
Option Explicit On
Imports System.Data

Public Class cVelvonoDB
    Implements IDisposable

    ''' <summary>
    ''' Holds every table read from or added to the file; Save serializes this whole DataSet.
    ''' </summary>
    Private m_objDSCollectDB As DataSet
    ''' <summary>
    ''' The table the current call works on. Most methods set it before use, and it is not cleared
    ''' afterwards.
    ''' </summary>
    Private m_dtWorkingTable As DataTable
    Private m_drTableRowData As DataRow
    ''' <summary>
    ''' Rows matched by the latest DataTable.Select call in any method.
    ''' </summary>
    Private m_arrayDRTable() As DataRow
    Private m_objDv As DataView
    Private m_strDBFileName As String
    Private m_strDBFolder As String
    Private m_strDBFullName As String
    Private m_intColumnIndex As Short
    Private m_strTableName As String
    Private m_strSelectQuery As String
    ''' <summary>
    ''' A new Guid string for each instance, so two instances opened on the same file still get
    ''' different keys.
    ''' </summary>
    Private m_strDBKey As String
    ''' <summary>
    ''' Set only by LoadDB, so later failures of other methods never change IsValidDB.
    ''' </summary>
    Private m_bIsError As Boolean
    Private m_strErrorMessage As String

    'dispose variables
    Private disposedValue As Boolean ' To detect redundant calls

    Public Sub New(ByVal DBFolder As String, ByVal DBFileName As String)
        m_strDBKey = System.Guid.NewGuid.ToString

        'set the members needed when using the instance.
        m_strDBFileName = DBFileName
        m_strDBFolder = DBFolder
        ' Folder and file are joined with a backslash, and doubled separators are collapsed. For
        ' example, "C:\Data\" and "x.xml" give "C:\Data\\x.xml", which becomes "C:\Data\x.xml".
        m_strDBFullName = m_strDBFolder & "\" & m_strDBFileName
        ' A UNC path must keep its leading "\\", so only the text after the first two characters
        ' is collapsed. For example, "\\srv\share\\db.xml" becomes "\\srv\share\db.xml".
        If m_strDBFullName.StartsWith("\\") Then
            m_strDBFullName = "\\" & m_strDBFullName.Substring(2).Replace("\\", "\")
        Else
            m_strDBFullName = m_strDBFullName.Replace("\\", "\")
        End If
        'create a collection of the tables in the database
        m_objDSCollectDB = New DataSet
        ' The error state starts clean before LoadDB, which is the only code that sets it.
        m_bIsError = False
        m_strErrorMessage = ""

        'Load the DB database
        LoadDB()

    End Sub

    Public ReadOnly Property DBKey() As String
        Get
            Return m_strDBKey
        End Get
    End Property

    Public ReadOnly Property DBFolder() As String
        Get
            Return m_strDBFolder
        End Get
    End Property

    Public ReadOnly Property DBFile() As String
        Get
            Return m_strDBFileName
        End Get
    End Property

#Region "DB and table functions"

    'Private functions
    Private Sub LoadDB()
        ' Set the m_objDSCollectDB database if the file exist
        Try
            ' A missing file is not an exception here. The DataSet stays empty and IsValidDB
            ' reports False for this instance, even after a later Save writes the file.
            If Not System.IO.File.Exists(m_strDBFullName) Then
                m_bIsError = True
                m_strErrorMessage = "[cVelvonoDatabase],[LoadDB],[File:" & m_strDBFullName & " Not Found]"
                Exit Sub
            End If

            ' ReadXml loads the tables, and the column types too when the file holds the schema
            ' that Save writes.
            m_objDSCollectDB.ReadXml(m_strDBFullName)
        Catch ex As Exception
            'probably the file is corupted so delete it 
            If System.IO.File.Exists(m_strDBFullName) Then
                ' Any exception while reading deletes the file, so its data is lost and the next
                ' instance on this path takes the missing-file branch.
                System.IO.File.Delete(m_strDBFullName)
            End If
            m_bIsError = True
            m_strErrorMessage = "[cVelvonoDatabase],[LoadDB],[While try to load File:" & m_strDBFullName & ":" & vbCrLf & ex.ToString
        End Try
    End Sub

    ''' <summary>
    ''' If a table with that name is already in the DataSet, the new table is dropped and the
    ''' existing one is kept.
    ''' </summary>
    Private Sub AddTableToDatabase()
        'add the new Table to the collection of the tables
        If m_objDSCollectDB.Tables.Contains(m_dtWorkingTable.TableName) Then Exit Sub
        m_objDSCollectDB.Tables.Add(m_dtWorkingTable)
    End Sub

    Private Function TableNotExist(ByVal TableName As String) As Boolean
        Return (Not TableExist(TableName))
    End Function

    Private Sub InitTableObj(ByVal TableName As String)
        'init the DataTable object to new one with the table name
        ' The previous working table stays in the DataSet with its rows, so it is not cleared.
        m_dtWorkingTable = New DataTable(TableName)
    End Sub

    ''' <summary>
    ''' This returns the DataSet's own table, not a copy, so changes made through m_dtWorkingTable
    ''' change the stored data. A name that is not in the DataSet gives Nothing, which is why
    ''' callers check TableExist first.
    ''' </summary>
    Private Sub SetWorkingTable(ByVal TableName As String)
        ' set the working memory table to the selected table
        m_dtWorkingTable = m_objDSCollectDB.Tables(TableName)
    End Sub

    ''' <summary>
    ''' The data is written with its schema, so a reload gives back each table with its columns and
    ''' their types (a column named as another table is no nested table), also a table with no rows.
    ''' </summary>
    Private Sub Save()
        ' The whole file is overwritten on every save, so the cost grows with all tables, not only
        ' with the one that changed.
        m_objDSCollectDB.WriteXml(m_strDBFullName, XmlWriteMode.WriteSchema)
    End Sub

    'Public functions
    Public Function IsValidDB() As Boolean
        ' Reflects only the result of loading the file in the constructor.
        Return Not m_bIsError
    End Function

    Public Function ErrorMessage() As String
        Return m_strErrorMessage
    End Function

    ''' <summary>
    ''' Checks the disk, not the in-memory DataSet.
    ''' </summary>
    Public Function DBExist() As Boolean
        Return IO.File.Exists(m_strDBFullName)
    End Function
    Public Function TableExist(ByVal TableName As String) As Boolean
        Return m_objDSCollectDB.Tables.Contains(TableName)
    End Function

    ''' <summary>
    ''' Returns True without any change when the name already exists, even if that table's columns
    ''' differ from the list. Columns added with only a name are String typed; for example,
    ''' {"Id","Name"} gives two string columns, and then the file is saved.
    ''' </summary>
    Public Function CreateTable(ByVal TableName As String, ByVal TablesColumnsNames As List(Of String)) As Boolean
        Try
            'check if the table is already in the DB
            If TableExist(TableName) Then Return True

            InitTableObj(TableName)

            ' A duplicate column name throws here and the method returns False; the half-built
            ' table is left in m_dtWorkingTable but is not added to the DataSet.
            For Each strColumnName As String In TablesColumnsNames
                m_dtWorkingTable.Columns.Add(strColumnName)
            Next

            AddTableToDatabase()

            Save()
            Return True
        Catch ex As Exception
            Utilities.WriteErrorToFile("cVelvonoDB", "CreateTable{A}", 0, 0, ex.ToString, 0, False, "", False)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Copy takes the schema and rows, so later changes to the caller's table don't reach the file.
    ''' It also avoids the ArgumentException that DataSet.Tables.Add raises for a table that already
    ''' belongs to another DataSet.
    ''' </summary>
    Public Function CreateTable(ByVal srcTable As DataTable) As Boolean
        Try
            If srcTable Is Nothing Then Return False

            'check if the table is already in the DB
            If TableExist(srcTable.TableName) Then Return True

            ' create a copy of the data table
            m_dtWorkingTable = srcTable.Copy

            AddTableToDatabase()
            Save()

            Return True
        Catch ex As Exception
            Utilities.WriteErrorToFile("cVelvonoDB", "CreateTable{B}", 0, 0, ex.ToString, 0, False, "", False)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Values fill the columns by position. For example, on a table with Id and Name,
    ''' InsertData("T","1") adds a row with Id "1" and Name DBNull. More values than columns throws,
    ''' and the method returns False without saving.
    ''' </summary>
    Public Function InsertData(ByVal TableName As String, ByVal ParamArray RowData() As String) As Boolean
        'set the working table object to select table
        Try
            If TableNotExist(TableName) Then Return False

            SetWorkingTable(TableName)

            m_dtWorkingTable.Rows.Add(RowData)
            Save()
            Return True
        Catch ex As Exception
            Utilities.WriteErrorToFile("cVelvonoDB", "InsertData{A}", 0, 0, ex.ToString, 0, False, "", False)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Copies values by column name into a new row of the stored table that has the same name as
    ''' RowData's table. A column missing from RowData is logged and left null, and the row is still
    ''' added and saved.
    ''' </summary>
    Public Function InsertData(ByVal RowData As DataRow) As Boolean
        'set the working table object to select table
        Try
            ' A RowData of Nothing throws here and the method returns False.
            m_strTableName = RowData.Table.TableName

            If TableNotExist(m_strTableName) Then Return False

            SetWorkingTable(m_strTableName)

            m_drTableRowData = m_dtWorkingTable.NewRow
            For Each DC As DataColumn In m_dtWorkingTable.Columns
                Try
                    m_drTableRowData.Item(DC.ColumnName) = RowData(DC.ColumnName)
                Catch ex As Exception
                    Utilities.WriteErrorToFile("cVelvonoDB", "InsertData{B}", 0, 0, "Column [" & DC.ColumnName & "] is not appears in the insert data row." & vbCrLf & ex.ToString, 0, False, "", False)
                End Try
            Next
            m_dtWorkingTable.Rows.Add(m_drTableRowData)
            Save()
            Return True
        Catch ex As Exception
            Utilities.WriteErrorToFile("cVelvonoDB", "InsertData{B}", 0, 0, ex.ToString, 0, False, "", False)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Sets the listed columns in every row of the table, pairing ColumnsListToUpdate and NewData
    ''' by position. For example, {"Name"} with {"x"} sets Name to "x" in every row.
    ''' </summary>
    Public Function UpdateTable(ByVal TableName As String, ByVal ColumnsListToUpdate As List(Of String), ByVal NewData As List(Of String)) As Boolean
        'set the working table object to select table
        Try
            If TableNotExist(TableName) Then Return False

            SetWorkingTable(TableName)
            For Each DRRecord As DataRow In m_dtWorkingTable.Rows
                For intBase As Integer = 0 To ColumnsListToUpdate.Count - 1
                    ' If NewData is shorter than the column list, this throws after earlier rows
                    ' have already changed in memory. Those changes are not saved until another
                    ' method saves.
                    DRRecord.Item(ColumnsListToUpdate.Item(intBase)) = NewData.Item(intBase)
                Next
            Next
            Save()
            Return True
        Catch ex As Exception
            Utilities.WriteErrorToFile("cVelvonoDB", "UpdateTable{A}", 0, 0, ex.ToString, 0, False, "", False)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Same pairing as the overload above, but applied only to the rows matching Criteria.
    ''' </summary>
    Public Function UpdateTable(ByVal TableName As String, ByVal ColumnsListToUpdate As List(Of String), ByVal NewData As List(Of String), ByVal Criteria As String) As Boolean
        'set the working table object to select table
        Try
            If TableNotExist(TableName) Then Return False

            SetWorkingTable(TableName)

            ' Criteria uses DataTable.Select filter syntax, e.g. "Id = '5'". Columns added by name
            ' are strings, so their values compare as text.
            m_arrayDRTable = m_dtWorkingTable.Select(Criteria)
            ' No matching rows gives False, and nothing is saved.
            If m_arrayDRTable.Length = 0 Then Return False
            For Each drRow As DataRow In m_arrayDRTable
                For intBase As Integer = 0 To ColumnsListToUpdate.Count - 1
                    Try
                        drRow.Item(ColumnsListToUpdate.Item(intBase)) = NewData.Item(intBase)
                    Catch ex As Exception
                        ' A failing cell is logged and skipped; the other cells are still set, and
                        ' the method still saves and returns True.
                        Utilities.WriteErrorToFile("cVelvonoDB", "UpdateTable{BB}", 0, 0, ex.ToString, 0, False, "", False)
                    End Try
                Next
            Next
            Save()
            Return True
        Catch ex As Exception
            Utilities.WriteErrorToFile("cVelvonoDB", "UpdateTable{B}", 0, 0, ex.ToString, 0, False, "", False)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns a new table with only the requested columns and all rows, keeping duplicates because
    ''' distinct is False. An unknown column name throws, the method returns False, and
    ''' ReturnedTable is left unchanged.
    ''' </summary>
    Public Function GetSpecificColumnDataFromTable(ByVal TableName As String, ByVal RequestedColumns As List(Of String), ByRef ReturnedTable As DataTable) As Boolean
        Try
            If TableNotExist(TableName) Then Return False

            'set the working table object to select table
            SetWorkingTable(TableName)

            'return only specific column data from a table
            With m_objDv
                ' The view from a previous call is passed to Utilities.DisposeObject before it is
                ' replaced.
                Utilities.DisposeObject(m_objDv)
            End With

            m_objDv = New DataView(m_dtWorkingTable.Copy)

            ReturnedTable = m_objDv.ToTable(False, RequestedColumns.ToArray)
            Return True
        Catch ex As Exception
            Utilities.WriteErrorToFile("cVelvonoDB", "GetSpecificColumnDataFromTable", 0, 0, ex.ToString, 0, False, "", False)
            Return False
        End Try
    End Function

    Public Function QueryTable(ByVal TableName As String, ByVal RequestedColumns As List(Of String), ByVal Query As String, ByRef ReturnedTable As DataTable) As Boolean
        Try
            If TableNotExist(TableName) Then Return False

            SetWorkingTable(TableName)
            'return only specific column data from a table
            ReturnedTable = m_dtWorkingTable.Clone

            m_arrayDRTable = m_dtWorkingTable.Select(Query)
            If m_arrayDRTable.Length = 0 Then Return False

            With ReturnedTable
                ' On matches, the clone is discarded and replaced by a table with only the
                ' requested columns, all String typed because they are added by name.
                Utilities.DisposeObject(ReturnedTable)
            End With

            ReturnedTable = New DataTable
            For Each strColumnName As String In RequestedColumns
                ReturnedTable.Columns.Add(strColumnName)
            Next

            For Each drRow As DataRow In m_arrayDRTable
                m_drTableRowData = ReturnedTable.NewRow
                For Each strColumnName As String In RequestedColumns
                    ' A requested column that is not in the source throws here, so the method
                    ' returns False with a partly built ReturnedTable.
                    m_drTableRowData.Item(strColumnName) = drRow(strColumnName)
                Next
                ReturnedTable.Rows.Add(m_drTableRowData)
            Next

            Return True
        Catch ex As Exception
            Utilities.WriteErrorToFile("cVelvonoDB", "QueryTable", 0, 0, ex.ToString, 0, False, "", False)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns a copy, so edits by the caller change neither the stored table nor the file. Returns
    ''' Nothing when the table does not exist.
    ''' </summary>
    Public Function GetTable(ByVal TableName As String) As DataTable
        Try
            If TableNotExist(TableName) Then Return Nothing

            SetWorkingTable(TableName)

            Return m_dtWorkingTable.Copy
        Catch ex As Exception
            Utilities.WriteErrorToFile("cVelvonoDB", "GetTable", 0, 0, ex.ToString, 0, False, "", False)
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Removes the table only from the DataSet; the file keeps it until another method calls Save.
    ''' A name that is not present throws ArgumentException, and the method returns False.
    ''' </summary>
    Public Function DeleteTable(ByVal TableName As String) As Boolean
        Try
            m_objDSCollectDB.Tables.Remove(TableName)
            ' Disposes whatever table m_dtWorkingTable points to, which is not necessarily the
            ' table just removed.
            With m_dtWorkingTable
                Utilities.DisposeObject(m_dtWorkingTable)
            End With
            Return True
        Catch ex As Exception
            Utilities.WriteErrorToFile("cVelvonoDB", "DeleteTable", 0, 0, ex.ToString, 0, False, "", False)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Matching rows are first collected with Select and then removed, because removing rows while
    ''' enumerating Rows would throw. The method saves and returns True even when nothing matched.
    ''' </summary>
    Public Function DeleteFromTable(ByVal TableName As String, ByVal Criteria As String) As Boolean
        'set the working table object to select table
        Try
            If TableNotExist(TableName) Then Return False

            SetWorkingTable(TableName)

            m_arrayDRTable = m_dtWorkingTable.Select(Criteria)
            For Each drRow As DataRow In m_arrayDRTable
                m_dtWorkingTable.Rows.Remove(drRow)
            Next
            Save()
            Return True
        Catch ex As Exception
            Utilities.WriteErrorToFile("cVelvonoDB", "DeleteFromTable", 0, 0, ex.ToString, 0, False, "", False)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Lists names from the in-memory DataSet, so a table removed by DeleteTable is missing here
    ''' even while the file still has it.
    ''' </summary>
    Public Function GetDBTablesNames() As List(Of String)
        Dim lsTablesNames As New List(Of String)

        For Each dtTable As DataTable In m_objDSCollectDB.Tables
            lsTablesNames.Add(dtTable.TableName)
        Next

        Return lsTablesNames
    End Function

    ''' <summary>
    ''' Returns the values of one column for rows FromRow to ToRow, both included; GetAllRows
    ''' overrides the range. For example, on a table with 5 rows, 1 and 3 give the values of rows 1,
    ''' 2 and 3. On any error, it logs and returns the values collected so far.
    ''' </summary>
    Public Function GetOneColumnDataFromTable(ByVal TableName As String, _
                                              ByVal RequestedColumnName As String, _
                                              ByVal FromRow As Integer, _
                                              ByVal ToRow As Integer, _
                                              Optional ByVal GetAllRows As Boolean = False, _
                                              Optional ByVal ByQuery As String = "") As List(Of Object)
        Dim lsObjectsToReturn As New List(Of Object)

        Try
            If TableNotExist(TableName) Then Return lsObjectsToReturn

            'verify the requested column name exist in the requested table
            'set the working table object to select table
            SetWorkingTable(TableName)
            If Not m_dtWorkingTable.Columns.Contains(RequestedColumnName) Then Throw New Exception("Column '" & RequestedColumnName & "' not exist in '" & TableName & "'")


            If GetAllRows Then
                FromRow = 0
                ' On an empty table, ToRow becomes -1, so the loop does not run and the list comes
                ' back empty.
                ToRow = m_dtWorkingTable.Rows.Count - 1
            Else
                ' The range is checked against the full table before ByQuery filters it.
                If FromRow < 0 Or FromRow >= m_dtWorkingTable.Rows.Count Then Throw New Exception("'FromRow' is not valid (Table '" & TableName & "' contains " & m_dtWorkingTable.Rows.Count.ToString & " rows.")

                If ToRow < FromRow Or ToRow >= m_dtWorkingTable.Rows.Count Then Throw New Exception("'ToRow' is not valid (Table '" & TableName & "' contains " & m_dtWorkingTable.Rows.Count.ToString & " rows.")
            End If

            If ByQuery <> "" Then
                m_objDv = New DataView(m_dtWorkingTable.Copy)
                m_objDv.RowFilter = ByQuery
                ' m_dtWorkingTable now holds a filtered one-column table that is not in the
                ' DataSet; the next SetWorkingTable points it back at the stored table.
                m_dtWorkingTable = m_objDv.ToTable(False, RequestedColumnName)
                If GetAllRows Then ToRow = m_dtWorkingTable.Rows.Count - 1
            End If

            ' After filtering, indices count over the filtered rows. For example, with 5 rows, a
            ' filter keeping 2, and a range of 0 to 3, rows 0 and 1 are added before the index
            ' throws, and those 2 values are returned.
            For intRowIndex As Integer = FromRow To ToRow
                lsObjectsToReturn.Add(m_dtWorkingTable.Rows.Item(intRowIndex).Item(RequestedColumnName))
            Next


        Catch ex As Exception
            Utilities.WriteErrorToFile("cVelvonoDB", "GetOneColumnDataFromTable", 0, 0, ex.ToString, 0, False, "", False)
        End Try
        Return lsObjectsToReturn
    End Function

#End Region


    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Each field is passed to Utilities.DisposeObject, and disposedValue makes any later call
        ' do nothing.
        If Not Me.disposedValue Then
            If disposing Then
            End If

            With m_objDSCollectDB
                Utilities.DisposeObject(m_objDSCollectDB)
            End With

            With m_objDSCollectDB
                Utilities.DisposeObject(m_objDSCollectDB)
            End With

            With m_dtWorkingTable
                Utilities.DisposeObject(m_dtWorkingTable)
            End With

            With m_drTableRowData
                Utilities.DisposeObject(m_drTableRowData)
            End With

            With m_arrayDRTable
                Utilities.DisposeObject(m_arrayDRTable)
            End With

            With m_objDv
                Utilities.DisposeObject(m_objDv)
            End With

        End If
        Me.disposedValue = True
    End Sub


#Region " IDisposable Support "
    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
