' Turns blocks of controller history into DataTable rows for an alarm log and an event log, and
' defines a structure that scales values for a history view. In each log class, InitializeTable
' builds the table from a column-name list that matches the keys AddReceivedRecordToDB writes.
' CopyData walks m_intNofRecordsInBlock records in conv_buf, building one
' MessagesHistoryRecordData per record through UpdateData calls. AddReceivedRecordToDB later takes
' one record from m_objRecordsQueue, turns it into a row and disposes both. The m_ fields come
' from the base class, which each constructor seeds with a controller-data object and a record
' limit.
Imports SolnoLio
Imports DalnoMex
Public Class NewHistoryAlarm
    Inherits SolnoLio.PlatinumHistoryMessages

    ''' <summary>
    ''' Record limit handed to the base constructor; the event log passes 999 instead.
    ''' </summary>
    Private Const MAX_ALARMS As Integer = 250

    ''' <summary>
    ''' Controller fields of one alarm record. CopyData fills them through UpdateData in its own
    ''' read order, not in this declaration order, and Day is not declared here.
    ''' </summary>
    Protected Class AlarmControllerData
        Inherits SolnoLio.PlatinumHistoryMessages.MessagesControllerData

        Public Source As Short
        Public Status As Byte
        Public dummy As Byte
        Public DayOff As Short
        Public TimeOff As Single
        Public Time As Single
    End Class

    Public Sub New()
        ' The base gets one fresh AlarmControllerData here; CopyData creates another for each
        ' record it reads.
        MyBase.New(New NewHistoryAlarm.AlarmControllerData, MAX_ALARMS)
        ' Each log class sets its own command ID; the event log uses 92.
        m_intTableCommandID = 88
        m_strListTableColumnsHeaderKeys.AddRange(New String() {"AlarmHistoryColumnsHeader1", _
                                                               "AlarmHistoryColumnsHeader2", _
                                                               "AlarmHistoryColumnsHeader3", _
                                                               "AlarmHistoryColumnsHeader4", _
                                                               "AlarmHistoryColumnsHeader5"})
    End Sub

    ''' <summary>
    ''' Removes exactly one queued record per call and appends it to m_dtObjTableDB as a new row.
    ''' </summary>
    Protected Overrides Sub AddReceivedRecordToDB()
        m_objQueueRecord = m_objRecordsQueue.Dequeue()
        m_objTableRecordToAdd = m_dtObjTableDB.NewRow()
        m_objTableRecordToAdd.Item("RecordIndex") = m_objQueueRecord.RecordIndex
        ' The index is stored whether or not the table name matches, so a table not named Alarms
        ' still gets a row holding only RecordIndex.
        m_intListAddedIndexes.Add(m_objQueueRecord.RecordIndex)

        If m_strTableName = "Alarms" Then
            With m_objQueueRecord
                m_objTableRecordToAdd.Item("Message") = GetAlaramMessage(.controllerdata.Source, "Alarm_List_")
                m_objTableRecordToAdd.Item("AlarmOnDay") = .controllerdata.Day
                m_objTableRecordToAdd.Item("AlarmOnTime") = FromNumToTime_sec(.controllerdata.Time)
                ' Alarm_OFF_Time:
                m_objTableRecordToAdd.Item("AlarmOffDay") = IIf(.controllerdata.DayOff = 0, "---", .controllerdata.DayOff)
                ' A DayOff of 0 shows as "---" in AlarmOffDay above, and a TimeOff of -1 does so
                ' here. Because IIf evaluates both arguments, FromNumToTime_sec still runs on -1,
                ' and its result is discarded.
                m_objTableRecordToAdd.Item("AlarmOffTime") = IIf(.controllerdata.TimeOff = -1, "---", FromNumToTime_sec(.controllerdata.TimeOff))
            End With
        End If
        m_dtObjTableDB.Rows.Add(m_objTableRecordToAdd)
        ' Both references are released only after the row is in the table.
        Utilities.DisposeObject(m_objQueueRecord)
        Utilities.DisposeObject(m_objTableRecordToAdd)
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' These names must match the Item keys written in AddReceivedRecordToDB. They are added
        ' after the base initialization and before CreateHistoryDBTable runs.
        m_strListDBTableColumnsNames.AddRange(New String() {"RecordIndex", _
                                                            "Message", _
                                                            "AlarmOnDay", _
                                                            "AlarmOnTime", _
                                                            "AlarmOffDay", _
                                                            "AlarmOffTime"})
        CreateHistoryDBTable()
        m_dtObjTableDB.TableName = m_strTableName

        SetLanguageColumnsNames()
    End Sub

    ''' <summary>
    ''' Each record is read as a byte, a byte, then Source, Day and DayOff as shorts, then Time and
    ''' TimeOff as singles. Changing the call order changes which buffer element lands in which
    ''' field.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Dim nof_bytes As Integer = 3
        Dim i As Byte
        Dim data_byte As Byte
        Dim readed_data As Single
        Dim data_short As Short
        ' nof_bytes is passed to every ElementConverterA call in this block, and it is 3 only when
        ' m_intOffset is 0.
        If m_intOffset <> 0 Then nof_bytes = 1
        Try
            For i = 0 To m_intNofRecordsInBlock - 1 Step 1         'Read the rest samples
                m_objHistoryRecord = New MessagesHistoryRecordData(New NewHistoryAlarm.AlarmControllerData)
                ElementConverterA(conv_buf, data_byte, data_direction, nof_bytes)
                ' The two leading bytes are converted into data_byte but never passed to
                ' UpdateData.
                ElementConverterA(conv_buf, data_byte, data_direction, nof_bytes)
                ElementConverterA(conv_buf, data_short, data_direction, nof_bytes)
                m_objHistoryRecord.UpdateData(MessagesStructMember.CONTROLLER_SOURCE, data_short)
                ElementConverterA(conv_buf, data_short, data_direction, nof_bytes)
                m_objHistoryRecord.UpdateData(MessagesStructMember.CONTROLLER_DAY, data_short)
                ElementConverterA(conv_buf, data_short, data_direction, nof_bytes)
                m_objHistoryRecord.UpdateData(MessagesStructMember.CONTROLLER_DAY_OFF, data_short)
                ElementConverterA(conv_buf, readed_data, data_direction, nof_bytes)
                m_objHistoryRecord.UpdateData(MessagesStructMember.CONTROLLER_TIME, readed_data)
                ElementConverterA(conv_buf, readed_data, data_direction, nof_bytes)
                m_objHistoryRecord.UpdateData(MessagesStructMember.CONTROLLER_TIME_OFF, readed_data)
                ' Called once after each record's elements, before the next record starts.
                AdvancedOffsetsAndGrowthDay()
            Next
        Catch ex As Exception
            ' Only the record being built is disposed, and the exception is then rethrown to the
            ' caller.
            Utilities.DisposeObject(m_objHistoryRecord)
            Throw
        End Try
    End Sub
