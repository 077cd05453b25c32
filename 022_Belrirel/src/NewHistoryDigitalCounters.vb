' Keeps the history of two digital counters, each with a daily and a total value. The constructor
' sets the table command, column names and record size, builds the table, and sizes the controller
' buffer for 80 records. CopyData reads four integers per record from conv_buf.
' AddReceivedRecordToDB turns one queued record into a table row. SetLanguageColumnsNames and
' PrepareGridForDisplay give the grid localized headers, centered cells and whole-number
' formatting.
Imports System.Windows.Forms
Imports SolnoLio
Imports DalnoMex

Public Class NewHistoryDigitalCounters : Inherits cPlatinumHistoryBaseClass

    ''' <summary>
    ''' Holds one record's counter values; the constructor takes its size as the record size.
    ''' </summary>
    Private Structure ControllerDigitalCountersHistoryData

        Public Counter1Daily As Integer
        Public Counter1Total As Integer
        Public Counter2Daily As Integer
        Public Counter2Total As Integer

    End Structure

    ''' <summary>
    ''' Tells UpdateData which counter field to write.
    ''' </summary>
    Private Enum DigitalCountersStructMembers

        Counter1Daily
        Counter1Total
        Counter2Daily
        Counter2Total

    End Enum

    Private Structure DigitalCountersHistoryData

        Public GrowthDay As Short
        Public RecordIndex As Long
        Public ControllerData As ControllerDigitalCountersHistoryData

        ''' <summary>
        ''' Value passes through CInt, so a value it cannot convert throws instead of being stored.
        ''' </summary>
        Sub UpdateData(ByVal MemberToUpdate As DigitalCountersStructMembers, ByVal Value As Object)
            Select Case MemberToUpdate
                Case DigitalCountersStructMembers.Counter1Daily
                    Me.ControllerData.Counter1Daily = CInt(Value)
                Case DigitalCountersStructMembers.Counter1Total
                    Me.ControllerData.Counter1Total = CInt(Value)
                Case DigitalCountersStructMembers.Counter2Daily
                    Me.ControllerData.Counter2Daily = CInt(Value)
                Case DigitalCountersStructMembers.Counter2Total
                    Me.ControllerData.Counter2Total = CInt(Value)
            End Select
        End Sub
    End Structure

    Sub New()

        m_intTableCommandID = TableCommandsIDs.DigitalCountersHistory
        _ShowColumnsHeader = True
        m_objHistoryRecord = New DigitalCountersHistoryData

        ' Only the counter data is measured here, not GrowthDay or RecordIndex.
        struct_size = Utilities.sizeof(m_objHistoryRecord.ControllerData)

        Utilities.DisposeObject(m_objHistoryRecord)

        ' These names must match the Item keys used in AddReceivedRecordToDB.
        m_strListDBTableColumnsNames.AddRange(New String() {"Counter1Daily", "Counter1Total", "Counter2Daily", "Counter2Total"})
        m_strTableName = "Digital Counters"

        Me.CreateHistoryDBTable()

        select_last_row = True

        m_intRecordSize = struct_size
        ' A 16-byte record, for example, gives an 80 × 16 = 1280-byte buffer.
        m_intControllersHistoryBufferSizeInBytes = 80L * m_intRecordSize

    End Sub

    Protected Overrides Sub AddReceivedRecordToDB()

        m_objQueueRecord = m_objRecordsQueue.Dequeue()

        m_objTableRecordToAdd = m_dtObjTableDB.NewRow()

        Dim ipp_text = ""

        m_objTableRecordToAdd.Item("GrowthDay") = m_objQueueRecord.GrowthDay
        m_objTableRecordToAdd.Item("RecordIndex") = m_objQueueRecord.RecordIndex

        ' Val turns the stored RecordIndex back into a number for the added-index list.
        m_intListAddedIndexes.Add(Val(m_objTableRecordToAdd.Item("RecordIndex")))

        m_objTableRecordToAdd.Item("Counter1Daily") = m_objQueueRecord.ControllerData.Counter1Daily
        m_objTableRecordToAdd.Item("Counter1Total") = m_objQueueRecord.ControllerData.Counter1Total
        m_objTableRecordToAdd.Item("Counter2Daily") = m_objQueueRecord.ControllerData.Counter2Daily
        m_objTableRecordToAdd.Item("Counter2Total") = m_objQueueRecord.ControllerData.Counter2Total

        m_dtObjTableDB.Rows.Add(m_objTableRecordToAdd)

        DalnoMex.Utilities.DisposeObject(m_objQueueRecord)
        DalnoMex.Utilities.DisposeObject(m_objTableRecordToAdd)

    End Sub

    Protected Overrides Sub SetLanguageColumnsNames()

        ' Both lists are cleared first, so calling this again does not pile up duplicate headers.
        Me.m_strListLanguageColumnsNames.Clear()
        m_strKeyListLanguageColumnsNames.Clear()

        m_strListLanguageColumnsNames.Add(Language("Day"))
        ' The "#" in the localized text becomes the counter number; for example, "Counter # Daily"
        ' gives "Counter 1 Daily".
        m_strListLanguageColumnsNames.Add(Language("Counter_Daily").ToString.Replace("#", "1"))
        m_strListLanguageColumnsNames.Add(Language("Counter_Total").ToString.Replace("#", "1"))
        m_strListLanguageColumnsNames.Add(Language("Counter_Daily").ToString.Replace("#", "2"))
        m_strListLanguageColumnsNames.Add(Language("Counter_Total").ToString.Replace("#", "2"))
        m_strKeyListLanguageColumnsNames.Add(m_strTableName, m_strListLanguageColumnsNames)

    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)


        ' Reading starts at position 1 in conv_buf, and the same position variable is passed to
        ' each ElementConverterA call in turn.
        Dim current_position = 1
        Dim temp As Integer

        For i = 0 To Me.m_intNofRecordsInBlock - 1

            ' Each record starts from a fresh structure, so no values carry over from the previous
            ' one.
            m_objHistoryRecord = New DigitalCountersHistoryData

            Utilities.ElementConverterA(conv_buf, temp, data_direction, current_position)
            m_objHistoryRecord.UpdateData(DigitalCountersStructMembers.Counter1Daily, temp)

            ' The buffer order is daily 1, daily 2, total 1, total 2. This differs from the
            ' structure and column order, and the member tags put each value into its proper
            ' field.
            Utilities.ElementConverterA(conv_buf, temp, data_direction, current_position)
            m_objHistoryRecord.UpdateData(DigitalCountersStructMembers.Counter2Daily, temp)

            Utilities.ElementConverterA(conv_buf, temp, data_direction, current_position)
            m_objHistoryRecord.UpdateData(DigitalCountersStructMembers.Counter1Total, temp)

            Utilities.ElementConverterA(conv_buf, temp, data_direction, current_position)
            m_objHistoryRecord.UpdateData(DigitalCountersStructMembers.Counter2Total, temp)

            ' Runs once per record, after all four integers have been read.
            Me.AdvancedOffsetsAndGrowthDay()

        Next

    End Sub
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        Try

            Dim i As Integer

            ' Needs m_strListLanguageColumnsNames to have at least m_intTableTotalColumns entries.
            ' Otherwise the index fails and the Catch returns False.
            For i = 0 To m_intTableTotalColumns - 1
                dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
                dg_display.TheDataGrid.Columns(i).HeaderText = m_strListLanguageColumnsNames(i)
            Next


            dg_display.TheDataGrid.ReadOnly = True

            ' Column 0 is the day; columns 1 to 4 are the counters, shown as whole numbers.
            For i = 1 To 4
                dg_display.ColumnFormat(i) = "{0:0}"
            Next

            Return True

        Catch ex As Exception
            ' Any error while setting up the grid is reported as False instead of being thrown.
            Return False
        End Try

    End Function

End Class
