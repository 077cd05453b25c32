' Decodes alarm history records from the conversion buffer and turns them into DataTable rows
' holding the index, message text, growth day and time. CopyData only decodes records and puts
' them on m_objRecordsQueue. AddReceivedRecordToDB takes one record off that queue per call, so a
' row exists only after that method has run for it. The table name chooses where the message comes
' from: "Alarms" reads the alarm language collection, and any other name reads event keys from the
' general language. SetRowsAndColsNum records the table's row and column counts, and
' PrepareGridForDisplay uses the column count to label and align the grid.
Imports DalnoMex
Imports DalnoMex.Utilities
Imports SolnoLio
Imports System.Windows.Forms

Public Class HistoryAlarms
    Inherits cHistoryTable

    ''' <summary>
    ''' The fields are listed in the same order that CopyData reads them from the buffer.
    ''' </summary>
    Private Structure AlarmsHistoryData
        Public GrowthDay As Int16
        Public RecordIndex As UInt16
        Public Source As UInt16
        Public State As UInt16
        Public Time As UInt32
    End Structure

    ''' <summary>
    ''' This must be set through AlarmLangCollection before any alarm row with a non-zero code is
    ''' built, because GetAlaramMessage indexes it.
    ''' </summary>
    Private m_objAlarmLanguage As MyCol

    Public Sub New()
        MyBase.New()

        Me._ShowColumnsHeader = True

        Me.m_objHistoryRecord = New AlarmsHistoryData
        Me.struct_size = SizeOf(Me.m_objHistoryRecord)
        DisposeObject(Me.m_objHistoryRecord)

        Me.m_strTableName = "Alarms"

        ' The list is cleared first so it holds exactly these four names. Their order fixes the
        ' grid column indexes, which puts Message at index 1.
        Me.m_strListDBTableColumnsNames.Clear()

        Me.m_strListDBTableColumnsNames.AddRange(New String() {"RecordIndex", "Message", "GrowthDay", _
            "Time"})

        ' The table is created with the name "Alarms". A derived class that renames the table must
        ' also update the DataTable's name.
        Me.CreateHistoryDBTable()

        Me.select_last_row = True

        Me.m_intRecordSize = Me.struct_size

        Me.m_intTableCommandID = &H57S
        Me.m_boolUseGraph = False
    End Sub

    Public Overrides Property AlarmLangCollection() As DalnoMex.MyCol
        Get
            Return Me.m_objAlarmLanguage
        End Get
        Set(ByVal Value As MyCol)
            Me.m_objAlarmLanguage = Value
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes the same index that CopyData sets to the last decoded RecordIndex.
    ''' </summary>
    Public Overrides Property PCTableIndex() As Long
        Get
            Return Me.m_intCurrentPCIndex
        End Get

        Set(ByVal Value As Long)
            Me.m_intCurrentPCIndex = Value
        End Set
    End Property

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Dim buff_index As Integer = 0
        For index = 0 To Me.m_intNofRecordsInBlock - 1

            Me.m_objHistoryRecord = New AlarmsHistoryData

            ElementConverterA(conv_buf, Me.m_objHistoryRecord.GrowthDay, data_direction, buff_index)
            ElementConverterA(conv_buf, Me.m_objHistoryRecord.RecordIndex, data_direction, buff_index)

            ElementConverterA(conv_buf, Me.m_objHistoryRecord.Source, data_direction, buff_index)
            ElementConverterA(conv_buf, Me.m_objHistoryRecord.State, data_direction, buff_index)
            ElementConverterA(conv_buf, Me.m_objHistoryRecord.Time, data_direction, buff_index)

            ' After the loop this holds the RecordIndex of the block's last record.
            Me.m_intCurrentPCIndex = Me.m_objHistoryRecord.RecordIndex

            ' Records are queued here rather than added to the table. Rows are created only later,
            ' one per AddReceivedRecordToDB call.
            Me.m_objRecordsQueue.Enqueue(Me.m_objHistoryRecord)

            DisposeObject(Me.m_objHistoryRecord)
        Next
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) _
            As Boolean
        Dim index As Integer

        ' m_intTableTotalColumns is set by SetRowsAndColsNum, so that must run first. There are
        ' four header names, matching the four table columns.
        For index = 0 To Me.m_intTableTotalColumns - 1
            dg_display.ColumnAlignment(index) = DataGridViewContentAlignment.MiddleCenter
            dg_display.TheDataGrid.Columns(index).HeaderText = _
                Me.m_strListLanguageColumnsNames(index)
        Next

        dg_display.TheDataGrid.ReadOnly = True

        ' This runs after the loop, so it overrides the centred alignment for the Message column
        ' only.
        dg_display.ColumnAlignment(1%) = DataGridViewContentAlignment.MiddleLeft

        Return True
    End Function

    Protected Overrides Sub SetLanguageColumns()
        Me.m_strListLanguageColumnsNames.Clear()
        Me.m_strKeyListLanguageColumnsNames.Clear()

        ' The RecordIndex column gets an empty header.
        Me.m_strListLanguageColumnsNames.Add("")
        Me.m_strListLanguageColumnsNames.Add(Me.Language("PP_Massage"))
        Me.m_strListLanguageColumnsNames.Add(Me.Language("PP_Day"))
        Me.m_strListLanguageColumnsNames.Add(Me.Language("PP_Time"))

        Me.m_strKeyListLanguageColumnsNames.Add(Me.m_strTableName, _
            Me.m_strListLanguageColumnsNames)

    End Sub

    Protected Overrides Sub AddReceivedRecordToDB()

        ' An empty queue adds nothing. Each call handles at most one queued record.
        If Me.m_objRecordsQueue.Count = 0 Then Exit Sub

        Me.m_objQueueRecord = Me.m_objRecordsQueue.Dequeue

        If Me.m_objQueueRecord Is Nothing Then Exit Sub

        Me.m_objTableRecordToAdd = Me.m_dtObjTableDB.NewRow
        Me.m_objTableRecordToAdd("GrowthDay") = Me.m_objQueueRecord.GrowthDay
        Me.m_objTableRecordToAdd("RecordIndex") = Me.m_objQueueRecord.RecordIndex

        Me.m_intListAddedIndexes.Add(Val(Me.m_objTableRecordToAdd("RecordIndex")))

        ' Only the "Alarms" table uses alarm codes. Any other table name builds an event key from
        ' Source instead.
        If Me.m_strTableName = "Alarms" Then
            Me.m_objTableRecordToAdd("Message") = Me.GetAlaramMessage(Me.m_objQueueRecord.Source)
        Else
            Me.m_objTableRecordToAdd("Message") = _
                Me.Language("PP_H_Event" & Trim(Str(Me.m_objQueueRecord.Source)))
        End If

        ' The packed DOS-format time value is converted to a time before the row is added.
        Me.m_objTableRecordToAdd("Time") = FromDosTimeFormatToTime(Me.m_objQueueRecord.Time)
        Me.m_dtObjTableDB.Rows.Add(Me.m_objTableRecordToAdd)
        DisposeObject(Me.m_objQueueRecord)
        DisposeObject(Me.m_objTableRecordToAdd)
    End Sub

    ''' <summary>
    ''' The low byte of AlarmCode selects the message text, and the high byte is a number inserted
    ''' where the text has a '#'. For example, code 515 has low byte 3, which gives the key
    ''' Alarm_List_3. If that text is "Fan # fail", Fix(515/256) = 2, and the result is "Fan 2
    ''' fail".
    ''' </summary>
    Private Function GetAlaramMessage(ByVal AlarmCode As Integer) As String
        Dim final_string As String
        Dim x_pos As Integer

        ' Code 0 returns "....." without any lookup. That text has no '#', so the substitution
        ' below leaves it unchanged.
        If AlarmCode = 0% Then
            final_string = "....."
        Else
            final_string = Me.m_objAlarmLanguage("Alarm_List_" & Trim(Str(AlarmCode And &HFFS)))
        End If


        x_pos = InStr(final_string, "#")
        If x_pos > 0 Then
            GetAlaramMessage = Left(final_string, x_pos - 1)
            ' When the high byte is 0, nothing is inserted, and the '#' is simply removed from the
            ' text.
            If Not (Fix(AlarmCode / 256) = 0) Then GetAlaramMessage = GetAlaramMessage & Fix(AlarmCode / 256)
            GetAlaramMessage = GetAlaramMessage & Right(final_string, Len(final_string) - x_pos)

            final_string = GetAlaramMessage
        End If

        Return final_string
    End Function

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        ' The grid table receives a copy, so later rows added to m_dtObjTableDB do not show until
        ' this runs again.
        dg_table.Copy(Me.m_dtObjTableDB.Copy)
    End Sub

    Public Overrides Sub SetRowsAndColsNum()
        Me.m_intTableTotalRows = Me.m_dtObjTableDB.Rows.Count
        Me.m_intTableTotalColumns = Me.m_dtObjTableDB.Columns.Count
    End Sub
End Class