End Class

Public Class NewHistoryEvent
    Inherits SolnoLio.PlatinumHistoryMessages

    Private Const MAX_EVENTS As Integer = 999

    Protected Class EventControllerData
        Inherits SolnoLio.PlatinumHistoryMessages.MessagesControllerData

        ''' <summary>
        ''' Source and Number are single bytes here, unlike the short alarm Source, and both are
        ''' passed to GetEventMessage.
        ''' </summary>
        Public Source As Byte
        Public Number As Byte
        Public Time As Single
    End Class

    Public Sub New()
        MyBase.New(New NewHistoryEvent.EventControllerData, MAX_EVENTS)
        m_intTableCommandID = 92

        m_strListTableColumnsHeaderKeys.AddRange(New String() {"EventsHistoryColumnsHeader0", _
                                                               "EventsHistoryColumnsHeader1", _
                                                               "EventsHistoryColumnsHeader2"})
    End Sub

    ''' <summary>
    ''' Unlike the alarm log, rows get Day, Message and Time whatever the table name is.
    ''' </summary>
    Protected Overrides Sub AddReceivedRecordToDB()
        m_objQueueRecord = m_objRecordsQueue.Dequeue()
        m_objTableRecordToAdd = m_dtObjTableDB.NewRow()
        m_objTableRecordToAdd.Item("RecordIndex") = m_objQueueRecord.RecordIndex
        m_intListAddedIndexes.Add(m_objQueueRecord.RecordIndex)

        m_objTableRecordToAdd.Item("Day") = m_objQueueRecord.controllerdata.Day
        With m_objQueueRecord
            m_objTableRecordToAdd.Item("Message") = GetEventMessage(.controllerdata.Source, .controllerdata.Number, "PPE_Event_list")
            m_objTableRecordToAdd.Item("Time") = FromNumToTime_sec(.controllerdata.Time)
        End With
        m_dtObjTableDB.Rows.Add(m_objTableRecordToAdd)
        Utilities.DisposeObject(m_objQueueRecord)
        Utilities.DisposeObject(m_objTableRecordToAdd)
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' These names must match the Item keys written in AddReceivedRecordToDB.
        m_strListDBTableColumnsNames.AddRange(New String() {"RecordIndex", _
                                                            "Message", _
                                                            "Day", _
                                                            "Time"})
        CreateHistoryDBTable()
        m_dtObjTableDB.TableName = m_strTableName

        SetLanguageColumnsNames()
    End Sub

    ''' <summary>
    ''' Each record is read as a Source byte, a Number byte, a Day short and a Time single, with the
    ''' same nof_bytes rule as the alarm log.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Dim nof_bytes As Integer = 3
        Dim i As Byte
        Dim data_byte As Byte
        Dim readed_data As Single
        Dim data_short As Short
        If m_intOffset <> 0 Then nof_bytes = 1

        Try
            For i = 0 To m_intNofRecordsInBlock - 1 Step 1         'Read the rest samples
                m_objHistoryRecord = New MessagesHistoryRecordData(New NewHistoryEvent.EventControllerData)
                ElementConverterA(conv_buf, data_byte, data_direction, nof_bytes)
                m_objHistoryRecord.UpdateData(MessagesStructMember.CONTROLLER_SOURCE, data_byte)
                ElementConverterA(conv_buf, data_byte, data_direction, nof_bytes)
                m_objHistoryRecord.UpdateData(MessagesStructMember.CONTROLLER_NUMBER, data_byte)
                ElementConverterA(conv_buf, data_short, data_direction, nof_bytes)
                m_objHistoryRecord.UpdateData(MessagesStructMember.CONTROLLER_DAY, data_short)
                ElementConverterA(conv_buf, readed_data, data_direction, nof_bytes)
                m_objHistoryRecord.UpdateData(MessagesStructMember.CONTROLLER_TIME, readed_data)
                AdvancedOffsetsAndGrowthDay()
            Next
        Catch ex As Exception
            Utilities.DisposeObject(m_objHistoryRecord)
            Throw
        End Try
    End Sub
