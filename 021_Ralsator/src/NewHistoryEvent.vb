' Builds the event history table in the same way as the alarm table, with command ID 91 and up to
' 999 events. Each record has one fixed layout: a byte Source, an unused byte, a Short dummy and a
' Single time, with no version switch. AddReceivedRecordToDB dequeues one record and adds a row
' whose message is the language text for that event number.
Option Explicit On
#Region "Option Area"
#End Region

#Region "Imports Area"

Imports DalnoMex

#End Region

Public Class NewHistoryEvent
    Inherits SolnoLio.PlatinumHistoryMessages

#Region "Constants"

    Private Const MAX_EVENTS As Int32 = 999

#End Region 'Constants

    Public Sub New()
        MyBase.New(New EventControllerData(), MAX_EVENTS)
        m_intTableCommandID = 91
        m_strTableName = "Table Of Events"
        m_strListTableColumnsHeaderKeys.AddRange({"PP_Massage", "PP_Day", "PP_Time"})
        m_strListDBTableColumnsNames.Clear()
        m_strListDBTableColumnsNames.AddRange(
            New String() {"RecordIndex", "Message", "GrowthDay", "Time"})
        CreateHistoryDBTable()
    End Sub 'New   

    Protected Overrides Sub AddReceivedRecordToDB()
        m_objQueueRecord = m_objRecordsQueue.Dequeue()
        m_objTableRecordToAdd = m_dtObjTableDB.NewRow
        m_objTableRecordToAdd("RecordIndex") = CType(m_objQueueRecord.RecordIndex, Int64)
        m_intListAddedIndexes.Add(CType(m_objQueueRecord.RecordIndex, Int64))
        m_objTableRecordToAdd("GrowthDay") = m_objQueueRecord.ControllerData.Day
        ' For Source 5, Str gives " 5" and Trim removes the leading space, so the key becomes
        ' "PP_H_Event5".
        m_objTableRecordToAdd("Message") = Language("PP_H_Event" & Trim(Str(m_objQueueRecord.ControllerData.Source)))
        ' Time is always formatted as seconds here, unlike the alarm table, which also supports
        ' the DOS format.
        m_objTableRecordToAdd("Time") =
            Utilities.FromNumToTime_sec(CType(m_objQueueRecord.ControllerData.Time, Single))
        m_dtObjTableDB.Rows.Add(m_objTableRecordToAdd)
        DisposeObject(m_objQueueRecord)
        DisposeObject(m_objTableRecordToAdd)

    End Sub 'AddReceivedRecordToDB

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Dim intBitNumberIndicator As Int32 = 3
        If m_intOffset <> 0 Then
            intBitNumberIndicator = 1
        End If
        Dim ElmIndex As Byte
        Dim event_type As Byte
        Dim dummy As Short
        Dim timestamp As Single
        Try
            For ElmIndex = 0 To m_intNofRecordsInBlock - 1

                m_objHistoryRecord = New MessagesHistoryRecordData(New EventControllerData())
                ' The first byte becomes Source. The second byte is read into event_type again but
                ' is not stored.
                ElementConverterA(conv_buf, event_type, data_direction, intBitNumberIndicator)
                m_objHistoryRecord.UpdateData(MessagesStructMember.Source, event_type)
                ElementConverterA(conv_buf, event_type, data_direction, intBitNumberIndicator)
                ElementConverterA(conv_buf, dummy, data_direction, intBitNumberIndicator)
                m_objHistoryRecord.UpdateData(MessagesStructMember.dummy, dummy)
                ' The Single timestamp matches the Single Time field of EventControllerData.
                ElementConverterA(conv_buf, timestamp, data_direction, intBitNumberIndicator)
                m_objHistoryRecord.UpdateData(MessagesStructMember.Time, timestamp)
                Me.AdvancedOffsetsAndGrowthDay()
            Next ElmIndex
        Catch ex As Exception
            ' On failure the partly built record is disposed and the original exception is
            ' rethrown unchanged.
            DisposeObject(m_objHistoryRecord)
            Throw
        End Try
    End Sub

#Region "Controller Data Classes"

    ''' <summary>
    ''' The field order matches the read order in CopyData: Source, dummy, Time.
    ''' </summary>
    Protected Class EventControllerData
        Inherits MessagesControllerData
        Public Source As Byte
        Public dummy As Byte
        Public Time As Single
    End Class

#End Region 'Controller Data Classes
End Class 'Class NewHistoryEvent
