' Reads alarm history records from a controller data block into a queue, turns each one into a row
' of the Alarms table, and shows that table in a read-only grid. CopyData unpacks each record's
' fields from the conversion buffer into AlarmsHistoryData and enqueues it. AddReceivedRecordToDB
' then takes one record per call and adds a row holding its index, message, growth day and time.
' Messages come from the alarm language collection when the table is named Alarms and from event
' language keys otherwise, so a subclass that renames the table reuses this path for events.
#Region " Imports "
Imports DalnoMex
Imports DalnoMex.Utilities
#End Region

Public Class HistoryAlarms
    Inherits cPlatinumProHistoryTable
#Region "Data Structures"

    ''' <summary>
    ''' The fields are read from the buffer in this declared order, and Time is passed to
    ''' FromDosTimeFormatToTime when the row is built.
    ''' </summary>
    Private Structure AlarmsHistoryData 'SetCriticalAlarmState' and 'AlarmEvent' related struct
        Dim GrowthDay As Short
        Dim RecordIndex As UShort
        Dim Source As UShort
        Dim State As UShort
        Dim Time As UInteger
    End Structure
#End Region

#Region " Declarations "
    Private m_objAlarmLanguage As MyCol
#End Region

#Region " Constructor "

    Public Sub New()
        MyBase.New()
        _ShowColumnsHeader = True
        ' A temporary record is built only so struct_size can be measured, and it is released at
        ' the end of the constructor.
        m_objHistoryRecord = New AlarmsHistoryData 'SetCriticalAlarmState' and 'AlarmEvent' related struct
        struct_size = sizeof(m_objHistoryRecord)
        m_strTableName = "Alarms"

        m_strListDBTableColumnsNames.Clear()
        ' These names must match the Item keys used in AddReceivedRecordToDB and the Col_Num order
        ' used by the grid.
        m_strListDBTableColumnsNames.AddRange({"RecordIndex", "Message", "GrowthDay", "Time"})

        CreateHistoryDBTable()

        select_last_row = True
        m_intRecordSize = struct_size
        m_intTableCommandID = 87 '87 for alarms, 91 for events
        m_boolUseGraph = False
        DisposeObject(m_objHistoryRecord)

    End Sub

#End Region

#Region " Properties "

    Public Overrides Property AlarmLangCollection As MyCol
        Get
            Return m_objAlarmLanguage
        End Get
        Set(value As MyCol)
            m_objAlarmLanguage = value
        End Set
    End Property
    Public Overrides Property PCTableIndex As Long
        Get
            Return m_intCurrentPCIndex
        End Get
        Set(value As Long)
            m_intCurrentPCIndex = value
        End Set
    End Property

#End Region

