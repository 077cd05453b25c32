''' <summary>
''' Reads one 16-bit value per growth day from a controller history table and keeps the values in a
''' list keyed by day, each with a running total. The small subclasses differ only in the table
''' command ID they set, and the Relayted branch reads its whole day range in one call.
''' NewHistoryMortality and NewHistoryEggs read their own daily values and then look up the same day
''' in a related table chosen in InitializeTable, so that table must be copied first. Their CopyData
''' queues the combined records, and AddReceivedRecordToDB moves each one into a DataTable row.
''' </summary>
Public Class DailyDataHistoryClass
    Inherits AC2000_Broiler.HistoryBaseClass
    ''' <summary>
    ''' Filled by CopyData and keyed by growth day; SortedList.Add rejects a key it already holds,
    ''' so copying the same day twice throws ArgumentException.
    ''' </summary>
    Protected m_listObjDailyData As SortedList(Of Integer, DailyData) = New SortedList(Of Integer, DailyData)
    ''' <summary>
    ''' Running total of every value copied so far; nothing here resets it, so repeated CopyData
    ''' calls on one instance keep adding to the same total.
    ''' </summary>
    Protected m_intAccumulate As Integer
    ''' <summary>
    ''' Returned by DataForDay while the list is empty; NewHistoryMortality.CopyData overwrites it
    ''' with each day it processes.
    ''' </summary>
    Protected m_LastDayData As DailyData

#Region "Externals"
    Public Enum DailyDataMember
        GrowthDay
        Data
        DataAccumulate
    End Enum
    Public Structure DailyData
        Public GrowthDay As Short
        Public Data As Short
        Public DatAccumulate As Integer
        ''' <summary>
        ''' CShort and CInt round fractional values and throw OverflowException when the value does
        ''' not fit the member's type.
        ''' </summary>
        Public Sub UpdateData(MemberToUpdate As DailyDataMember, value As Object)
            Select Case MemberToUpdate
                Case DailyDataMember.GrowthDay
                    GrowthDay = CShort(value)
                Case DailyDataMember.Data
                    Data = CShort(value)
                Case DailyDataMember.DataAccumulate
                    DatAccumulate = CInt(value)
            End Select
        End Sub
    End Structure
    Protected Enum MortalityGender
        Female
        Male
    End Enum
#End Region

    Public Sub New()
        ' Each day is one 2-byte value, so the sizes and offsets below are in bytes and a day
        ' count is a byte count divided by 2.
        struct_size = 2
        m_intRecordSize = struct_size
    End Sub
    Public Overrides Property PCTableIndex As Long
        Get
            Return m_intCurrentPCIndex
        End Get
        Set(value As Long)
            ' Example: value 10 with record size 2 gives index 8; with growth day 20 the data size
            ' is 20*2-8 = 32 bytes, which is 16 records, starting at offset 8.
            m_intCurrentPCIndex = value - m_intRecordSize
            m_intTotalTableDataSize = CInt(m_intGrowthDay * 2 - m_intCurrentPCIndex)
            m_intTotalNofRecords = CInt(m_intTotalTableDataSize / m_intRecordSize)
            m_intOffset = CInt(m_intCurrentPCIndex)
        End Set
    End Property
    Default Public ReadOnly Property DataForDay(Index As Integer) As DailyData
        Get
            ' A day missing from a non-empty list makes SortedList.Item throw KeyNotFoundException
            ' rather than fall back to the last day.
            If m_listObjDailyData.Count > 0 Then
                Return m_listObjDailyData.Item(Index)
            Else
                Return m_LastDayData
            End If
        End Get
    End Property
    Public ReadOnly Property SumData As Integer
        Get
            Return m_intAccumulate
        End Get
    End Property
    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' Here the current index counts days, not bytes. Example: growth day 20 and index 5 give
        ' (20-5)*2 = 30 bytes, 15 records, and offset 5*2 = 10.
        m_intTotalTableDataSize = CInt((m_intGrowthDay - m_intCurrentPCIndex) * m_intRecordSize)
        m_intTotalNofRecords = CInt(m_intTotalTableDataSize / m_intRecordSize)
        m_intOffset = CInt(m_intCurrentPCIndex * m_intRecordSize)
    End Sub

    Public Overrides Sub CopyData(data_direction As DalnoMex.DataDirection)
        Dim index As Integer = 1
        Dim intData As Short
        ' Each pass converts the next short from conv_buf, advances the index one record, and
        ' derives the day from the index. Example: starting at index 0 with values 3 and 5 gives
        ' day 1 (3, total 3) and then day 2 (5, total 8).
        For TmpCounter As Integer = 0 To m_intTotalNofRecords - 1
            m_objHistoryRecord = New DailyData
            DalnoMex.Utilities.ElementConverter(conv_buf, intData, data_direction, index, IsBigEndian)
            m_intCurrentPCIndex += m_intRecordSize
            m_intAccumulate += intData

            m_objHistoryRecord.UpdateData(DailyDataMember.Data, intData)
            ' The "/" operator yields a Double that CShort rounds, so the day is exact only while
            ' the index moves in whole records from a multiple of the record size.
            m_objHistoryRecord.UpdateData(DailyDataMember.GrowthDay, m_intCurrentPCIndex / m_intRecordSize)
            m_objHistoryRecord.UpdateData(DailyDataMember.DataAccumulate, m_intAccumulate)
            m_listObjDailyData.Add(m_objHistoryRecord.GrowthDay, m_objHistoryRecord)
            DalnoMex.Utilities.DisposeObject(m_objHistoryRecord)

        Next
    End Sub


    Protected Overrides Sub SetLanguageColumnsNames()

    End Sub


