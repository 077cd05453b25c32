Imports DalnoMex
Imports DalnoMex.Utilities

Public Class HistoryFeedConsumption
    Inherits SolnoLio.cHistoryTable

#Region "Members"

    Protected m_intOffset As Integer

    'Show Members
    Private Const NUM_OF_HOPPER As Integer = 4
    Private Const FEED_LINE As Integer = 128

#End Region

#Region "Initialization"

    ''' <summary>
    ''' Column names and table name are set before CreateHistoryDBTable runs.
    ''' </summary>
    Public Sub New()
        Me._ShowColumnsHeader = True

        ' Init List of Columns Names - Must fit the Table Database Structure
        Me.m_strListDBTableColumnsNames.AddRange(New String() {"Daily", "Total", "Date"})

        ' Set Table Name - Should be similar to Text File Tag
        Me.m_strTableName = "Feed Consumption"

        ' Create Empty Table for History Records
        Me.CreateHistoryDBTable()

        ' Set to select last row, to refesh all current table
        Me.select_last_row = True

        ' Set Table command ID
        Me.m_intTableCommandID = 24  ' FEED_CONSUMPTION
    End Sub

    Public Overrides Sub InitializeTable(TablePreferncesSet As Object _
                                         , Optional RelatedObjects As List(Of Object) = Nothing)
        'initilize table
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        'Create the History record instance
        If Me.Table_Version <= 2 Then
            Me.m_objHistoryRecord = New FeedSupply_Struct
        ElseIf Me.Table_Version = 3 Then
            ' The constructor must be used, because a default FeedSupply_Struct_New leaves Hopper
            ' as Nothing.
            Me.m_objHistoryRecord = New FeedSupply_Struct_New(NUM_OF_HOPPER)
        End If

        'Get the History record size
        struct_size = sizeof(Me.m_objHistoryRecord)
        ' Only the size is kept, and the instance is rebuilt for each record in CopyData.
        DisposeObject(Me.m_objHistoryRecord)
        Me.m_intRecordSize = struct_size
    End Sub

#End Region

#Region "History View"

    Public Overrides Sub CopyData(data_direction As DataDirection)

        ' Versions up to 2 use the older layout and version 3 the newer one. Any other version
        ' copies nothing.
        If Me.Table_Version <= 2 Then
            CopyDataVer2(data_direction)
        ElseIf Me.Table_Version = 3 Then
            CopyDataVer3(data_direction)
        End If
   
    End Sub

    Private Sub CopyDataVer2(data_direction As DataDirection)
        Dim i As Short
        Dim intOffset As Short = 0

        Try
            ' Within each record the fields are read in the order Ddate, RecordIndex, Daily_Feed,
            ' Total_Qty. This order must match the older record layout, or every later field is
            ' misread.
            For i = 0 To Me.m_intNofRecordsInBlock - 1

                'Create the History record instance
                Me.m_objHistoryRecord = New FeedSupply_Struct

                'Convert the bytes to the History record element.
                ElementConverter(Me.conv_buf, Me.m_objHistoryRecord.Ddate, data_direction, intOffset, Me.IsBigEndian)
                ElementConverter(Me.conv_buf, Me.m_objHistoryRecord.RecordIndex, data_direction, intOffset, Me.IsBigEndian)
                ElementConverter(Me.conv_buf, Me.m_objHistoryRecord.Daily_Feed, data_direction, intOffset, Me.IsBigEndian)
                ElementConverter(Me.conv_buf, Me.m_objHistoryRecord.Total_Qty, data_direction, intOffset, Me.IsBigEndian)

                'Update the Command Record Index
                Me.m_intCurrentPCIndex = Me.m_objHistoryRecord.RecordIndex

                'Add the History record instance to the History DB
                Me.m_objRecordsQueue.Enqueue(Me.m_objHistoryRecord)

                'Dispose the History record instance
                DisposeObject(Me.m_objHistoryRecord)
            Next
        Catch ex As Exception
            ' Only the record in progress is disposed. Records already enqueued in this block stay
            ' in the queue before the exception is rethrown.
            DisposeObject(Me.m_objHistoryRecord)
            Throw
        End Try
    End Sub

    Private Sub CopyDataVer3(data_direction As DataDirection)
        Dim i As Short
        Dim intOffset As Short = 0

        Try
            ' The newer layout inserts four hopper values between Daily_Feed and Total_Qty, and
            ' Daily_Feed is Int16 rather than UInt32.
            For i = 0 To Me.m_intNofRecordsInBlock - 1

                'Create the History record instance
                Me.m_objHistoryRecord = New FeedSupply_Struct_New(NUM_OF_HOPPER)

                'Convert the bytes to the History record element.
                ElementConverter(Me.conv_buf, Me.m_objHistoryRecord.Ddate, data_direction, intOffset, Me.IsBigEndian)
                ElementConverter(Me.conv_buf, Me.m_objHistoryRecord.RecordIndex, data_direction, intOffset, Me.IsBigEndian)
                ElementConverter(Me.conv_buf, Me.m_objHistoryRecord.Daily_Feed, data_direction, intOffset, Me.IsBigEndian)
                ' The hoppers are read even though the grid never shows them, so that Total_Qty is
                ' taken from the right position.
                ElementConverter(Me.conv_buf, Me.m_objHistoryRecord.Hopper(0), data_direction, intOffset, Me.IsBigEndian)
                ElementConverter(Me.conv_buf, Me.m_objHistoryRecord.Hopper(1), data_direction, intOffset, Me.IsBigEndian)
                ElementConverter(Me.conv_buf, Me.m_objHistoryRecord.Hopper(2), data_direction, intOffset, Me.IsBigEndian)
                ElementConverter(Me.conv_buf, Me.m_objHistoryRecord.Hopper(3), data_direction, intOffset, Me.IsBigEndian)
                ElementConverter(Me.conv_buf, Me.m_objHistoryRecord.Total_Qty, data_direction, intOffset, Me.IsBigEndian)

                'Update the Command Record Index
                Me.m_intCurrentPCIndex = Me.m_objHistoryRecord.RecordIndex

                'Add the History record instance to the History DB
                Me.m_objRecordsQueue.Enqueue(Me.m_objHistoryRecord)

                'Dispose the History record instance
                DisposeObject(Me.m_objHistoryRecord)
            Next
        Catch ex As Exception
            DisposeObject(Me.m_objHistoryRecord)
            Throw
        End Try
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        ' Version 1 copies data with the older layout but gets no grid formatting here, and still
        ' reports success.
        If Me.Table_Version >= 2 Then
            Return DisplayDataGridVer2(dg_display)
        Else
            Return True
        End If
    End Function

    Private Function DisplayDataGridVer2(ByRef dg_display As datagridDisplay) As Boolean
        Dim j As Integer

        'Initilize the View Grid
        For j = 0 To m_strListLanguageColumnsNames.Count - 2
            dg_display.ColumnWidth(j) = 100
            dg_display.TheDataGrid.Columns(j).HeaderText = m_strListLanguageColumnsNames.Item(j)
            dg_display.ColumnAlignment(j) = DataGridViewContentAlignment.MiddleCenter
        Next

        'Set the DataGrid to Read-Only
        dg_display.TheDataGrid.ReadOnly = True

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        Me.m_intTableTotalColumns = 4
        Me.m_intTableTotalRows = Me.m_intCurrentControllerIndex
    End Sub

    Private Sub UpdateDataGridVer2(ByRef dg_table As datagridTable)
        MyBase.UpdateHelpArray(dg_table)
    End Sub

#End Region

#Region "History DB Handle"

    Protected Overrides Sub AddReceivedRecordToDB()

        ' Dequeue Record
        Me.m_objQueueRecord = Me.m_objRecordsQueue.Dequeue

        ' Create a new DB record
        Me.m_objTableRecordToAdd = Me.m_dtObjTableDB.NewRow

        ' Insert record data into table
        Me.m_objTableRecordToAdd.Item("RecordIndex") = Me.m_objQueueRecord.RecordIndex
        Me.m_intListAddedIndexes.Add(Val(Me.m_objTableRecordToAdd.Item("RecordIndex")))

        ' GrowthDay takes the same value as RecordIndex.
        Me.m_objTableRecordToAdd.Item("GrowthDay") = Me.m_objQueueRecord.RecordIndex
        ' The weight is converted for display and rounded to a whole number, for example 12.6
        ' becomes "13". The value is stored as text, not as a number.
        Me.m_objTableRecordToAdd.Item("Daily") = (String.Format("{0:0}", Me.WeightToViewNoFormat(CType(Me.m_objQueueRecord.Daily_Feed, Single))))
        Me.m_objTableRecordToAdd.Item("Total") = (String.Format("{0:0}", Me.WeightToViewNoFormat(CType(Me.m_objQueueRecord.Total_Qty, Single))))
        ' ToShortDateString follows the current culture, so the stored text changes with regional
        ' settings.
        Me.m_objTableRecordToAdd.Item("Date") = FromIntToDate_DosFormat(Me.m_objQueueRecord.Ddate).ToShortDateString

        ' Add record to table database
        Me.m_dtObjTableDB.Rows.Add(Me.m_objTableRecordToAdd)

        ' Dispose the History record instance
        DisposeObject(Me.m_objQueueRecord)
        DisposeObject(Me.m_objTableRecordToAdd)

    End Sub

#End Region

#Region "Language Handling"

    Protected Overrides Sub SetLanguageColumns()
        'very important to empty - because of language change
        Me.m_strListLanguageColumnsNames.Clear()

        'very important to empty - because of language change
        Me.m_strKeyListLanguageColumnsNames.Clear()

        'read the columns name and put into i_lstColumnsNames
        Dim s_col As String = "RFS6_His_FeedConsumption_Col"
        ' One language key per database column, formed as s_col followed by the index, starting at
        ' 0.
        For i As Integer = 0 To m_strListDBTableColumnsNames.Count - 1
            Me.m_strListLanguageColumnsNames.Add(Me.Language(s_col & i).ToString())
        Next
        ' Both lists are cleared above so that a language change does not add the table name key a
        ' second time.
        Me.m_strKeyListLanguageColumnsNames.Add(Me.m_strTableName, Me.m_strListLanguageColumnsNames)
    End Sub

#End Region

#Region "Chart Handling"

    Public Overrides Function LoadChart(ByRef dg_table As datagridTable _
                               , file_path As String _
                               , form_title As String) As Boolean

        Dim dtChartDataTable As New DataTable

        ' Copy gives the chart its own snapshot of rows, so later grid updates do not change the
        ' plotted data.
        dtChartDataTable = dg_table.GetDataTable.Copy

        ' Inistialize the Chart
        Me.m_objChart = New ZalviNo.Chart(dtChartDataTable _
                                             , form_title _
                                             , file_path _
                                             , Me.TableCaption _
                                             , 27 _
                                             , 0)

        ' Set Chart Language
        Me.m_objChart.Language = Me.LangCollection

        ' Set Y-Axis Values Type
        Me.m_objChart.Y_ValueType = Dundas.Charting.WinControl.ChartValueTypes.Double

        ' Don't allow the Chart to be updated while recieving commands
        Me.m_objChart.AllowUpdateChart = False

        ' Start user chart initialization
        Me.m_objChart.InitializeChart()

        ' Display Chart
        Me.m_objChart.ShowChart()

        Return True
    End Function

#End Region

#Region "Data Structure"

    Public Structure FeedSupply_Struct_New

        Public Ddate As UInt16
        Public RecordIndex As UInt16
        Public Daily_Feed As Int16
        Public Hopper() As Int16
        Public Total_Qty As UInt32

        ''' <summary>
        ''' ReDim takes an upper bound, so 4 gives Hopper(0) to Hopper(3).
        ''' </summary>
        Public Sub New(NUM_OF_HOPPER As Int16)
            ReDim Hopper(NUM_OF_HOPPER - 1)
        End Sub 'New
    End Structure
    ''' <summary>
    ''' This is the older layout, where Daily_Feed is UInt32 and no hopper values exist.
    ''' </summary>
    Public Structure FeedSupply_Struct

        Public Ddate As UInt16
        Public RecordIndex As UInt16
        Public Daily_Feed As UInt32
        Public Total_Qty As UInt32
    End Structure

#End Region

End Class
