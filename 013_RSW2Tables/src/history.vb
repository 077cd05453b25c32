Imports System.Windows.Forms
Imports DalnoMex

Public Class HistoryMaleConsuption
    Inherits cRSWHistoryTable
    Protected m_intOffset As Integer

#Region "Table Declaration"

    Public Sub New()
        _ShowColumnsHeader = True
        ' The table name is also the key under which the column captions are stored in
        ' SetLanguageColumns.
        m_strTableName = "Male Consumption"

        select_last_row = True

        ' Each history table has its own command ID, and the female table uses 80.
        m_intTableCommandID = 81
    End Sub

    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        '3. Building the string that Actually help in reading from DB
        '   and display in User Interface
        '   You can build this string manually.
        m_strListDBTableColumnsNames.AddRange(New String() _
                        {"Date", "Consumption", "Accumulation"})

        '4. Find the structure's size (see function inside)
        m_objHistoryRecord = New MaleConsuption_Struct
        ' The record size comes from the structure, so it stays correct only while CopyData reads
        ' the same fields in the same order.
        struct_size = Utilities.sizeof(m_objHistoryRecord)
        DisposeObject(m_objHistoryRecord)

        '5. Build the DB table that is used for internal saving data
        CreateHistoryDBTable()

        '6. record size = struct size
        m_intRecordSize = struct_size

        SetLanguageColumns()
    End Sub

    Protected Overrides Sub AddReceivedRecordToDB()
        '1. Dequeue last received blocks
        m_objQueueRecord = m_objRecordsQueue.Dequeue

        '2. Add a new row to the DataTable
        m_objTableRecordToAdd = m_dtObjTableDB.NewRow()

        'For ALL tables: below is the MINIMUM part that should exist for the software to work.
        m_objTableRecordToAdd("RecordIndex") = m_objQueueRecord.RecordIndex

        '3. Add the new row to the list of objects that were added to the table in this receive from PC.
        m_intListAddedIndexes.Add(Val(m_objTableRecordToAdd.Item("RecordIndex")))

        'Now on with specific table handling
        m_objTableRecordToAdd("GrowthDay") = m_objQueueRecord.GrowthDay
        ' Only the date part of the DOS-format clock is kept, so the time of day is dropped.
        m_objTableRecordToAdd("Date") = FromDosTimeFormatToTime(m_objQueueRecord.Clock, Date_Part.DateOnly)
        ' The value is stored as text rounded to a whole number; for example 12.6 becomes "13".
        m_objTableRecordToAdd("Consumption") = String.Format("{0:0}", WeightToViewNoFormat(m_objQueueRecord.Consumption))
        m_objTableRecordToAdd("Accumulation") = String.Format("{0:0}", WeightToViewNoFormat(m_objQueueRecord.Accumulation))


        '4. add to table
        m_dtObjTableDB.Rows.Add(m_objTableRecordToAdd)

        '5. Dispose queued object
        DisposeObject(m_objQueueRecord)
        DisposeObject(m_objTableRecordToAdd)
    End Sub

    Protected Overrides Sub SetLanguageColumns()
        Dim i As Integer

        ' Clearing both lists first lets this run again without duplicating captions or adding the
        ' table name key twice.
        m_strListLanguageColumnsNames.Clear()
        m_strKeyListLanguageColumnsNames.Clear()

        For i = 0 To m_strListDBTableColumnsNames.Count - 1
            ' Captions come from the keys RSW2_Bre_His_Consumption_col0, col1 and so on, one per
            ' DB column name and in the same order. The female table uses the same keys.
            m_strListLanguageColumnsNames.Add(Language("RSW2_Bre_His_Consumption_col" & i).ToString())
        Next
        'ALWAYS use the following code.
        m_strKeyListLanguageColumnsNames.Add(m_strTableName, m_strListLanguageColumnsNames)
    End Sub

    Public Overrides Sub CopyData(data_direction As DataDirection)
        Dim i As Short
        ' offset is a Short, so the bytes walked through in one block must stay below 32768.
        Dim offset As Short = 0

        Try

            'Checks the command type. PC request vs. receive from AV.
            For i = 0 To m_intNofRecordsInBlock - 1
                m_objHistoryRecord = New MaleConsuption_Struct
                ' The call order must follow the field order of each record in conv_buf: Clock 4
                ' bytes, RecordIndex 2, GrowthDay 2, Consumption 2 and Accumulation 4, so 14 bytes
                ' in all. offset is never reset inside the loop, so each record is read from where
                ' the previous one ended.
                ElementConverter(conv_buf, m_objHistoryRecord.Clock, data_direction, offset, IsBigEndian) '4
                ElementConverter(conv_buf, m_objHistoryRecord.RecordIndex, data_direction, offset, IsBigEndian) '2
                ElementConverter(conv_buf, m_objHistoryRecord.GrowthDay, data_direction, offset, IsBigEndian)    '2
                ElementConverter(conv_buf, m_objHistoryRecord.Consumption, data_direction, offset, IsBigEndian)    '2
                ElementConverter(conv_buf, m_objHistoryRecord.Accumulation, data_direction, offset, IsBigEndian)    '4
                ' After the loop this holds the index of the last record in the block.
                m_intCurrentPCIndex = m_objHistoryRecord.RecordIndex

                m_objRecordsQueue.Enqueue(m_objHistoryRecord)
                DisposeObject(m_objHistoryRecord)
            Next
        Catch ex As Exception
            ' Release the partly filled record, then rethrow so the caller still gets the original
            ' exception.
            DisposeObject(m_objHistoryRecord)

            Throw
        End Try
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Dim i%

        'Set columns language
        For i = 0 To m_strListLanguageColumnsNames.Count - 2
            ' Captions are matched to grid columns by position, so the caption list must follow
            ' the grid column order.
            dg_display.TheDataGrid.Columns(i).HeaderText = m_strListLanguageColumnsNames(i)
            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
        Next

        dg_display.TheDataGrid.ReadOnly = True
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        ' There are four display columns: growth day, date, consumption and accumulation.
        m_intTableTotalColumns = 4
        m_intTableTotalRows = Me.m_dtObjTableDB.Rows.Count
    End Sub

    Public Overrides Function LoadChart(ByRef dg_table As datagridTable, file_path As String, form_title As String) As Boolean
        Dim dt_table As New DataTable

        ' The chart gets its own copy of the grid's table, so later changes to the grid do not
        ' reach it.
        dt_table = dg_table.GetDataTable.Copy
        m_objChart = New ZalviNo.Chart(dt_table, form_title, file_path, TableCaption, 46, 0)

        m_objChart.Language = LangCollection
        m_objChart.Y_ValueType = Dundas.Charting.WinControl.ChartValueTypes.Double
        m_objChart.AllowUpdateChart = False

        m_objChart.InitializeChart()
        m_objChart.ShowChart()

        Return True
    End Function

