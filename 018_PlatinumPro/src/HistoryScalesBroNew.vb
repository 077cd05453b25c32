' Receives blocks of scale history records from a controller. Each record is decoded into a growth
' day, a record index and four weighing values for a common group and four scales, then shown as a
' grid and a chart. CopyData parses the byte buffer record by record and queues each decoded
' structure. AddReceivedRecordToDB later dequeues one and writes it as a DataTable row, with
' weights formatted for the current unit. InitializeTable must run first: it builds the column
' names, the table and the 21 localized headers that SetLanguageColumns, SetRowsAndColsNum and
' PrepareGridForDisplay rely on.
Imports DalnoMex

Public Class HistoryScalesBroNew
    Inherits cPlatinumProHistoryTable


    ''' <summary>
    ''' Common is 0 and Scale1 to Scale4 are 1 to 4, so TotalScales is 5; it serves both as the
    ''' group count in column arithmetic and as the loop end bound.
    ''' </summary>
    Private Enum ScalesTypes
        Common = 0
        Scale1
        Scale2
        Scale3
        Scale4
        TotalScales
    End Enum

    ''' <summary>
    ''' Holds the values as decoded from the buffer. Weight and DailyGain are divided by 1000 for
    ''' display, while Uniformity and NumOfWeights are shown unchanged. DailyGain is signed, so a
    ''' negative gain keeps its sign.
    ''' </summary>
    Private Structure ControllerScaleHistoryData
        Public Uniformity As UInt16
        Public NumOfWeights As UInt16
        Public Weight As UInt16
        Public DailyGain As Int16
    End Structure

    Private Structure ScaleHistoryRecordData
        Public GrowthDay As Int16
        Public RecordIndex As UInt16
        Public ControllerScaleData() As ControllerScaleHistoryData
        ''' <summary>
        ''' ReDim takes an upper bound, so passing 4 gives five slots, indexes 0 to 4, one for each
        ''' ScalesTypes value from Common to Scale4.
        ''' </summary>
        Public Sub New(ByVal NofScales As Integer)
            ReDim ControllerScaleData(NofScales)
        End Sub
    End Structure

    Private m_enumToScale As ScalesTypes

    ''' <summary>
    ''' Each scale group gets one column per suffix, named as the enum name plus the suffix, for
    ''' example Scale2_DailyGain.
    ''' </summary>
    Private m_listStrScaleTableColumnsSuffix As New List(Of String) From {"_Weight", "_DailyGain", "_Uniformity", "_NumOfWeights"}
    Private m_listStrMultiLanguageFileColumnsKey As New List(Of String) From {"ScaleHistoryColumnsHeader_BroNew"}
    Private m_listIntNOFColumnsPerScaleMode As New List(Of Integer)

    Sub New()
        Me._ShowColumnsHeader = True

        ' This record is built only to measure struct_size, which becomes the record size. It is
        ' disposed at the end, and CopyData creates a fresh one for every record.
        m_objHistoryRecord = New ScaleHistoryRecordData(4)
        struct_size = DalnoMex.Utilities.sizeof(Me.m_objHistoryRecord)
        m_strTableName = "Scale History"

        select_last_row = True
        ' 4 suffixes times 5 groups plus 1 gives 21 header entries.
        m_listIntNOFColumnsPerScaleMode.Add(m_listStrScaleTableColumnsSuffix.Count * (ScalesTypes.TotalScales) + 1)
        m_intRecordSize = struct_size
        m_intTableCommandID = 96

        DalnoMex.Utilities.DisposeObject(Me.m_objHistoryRecord)
    End Sub

    Public Overrides Property TableDB As DataTable
        Get
            Return MyBase.TableDB
        End Get
        Set(value As DataTable)
            MyBase.TableDB = value

            If value Is Nothing Then Exit Property
            If value.Rows.Count = 0 Then

            End If

        End Set
    End Property

#Region " Initialize Methods "


    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)

        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' Builds 20 names in group order Common, Scale1 to Scale4, each group in suffix order
        ' Weight, DailyGain, Uniformity, NumOfWeights.
        For enumScale As ScalesTypes = ScalesTypes.Common To ScalesTypes.TotalScales - 1
            For i As Int32 = 0 To m_listStrScaleTableColumnsSuffix.Count - 1
                m_strListDBTableColumnsNames.Add(enumScale.ToString & m_listStrScaleTableColumnsSuffix(i))
            Next
        Next

        ' Clearing before adding keeps a single count entry, 21, which SetLanguageColumns reads at
        ' index 0.
        m_listIntNOFColumnsPerScaleMode.Clear()
        m_listIntNOFColumnsPerScaleMode.Add(m_listStrScaleTableColumnsSuffix.Count * (ScalesTypes.TotalScales) + 1)
        m_strListOrganiseColumnsToIgnore.AddRange(New String() {"GROWTHDAY"}) 'added 1/mar/18 for FunctionsManager.InitializeTable call

        ' The table is created after the names are added, and SetLanguageColumns runs after the
        ' count is reset, since it loops over that count.
        Me.CreateHistoryDBTable()

        Me.SetLanguageColumns()
    End Sub

#End Region

#Region "Communication Methods"

    Public Overrides Sub CopyData(data_direction As DataDirection)

        Dim index As Integer = 0

        ' index starts at 0 once per block, not once per record, so each record is read from where
        ' the previous one ended.
        For record_index As Integer = 0 To m_intNofRecordsInBlock - 1

            Try

                m_objHistoryRecord = New ScaleHistoryRecordData(4)
                ElementConverterA(conv_buf, m_objHistoryRecord.GrowthDay, data_direction, index)
                ElementConverterA(conv_buf, m_objHistoryRecord.RecordIndex, data_direction, index)

                ' The buffer order per record is growth day, record index, Scale1 to Scale4, and
                ' then the Common group last, even though Common is slot 0 in the array.
                For i As ScalesTypes = ScalesTypes.Scale1 To ScalesTypes.TotalScales - 1
                    GetScaleData(m_objHistoryRecord.ControllerScaleData(i), index)
                Next
                GetScaleData(m_objHistoryRecord.ControllerScaleData(ScalesTypes.Common), index)

            Catch ex As Exception
                WriteErrorToFile("HistoryScale", "CopyData", m_intControllerID, m_intTableCommandID, ex.ToString())
                DalnoMex.Utilities.DisposeObject(Me.m_objHistoryRecord)
                Continue For
            End Try

            ' A read failure above is logged and that record is not queued.
            ' A queue failure is rethrown and ends the whole block.
            Try
                ' The current PC index follows the index of the last record queued.
                m_intCurrentPCIndex = m_objHistoryRecord.RecordIndex
                m_objRecordsQueue.Enqueue(m_objHistoryRecord)
            Catch ex As Exception
                DalnoMex.Utilities.DisposeObject(Me.m_objHistoryRecord)
                WriteErrorToFile("HistoryScale", "CopyData", m_intControllerID, m_intTableCommandID, ex.ToString())
                Throw New Exception(ex.ToString)
            End Try

            DalnoMex.Utilities.DisposeObject(Me.m_objHistoryRecord)

        Next

    End Sub

    ''' <summary>
    ''' Reads the four fields in buffer order Uniformity, NumOfWeights, Weight, DailyGain, always
    ''' decoding from bytes whatever direction CopyData was given. Errors are logged here and
    ''' rethrown, so CopyData logs them again and skips the record.
    ''' </summary>
    Private Sub GetScaleData(ByRef OutputRecordData As ControllerScaleHistoryData, ByRef index As Integer)

        Try

            ElementConverterA(conv_buf, OutputRecordData.Uniformity, DataDirection.FromBytesToElement, index)
            ElementConverterA(conv_buf, OutputRecordData.NumOfWeights, DataDirection.FromBytesToElement, index)
            ElementConverterA(conv_buf, OutputRecordData.Weight, DataDirection.FromBytesToElement, index)
            ElementConverterA(conv_buf, OutputRecordData.DailyGain, DataDirection.FromBytesToElement, index)

        Catch ex As Exception
            WriteErrorToFile("HistoryScale", "GetScaleData", m_intControllerID, m_intTableCommandID, ex.ToString)
            Throw
        End Try

    End Sub


