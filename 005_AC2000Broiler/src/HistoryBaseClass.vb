''' <summary>
''' Base of the AC2000 history tables. The AC2000 history buffer is read in blocks the way the
''' Platinum history buffer is (record size, buffer size in bytes, spin over the buffer), so the
''' AC2000 tables take SolnoLio's cPlatinumHistoryBaseClass under the name they use. The AC2000
''' tables advance m_intCurrentPCIndex (bytes) themselves in CopyData, so each block is read from
''' there, wrapped into the controller's circular buffer, and PCTableIndex reads back in records.
''' </summary>
Public MustInherit Class HistoryBaseClass
    Inherits cPlatinumHistoryBaseClass

    ''' <summary>
    ''' Read back as the number of the last record read (its growth day), which is what the PC
    ''' keeps and hands back before the next read.
    ''' </summary>
    Public Overrides Property PCTableIndex() As Long
        Get
            Return m_intCurrentPCIndex \ m_intRecordSize
        End Get
        Set(ByVal value As Long)
            MyBase.PCTableIndex = value
        End Set
    End Property

    Protected Overrides Sub CalculateOffsetAndByteToRead()
        If m_intTotalNofRecordsToComplete <= 0 Then
            _BytesToRead = 0
            Return
        End If

        CalculateRecordsInBlock()
        m_intOffset = CInt(m_intCurrentPCIndex Mod m_intControllersHistoryBufferSizeInBytes)
        _BytesToRead = CUShort(m_intNofRecordsInBlock * m_intRecordSize)
    End Sub

    ''' <summary>
    ''' The controller gives a history view its growth day before InitializeTable, where the
    ''' sensor and scale histories set their buffer size: the records to read were counted on the
    ''' default buffer (MAX_DAY bytes: 4 of 8 days of 20 bytes, and the read ended after them).
    ''' Called once that size is set, this counts them again on it; with no count pending (a
    ''' collect gives the index after InitializeTable) the table is left as it is.
    ''' </summary>
    Protected Sub CountRecordsOnBuffer()
        If m_intTotalNofRecordsToComplete <= 0 Then Return
        m_intTotalNofRecordsToComplete = 0
        CurrentControllerTableIndex = m_intCurrentControllerIndex \ m_intRecordSize
    End Sub

    ''' <summary>
    ''' Adds a day's row: its growth day (also its record index) and its values in column order.
    ''' </summary>
    Protected Sub AddDayRecord(ByVal GrowthDay As Short, ByVal ParamArray Values() As Short)
        m_objTableRecordToAdd = m_dtObjTableDB.NewRow
        m_objTableRecordToAdd("GrowthDay") = GrowthDay
        m_objTableRecordToAdd("RecordIndex") = GrowthDay
        m_intListAddedIndexes.Add(Val(m_objTableRecordToAdd("RecordIndex")))
        For v As Integer = 0 To Values.Length - 1
            m_objTableRecordToAdd(v + 2) = Values(v)
        Next
        m_dtObjTableDB.Rows.Add(m_objTableRecordToAdd)
    End Sub

End Class