#End Region

#Region " Structure Declaration "
    ''' <summary>
    ''' The field order and types must match the order CopyData reads. struct_size is taken from
    ''' this structure and becomes the record size, so adding or reordering fields changes how
    ''' blocks are split. Consumption is Int16, so one day's raw value is limited to -32768..32767,
    ''' while Accumulation has 32 bits.
    ''' </summary>
    Protected Structure MaleConsuption_Struct
        Public Clock As UInteger
        Public RecordIndex As UInt16
        Public GrowthDay As Int16
        Public Consumption As Int16
        Public Accumulation As Int32
    End Structure
#End Region
End Class

Public Class HistoryFemaleConsuption
    Inherits cRSWHistoryTable
    Protected m_intOffset As Integer

#Region "Table Declaration"
    Public Sub New()
        _ShowColumnsHeader = True
        m_strTableName = "Female Consumption"

        select_last_row = True

        m_intTableCommandID = 80
    End Sub

    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        '3. Building the string that Actually help in reading from DB
        '   and display in User Interface
        '   You can build this string manually.
        m_strListDBTableColumnsNames.AddRange(New String() _
                        {"Date", "Consumption", "Accumulation"})

        '4. Find the structure's size (see function inside)
        m_objHistoryRecord = New FemaleConsuption_Struct
        struct_size = Utilities.sizeof(m_objHistoryRecord)
        DisposeObject(m_objHistoryRecord)

        '5. Build the DB table that is used for internal saving data
        CreateHistoryDBTable()

        '6. record size = struct size
        m_intRecordSize = struct_size

        SetLanguageColumns()
    End Sub

    Protected Overrides Sub AddReceivedRecordToDB()
        '1. Dequeue last received blocks
        m_objQueueRecord = m_objRecordsQueue.Dequeue

        '2. Add a new row to the DataTable
        m_objTableRecordToAdd = m_dtObjTableDB.NewRow()

        'For ALL tables: below is the MINIMUM part that should exist for the software to work.
        m_objTableRecordToAdd("RecordIndex") = m_objQueueRecord.RecordIndex

        '3. Add the new row to the list of objects that were added to the table in this receive from PC.
        m_intListAddedIndexes.Add(Val(m_objTableRecordToAdd.Item("RecordIndex")))

        'Now on with specific table handling
        m_objTableRecordToAdd("GrowthDay") = m_objQueueRecord.GrowthDay
        m_objTableRecordToAdd("Date") = FromDosTimeFormatToTime(m_objQueueRecord.Clock, Date_Part.DateOnly)
        m_objTableRecordToAdd("Consumption") = String.Format("{0:0}", WeightToViewNoFormat(m_objQueueRecord.Consumption))
        m_objTableRecordToAdd("Accumulation") = String.Format("{0:0}", WeightToViewNoFormat(m_objQueueRecord.Accumulation))


        '4. add to table
        m_dtObjTableDB.Rows.Add(m_objTableRecordToAdd)

        '5. Dispose queued object
        DisposeObject(m_objQueueRecord)
        DisposeObject(m_objTableRecordToAdd)
    End Sub

    Protected Overrides Sub SetLanguageColumns()
        Dim i As Integer

        m_strListLanguageColumnsNames.Clear()
        m_strKeyListLanguageColumnsNames.Clear()

        For i = 0 To m_strListDBTableColumnsNames.Count - 1
            m_strListLanguageColumnsNames.Add(Language("RSW2_Bre_His_Consumption_col" & i).ToString())
        Next
        'ALWAYS use the following code.
        m_strKeyListLanguageColumnsNames.Add(m_strTableName, m_strListLanguageColumnsNames)
    End Sub

    Public Overrides Sub CopyData(data_direction As DataDirection)
        Dim i As Short
        Dim offset As Short = 0

        Try

            'Checks the command type. PC request vs. receive from AV.
            For i = 0 To m_intNofRecordsInBlock - 1
                m_objHistoryRecord = New FemaleConsuption_Struct
                ' This uses the same 14-byte layout as the male table. Keep the call order in step
                ' with FemaleConsuption_Struct.
                ElementConverter(conv_buf, m_objHistoryRecord.Clock, data_direction, offset, IsBigEndian) '4
                ElementConverter(conv_buf, m_objHistoryRecord.RecordIndex, data_direction, offset, IsBigEndian) '2
                ElementConverter(conv_buf, m_objHistoryRecord.GrowthDay, data_direction, offset, IsBigEndian)    '2
                ElementConverter(conv_buf, m_objHistoryRecord.Consumption, data_direction, offset, IsBigEndian)    '2
                ElementConverter(conv_buf, m_objHistoryRecord.Accumulation, data_direction, offset, IsBigEndian)    '4
                m_intCurrentPCIndex = m_objHistoryRecord.RecordIndex

                m_objRecordsQueue.Enqueue(m_objHistoryRecord)
                DisposeObject(m_objHistoryRecord)
            Next
        Catch ex As Exception
            DisposeObject(m_objHistoryRecord)
            Throw
        End Try
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Dim i%

        'Set columns language
        For i = 0 To m_strListLanguageColumnsNames.Count - 2
            dg_display.TheDataGrid.Columns(i).HeaderText = m_strListLanguageColumnsNames(i)
            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
        Next

        dg_display.TheDataGrid.ReadOnly = True
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 4
        m_intTableTotalRows = Me.m_dtObjTableDB.Rows.Count
    End Sub

    Public Overrides Function LoadChart(ByRef dg_table As datagridTable, file_path As String, form_title As String) As Boolean
        Dim dt_table As New DataTable

        dt_table = dg_table.GetDataTable.Copy
        m_objChart = New ZalviNo.Chart(dt_table, form_title, file_path, TableCaption, 47, 0)

        m_objChart.Language = LangCollection
        m_objChart.Y_ValueType = Dundas.Charting.WinControl.ChartValueTypes.Double
        m_objChart.AllowUpdateChart = False

        m_objChart.InitializeChart()
        m_objChart.ShowChart()

        Return True
    End Function

#End Region

#Region " Structure Declaration "
    ''' <summary>
    ''' This has the same layout as MaleConsuption_Struct. CopyData and the record size depend on
    ''' it.
    ''' </summary>
    Protected Structure FemaleConsuption_Struct
        Public Clock As UInteger
        Public RecordIndex As UInt16
        Public GrowthDay As Int16
        Public Consumption As Int16
        Public Accumulation As Int32
    End Structure
#End Region
End Class
