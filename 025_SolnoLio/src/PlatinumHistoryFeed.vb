' Builds a controller's feed history table. Each raw record holds three weights (total, feeder 1,
' feeder 2), read from a conversion buffer. For each feeder and for their sum, a percentage change
' against the previous record is computed, and queued records become display rows in view units.
' CopyData drives the parsing and calls SetFeedDiffData, which keeps the previous feeder values in
' two fields that the TableDB setter can seed from the last stored row. A related object whose
' type is named Time, found in InitializeTable, supplies the time used when only one record is
' expected, and the grid and chart methods label, format and trim the resulting table.
Option Explicit On
Option Strict Off
Imports System.Windows.Forms
Imports ZalviNo
Imports DalnoMex
Public Class PlatinumHistoryFeed
    Inherits cPlatinumHistoryBaseClass
#Region "declarations"

    ''' <summary>
    ''' One parsed record: the controller's raw weights plus the change percentages derived from
    ''' them, where -1 marks a change that has no value.
    ''' </summary>
    Private Structure FeedHistoryRecordData
        Dim GrowthDay As Short
        Dim RecordIndex As Long
        Dim CalculatedData As FeedCalculatedData
        Dim ControllerData As FeedControllerData

#Region "methods"

        ''' <summary>
        ''' Routes a value to its field by enum member; Value is an Object and is narrowed to Single
        ''' implicitly under Option Strict Off.
        ''' </summary>
        Public Sub UpdateData(ByVal MemberToUpdate As FeedStructMember, ByVal Value As Object)
            Select Case MemberToUpdate
                Case FeedStructMember.FeederTotal
                    ControllerData.FeederTotal = Value
                Case FeedStructMember.Feeder_1
                    ControllerData.Feeder_1 = Value
                Case FeedStructMember.Feeder_2
                    ControllerData.Feeder_2 = Value

                Case FeedStructMember.ChangeFeeder_1
                    CalculatedData.ChangeFeeder_1 = Value
                Case FeedStructMember.ChangeFeeder_2
                    CalculatedData.ChangeFeeder_2 = Value
                Case FeedStructMember.ChangeTotal
                    CalculatedData.ChangeTotal = Value

            End Select
        End Sub
#End Region

    End Structure

    Private Structure FeedCalculatedData
        Dim ChangeTotal As Single
        Dim ChangeFeeder_1 As Single
        Dim ChangeFeeder_2 As Single
    End Structure

    Private Structure FeedControllerData
        Dim FeederTotal As Single
        Dim Feeder_1 As Single
        Dim Feeder_2 As Single
    End Structure

    Friend Enum FeedStructMember
        Feeder_1
        Feeder_2
        ChangeTotal
        ChangeFeeder_1
        ChangeFeeder_2
        FeederTotal
    End Enum

    ''' <summary>
    ''' Feeder values of the previous record, used as the reference for the next change percentage;
    ''' seeded from the last loaded row or from the record at PC index 1.
    ''' </summary>
    Private m_sngPreviousFeed1 As Single
    Private m_sngPreviousFeed2 As Single

    Private m_objDeviceTime As Object

#End Region

#Region "constructors"

    Public Sub New()
        _ShowColumnsHeader = True
        m_objHistoryRecord = New FeedHistoryRecordData
        ' The record size counts only the controller weights, because those three Singles are the
        ' only per-record data read from the buffer.
        struct_size = sizeof(m_objHistoryRecord.ControllerData)
        DisposeObject(m_objHistoryRecord)
        m_strTableName = "Feed"
        m_strListDBTableColumnsNames.AddRange({"FeederTotal", "ChangeTotal", "Feeder_1", "ChangeFeeder_1", "Feeder_2", "ChangeFeeder_2"})
        CreateHistoryDBTable()
        select_last_row = True
        m_intRecordSize = struct_size
        ' The controller buffer is sized for 80 records of that size.
        m_intControllersHistoryBufferSizeInBytes = 80 * m_intRecordSize
        m_sngPreviousFeed1 = 0
        m_sngPreviousFeed2 = 0

    End Sub
#End Region

#Region "properties"

    Public Overrides Property TableDB() As System.Data.DataTable
        Get
            Return MyBase.TableDB
        End Get
        Set(ByVal value As System.Data.DataTable)
            If value Is Nothing Then Exit Property
            MyBase.TableDB = value
            ' The previous values are seeded only when the loaded table already has rows, so the
            ' next received record's changes continue from the last stored row.
            If value.Rows.Count = 0 Then Exit Property
            Dim row As DataRow = m_dtObjTableDB.Rows(m_dtObjTableDB.Rows.Count - 1)
            m_sngPreviousFeed1 = row("Feeder_1")
            m_sngPreviousFeed2 = row("Feeder_2")
        End Set
    End Property

#End Region

#Region "methods"

    ''' <summary>
    ''' Returns a percent change, or -1 when the reference is 0. For a multi-record block, reference
    ''' 200 and current 250 give ((250-200)/200)*100 = 25. In the single-record case, current 100
    ''' with GetTime 720 scales to 200, and against reference 160 that gives 125-100 = 25. There, a
    ''' current value of 0 or less leaves the result at 0.
    ''' </summary>
    Private Function CalulateFeedDiffData(ByVal ReferenceValue As Single, ByVal CurrentValue As Single) As Single
        Dim return_value As Single
        If ReferenceValue = 0 Then
            return_value = -1
        Else
            If m_intTotalNofRecordsToComplete = 1 Then
                If CurrentValue > 0 Then
                    ' m_objDeviceTime is late bound and is set only by InitializeTable; if no Time
                    ' object was found, this call fails on Nothing.
                    return_value = (CurrentValue * 1440) / m_objDeviceTime.GetTime
                    return_value /= ReferenceValue
                    return_value *= 100
                    return_value -= 100
                End If
            Else
                return_value = ((CurrentValue - ReferenceValue) / ReferenceValue) * 100
            End If
        End If
        Return return_value
    End Function

    Private Sub SetFeedDiffData()
        ' The record at PC index 1 has no predecessor, so it only becomes the reference; CopyData
        ' has already marked its changes as -1.
        If m_intCurrentPCIndex = 1 Then
            m_sngPreviousFeed1 = m_objHistoryRecord.ControllerData.Feeder_1
            m_sngPreviousFeed2 = m_objHistoryRecord.ControllerData.Feeder_2
        Else
            Dim diff As Single
            ' The total change compares the summed feeders, not the controller's FeederTotal
            ' value.
            diff = CalulateFeedDiffData(m_sngPreviousFeed1 + m_sngPreviousFeed2, m_objHistoryRecord.ControllerData.Feeder_1 + m_objHistoryRecord.ControllerData.Feeder_2)
            m_objHistoryRecord.UpdateData(FeedStructMember.ChangeTotal, diff)
            diff = CalulateFeedDiffData(m_sngPreviousFeed1, m_objHistoryRecord.ControllerData.Feeder_1)
            m_objHistoryRecord.UpdateData(FeedStructMember.ChangeFeeder_1, diff)
            diff = CalulateFeedDiffData(m_sngPreviousFeed2, m_objHistoryRecord.ControllerData.Feeder_2)
            m_objHistoryRecord.UpdateData(FeedStructMember.ChangeFeeder_2, diff)
            ' The references are updated only after all three changes are computed, since every
            ' change must use the previous record.
            m_sngPreviousFeed1 = m_objHistoryRecord.ControllerData.Feeder_1
            m_sngPreviousFeed2 = m_objHistoryRecord.ControllerData.Feeder_2
        End If
    End Sub
    Protected Overrides Sub AddReceivedRecordToDB()
        Try
            m_objQueueRecord = m_objRecordsQueue.Dequeue
            m_objTableRecordToAdd = m_dtObjTableDB.NewRow()
            m_objTableRecordToAdd("GrowthDay") = m_objQueueRecord.GrowthDay
            m_objTableRecordToAdd("RecordIndex") = m_objQueueRecord.RecordIndex
            m_intListAddedIndexes.Add(Val(m_objTableRecordToAdd("RecordIndex")))

            ' A -1 change is shown as the localized not-available text; any other change is
            ' rounded and truncated to a whole number.
            m_objTableRecordToAdd("ChangeTotal") = IIf(m_objQueueRecord.CalculatedData.ChangeTotal = -1, Language("PP_na"), Fix(RoundNumber(m_objQueueRecord.CalculatedData.ChangeTotal, 0)))
            m_objTableRecordToAdd("ChangeFeeder_1") = IIf(m_objQueueRecord.CalculatedData.ChangeFeeder_1 = -1, Language("PP_na"), Fix(RoundNumber(m_objQueueRecord.CalculatedData.ChangeFeeder_1, 0)))
            m_objTableRecordToAdd("ChangeFeeder_2") = IIf(m_objQueueRecord.CalculatedData.ChangeFeeder_2 = -1, Language("PP_na"), Fix(RoundNumber(m_objQueueRecord.CalculatedData.ChangeFeeder_2, 0)))

            m_objTableRecordToAdd("Feeder_1") = Fix(RoundNumber(WeightToViewNoFormat(m_objQueueRecord.ControllerData.Feeder_1), 0))
            m_objTableRecordToAdd("Feeder_2") = Fix(RoundNumber(WeightToViewNoFormat(m_objQueueRecord.ControllerData.Feeder_2), 0))
            ' The total is stored as text formatted with no decimals, while the two feeder columns
            ' are stored as rounded numbers.
            m_objTableRecordToAdd("FeederTotal") = String.Format("{0:0}", WeightToViewNoFormat(m_objQueueRecord.ControllerData.FeederTotal))

            m_dtObjTableDB.Rows.Add(m_objTableRecordToAdd)
            DisposeObject(m_objQueueRecord)
            DisposeObject(m_objTableRecordToAdd)
        Catch ex As Exception
            ' Both objects are disposed on failure as well, and the error is logged rather than
            ' rethrown, so the record that failed is lost from the queue.
            DisposeObject(m_objQueueRecord)
            DisposeObject(m_objTableRecordToAdd)
            WriteErrorToFile("HistoryFeed", "AddReceivedRecordToDB", m_intControllerID, m_intTableCommandID, ex.ToString)
        End Try
    End Sub
    Protected Overrides Sub SetLanguageColumnsNames()
        Dim i As Int32
        m_strListLanguageColumnsNames.Clear()
        m_strKeyListLanguageColumnsNames.Clear()
        m_strListLanguageColumnsNames.Add(Language("PP_Day"))
        ' The first header is the day; the header keys are numbered from 1 to the column name
        ' count minus two.
        For i = 1 To m_strListDBTableColumnsNames.Count - 2
            m_strListLanguageColumnsNames.Add(Language("FeedHistoryColumnsHeader" & i).ToString)

        Next
        m_strKeyListLanguageColumnsNames.Add(m_strTableName, m_strListLanguageColumnsNames)
    End Sub
    ''' <summary>
    ''' The base initialization fills _RelatedObjects before this loop searches it; if several
    ''' objects have type Time, the last one is kept.
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        For i As Int32 = 0 To _RelatedObjects.Count - 1
            Select Case _RelatedObjects.Item(i).GetType().Name
                Case "Time"
                    m_objDeviceTime = _RelatedObjects(i)
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Records are read one block entry at a time, starting at offset 1, and each field is read in
    ''' buffer order: total, feeder 1, feeder 2.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        Dim sngTmp As Single

        Dim offset As Integer = 1
        For i As Integer = 0 To m_intNofRecordsInBlock - 1

            ' A fresh record per iteration leaves the change fields at zero unless they are set
            ' below or by SetFeedDiffData.
            m_objHistoryRecord = New FeedHistoryRecordData

            'total feed
            ElementConverterA(conv_buf, sngTmp, data_direction, offset)
            m_objHistoryRecord.UpdateData(FeedStructMember.FeederTotal, sngTmp)
            'feeder 1
            ElementConverterA(conv_buf, sngTmp, data_direction, offset)
            m_objHistoryRecord.UpdateData(FeedStructMember.Feeder_1, sngTmp)
            'feeder 2
            ElementConverterA(conv_buf, sngTmp, data_direction, offset)
            m_objHistoryRecord.UpdateData(FeedStructMember.Feeder_2, sngTmp)

            If m_intCurrentPCIndex = 1 Then

                m_objHistoryRecord.UpdateData(FeedStructMember.ChangeFeeder_1, -1)
                m_objHistoryRecord.UpdateData(FeedStructMember.ChangeFeeder_2, -1)
                m_objHistoryRecord.UpdateData(FeedStructMember.ChangeTotal, -1)
            End If
            SetFeedDiffData()

            ' Moves on to the next record's offset and growth day after the current record is
            ' complete.
            AdvancedOffsetsAndGrowthDay()

        Next
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Try
            Dim col_index As Int32
            ' Header texts come from the list built by SetLanguageColumnsNames, one per grid
            ' column in order.
            For col_index = 0 To m_intTableTotalColumns - 1
                dg_display.TheDataGrid.Columns(col_index).HeaderText = m_strListLanguageColumnsNames(col_index)
                dg_display.ColumnAlignment(col_index) = DataGridViewContentAlignment.MiddleCenter
            Next
            dg_display.TheDataGrid.ReadOnly = True
            ' Freezing the first column keeps the day visible while the grid scrolls horizontally.
            dg_display.TheDataGrid.Columns(0).Frozen = True

            ' Columns after the first are formatted in pairs, each one as a whole number.
            For col_index = 1 To m_intTableTotalColumns - 1 Step 2
                dg_display.ColumnFormat(col_index) = "{0:0}"
                dg_display.ColumnFormat(col_index + 1) = "{0:0}"
            Next

            Return True
        Catch ex As Exception
            WriteErrorToFile("New Feed History", "PrepareGridForDisplay", m_intControllerID, m_intTableCommandID, ex.ToString)
            Return False
        End Try
    End Function
    Public Overrides Function LoadChart(ByRef dg_table As datagridTable, ByVal file_path As String, ByVal form_title As String) As Boolean
        Dim chart_table As New DataTable
        ' The chart works on a copy, so removing columns here leaves the grid's table intact.
        chart_table = dg_table.GetDataTable.Copy()
        ' Each removal shifts later columns left, so removing at 2, 3 and 4 drops the original
        ' columns 2, 4 and 6. For example, A B C D E F G becomes A B D F.
        chart_table.Columns.RemoveAt(2)
        chart_table.Columns.RemoveAt(3)
        chart_table.Columns.RemoveAt(4)
        m_objChart = New Chart(chart_table, form_title, file_path, TableCaption, 12, 0)
        m_objChart.Language = LangCollection
        ' The chart is built once from this snapshot and is not updated afterwards.
        m_objChart.AllowUpdateChart = False

        m_objChart.AxisYInterval = 0

        m_objChart.InitializeChart()
        m_objChart.ShowChart()
        Return True
    End Function

#End Region

End Class
