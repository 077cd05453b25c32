Imports System.Drawing.Color
Imports Controller_406_Tables
Imports SolnoLio
Imports DalnoMex
Imports Controller_406_Tables.modConsts
Imports ZalviNo
Imports System.ComponentModel
Imports SolnoLio.cVelvonoTable
Imports Dundas.Charting.WinControl

''' <summary>
''' A table for the history table
''' </summary>
Public Class HistoryView
    Inherits cPlatinumProHistoryTable

    Private m_objHistoryViewItemsDefinition As HistoryViewItemsDefinition
    Private m_objPressureConvertFunction As ValueConvertor

    Public Sub New()
        MyBase.New()
        _ShowColumnsHeader = True

        m_objHistoryRecord = 2
        select_last_row = True

        m_intTableCommandID = 151
        m_strTableName = "History View"
    End Sub

#Region "Properties"
    Public Overrides ReadOnly Property SaveRelatedTableToDB As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property RelatedTableDBTableNames As List(Of String)
        Get
            Return New List(Of String) From {"History Setup"}
        End Get
    End Property

    ''' <summary>
    ''' Pressure convert function
    ''' </summary>
    Public Property PressureConvertFunction As ValueConvertor
        Get
            Return m_objPressureConvertFunction
        End Get
        Set(value As ValueConvertor)
            m_objPressureConvertFunction = value
        End Set
    End Property
#End Region

#Region "Initialization"
    ''' <summary>
    ''' Initialize method of the table
    ''' </summary>
    ''' <param name="TablePreferncesSet">The preferences objects</param>
    ''' <remarks>By default a CurrentView class object</remarks>
    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' The definition is found by type name. If none is related, the field stays Nothing. If
        ' several are related, the last one wins.
        For i As Integer = 0 To _RelatedObjects.Count - 1
            Select Case _RelatedObjects(i).GetType.Name
                Case "HistoryViewItemsDefinition"
                    m_objHistoryViewItemsDefinition = _RelatedObjects(i)
            End Select
        Next

    End Sub

#End Region   'Initialization

#Region "Getting and View data"

    ''' <summary>
    ''' Extracts the data from the conv_buf in the structure record and adds it to the table data
    ''' </summary>
    Public Overrides Sub CopyData(data_direction As DataDirection)
        ' The convertors are reassigned on every call. The definition then uses this table's
        ' conversions and the current PressureConvertFunction, which is Nothing if never set.
        m_objHistoryViewItemsDefinition.TempConvertor = AddressOf TempToView
        m_objHistoryViewItemsDefinition.FeedConvertor = AddressOf WeightToView
        m_objHistoryViewItemsDefinition.TimeConvertor = AddressOf FromDosTimeFormatToTime
        m_objHistoryViewItemsDefinition.WODConvertor = m_objPressureConvertFunction

        ' A Static local keeps its value between calls on this instance. It holds the latest
        ' nonzero index and is used only in the error message below.
        Static last_valid_index As ULong
        Dim i As Integer
        Dim h_def As HistoryViewItemsDefinition_Struct
        Dim item_value As UShort

        i = 0
        For j As Integer = 0 To m_intNofRecordsInBlock - 1
            Try
                m_objHistoryRecord = New HistoryViewRecordData(0)
                ' The same i is passed to every read and is set to 0 only once per block. The
                ' buffer is therefore read in order: the index, then each selected item in
                ' selection order.
                ElementConverterA(conv_buf, m_objHistoryRecord.RecordIndex, data_direction, i)
                If last_valid_index <> m_objHistoryRecord.RecordIndex And m_objHistoryRecord.RecordIndex <> 0 Then
                    last_valid_index = m_objHistoryRecord.RecordIndex
                End If

                ' A zero index aborts the rest of the block. Records enqueued earlier in this
                ' block stay in the queue.
                If m_objHistoryRecord.RecordIndex = 0 Then
                    Throw New Exception("HistoryView -CopyData - record index=0,Last Valid Index=" & last_valid_index.ToString)
                End If

                For k As Integer = 0 To m_objHistoryViewItemsDefinition.SelectedItemsDefinitionList.Count - 1
                    ElementConverterA(conv_buf, item_value, data_direction, i)
                    h_def = m_objHistoryViewItemsDefinition(k)
                    h_def.Value = UnSign_to_Unsign_Int(item_value)
                    m_objHistoryRecord.ListItemsData.Add(h_def)

                Next

                m_intCurrentPCIndex = m_objHistoryRecord.RecordIndex
                WriteLoggerFile("HistoryView", "CopyDate", m_intControllerID, 0, "m_intCurrentPCIndex = " & m_intCurrentPCIndex.ToString)
                ' Each queued record is later taken out, one per call, by AddReceivedRecordToDB.
                m_objRecordsQueue.Enqueue(m_objHistoryRecord)
                DisposeObject(m_objHistoryRecord)

            Catch ex As Exception
                DisposeObject(m_objHistoryRecord)
                ' The new exception's message holds ex.ToString, so the inner stack trace text
                ' survives the rethrow.
                Throw New Exception(ex.ToString)
            Finally

            End Try
        Next
    End Sub

    ''' <summary>
    ''' Set the rows and columns in the table
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalRows = m_dtObjTableDB.Rows.Count

        'In HistoryView, the last column is not relevant for the datagrid table because it has only 1 row and we don't want to display it
        m_intTableTotalColumns = m_dtObjTableDB.Columns.Count - 1

    End Sub

    ''' <summary>
    ''' Create and prepare the table to be show on the screen
    ''' </summary>
    ''' <param name="dg_display"></param>
    ''' <returns>True is preperation is successful</returns>
    ''' <remarks>dg_display is established by the MDI holding this table (it can be modal,MDI or Docked MDI)</remarks>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        For i As Integer = 0 To m_strListLanguageColumnsNames.Count - 1
            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
            dg_display.TheDataGrid.Columns.Item(i).HeaderText = m_strListLanguageColumnsNames(i)
        Next

        ' Freezing the first two columns keeps them visible when scrolling horizontally. The grid
        ' needs at least two columns.
        dg_display.TheDataGrid.Columns(0).Frozen = True
        dg_display.TheDataGrid.Columns(1).Frozen = True
        dg_display.TheDataGrid.Columns(1).DividerWidth = 3
        dg_display.TheDataGrid.ReadOnly = True

        Return True
    End Function