End Class

''' <summary>
''' Describes one selectable history view item and scales the raw values assigned to Value. Because
''' this is a Structure, calling SetDivider or SetConvertor on a copy, such as one read from a list,
''' does not change the stored item.
''' </summary>
Public Structure HistoryViewItemsDefinition_Struct
    Public ItemSelected As DalnoMex.YES_NO
    Public ItemType As HISTORY_VIEW_ITEMS
    Public ItemName As String
    Public ItemLanguageName As String
    Public ItemTypeGroup As HISTORY_VIEW_ITEMS_GROUP
    Private Divider As Object
    Private Convertor As ValueConvertor
    Private itemValue As Object
    Private NAValue As Integer

    Public Sub SetConvertor(ByVal PointerToConvertor As ValueConvertor)
        Convertor = PointerToConvertor
    End Sub

    ''' <summary>
    ''' Must run after ItemTypeGroup is set and before Value is assigned, because the setter divides
    ''' by Divider and compares against NAValue. The Else branch sets only Divider and leaves
    ''' NAValue as it was.
    ''' </summary>
    Public Sub SetDivider()
        Select Case ItemTypeGroup
            Case HISTORY_VIEW_ITEMS_GROUP.TEMPERATURE
                ' Temperature is scaled by ten: a raw 235 becomes 23.5, and a raw 1000 stores
                ' "---".
                Divider = 10.0
                NAValue = 1000
            Case HISTORY_VIEW_ITEMS_GROUP.HUMIDITY
                Divider = 10.0
                NAValue = -10
            Case HISTORY_VIEW_ITEMS_GROUP.WATER, _
                 HISTORY_VIEW_ITEMS_GROUP.FEED
                Divider = 1
                NAValue = -1
            Case HISTORY_VIEW_ITEMS_GROUP.WIND_SPEED
                Divider = 1
                NAValue = -10
            Case HISTORY_VIEW_ITEMS_GROUP.CO2
                Divider = 1
                NAValue = -10
            Case Else
                Divider = 1
        End Select
    End Sub
    Public Property Value() As Object
        Get
            Return itemValue
        End Get
        Set(ByVal value As Object)
            ' The no-reading test uses the raw value before division, and HISTORY_TIME items skip
            ' it. So a raw humidity of -10 stores "---", while any other value is divided.
            If value = NAValue And ItemType <> HISTORY_VIEW_ITEMS.HISTORY_TIME Then
                itemValue = "---"
            Else
                If Convertor Is Nothing Then
                    itemValue = value / Divider
                Else
                    ' With a convertor set, it receives the divided value and its result is
                    ' stored. For example, a humidity of 655 becomes 65.5 before conversion.
                    itemValue = Convertor(value / Divider)
                End If
            End If
        End Set
    End Property
End Structure
