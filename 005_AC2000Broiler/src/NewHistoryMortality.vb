Imports DalnoMex

''' <summary>
''' Broiler mortality history: one record a growth day with the day's mortality and culled counts
''' (two 2-byte values). Besides the history rows it keeps what the management tables built on it
''' read: the counts of the current growth day (m_intAccumulateForDay by MortalityTypes, Total
''' being the running mortality plus culled through that day), the sum of all losses read
''' (m_intMortalitySum) and the related InitiatePoultry table.
''' </summary>
Public Class NewHistoryMortality
    Inherits HistoryBaseClass

    Protected Structure HistoryMortalityRecordData
        Dim GrowthDay As Short
        Dim RecordIndex As Integer
        Dim Mortality As Short
        Dim Culled As Short
    End Structure

    Protected m_objInitiatePoultry As InitiatePoultry
    Protected m_intAccumulateForDay(MortalityTypes.Total) As Integer
    Protected m_intMortalitySum As Integer

    Public Sub New()
        MyBase.New()
        _ShowColumnsHeader = True
        m_intTableCommandID = Tablesi.History_Mortality
        m_strTableName = "Mortality"
        m_strListDBTableColumnsNames.AddRange(New String() {"Mortality", "Culled", "Total"})
        CreateHistoryDBTable()
        select_last_row = True
        struct_size = 4
        m_intRecordSize = struct_size
        m_intControllersHistoryBufferSizeInBytes = MAX_DAY_VER11 * m_intRecordSize
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        For i As Integer = 0 To _RelatedObjects.Count - 1
            If TypeOf _RelatedObjects(i) Is InitiatePoultry Then
                m_objInitiatePoultry = _RelatedObjects(i)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reads the records of the current block. The growth day of a record is its place in the
    ''' buffer counted from 1.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Dim byte_index As Integer = 1

        For i As Integer = 0 To m_intNofRecordsInBlock - 1
            m_objHistoryRecord = New HistoryMortalityRecordData
            ReadRecordDay(byte_index, data_direction)
            Utilities.ElementConverter(conv_buf, m_objHistoryRecord.Mortality, data_direction, byte_index, IsBigEndian)
            Utilities.ElementConverter(conv_buf, m_objHistoryRecord.Culled, data_direction, byte_index, IsBigEndian)

            m_intCurrentPCIndex += m_intRecordSize
            m_intTotalNofRecordsToComplete -= 1
            If m_objHistoryRecord.GrowthDay = 0 Then m_objHistoryRecord.GrowthDay = m_intCurrentPCIndex / m_intRecordSize
            m_objHistoryRecord.RecordIndex = m_objHistoryRecord.GrowthDay

            m_intMortalitySum += m_objHistoryRecord.Mortality + m_objHistoryRecord.Culled
            If m_objHistoryRecord.GrowthDay = m_intGrowthDay Then
                m_intAccumulateForDay(MortalityTypes.Mortality) = m_objHistoryRecord.Mortality
                m_intAccumulateForDay(MortalityTypes.Culled) = m_objHistoryRecord.Culled
                m_intAccumulateForDay(MortalityTypes.Total) = m_intMortalitySum
            End If

            m_objRecordsQueue.Enqueue(m_objHistoryRecord)
            Utilities.DisposeObject(m_objHistoryRecord)
        Next
    End Sub

    ''' <summary>
    ''' The records of this layout carry no day; it is taken from the record's place.
    ''' </summary>
    Protected Overridable Sub ReadRecordDay(ByRef byte_index As Integer, ByVal data_direction As DataDirection)
    End Sub

    Protected Overrides Sub AddReceivedRecordToDB()
        m_objQueueRecord = m_objRecordsQueue.Dequeue
        m_objTableRecordToAdd = m_dtObjTableDB.NewRow
        m_objTableRecordToAdd("GrowthDay") = m_objQueueRecord.GrowthDay
        m_objTableRecordToAdd("RecordIndex") = m_objQueueRecord.RecordIndex
        m_intListAddedIndexes.Add(Val(m_objTableRecordToAdd("RecordIndex")))
        m_objTableRecordToAdd("Mortality") = m_objQueueRecord.Mortality
        m_objTableRecordToAdd("Culled") = m_objQueueRecord.Culled
        m_objTableRecordToAdd("Total") = m_objQueueRecord.Mortality + m_objQueueRecord.Culled
        m_dtObjTableDB.Rows.Add(m_objTableRecordToAdd)
        Utilities.DisposeObject(m_objQueueRecord)
        Utilities.DisposeObject(m_objTableRecordToAdd)
    End Sub

    Protected Overrides Sub SetLanguageColumnsNames()
        m_strListLanguageColumnsNames.Clear()
        m_strKeyListLanguageColumnsNames.Clear()
        m_strListLanguageColumnsNames.Add(Language("Day"))
        m_strListLanguageColumnsNames.Add(Language("Ac2_Mort_Row1"))
        m_strListLanguageColumnsNames.Add(Language("Ac2_Mort_Row3"))
        m_strListLanguageColumnsNames.Add(Language("Total"))
        m_strKeyListLanguageColumnsNames.Add(m_strTableName, m_strListLanguageColumnsNames)
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Try
            For l As Integer = 0 To m_intTableTotalColumns - 1
                dg_display.ColumnAlignment(l) = DataGridViewContentAlignment.MiddleCenter
                dg_display.TheDataGrid.Columns(l).HeaderText = m_strListLanguageColumnsNames(l)
            Next l
            dg_display.TheDataGrid.ReadOnly = True
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Overrides Function LoadChart(ByRef dg_table As datagridTable, ByVal file_path As String, ByVal form_title As String) As Boolean
        Dim LTable As DataTable = dg_table.GetDataTable.Copy
        m_objChart = New ZalviNo.Chart(LTable, form_title, file_path, TableCaption, 9, 0)
        m_objChart.Language = LangCollection
        m_objChart.AllowUpdateChart = False
        m_objChart.ShowUpToMax = True
        m_objChart.InitializeChart()
        m_objChart.ShowChart()
        Return True
    End Function

End Class

''' <summary>
''' Mortality history of controllers from version 8.13: each record carries its growth day ahead
''' of the mortality and culled counts (three 2-byte values).
''' </summary>
Public Class NewVerHistoryMortality
    Inherits NewHistoryMortality

    Public Sub New()
        MyBase.New()
        struct_size = 6
        m_intRecordSize = struct_size
        m_intControllersHistoryBufferSizeInBytes = MAX_DAY_VER11 * m_intRecordSize
    End Sub

    Protected Overrides Sub ReadRecordDay(ByRef byte_index As Integer, ByVal data_direction As DataDirection)
        Utilities.ElementConverter(conv_buf, m_objHistoryRecord.GrowthDay, data_direction, byte_index, IsBigEndian)
    End Sub

End Class