#End Region   'Getting and View data

#Region "Columns Settings"

    ''' <summary>
    ''' create the list of language columns names
    ''' </summary>
    Protected Overrides Sub SetLanguageColumns()
        m_strListLanguageColumnsNames.Clear()
        m_strKeyListLanguageColumnsNames.Clear()
        If m_objHistoryViewItemsDefinition Is Nothing Then
            Exit Sub
        End If

        'skip the first and last columns
        '-1 for the DB table first column added for receiving each history record index
        '-1 for the DB table last column since it is not relevant
        For i As Integer = 0 To m_strListDBTableColumnsNames.Count - 2
            ' This runs after LoadRelatedTableData has filled m_strListDBTableColumnsNames, and it
            ' adds one header per index of that loop.
            m_strListLanguageColumnsNames.Add(m_objHistoryViewItemsDefinition.SelectedItemsNamseList(True)(i))
        Next
        m_strKeyListLanguageColumnsNames.Add(Me.m_strTableName, m_strListLanguageColumnsNames)

    End Sub

#End Region   'Columns Settings

#Region "Save Data"

    ''' <summary>
    ''' Convert teh data in the structure to a proper data for the DB table to save it additionally to viewing it in the GridView
    ''' </summary>
    ''' <param name="dg_table">A datagridTable object with the data for saving in the DB</param>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim dt_obj_table_db_clone As DataTable

        dt_obj_table_db_clone = m_dtObjTableDB.Copy()
        ' Only the copy loses RecordIndex. m_dtObjTableDB keeps it for the grid and for later
        ' records.
        dt_obj_table_db_clone.Columns.Remove("RecordIndex")
        dg_table.Copy(dt_obj_table_db_clone.Copy)

    End Sub

    ''' <summary>
    ''' Add the last received record to the DBResults and add it to the ListAddedIndexes
    ''' </summary>
    Protected Overrides Sub AddReceivedRecordToDB()
        Dim column_names() As String

        Try
            WriteLoggerFile("HistoryView", "AddReceivedRecordToDB", m_intControllerID, 0, "m_objRecordsQueue.Count = " & m_objRecordsQueue.Count.ToString)

            ' Dequeue on an empty queue throws, and the catch below rethrows it.
            m_objQueueRecord = m_objRecordsQueue.Dequeue

            WriteLoggerFile("HistoryView", "AddReceivedRecordToDB", m_intControllerID, 0, "Save record number = " & m_objQueueRecord.RecordIndex.ToString)
            column_names = m_objHistoryViewItemsDefinition.SelectedItemsNamseList(False).ToArray
            m_objTableRecordToAdd = m_dtObjTableDB.NewRow

            ' Renaming runs only while the first field name is missing. Column 0 is RecordIndex,
            ' so column i takes name i - 1. column_names needs at least Columns.Count - 1 entries.
            If m_dtObjTableDB.Columns.Contains(column_names(0)) = False Then
                'rename all the columns from ID to fields names
                For i As Integer = 1 To m_dtObjTableDB.Columns.Count - 1
                    m_dtObjTableDB.Columns(i).ColumnName = column_names(i - 1)

                Next
            End If


            'add the record index from the queue to the datatable record
            m_objTableRecordToAdd("RecordIndex") = m_objQueueRecord.RecordIndex
            m_intListAddedIndexes.Add(Val(m_objTableRecordToAdd("RecordIndex")))

            'add the list of items data to the relevant record in the datatable record
            For i As Integer = 0 To column_names.Length - 1
                ' If the record has fewer values than there are names, the remaining cells keep
                ' their defaults.
                Try
                    m_objTableRecordToAdd(column_names(i)) = m_objQueueRecord.ListItemsData(i).Value
                Catch ex As Exception
                End Try

            Next

            m_dtObjTableDB.Rows.Add(m_objTableRecordToAdd)

            DisposeObject(m_objQueueRecord)
            DisposeObject(m_objTableRecordToAdd)
        Catch ex As Exception
            DisposeObject(m_objQueueRecord)
            DisposeObject(m_objTableRecordToAdd)
            Throw New Exception(ex.ToString)
        Finally

        End Try

    End Sub

