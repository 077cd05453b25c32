Imports DalnoMex

''' <summary>
''' The block reading side of cHistoryTable. Each ReadData call fetches the next block of records;
''' ProcessReceivedBlockOfData then copies them. When no records are left the read process stops.
''' </summary>
Partial Public MustInherit Class cHistoryTable

    ''' <summary>
    ''' Sets the records still to read: the records the controller holds past the PC's last index.
    ''' </summary>
    Protected Overridable Sub CalculatedRecords()
        m_intTotalNofRecordsToComplete = CInt(m_intCurrentControllerIndex - m_intCurrentPCIndex)
        If m_intTotalNofRecordsToComplete < 0 Then m_intTotalNofRecordsToComplete = 0
    End Sub

    ''' <summary>
    ''' Records of one protocol block, never more than remain to be read.
    ''' </summary>
    Protected Sub CalculateRecordsInBlock()
        m_intNofRecordsInBlockSizeInBytes = m_objTableInitSet.CommunicationMessageAssembly.GetNumberOfRecoredsInBlock(m_intRecordSize, m_intNofRecordsInBlock, m_intTotalNofRecordsToComplete)
        If m_intNofRecordsInBlock > m_intTotalNofRecordsToComplete Then m_intNofRecordsInBlock = m_intTotalNofRecordsToComplete
    End Sub

    ''' <summary>
    ''' Reads the records that follow the PC's last index, one block at a time; a table that is no
    ''' history table (the Platinum Pro's History Setup) is read whole, as any table.
    ''' </summary>
    Public Overrides Function ReadData(ByVal Primary As Byte, ByVal offset As UShort) As Boolean
        If Not IsHistoryTable Then Return MyBase.ReadData(Primary, offset)
        m_intControllerID = Primary

        If AllRecordsReceived() Then
            StopProcess()
            Return True
        End If

        Try
            CalculateRecordsInBlock()
            ReDim conv_buf(m_intNofRecordsInBlock * m_intRecordSize)
            Return m_objTableInitSet.CommunicationMessageAssembly.ReadDBMessage(conv_buf, Primary, m_intTableCommandID, CULng(m_intNofRecordsInBlock), CULng(m_intCurrentPCIndex), CByte(m_enumTableVersion))
        Catch ex As Exception
            Utilities.WriteErrorToFile("cHistoryTable", "ReadData", m_intControllerID, m_intTableCommandID, ex.ToString, 0, False, "", False)
            Return False
        End Try
    End Function

End Class
