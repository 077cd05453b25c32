' Queues collected DataSets and rewrites each target workbook so it holds its existing sheets plus
' the collected tables. AddCollectResultForSaving copies the data, enqueues it and starts a pool
' task that runs SaveCollectToExcel. That method holds a save lock, so workbooks are handled one
' at a time in queue order. Each save loads every sheet into DataForSaving, replaces sheets that
' share a collected table's name, writes all tables to a fresh workbook saved over the file, and
' disposes both data sets. A load failure stops before writing, but merge failures are only
' recorded and the write still runs.
Imports System.IO
Imports DalnoMex
Imports SpreadsheetLight

''' <summary>
''' Merges each collected DataSet into its house workbook on its own task, then raises
''' SavingEXCELComplete with "OK" or the error text, and the workbook's file.
''' </summary>
Friend Class clsCollectExcelFilesManager


    ''' <summary>
    ''' Carries one queued save through load, merge and write. ErrorMsg stays empty on success, and
    ''' that is how the finishing task chooses between "OK" and the error text.
    ''' </summary>
    Private Class cEXCELCollectResult
        Public CollectTargetEXCELFile As String
        Public CollectedData As DataSet
        Public DataForSaving As DataSet
        Public ErrorMsg As String = String.Empty

        ''' <summary>
        ''' The first call starts ErrorMsg with a bracketed header giving time, function and file.
        ''' Each call then appends its message on a new line, so errors from several tables
        ''' accumulate.
        ''' </summary>
        Public Sub SetError(ByVal FuncName As String, ByVal ErrMsg As String)
            If ErrorMsg = "" Then
                ErrorMsg = $"[ERROR],[{Now.ToString}],[CollectExcelManager],[Function: {FuncName}],[File:{CollectTargetEXCELFile}],[{ErrMsg}] "
            End If
            ErrorMsg &= $"{vbCrLf},[{ErrMsg}]"
        End Sub
    End Class
    ''' <summary>
    ''' Running total of collected rows merged, added per table in UpdateExcelDataset across every
    ''' file this instance handles.
    ''' </summary>
    Private m_intTotalRows As Integer
    Private m_listIntTasksIDs As List(Of Integer) = New List(Of Integer)()
    Public Event SavingEXCELComplete(ComplitionStatus As String, EXCELFileFullName As String)
    ''' <summary>
    ''' Items wait here between AddCollectResultForSaving and a task dequeuing them. m_objLock
    ''' guards this queue and the task-id list, while m_objSaveLock keeps only one workbook in
    ''' progress at a time.
    ''' </summary>
    Private m_objQueue As Queue(Of cEXCELCollectResult) = New Queue(Of cEXCELCollectResult)()
    Private m_objLock As Object = New Object()
    Private m_objSaveLock As Object = New Object()

    Private m_ListStrErrors As Dictionary(Of Integer, String) = New Dictionary(Of Integer, String)()

    Public ReadOnly Property IsRunning As Boolean
        Get
            ' Turns False as soon as the last item is dequeued, while that workbook may still be
            ' loading or saving.
            Return m_objQueue.Count > 0

        End Get
    End Property


    Public Sub AddCollectResultForSaving(ByVal EXCELFileFullName As String, ByVal CollectResultData As DataSet)
        SyncLock m_objLock
            Dim objSave As cEXCELCollectResult = New cEXCELCollectResult()
            objSave.CollectTargetEXCELFile = EXCELFileFullName
            ' Copied so the caller can reuse or clear its own DataSet; the copy is disposed once
            ' the save ends.
            objSave.CollectedData = CollectResultData.Copy()
            m_objQueue.Enqueue(objSave)
            ' Each task dequeues the oldest waiting item, not necessarily the one added by this
            ' call, so the file it reports may belong to an earlier call.
            Dim objTask = Task(Of Boolean).Factory.StartNew(
                Function()
                    Dim objSaveResult = SaveCollectToExcel()

                    ' RaiseEvent runs the handlers synchronously on this pool thread, so UI
                    ' handlers have to marshal to their own thread.
                    If String.IsNullOrEmpty(objSaveResult.ErrorMsg) Then
                        RaiseEvent SavingEXCELComplete("OK", objSaveResult.CollectTargetEXCELFile)
                    Else
                        RaiseEvent SavingEXCELComplete(objSaveResult.ErrorMsg, objSaveResult.CollectTargetEXCELFile)
                    End If
                End Function)

            m_listIntTasksIDs.Add(objTask.Id)
        End SyncLock
    End Sub

    Private Function SaveCollectToExcel() As cEXCELCollectResult
        Dim objCollect As cEXCELCollectResult

        ' The save lock spans dequeue to write, so two tasks never load or rewrite workbooks at
        ' the same time.
        SyncLock m_objSaveLock
        Try
            SyncLock m_objLock
                objCollect = m_objQueue.Dequeue
            End SyncLock

            ' Order matters: load the existing sheets, merge the collected tables, then rewrite
            ' the whole file. A workbook that does not load whole is left as it is.
            LoadDataFromExcel(objCollect)
            If objCollect.ErrorMsg <> "" Then
                DalnoMex.Utilities.DisposeObject(objCollect.CollectedData)
                DalnoMex.Utilities.DisposeObject(objCollect.DataForSaving)
                Return objCollect
            End If
            ' Merge errors are only recorded here; the write below still runs, and the event then
            ' carries the error text.
            UpdateExcelDataset(objCollect)

            SaveExcelDatasetToExcelFile(objCollect)

            If objCollect.ErrorMsg = "" Then
                Return objCollect
            End If

        Catch ex As Exception
            objCollect.SetError(Reflection.MethodBase.GetCurrentMethod.Name, ex.ToString)
        End Try
        End SyncLock
        Return objCollect
    End Function

    ''' <summary>
    ''' When the file does not exist or is empty, DataForSaving stays empty and only the collected
    ''' tables are written. Row 1 of each sheet holds the column names.
    ''' </summary>
    Private Sub LoadDataFromExcel(ByRef CollectResult As cEXCELCollectResult)
        CollectResult.DataForSaving = New DataSet()

        If File.Exists(CollectResult.CollectTargetEXCELFile) AndAlso FileLen(CollectResult.CollectTargetEXCELFile) > 0 Then
            Try
                ' Opened once only for its sheet names; each sheet is then reopened with that
                ' sheet selected, so the file is read once per sheet.
                Dim xcelData As SLDocument = New SLDocument(CollectResult.CollectTargetEXCELFile)
                For Each sheet As String In xcelData.GetSheetNames()
                    Dim excelTable = New DataTable()
                    excelTable.TableName = sheet
                    Dim xcelSheet = New SLDocument(CollectResult.CollectTargetEXCELFile, sheet)

                    Dim xcelStat As SLWorksheetStatistics
                    xcelStat = xcelSheet.GetWorksheetStatistics
                    ' Every column is string-typed. A repeated header name makes Columns.Add
                    ' throw, which lands in the Catch and leaves the file unwritten.
                    For Col = 1 To xcelStat.NumberOfColumns
                        excelTable.Columns.Add(New DataColumn(xcelSheet.GetCellValueAsString(1, Col)))
                    Next

                    Dim newRow As DataRow = Nothing
                    ' Row 1 is the header, so with NumberOfRows = 5, Row runs 1 to 4 and reads
                    ' sheet rows 2 to 5, giving four DataRows.
                    For Row = 1 To xcelStat.NumberOfRows - 1
                        newRow = excelTable.NewRow()
                        For Col = 1 To xcelStat.NumberOfColumns
                            newRow(xcelSheet.GetCellValueAsString(1, Col)) = xcelSheet.GetCellValueAsString(Row + 1, Col)
                        Next

                        excelTable.Rows.Add(newRow)
                    Next

                    CollectResult.DataForSaving.Tables.Add(excelTable)
                Next
            Catch ex As Exception
                ' ErrorMsg is still empty at this point, so it is assigned directly; any text here
                ' makes SaveCollectToExcel skip the merge and the write.
                CollectResult.ErrorMsg = $"[ERROR],[{Now.ToString}],[CollectExcelManager],[Function: { Reflection.MethodBase.GetCurrentMethod}],[File:{CollectResult.CollectTargetEXCELFile}],[{ex.ToString}] "
            End Try
        End If
    End Sub

    Private Sub UpdateExcelDataset(ByRef CollectResult As cEXCELCollectResult)
        ' Load HouseInfoTable and Coumns Lang file
        Dim strEXCELDirectoryPath As String
        Dim objTableEXCELTable As DataTable
        Dim objDB As cVelvonoDB
        Dim strFileName As String
        Dim objHouseInfoTable As DataTable
        Dim IntilzeTablesArr
        Dim CollectsTablesArr
        ' Workbooks sit in an EXCEL_Files folder under the house folder; for
        ' C:\Farm\H1\EXCEL_Files this yields C:\Farm\H1, where the house .RDB file is looked up.
        strEXCELDirectoryPath = Replace(Path.GetDirectoryName(CollectResult.CollectTargetEXCELFile), Path.DirectorySeparatorChar & "EXCEL_Files", "")

        ' Find the house data base file
        Dim fi As New System.IO.DirectoryInfo(strEXCELDirectoryPath)

        ' If several .RDB files exist, the last one enumerated is used.
        For Each foundFile As System.IO.FileInfo In fi.GetFiles("*.RDB")
            strFileName = foundFile.Name
        Next

        objDB = New cVelvonoDB(strEXCELDirectoryPath, strFileName)
        objTableEXCELTable = objDB.GetTable("TabelsColumnsLanguages")

        objHouseInfoTable = objDB.GetTable("HouseGeneralInfo")
        ' Column 13 of the first HouseGeneralInfo row holds a comma-separated list of table names;
        ' a collected table named there has its loaded sheet dropped.
        IntilzeTablesArr = objHouseInfoTable.Rows(0).ItemArray(13).Split(",")
        CollectsTablesArr = objHouseInfoTable.Rows(0).ItemArray(12).Split(",")

        For i = 0 To CollectResult.CollectedData.Tables.Count - 1
            ' The per-table Try lets the remaining tables merge when one fails.
            Try

                Dim objExTempTable = CollectResult.CollectedData.Tables(i).Copy()

                For Ins As Integer = 0 To (IntilzeTablesArr.Length) - 1
                    If IntilzeTablesArr(Ins) = objExTempTable.TableName Then
                        If (CollectResult.DataForSaving.Tables.Contains(IntilzeTablesArr(Ins))) Then
                            CollectResult.DataForSaving.Tables.Remove(IntilzeTablesArr(Ins))
                        End If
                    End If
                Next

                ' A table not named in the list replaces its loaded sheet too, as a listed one does.
                If (CollectResult.DataForSaving.Tables.Contains(objExTempTable.TableName)) Then
                    CollectResult.DataForSaving.Tables.Remove(objExTempTable.TableName)
                End If
                ' Loaded sheets with no collected counterpart are kept as they were loaded.
                CollectResult.DataForSaving.Tables.Add(objExTempTable)
                m_intTotalRows += objExTempTable.Rows.Count
            Catch ex As Exception
                CollectResult.SetError(Reflection.MethodBase.GetCurrentMethod.Name, ex.ToString)
            End Try
        Next

    End Sub

    Private Sub SaveExcelDatasetToExcelFile(ByRef CollectResult As cEXCELCollectResult)

        Dim objEXCELCollectTable As SLDocument
        Dim xcelrow As Integer
        Dim xcelcolumn As Integer

        Try

            ' The new workbook replaces the old file outright, so every sheet to keep must already
            ' be in DataForSaving.
            objEXCELCollectTable = New SLDocument()
            xcelrow = 1
            xcelcolumn = 1

            For Each objTable As DataTable In CollectResult.DataForSaving.Tables
                objEXCELCollectTable.AddWorksheet(objTable.TableName)
                Dim intIndex As Integer = 0
                For Each objColumn As DataColumn In objTable.Columns
                    ' Loaded sheets arrive as string columns, so only collected tables can carry
                    ' Date columns here.
                    If objColumn.DataType Is GetType(Date) Then
                        Dim timestyle As SLStyle = objEXCELCollectTable.CreateStyle()
                        timestyle.FormatCode = "hh:mm:ss"
                        objEXCELCollectTable.SetColumnStyle(intIndex, timestyle)
                    End If
                    intIndex += 1
                Next

                ' Dropped before import so RecordIndex never reaches the file.
                If objTable.Columns.Contains("RecordIndex") Then
                    objTable.Columns.Remove("RecordIndex")
                End If

                ' Writes from A1 with the column names as the header row, matching the row-1
                ' header LoadDataFromExcel expects on the next load.
                objEXCELCollectTable.ImportDataTable(xcelrow, xcelcolumn, objTable, True)
                ' Removes the default sheet a new SLDocument starts with, leaving only table
                ' sheets.
                objEXCELCollectTable.DeleteWorksheet("Sheet1")
            Next
            objEXCELCollectTable.SaveAs(CollectResult.CollectTargetEXCELFile)

        Catch ex As Exception
            CollectResult.SetError(Reflection.MethodBase.GetCurrentMethod.Name, ex.ToString)
        End Try
        ' Both data sets are disposed whether or not the save succeeded.
        DalnoMex.Utilities.DisposeObject(CollectResult.CollectedData)
        DalnoMex.Utilities.DisposeObject(CollectResult.DataForSaving)
    End Sub

End Class