#End Region   'Save Data

#Region "Related table Data"
    ''' <summary>
    ''' define the tables for saving the related data
    ''' </summary>
    Public Overrides Sub LoadRelatedTableData()
        ' The column list is RecordIndex followed by one name per selected item. CopyData,
        ' AddReceivedRecordToDB and SetLanguageColumns all rely on this layout.
        m_strListDBTableColumnsNames.Clear()
        m_strListDBTableColumnsNames.Add("RecordIndex")
        m_strListDBTableColumnsNames.AddRange(m_objHistoryViewItemsDefinition.SelectedItemsNamseList(False))
        CreateHistoryDBTable()

        m_dtObjTableDB.TableName = Me.m_strTableName

        'need to define struct_size
        struct_size = m_objHistoryViewItemsDefinition.SelectedItemsDefinitionList.Count * 2 + 4
        m_intRecordSize = struct_size
        SetLanguageColumns()
    End Sub

    Public Overrides Function VerifyRelatedTableData(HistorySetupSavedData As Object, Optional HistorySetupLastColectData As DataTable = Nothing) As Boolean
        Dim count_yes As Integer = 0
        ' Only row 0 is read, and cells are compared to "YES" regardless of case. Both tables need
        ' at least one row.
        For i As Integer = 0 To HistorySetupSavedData.Columns.Count - 1
            If HistorySetupSavedData.Rows(0)(i).ToString.ToUpper = "YES" Then
                count_yes += 1
            End If
        Next
        ' The result is True only when the saved setup and the last collected setup each have
        ' exactly as many "YES" cells as there are selected items.
        If count_yes = m_objHistoryViewItemsDefinition.SelectedItemsNamseList(False).Count Then
            ' Without last collected data there is nothing to compare, so verification fails.
            If HistorySetupLastColectData Is Nothing Then
                Return False
            End If
            count_yes = 0
            For i As Integer = 0 To HistorySetupLastColectData.Columns.Count - 1
                If HistorySetupLastColectData.Rows(0)(i).ToString.ToUpper = "YES" Then
                    count_yes += 1
                End If
            Next
            If count_yes = m_objHistoryViewItemsDefinition.SelectedItemsNamseList(False).Count Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

#End Region   'Related table Data

    Private Structure HistoryViewRecordData
        Public RecordIndex As UInteger
        Public ListItemsData As List(Of HistoryViewItemsDefinition_Struct)

        ''' <summary>
        ''' A Visual Basic structure cannot declare a parameterless Sub New. The unused argument
        ''' lets this constructor create the list.
        ''' </summary>
        Public Sub New(dummy As Integer)
            ListItemsData = New List(Of HistoryViewItemsDefinition_Struct)
        End Sub

        Public Sub SetItemsList(ListOfItems As List(Of HistoryViewItemsDefinition_Struct))
            ListItemsData = ListOfItems
        End Sub
    End Structure

    Public Delegate Function IndexValidator(index As Integer) As Boolean

End Class