#End Region

#Region "Display methods"

    Public Overrides Sub SetRowsAndColsNum()
        ' The column count comes from the localized headers (21), not from the DataTable, which
        ' also holds RecordIndex.
        m_intTableTotalColumns = m_strListLanguageColumnsNames.Count
        m_intTableTotalRows = m_dtObjTableDB.Rows.Count

    End Sub


    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        ' Works on a copy, so RecordIndex is dropped from the grid only; the stored table keeps
        ' it.
        Dim D = m_dtObjTableDB.Copy
        D.Columns.Remove("RecordIndex")
        dg_table.Copy(D.Copy)
    End Sub


    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        Try

            Dim col_index As Integer

            ' Header i is taken from the localized list, so the grid column order must match the
            ' header key order 0 to 20.
            For col_index = 0 To (m_intTableTotalColumns - 1)
                dg_display.TheDataGrid.Columns(col_index).HeaderText = m_strListLanguageColumnsNames(col_index)
                dg_display.ColumnAlignment(col_index) = DataGridViewContentAlignment.MiddleCenter

            Next

            dg_display.TheDataGrid.ReadOnly = True

            ' Freezing column 0 keeps it visible while scrolling across the scale groups.
            dg_display.TheDataGrid.Columns(0).Frozen = True
            dg_display.TheDataGrid.Columns(0).DividerWidth = 3

            Return True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Scale History::DisplayDataGridVer1")
            Return False
        End Try

    End Function

    Protected Overrides Sub SetLanguageColumns()
        m_strListLanguageColumnsNames.Clear()
        m_strKeyListLanguageColumnsNames.Clear()
        For i As Integer = 0 To m_listIntNOFColumnsPerScaleMode(0) - 1
            ' Keys are the base key with the column number appended, from the one ending in 0
            ' through the one ending in 20.
            m_strListLanguageColumnsNames.Add(Language(m_listStrMultiLanguageFileColumnsKey(0) & i))
        Next
        m_strKeyListLanguageColumnsNames.Add(m_strTableName, m_strListLanguageColumnsNames)
    End Sub