End Class


Public Class DailyDataHistoryRelaytedClass
    Inherits DailyDataHistoryClass
    Public Sub New()
        struct_size = 2
        m_intRecordSize = struct_size
    End Sub
    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' These repeat the parent's formulas on the same fields, so the values after the base call
        ' are unchanged.
        m_intTotalTableDataSize = CInt((m_intGrowthDay - m_intCurrentPCIndex) * m_intRecordSize)
        m_intTotalNofRecords = CInt(m_intTotalTableDataSize / m_intRecordSize)
        m_intOffset = CInt(m_intCurrentPCIndex * m_intRecordSize)
    End Sub

    ''' <summary>
    ''' Reads the days the size and offset above name, in one read (not the history blocks).
    ''' </summary>
    Public Overrides Function ReadData(ByVal Primary As Byte, ByVal offset As UShort) As Boolean
        ' The caller's offset is added to this table's own start offset, and the size covers every
        ' remaining day.
        Return ReadData(Primary, CUShort(m_intTotalTableDataSize), CUShort(m_intOffset + offset))
    End Function

End Class

Public Class MaleMortalityHistory
    Inherits DailyDataHistoryRelaytedClass
    Public Sub New()
        m_intTableCommandID = 69
    End Sub

End Class
Public Class FemaleMortalityHistory
    Inherits DailyDataHistoryClass
    Public Sub New()
        m_intTableCommandID = 68
    End Sub
End Class

''' <summary>
''' Reads female values itself and takes the male value for the same day from a MaleMortalityHistory
''' instance. It inherits command ID 68 from FemaleMortalityHistory.
''' </summary>
Public Class NewHistoryMortality
    Inherits FemaleMortalityHistory


#Region "Internals"
    Private Enum MortalityDataMember
        GrowthDay
        FemaleMortality
        FemaleAccumulate
        MaleMortality
        MaleAccumulate
    End Enum

    Private Structure HistoryMortalityRecordData
        Public GrowthDay As Integer
        Public FemaleMortality As Integer
        Public FemaleAccumulate As Integer
        Public MaleMortality As Integer
        Public MaleAccumulate As Integer
        Public Sub UpdateData(MemberToUpdate As MortalityDataMember, value As Object)
            Select Case MemberToUpdate
                Case MortalityDataMember.GrowthDay
                    GrowthDay = CInt(value)
                Case MortalityDataMember.FemaleMortality
                    FemaleMortality = CInt(value)
                Case MortalityDataMember.FemaleAccumulate
                    FemaleAccumulate = CInt(value)
                Case MortalityDataMember.MaleMortality
                    MaleMortality = CInt(value)
                Case MortalityDataMember.MaleAccumulate
                    MaleAccumulate = CInt(value)
            End Select
        End Sub
    End Structure
    ''' <summary>
    ''' Chosen in InitializeTable by runtime type name; if no matching object is passed, it stays
    ''' Nothing and GetRelaytedDailyData throws NullReferenceException.
    ''' </summary>
    Protected m_ObjRelaytedData As DailyDataHistoryRelaytedClass

#End Region

    Public Sub New()
        _ShowColumnsHeader = True
        m_intRecordSize = 2

        m_strTableName = "Mortality"
        m_strListDBTableColumnsNames.AddRange(New String() {"Female", "FemaleAccumulate", "Male", "MaleAccumulate"})
        ' The table is built from the column list as it stands after the AddRange above, so any
        ' later change to that list needs another CreateHistoryDBTable call.
        CreateHistoryDBTable()
        select_last_row = True
        ' Room for 500 records of 2 bytes each, that is 1000 bytes.
        m_intControllersHistoryBufferSizeInBytes = 500 * m_intRecordSize
    End Sub

    Private Sub GetRelaytedDailyData()
        ' This reads the related object's own list, and its own last-day fallback when that list
        ' is empty, not this instance's m_LastDayData.
        With m_ObjRelaytedData.DataForDay(CInt(m_objHistoryRecord.GrowthDay))
            m_objHistoryRecord.UpdateData(MortalityDataMember.MaleMortality, .Data)
            m_objHistoryRecord.UpdateData(MortalityDataMember.MaleAccumulate, .DatAccumulate)
        End With
    End Sub

    Protected Overrides Sub AddReceivedRecordToDB()
        m_objQueueRecord = m_objRecordsQueue.Dequeue
        Try
            m_objTableRecordToAdd = m_dtObjTableDB.NewRow

            m_objTableRecordToAdd("GrowthDay") = m_objQueueRecord.GrowthDay
            ' The row index is a byte position. Example: day 7 with 2-byte records gives 14.
            m_objTableRecordToAdd("RecordIndex") = m_objQueueRecord.GrowthDay * m_intRecordSize
            m_intListAddedIndexes.Add(Val(m_objTableRecordToAdd("RecordIndex")))
            m_objTableRecordToAdd("Female") = m_objQueueRecord.FemaleMortality
            m_objTableRecordToAdd("FemaleAccumulate") = m_objQueueRecord.FemaleAccumulate
            m_objTableRecordToAdd("Male") = m_objQueueRecord.MaleMortality
            m_objTableRecordToAdd("MaleAccumulate") = m_objQueueRecord.MaleAccumulate
            m_dtObjTableDB.Rows.Add(m_objTableRecordToAdd)
            DalnoMex.Utilities.DisposeObject(m_objQueueRecord)
            DalnoMex.Utilities.DisposeObject(m_objTableRecordToAdd)
        Catch ex As Exception
            DalnoMex.Utilities.DisposeObject(m_objTableRecordToAdd)
            DalnoMex.Utilities.DisposeObject(m_objQueueRecord)
            DalnoMex.Utilities.WriteErrorToFile("NewHistoryMortality", "AddReceivedRecordToDB", 0, 0, ex.ToString, 0, False, "", False)
            ' The error is logged to file before it is rethrown with a table prefix, and the
            ' queued record is already dequeued and is not put back.
            Throw New Exception("IN NewHistoryMortality [BREEDER]:" & vbCrLf & ex.ToString)
        End Try
    End Sub

    Protected Overrides Sub SetLanguageColumnsNames()
        ' Both lists are cleared first so that the table-name key is added only once per call.
        ' Column order is Day, then the four data columns in database order.
        m_strListLanguageColumnsNames.Clear()
        m_strKeyListLanguageColumnsNames.Clear()
        m_strListLanguageColumnsNames.Add(Language("Day"))
        m_strListLanguageColumnsNames.Add(Language("Female"))
        m_strListLanguageColumnsNames.Add(Language("Female") & " " & Language("Accumulate"))
        m_strListLanguageColumnsNames.Add(Language("Male"))
        m_strListLanguageColumnsNames.Add(Language("Male") & " " & Language("Accumulate"))

        m_strKeyListLanguageColumnsNames.Add(m_strTableName, m_strListLanguageColumnsNames)
    End Sub
    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' An exact type-name match is required, so subclasses with other names are skipped; if
        ' several match, the last one wins.
        For t As Integer = 0 To _RelatedObjects.Count - 1
            Dim RelatedObjectName As String = _RelatedObjects.Item(t).GetType.Name
            Select Case RelatedObjectName
                Case "MaleMortalityHistory"
                    m_ObjRelaytedData = _RelatedObjects.Item(t)
            End Select
        Next
    End Sub
    Public Overrides Sub CopyData(data_direction As DalnoMex.DataDirection)
        Dim index As Integer = 1
        Dim intData As Short
        ' This loop counts the base class's per-block record count, not the total that the
        ' parent's CopyData uses.
        For TmpCounter As Integer = 0 To m_intNofRecordsInBlock - 1

            m_objHistoryRecord = New HistoryMortalityRecordData()
            DalnoMex.Utilities.ElementConverter(conv_buf, intData, data_direction, index, IsBigEndian)
            m_intCurrentPCIndex += m_intRecordSize
            m_intAccumulate += intData

            m_objHistoryRecord.UpdateData(MortalityDataMember.FemaleMortality, intData)
            m_objHistoryRecord.UpdateData(MortalityDataMember.GrowthDay, m_intCurrentPCIndex / m_intRecordSize)
            m_objHistoryRecord.UpdateData(MortalityDataMember.FemaleAccumulate, m_intAccumulate)
            'Get relayted daily data (copied earlier).
            m_LastDayData.GrowthDay = m_objHistoryRecord.GrowthDay
            m_LastDayData.Data = m_objHistoryRecord.FemaleMortality
            m_LastDayData.DatAccumulate = m_objHistoryRecord.FemaleAccumulate
            GetRelaytedDailyData()

            ' Counts down the days still to read; the queued records wait for
            ' AddReceivedRecordToDB.
            m_intTotalNofRecordsToComplete -= 1
            m_objRecordsQueue.Enqueue(m_objHistoryRecord)
            DalnoMex.Utilities.DisposeObject(m_objHistoryRecord)

        Next
    End Sub
#Region "Display"
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Try
            dg_display.TheDataGrid.ReadOnly = True

            dg_display.TheDataGrid.ReadOnly = True
            ' Every column, including Day, is centred. Any exception is shown in a message box and
            ' the method returns False instead of rethrowing.
            For icol As Integer = 0 To m_intTableTotalColumns - 1
                dg_display.ColumnAlignment(icol) = DataGridViewContentAlignment.MiddleCenter
            Next

            Return True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "HistoryHeaters::PrepareGridForDisplay")
            Return False
        End Try
    End Function

    Public Overrides Function LoadChart(ByRef dg_table As DalnoMex.datagridTable, file_path As String, form_title As String) As Boolean
        Dim tmp_table As DataTable = New DataTable()

        ' The copy is what gets edited, so removing columns does not touch the grid's table.
        tmp_table = dg_table.GetDataTable.Copy 'Without copy changes in the values in the real table
        Dim legens_for_items_to_remove As List(Of String) = New List(Of String)
        ' Names are collected first and removed in a second loop, because removing a column inside
        ' this index loop would shift the later columns.
        For i As Integer = 0 To tmp_table.Columns.Count - 1
            If (tmp_table.Columns(i).ColumnName.Contains("Percent")) Then
                legens_for_items_to_remove.Add(tmp_table.Columns(i).ColumnName)
            End If
        Next

        For i As Integer = 0 To legens_for_items_to_remove.Count - 1
            tmp_table.Columns.Remove(legens_for_items_to_remove(i))
        Next

        m_objChart = New ZalviNo.Chart(tmp_table, form_title, file_path, TableCaption, 9, 0)
        m_objChart.Language = LangCollection
        m_objChart.AllowUpdateChart = False
        m_objChart.ShowUpToMax = True
        m_objChart.InitializeChart()
        m_objChart.ShowChart()
        Return True
    End Function

#End Region
End Class

Public Class HatchesHistory
    Inherits DailyDataHistoryRelaytedClass
    Public Sub New()
        m_intTableCommandID = 78
    End Sub

End Class

Public Class NewHistoryEggs
    Inherits NewHistoryMortality

    ''' <summary>
    ''' The mortality constructor runs first, so the Mortality table has already been created, and
    ''' the buffer size and base column names are inherited.
    ''' </summary>
    Public Sub New()
        m_intTableCommandID = 77
        m_strTableName = "Eggs"
        ' Removes four names starting at index 2. This relies on exactly two base names preceding
        ' the four mortality names; with fewer than six names, RemoveRange throws
        ' ArgumentException.
        m_strListDBTableColumnsNames.RemoveRange(2, 4)
        m_strListDBTableColumnsNames.AddRange(New String() {"Eggs#", "EggsAccumulate", "Hatches", "HatchesAccumulate"})
        CreateHistoryDBTable()
    End Sub
    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' The parent loop has already picked up any MaleMortalityHistory. This loop replaces it
        ' only when a HatchesHistory is present, otherwise the male table stays linked.
        For t As Integer = 0 To _RelatedObjects.Count - 1
            Dim RelatedObjectName As String = _RelatedObjects.Item(t).GetType.Name
            Select Case RelatedObjectName
                Case "HatchesHistory"
                    m_ObjRelaytedData = _RelatedObjects.Item(t)
            End Select
        Next
    End Sub
    ''' <summary>
    ''' The female fields carry eggs and the male fields carry hatches. Unlike the mortality version
    ''' there is no Try, so errors propagate unlogged with the record already dequeued.
    ''' </summary>
    Protected Overrides Sub AddReceivedRecordToDB()
        m_objQueueRecord = m_objRecordsQueue.Dequeue
        m_objTableRecordToAdd = m_dtObjTableDB.NewRow

        m_objTableRecordToAdd("GrowthDay") = m_objQueueRecord.GrowthDay
        m_objTableRecordToAdd("RecordIndex") = m_objQueueRecord.GrowthDay * m_intRecordSize
        m_intListAddedIndexes.Add(Val(m_objTableRecordToAdd("RecordIndex")))
        m_objTableRecordToAdd("Eggs#") = m_objQueueRecord.FemaleMortality
        m_objTableRecordToAdd("EggsAccumulate") = m_objQueueRecord.FemaleAccumulate
        m_objTableRecordToAdd("Hatches") = m_objQueueRecord.MaleMortality
        m_objTableRecordToAdd("HatchesAccumulate") = m_objQueueRecord.MaleAccumulate
        m_dtObjTableDB.Rows.Add(m_objTableRecordToAdd)
        DalnoMex.Utilities.DisposeObject(m_objQueueRecord)
        DalnoMex.Utilities.DisposeObject(m_objTableRecordToAdd)
    End Sub

    Protected Overrides Sub SetLanguageColumnsNames()
        m_strListLanguageColumnsNames.Clear()
        m_strKeyListLanguageColumnsNames.Clear()
        m_strListLanguageColumnsNames.Add(Language("Day"))
        m_strListLanguageColumnsNames.Add(Language("Eggs"))
        m_strListLanguageColumnsNames.Add(Language("Eggs") & " " & Language("Accumulate"))
        m_strListLanguageColumnsNames.Add(Language("Hatches"))
        m_strListLanguageColumnsNames.Add(Language("Hatches") & " " & Language("Accumulate"))

        m_strKeyListLanguageColumnsNames.Add(m_strTableName, m_strListLanguageColumnsNames)
    End Sub
    Public Overrides Function LoadChart(ByRef dg_table As DalnoMex.datagridTable, file_path As String, form_title As String) As Boolean
        Dim tmp_table As DataTable = New DataTable()

        ' All columns, including any whose name contains "Percent", are charted here, unlike the
        ' mortality chart.
        tmp_table = dg_table.GetDataTable.Copy 'Without copy changes in the values in the real table
        Dim legens_for_items_to_remove As List(Of String) = New List(Of String)

        m_objChart = New ZalviNo.Chart(tmp_table, form_title, file_path, TableCaption, 9, 0)
        m_objChart.Language = LangCollection
        m_objChart.AllowUpdateChart = False
        m_objChart.ShowUpToMax = True
        m_objChart.InitializeChart()
        m_objChart.ShowChart()
        Return True
    End Function

End Class
