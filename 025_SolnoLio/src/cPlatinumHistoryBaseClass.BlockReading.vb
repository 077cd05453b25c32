Imports DalnoMex

''' <summary>
''' The block reading side of cPlatinumHistoryBaseClass: offsets are bytes into the controller's
''' history buffer, and the data of each block lands in conv_buf from index 1.
''' </summary>
Partial Public MustInherit Class cPlatinumHistoryBaseClass

    ''' <summary>
    ''' Sets the offset and the bytes of the next block. The first block starts where the PC
    ''' stopped (or, when the controller buffer has spun, at the buffer index computed for it);
    ''' later blocks follow the records already copied.
    ''' </summary>
    Protected Overridable Sub CalculateOffsetAndByteToRead()
        If m_boolCalculateOffset Then
            If Not m_boolControllerBufferSpin Then m_intControllerBufferIndex = m_intCalcIndexA
            m_boolCalculateOffset = False
        End If

        If m_intTotalNofRecordsToComplete <= 0 Then
            _BytesToRead = 0
            Return
        End If

        CalculateRecordsInBlock()
        m_intOffset = CInt(m_intControllerBufferIndex)
        _BytesToRead = CUShort(m_intNofRecordsInBlock * m_intRecordSize)
    End Sub

    Public Overrides Function ReadData(ByVal Primary As Byte, ByVal offset As UShort) As Boolean
        If Not IsHistoryTable Then Return MyBase.ReadData(Primary, offset)
        m_intControllerID = Primary

        If AllRecordsReceived() Then
            StopProcess()
            Return True
        End If

        Try
            ReDim conv_buf(_BytesToRead)
            Return m_objTableInitSet.CommunicationMessageAssembly.ReadHistoryMessage(conv_buf, Primary, m_intTableCommandID, _BytesToRead, CUShort(m_intOffset + offset), CByte(m_enumTableVersion), CInt(m_intRecordSize), CInt(m_intTotalNofRecords * m_intRecordSize))
        Catch ex As Exception
            Utilities.WriteErrorToFile("cPlatinumHistoryBaseClass", "ReadData", m_intControllerID, m_intTableCommandID, ex.ToString, 0, False, "", False)
            Return False
        End Try
    End Function

    Protected Function RoundNumberForDisplay(ByVal value As Single) As String
        Return RoundNumberForDisplay(value, 0)
    End Function

End Class