#End Region

#Region "DB & Chart"

    Protected Overrides Sub AddReceivedRecordToDB()

        ' Dequeue runs unchecked, so the caller must call this only when a record is queued. Each
        ' call adds exactly one row.
        m_objQueueRecord = m_objRecordsQueue.Dequeue

        m_objTableRecordToAdd = m_dtObjTableDB.NewRow

        m_objTableRecordToAdd.Item("GrowthDay") = m_objQueueRecord.GrowthDay
        m_objTableRecordToAdd.Item("RecordIndex") = m_objQueueRecord.RecordIndex

        ' Records the index of each row added.
        m_intListAddedIndexes.Add(Val(m_objTableRecordToAdd("RecordIndex")))

        ' Three decimals by default, two when the unit is pounds.
        Dim myViewFormat As String = "{0:0.000}"

        If Me.weight_unit = WeightUnits.LB Then
            myViewFormat = "{0:0.00}"
        End If

        'This class was first written for panel data only and not adapted for scales; customers missed the overall weight data when taking it from the panel instead of the scales,
        'therefore as the overall data in scales columns is very close to the corresponding average, this data is kept on the scale column also.
        Dim cDataToAvg As ControllerScaleHistoryData = m_objQueueRecord.ControllerScaleData(ScalesTypes.Common)

        ' The / operator yields a Double, so a raw Weight of 2450 gives 2.45 before
        ' WeightToViewNoFormat converts it to the display unit; if the value is left unchanged it
        ' shows as 2.450 in the three-decimal format. A DailyGain of -50 gives -0.050.
        m_objTableRecordToAdd.Item(HistoryScalesBroNew.ScalesTypes.Common.ToString & "_Weight") = String.Format(myViewFormat, WeightToViewNoFormat(cDataToAvg.Weight / 1000))
        m_objTableRecordToAdd.Item(HistoryScalesBroNew.ScalesTypes.Common.ToString & "_DailyGain") = String.Format(myViewFormat, WeightToViewNoFormat(cDataToAvg.DailyGain / 1000))
        m_objTableRecordToAdd.Item(HistoryScalesBroNew.ScalesTypes.Common.ToString & "_Uniformity") = cDataToAvg.Uniformity
        m_objTableRecordToAdd.Item(HistoryScalesBroNew.ScalesTypes.Common.ToString & "_NumOfWeights") = cDataToAvg.NumOfWeights


        ' Writes the same four columns for each scale, reading slots 1 to 4 of the array.
        For enumScale As ScalesTypes = HistoryScalesBroNew.ScalesTypes.Scale1 To HistoryScalesBroNew.ScalesTypes.TotalScales - 1
            Dim cData As ControllerScaleHistoryData = m_objQueueRecord.ControllerScaleData(enumScale)
            m_objTableRecordToAdd.Item(enumScale.ToString & "_Weight") = String.Format(myViewFormat, WeightToViewNoFormat(cData.Weight / 1000))
            m_objTableRecordToAdd.Item(enumScale.ToString & "_DailyGain") = String.Format(myViewFormat, WeightToViewNoFormat(cData.DailyGain / 1000))
            m_objTableRecordToAdd.Item(enumScale.ToString & "_Uniformity") = cData.Uniformity
            m_objTableRecordToAdd.Item(enumScale.ToString & "_NumOfWeights") = cData.NumOfWeights
        Next

        ' The row is added to the table before the queued record and row references are disposed.
        m_dtObjTableDB.Rows.Add(m_objTableRecordToAdd)

        Utilities.DisposeObject(Me.m_objQueueRecord)
        Utilities.DisposeObject(Me.m_objTableRecordToAdd)

    End Sub


    Public Overrides Function LoadChart(ByRef dg_table As DalnoMex.datagridTable, ByVal file_path As String, ByVal form_title As String) As Boolean

        Dim my_table As DataTable = New DataTable

        ' Charts a copy of what the grid shows, so RecordIndex is absent.
        my_table = dg_table.GetDataTable.Copy

        m_objChart = New ZalviNo.Chart(my_table, form_title, file_path, Me.TableCaption, 15, 0)

        m_objChart.Language = Me.LangCollection
        m_objChart.AllowUpdateChart = False
        m_objChart.AxisYInterval = 0

        ' The chart is initialized before it is shown, and the axis assignment below is applied
        ' after it is shown.
        m_objChart.InitializeChart()

        m_objChart.ShowChart()


        ' The indexes step by four, the suffix count, putting one column from each of the five
        ' groups on the secondary Y axis. Which field that is depends on the column order of the
        ' table.
        m_objChart.SetYAxisType(Dundas.Charting.WinControl.AxisType.Secondary, New Integer() {1, 5, 9, 13, 17})

        Return True
    End Function

#End Region


End Class
