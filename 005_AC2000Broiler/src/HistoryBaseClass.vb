''' <summary>
''' Base of the AC2000 history tables. The AC2000 history buffer is read in blocks the way the
''' Platinum history buffer is (record size, buffer size in bytes, spin over the buffer), so the
''' AC2000 tables take SolnoLio's cPlatinumHistoryBaseClass under the name they use. The AC2000
''' tables advance m_intCurrentPCIndex (bytes) themselves in CopyData, so each block is read from
''' there, wrapped into the controller's circular buffer.
''' </summary>
Public MustInherit Class HistoryBaseClass
    Inherits cPlatinumHistoryBaseClass

    Protected Overrides Sub CalculateOffsetAndByteToRead()
        If m_intTotalNofRecordsToComplete <= 0 Then
            _BytesToRead = 0
            Return
        End If

        CalculateRecordsInBlock()
        m_intOffset = CInt(m_intCurrentPCIndex Mod m_intControllersHistoryBufferSizeInBytes)
        _BytesToRead = CUShort(m_intNofRecordsInBlock * m_intRecordSize)
    End Sub

End Class
