' Decodes blocks of scale history records from a controller buffer into a data table with weight,
' daily gain, uniformity and weight count for a common entry and two scales, then shows that table
' in a grid and a chart. CopyData parses each raw record into a ScaleHistoryRecordData and queues
' it. AddReceivedRecordToDB later dequeues one record per call and turns it into a formatted row.
' InitializeTable must run first, since it builds the column names and the header count that table
' creation and header lookup depend on.
Imports DalnoMex
Imports ZalviNo
Public Class HistoryScalesAC2000
    Inherits cPlatinumProHistoryTable
    ''' <summary>
    ''' Common=0, Scale1=1 and Scale2=2 index ControllerScaleData; TotalScales=3 is the count of
    ''' scale types, not a scale.
    ''' </summary>
    Private Enum ScalesTypes
        Common
        Scale1
        Scale2
        TotalScales
    End Enum

    Private m_enumToScale As ScalesTypes
    Private Structure ScaleHistoryRecordData
        Public GrowthDay As Short
        Public RecordIndex As UShort
        Public ControllerScaleData() As ControllerScaleHistoryData
        ''' <summary>
        ''' ReDim takes an upper bound, so New(TotalScales - 1) = New(2) gives three elements, 0 to
        ''' 2, one per scale type.
        ''' </summary>
        Public Sub New(ByVal NofScales As Integer)
            ReDim ControllerScaleData(NofScales)
        End Sub
    End Structure
    ''' <summary>
    ''' Field order here is not buffer order: GetScaleData reads Uniformity, NumOfWeights, Weight,
    ''' then DailyGain.
    ''' </summary>
    Private Structure ControllerScaleHistoryData
        Public Uniformity As UShort
        Public NumOfWeights As UShort
        Public Weight As UShort
        Public DailyGain As Short
    End Structure

    ''' <summary>
    ''' This order sets the DB column order inside each scale group, and the language headers are
    ''' looked up in the same positional order.
    ''' </summary>
    Dim m_listStrScaleTableColumnsSuffix As New List(Of String)({"_Weight", "_DailyGain", "_Uniformity", "_NumOfWeights"})
    Dim m_listStrMultiLanguageFileColumnsKey As New List(Of String)({"ScaleHistoryColumnsHeader_BroNew"})
    Dim m_listIntNOFColumnsPerScaleMode As New List(Of Integer)

    Public Sub New()
        _ShowColumnsHeader = True
        m_objHistoryRecord = New ScaleHistoryRecordData(ScalesTypes.TotalScales - 1)
        struct_size = Utilities.sizeof(m_objHistoryRecord)
        Me.m_strTableName = "Scale History"
        Me.select_last_row = True

        ' 4 suffixes × 3 scale types + 1 = 13 headers; InitializeTable recomputes the same value.
        m_listIntNOFColumnsPerScaleMode.Add(m_listStrScaleTableColumnsSuffix.Count * 3 + 1)
        m_intRecordSize = struct_size
        Me.m_intTableCommandID = 96
        ' The record was needed only to measure the record size.
        Utilities.DisposeObject(m_objHistoryRecord)
    End Sub

    Public Overrides Property TableDB As System.Data.DataTable
        Get
            Return MyBase.TableDB
        End Get
        Set(value As System.Data.DataTable)
            MyBase.TableDB = value

            If value Is Nothing Then
            Else
                If (value.Rows.Count = 0) Then
                End If
            End If
        End Set
    End Property

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' Produces 12 names, Common_Weight through Scale2_NumOfWeights, appended after whatever
        ' the base InitializeTable already put in the list.
        For ScaleType As ScalesTypes = ScalesTypes.Common To ScalesTypes.Scale2
            For Sfc = 0 To Me.m_listStrScaleTableColumnsSuffix.Count - 1
                Me.m_strListDBTableColumnsNames.Add(ScaleType.ToString + Me.m_listStrScaleTableColumnsSuffix(Sfc))
            Next
        Next
        ' Cleared so that repeated initialization leaves one entry, which SetLanguageColumns reads
        ' at index 0.
        Me.m_listIntNOFColumnsPerScaleMode.Clear()
        Me.m_listIntNOFColumnsPerScaleMode.Add(Me.m_listStrScaleTableColumnsSuffix.Count * 3 + 1)
        Me.m_strListOrganiseColumnsToIgnore.AddRange({"GROWTHDAY"})
        ' Names must exist before the table is created, and the header count must be set before
        ' headers are loaded.
        Me.CreateHistoryDBTable()
        Me.SetLanguageColumns()
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Dim index As Integer = 0
        For i = 0 To Me.m_intNofRecordsInBlock - 1
            Try
                ' A fresh record each pass keeps scale data from the previous record out of this
                ' one.
                m_objHistoryRecord = New ScaleHistoryRecordData(ScalesTypes.TotalScales - 1)
                ElementConverterA(conv_buf, m_objHistoryRecord.GrowthDay, data_direction, index)
                ElementConverterA(conv_buf, m_objHistoryRecord.RecordIndex, data_direction, index)
                ' Buffer order is Scale1, Scale2, then Common, though Common is index 0;
                ' reordering these reads would put each block under the wrong scale.
                For si = ScalesTypes.Scale1 To ScalesTypes.Scale2
                    GetScaleData(m_objHistoryRecord.ControllerScaleData(si), index)
                Next
                GetScaleData(m_objHistoryRecord.ControllerScaleData(ScalesTypes.Common), index)
            Catch ex As Exception
                WriteErrorToFile("HistoryScale", "CopyData", Me.m_intControllerID, Me.m_intTableCommandID, ex.ToString, 0)
                DisposeObject(m_objHistoryRecord)
                Continue For
            End Try
            ' A record whose conversion failed is not queued.
            Try
                ' After the loop this holds the RecordIndex of the last queued record.
                Me.m_intCurrentPCIndex = m_objHistoryRecord.RecordIndex
                Me.m_objRecordsQueue.Enqueue(m_objHistoryRecord)
            Catch ex As Exception
                DisposeObject(m_objHistoryRecord)
                WriteErrorToFile("HistoryScale", "CopyData", Me.m_intControllerID, Me.m_intTableCommandID, ex.ToString, 0)
                ' A queueing failure stops the whole block instead of skipping one record.
                Throw New Exception(ex.ToString)
            End Try
            DisposeObject(m_objHistoryRecord)
        Next
    End Sub
    ''' <summary>
    ''' index is ByRef and shared with CopyData, so each scale block is read from the buffer
    ''' position CopyData passes in. Reads always use Incoming, whatever direction CopyData
    ''' received. Passing the array element ByRef writes straight into the record's array.
    ''' </summary>
    Private Sub GetScaleData(ByRef OutputRecordData As ControllerScaleHistoryData, ByRef index As Integer)
        Try
            ElementConverterA(conv_buf, OutputRecordData.Uniformity, DataDirection.Incoming, index)
            ElementConverterA(conv_buf, OutputRecordData.NumOfWeights, DataDirection.Incoming, index)
            ElementConverterA(conv_buf, OutputRecordData.Weight, DataDirection.Incoming, index)
            ElementConverterA(conv_buf, OutputRecordData.DailyGain, DataDirection.Incoming, index)
        Catch ex As Exception
            WriteErrorToFile("HistoryScale", "GetScaleData", Me.m_intControllerID, Me.m_intTableCommandID, ex.ToString, 0)
            ' Rethrowing lets CopyData's handler drop the whole record.
            Throw
        End Try
    End Sub
    Public Overrides Sub SetRowsAndColsNum()
        ' Column count comes from the 13 headers, not from the DB table, which also holds
        ' RecordIndex.
        Me.m_intTableTotalColumns = m_strListLanguageColumnsNames.Count
        Me.m_intTableTotalRows = m_dtObjTableDB.Rows.Count
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        ' Works on a copy so that removing RecordIndex leaves the stored table, which still needs
        ' that column, intact.
        Dim dtTempToCopyTable As System.Data.DataTable = Me.m_dtObjTableDB.Copy
        dtTempToCopyTable.Columns.Remove("RecordIndex")
        dg_table.Copy(dtTempToCopyTable.Copy)

    End Sub
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Try
            Dim i As Integer
            For i = 0 To m_intTableTotalColumns - 1
                ' Assumes the grid columns follow header order; a grid with fewer columns throws,
                ' which shows a message box and returns False.
                dg_display.TheDataGrid.Columns(i).HeaderText = m_strListLanguageColumnsNames(i)
                dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
            Next
            dg_display.TheDataGrid.ReadOnly = True
            dg_display.TheDataGrid.Columns(0).Frozen = True
            dg_display.TheDataGrid.Columns(0).DividerWidth = 3
            Return True
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message, "Scale History::DisplayDataGridVer1")
            Return False
        End Try
    End Function

    Protected Overrides Sub SetLanguageColumns()
        Me.m_strListLanguageColumnsNames.Clear()
        Me.m_strKeyListLanguageColumnsNames.Clear()
        For i As Integer = 0 To Me.m_listIntNOFColumnsPerScaleMode(0) - 1
            ' Keys are the base key followed by 0 to 12.
            Me.m_strListLanguageColumnsNames.Add(CType(Language.Item(m_listStrMultiLanguageFileColumnsKey(0) & i), String))
        Next
        ' The collection was cleared above, so a repeated call re-adds this table-name key to an
        ' empty collection.
        Me.m_strKeyListLanguageColumnsNames.Add(Me.m_strTableName, Me.m_strListLanguageColumnsNames)
    End Sub

    Protected Overrides Sub AddReceivedRecordToDB()
        ' Each call consumes exactly one queued record.
        Me.m_objQueueRecord = Me.m_objRecordsQueue.Dequeue
        Me.m_objTableRecordToAdd = (Me.m_dtObjTableDB.NewRow)
        Me.m_objTableRecordToAdd("GrowthDay") = m_objQueueRecord.GrowthDay
        Me.m_objTableRecordToAdd("RecordIndex") = m_objQueueRecord.RecordIndex
        Me.m_intListAddedIndexes.Add(Val(Me.m_objTableRecordToAdd("RecordIndex")))

        Dim ScData As ControllerScaleHistoryData
        ' Three decimals by default and two for Americana units.
        Dim str_weight_format As String = "{0:0.000}"
        If (Me.weight_unit = WeightUnits.Americana) Then
            str_weight_format = "{0:0.00}"
        End If
        ScData = m_objQueueRecord.ControllerScaleData(ScalesTypes.Common)
        ' Raw values are divided by 1000 before unit conversion. For example, Weight 2450 becomes
        ' 2.45, which shows as "2.450" with the default format if the conversion leaves it
        ' unchanged. DailyGain is a Short, so a raw -35 becomes -0.035.
        m_objTableRecordToAdd(ScalesTypes.Common.ToString + "_Weight") = String.Format(str_weight_format, Me.WeightToViewNoFormat(ScData.Weight / 1000))
        m_objTableRecordToAdd(ScalesTypes.Common.ToString + "_DailyGain") = String.Format(str_weight_format, Me.WeightToViewNoFormat(ScData.DailyGain / 1000))
        ' Uniformity and weight count are stored unscaled.
        m_objTableRecordToAdd(ScalesTypes.Common.ToString + "_Uniformity") = ScData.Uniformity
        m_objTableRecordToAdd(ScalesTypes.Common.ToString + "_NumOfWeights") = ScData.NumOfWeights
        For ScaleType As ScalesTypes = ScalesTypes.Scale1 To ScalesTypes.Scale2
            ScData = m_objQueueRecord.ControllerScaleData(ScaleType)
            m_objTableRecordToAdd(ScaleType.ToString + "_Weight") = String.Format(str_weight_format, Me.WeightToViewNoFormat(ScData.Weight / 1000))
            m_objTableRecordToAdd(ScaleType.ToString + "_DailyGain") = String.Format(str_weight_format, Me.WeightToViewNoFormat(ScData.DailyGain / 1000))
            m_objTableRecordToAdd(ScaleType.ToString + "_Uniformity") = ScData.Uniformity
            m_objTableRecordToAdd(ScaleType.ToString + "_NumOfWeights") = ScData.NumOfWeights
        Next
        Me.m_dtObjTableDB.Rows.Add(Me.m_objTableRecordToAdd)
        DisposeObject(m_objQueueRecord)
        DisposeObject(m_objTableRecordToAdd)
    End Sub

    Public Overrides Function LoadChart(ByRef dg_table As datagridTable, ByVal file_path As String, ByVal form_title As String) As Boolean
        Dim dt As New DataTable
        ' The chart uses a copy of the grid's table, which has no RecordIndex column.
        dt = dg_table.GetDataTable.Copy
        Me.m_objChart = New Chart(dt, form_title, file_path, Me.TableCaption, 15, 0)
        Me.m_objChart.Language = Me.LangCollection
        Me.m_objChart.AllowUpdateChart = False
        Me.m_objChart.AxisYInterval = 0
        Me.m_objChart.InitializeChart()
        Me.m_objChart.ShowChart()
        ' Columns 1, 5 and 9 are four apart, matching the four columns in each scale group, so the
        ' same position in each group goes on the secondary axis.
        Me.m_objChart.SetYAxisType(Dundas.Charting.WinControl.AxisType.Secondary, {1, 5, 9})
        Return True
    End Function
End Class
