' Builds the alarm history table. The constructor fixes the table name, command ID, column names
' and header keys, then creates the DB table. CopyData walks one block of raw records and fills a
' MessagesHistoryRecordData per record. AddReceivedRecordToDB later turns one queued record into a
' table row. Table_Version picks the width of the time field, both in the record object and in
' CopyData, and PlatinumVersion301AndUp picks how that time is formatted.
Option Explicit On
#Region "Option Area"
#End Region

#Region "Imports Area"

Imports DalnoMex

#End Region

Public Class NewHistoryAlarm
    Inherits SolnoLio.PlatinumHistoryMessages

#Region "Alarms History Definitions"

    Private m_boolPlatinumVersion301AndUp As Boolean

    ''' <summary>
    ''' The property has no declared type, so it is Object. The setter converts with CType, which
    ''' accepts values such as "True" or 1 and throws InvalidCastException for values that cannot
    ''' become a Boolean.
    ''' </summary>
    Public Property PlatinumVersion301AndUp
        Get
            Return m_boolPlatinumVersion301AndUp
        End Get
        Set(value)
            m_boolPlatinumVersion301AndUp = CType(value, Boolean)
        End Set
    End Property

#End Region 'Alarms History Definitions

#Region "New Method"

    Public Sub New()
        MyBase.New(MAX_ALARMS)
        m_strTableName = "Alarms"
        m_intTableCommandID = 87
        ' Clearing first leaves exactly these four names. The row assignments in
        ' AddReceivedRecordToDB use the same names.
        m_strListDBTableColumnsNames.Clear()
        m_strListDBTableColumnsNames.AddRange(
            New String() {"RecordIndex", "Message", "GrowthDay", "Time"})
        CreateHistoryDBTable()
        ' There are only three header keys, because RecordIndex gets no visible header.
        m_strListTableColumnsHeaderKeys.AddRange(New String() {"PP_Massage", "PP_Day", "PP_Time"})
    End Sub

#End Region 'New Method

#Region "Overrides"

    '=====================================
    Protected Overrides Sub AddReceivedRecordToDB()
        m_objQueueRecord = m_objRecordsQueue.Dequeue()
        m_objTableRecordToAdd = m_dtObjTableDB.NewRow
        m_objTableRecordToAdd("GrowthDay") = m_objQueueRecord.ControllerData.Day
        ' The same index is also added to m_intListAddedIndexes, so that list tracks every row
        ' this method adds.
        m_objTableRecordToAdd("RecordIndex") = CType(m_objQueueRecord.RecordIndex, Int64)
        m_intListAddedIndexes.Add(CType(m_objQueueRecord.RecordIndex, Int64))
        ' The message text is looked up from the record's Source using the "Alarm_List_" prefix.
        m_objTableRecordToAdd("Message") = GetAlaramMessage(m_objQueueRecord.ControllerData.Source, "Alarm_List_")
        ' From 3.01 on, Time is treated as a DOS-format value with every date part. Earlier
        ' versions read it as seconds, through Single.
        Select Case m_boolPlatinumVersion301AndUp
            Case True
                m_objTableRecordToAdd("Time") = Utilities.FromDosTimeFormatToTime(
                    CType(m_objQueueRecord.ControllerData.Time, Long), Date_Part.ALL)
            Case Else
                m_objTableRecordToAdd("Time") =
                Utilities.FromNumToTime_sec(CType(m_objQueueRecord.ControllerData.Time, Single))
        End Select
        m_dtObjTableDB.Rows.Add(m_objTableRecordToAdd)
        DisposeObject(m_objQueueRecord)
        DisposeObject(m_objTableRecordToAdd)
    End Sub 'Sub AddReceivedRecordToDB

    Private Function GetControllerAlarmDataObject() As Object
        ' Version 1 uses a Single time field; every other version uses a Short. CopyData reads the
        ' same widths.
        If Table_Version = 1 Then
            Return New AlarmControllerDataSingle
        Else
            Return New AlarmControllerDataShort
        End If
    End Function

    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ControllerData = GetControllerAlarmDataObject()
        ' The byte size is MAX_ALARMS times the record size, so with an 8-byte record it would be
        ' 250 * 8 = 2000. It is set after the base call and the ControllerData assignment.
        m_intControllersHistoryBufferSizeInBytes = CType(MAX_ALARMS*m_intRecordSize, Int32)
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' The indicator is 3 when the offset is zero and 1 otherwise. Every ElementConverterA call
        ' in the block receives the same value.
        Dim intBitNumberIndicator As Int32 = 3
        If m_intOffset <> 0 Then
            intBitNumberIndicator = 1
        End If
        Dim ElmIndex As Byte
        Dim source As Byte,
            ShortTime As Short
        Dim Timestamp As Single
        Try
            ' The loop runs m_intNofRecordsInBlock times, and a count of zero skips it.
            For ElmIndex = 0 To m_intNofRecordsInBlock - 1
                m_objHistoryRecord = New MessagesHistoryRecordData(GetControllerAlarmDataObject)
                ' Both leading byte fields are read into source, but neither is passed to
                ' UpdateData.
                ElementConverterA(conv_buf, source, data_direction, intBitNumberIndicator)
                ElementConverterA(conv_buf, source, data_direction, intBitNumberIndicator)
                ElementConverterA(conv_buf, ShortTime, data_direction, intBitNumberIndicator)
                ' Source comes from the first Short field, and the second Short is stored as
                ' dummy.
                m_objHistoryRecord.UpdateData(MessagesStructMember.Source, ShortTime)
                ElementConverterA(conv_buf, ShortTime, data_direction, intBitNumberIndicator)
                m_objHistoryRecord.UpdateData(MessagesStructMember.dummy, ShortTime)
                If Table_Version = 1 Then
                    ElementConverterA(conv_buf, Timestamp, data_direction, intBitNumberIndicator)
                    m_objHistoryRecord.UpdateData(MessagesStructMember.Time, Timestamp)
                Else
                    ElementConverterA(conv_buf, ShortTime, data_direction, intBitNumberIndicator)
                    m_objHistoryRecord.UpdateData(MessagesStructMember.Time, ShortTime)
                End If
                ' This is called after each record, once all of that record's fields have been
                ' converted.
                Me.AdvancedOffsetsAndGrowthDay()
            Next ElmIndex
        Catch ex As Exception
            ' Only the record being built is disposed, and Throw rethrows the exception with its
            ' stack trace kept.
            DisposeObject(m_objHistoryRecord)
            Throw
        End Try
    End Sub

#End Region 'Overrides

#Region "Controller Data Classes"

    Protected Class AlarmControllerDataSingle
        Inherits MessagesControllerData
        Public dummy As Short
        Public Source As Short
        Public Time As Single
    End Class 'Class AlarmControllerDataSingle

    ''' <summary>
    ''' This class differs from AlarmControllerDataSingle only in the type of Time.
    ''' </summary>
    Protected Class AlarmControllerDataShort
        Inherits MessagesControllerData
        Public dummy As Short
        Public Source As Short
        Public Time As Short
    End Class 'Class AlarmControllerDataShort

#End Region 'Controller Data Classes

#Region "Constants"

    Private Const MAX_ALARMS As Int32 = 250

#End Region 'Constants

End Class 'Class NewHistoryAlarm