#Region " Methods "

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Dim ArrIndex As Integer = 0
        Dim i As Integer
        ' Each pass reads one record, and ArrIndex carries over between passes, so the fields of
        ' record i start right after those of record i-1.
        For i = 0 To (m_intNofRecordsInBlock - 1) Step 1
            m_objHistoryRecord = New AlarmsHistoryData 'SetCriticalAlarmState' and 'AlarmEvent' related struct
            ElementConverterA(conv_buf, m_objHistoryRecord.GrowthDay, data_direction, ArrIndex)
            ElementConverterA(conv_buf, m_objHistoryRecord.RecordIndex, data_direction, ArrIndex)
            ElementConverterA(conv_buf, m_objHistoryRecord.Source, data_direction, ArrIndex)
            ElementConverterA(conv_buf, m_objHistoryRecord.State, data_direction, ArrIndex)
            ElementConverterA(conv_buf, m_objHistoryRecord.Time, data_direction, ArrIndex)
            ' After the loop this holds the RecordIndex of the last record in the block.
            m_intCurrentPCIndex = m_objHistoryRecord.RecordIndex
            m_objRecordsQueue.Enqueue(m_objHistoryRecord)
            DisposeObject(m_objHistoryRecord)
        Next i
    End Sub
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Dim i As Integer
        For i = 0 To m_intTableTotalColumns - 1 Step 1
            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
            dg_display.TheDataGrid.Columns(i).HeaderText = m_strListLanguageColumnsNames(i)
        Next i
        dg_display.TheDataGrid.ReadOnly = True
        ' This runs after the loop, so the Message column is left-aligned while every other column
        ' stays centered.
        dg_display.ColumnAlignment(Col_Num.Message) = DataGridViewContentAlignment.MiddleLeft
        Return True
    End Function

    ' The grid's columns, in the order of the DB table's columns.
    Private Enum Col_Num
        RecordIndex
        Message
        GrowthDay
        Time
    End Enum

    Protected Overrides Sub SetLanguageColumns()
        'Language
        m_strListLanguageColumnsNames.Clear()
        m_strKeyListLanguageColumnsNames.Clear()

        ' This empty header is for the RecordIndex column, and the entries follow the Col_Num
        ' order.
        m_strListLanguageColumnsNames.Add("")
        m_strListLanguageColumnsNames.Add(CStr(Language("PP_Massage")))
        m_strListLanguageColumnsNames.Add(CStr(Language("PP_Day")))
        m_strListLanguageColumnsNames.Add(CStr(Language("PP_Time")))
        m_strKeyListLanguageColumnsNames.Add(m_strTableName, m_strListLanguageColumnsNames)
    End Sub
    Protected Overrides Sub AddReceivedRecordToDB()
        Dim dbTable As DataTable = m_dtObjTableDB.Copy
        Dim ControllerMemoryVersion As UShort

        ' Each call moves one record from the queue to the table, and an empty queue or a Nothing
        ' entry adds no row.
        If (m_objRecordsQueue.Count = 0) Then Exit Sub
        m_objQueueRecord = m_objRecordsQueue.Dequeue
        If m_objQueueRecord Is Nothing Then Exit Sub

        m_objTableRecordToAdd = m_dtObjTableDB.NewRow
        m_objTableRecordToAdd.Item("GrowthDay") = m_objQueueRecord.GrowthDay
        m_objTableRecordToAdd.Item("RecordIndex") = m_objQueueRecord.RecordIndex
        m_intListAddedIndexes.Add(Val(m_objTableRecordToAdd.Item("RecordIndex")))
        ' HistoryEvents changes m_strTableName, so only this class takes the alarm branch.
        If (m_strTableName = "Alarms") Then
            m_objTableRecordToAdd.Item("Message") = GetAlaramMessage(m_objQueueRecord.Source)
        Else
            ' From MemoryVersion 24 on, a Source low byte from &H4B to &H4F selects a load-table
            ' key built from the high byte, so Source &H034C gives suffix 3. Other values use the
            ' full Source number with the PP_H_EventNew prefix.
            If (MemoryVersion >= 24) Then
                ControllerMemoryVersion = (m_objQueueRecord.Source >> 0) And &HFF
                Select Case ControllerMemoryVersion
                    Case &H4B To &H4F
                        m_objTableRecordToAdd.Item("Message") = Language("EvebtsLoadTableMessage" & Trim(((m_objQueueRecord.Source >> 8) And &HFF)))
                    Case Else
                        m_objTableRecordToAdd.Item("Message") = Language("PP_H_EventNew" & Trim(Str(m_objQueueRecord.Source)))
                End Select
            Else
                m_objTableRecordToAdd.Item("Message") = Language("PP_H_Event" & Trim(Str(m_objQueueRecord.Source)))
            End If
        End If
        m_objTableRecordToAdd.Item("Time") = FromDosTimeFormatToTime(m_objQueueRecord.Time, Date_Part.DateAndTime)

        m_dtObjTableDB.Rows.Add(m_objTableRecordToAdd)
        DisposeObject(m_objQueueRecord)
        DisposeObject(m_objTableRecordToAdd)
    End Sub
    ''' <summary>
    ''' The low byte of the code picks the language entry, and the high part replaces a '#'
    ''' placeholder. For example, 773 looks up Alarm_List_5 and turns "Probe # fault" into "Probe 3
    ''' fault". A code of 5 just drops the '#', and a code of 0 gives "....." with no lookup.
    ''' </summary>
    Private Function GetAlaramMessage(ByVal AlarmCode As Integer) As String
        Dim message As String
        Dim tmp As String
        If AlarmCode = 0 Then
            message = "....."
        Else
            message = m_objAlarmLanguage("Alarm_List_" & Trim(Str(AlarmCode And 255)))
        End If
        Dim index As Integer = InStr(message, "#")
        If index > 0 Then
            tmp = Left(message, index - 1)
            If Fix((AlarmCode / 256)) <> 0 Then tmp = tmp & Fix((AlarmCode / 256))
            tmp = tmp & Right(message, Len(message) - index)
            message = tmp
        End If
        GetAlaramMessage = message
    End Function
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        ' The grid table is given a copy of m_dtObjTableDB, not the table itself.
        dg_table.Copy(m_dtObjTableDB.Copy)
    End Sub
    Public Overrides Sub SetRowsAndColsNum()
        ' PrepareGridForDisplay loops over m_intTableTotalColumns, so it relies on this count.
        m_intTableTotalRows = m_dtObjTableDB.Rows.Count
        m_intTableTotalColumns = m_dtObjTableDB.Columns.Count
    End Sub

#End Region
End Class
