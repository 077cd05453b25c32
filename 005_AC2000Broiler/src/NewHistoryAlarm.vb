' Turns alarm-history blocks received from the controller into rows of an "Alarms" table shown in
' a grid. CopyData unpacks each fixed-size record from conv_buf into a structure, numbers it with
' a running counter and queues it. AddReceivedRecordToDB later dequeues one record at a time,
' formats its time and message, and appends it unless a row with the same day, time and message
' already exists. Message text comes from AlarmLangCollection, so that collection must be set
' before any non-zero alarm code is processed. For display the RecordIndex column is dropped,
' which is why column counts and header lists run one below the stored table.
Imports DalnoMex
Public Class NewHistoryAlarm
    Inherits HistoryBaseClass
#Region " Record Structure "
    ''' <summary>
    ''' One unpacked alarm record: RecordIndex is assigned in CopyData from the running counter, and
    ''' the other fields are read from the buffer.
    ''' </summary>
    Private Structure AlarmsHistoryData
        Dim RecordIndex As Integer
        Dim Code As Byte
        Dim AlarmCode As UInt16
        Dim Day As UInt16
        Dim Time As Int16
    End Structure
#End Region
    ''' <summary>
    ''' Language collection that GetAlaramMessage indexes with keys of the form "Alarm_List_&lt;low
    ''' byte&gt;".
    ''' </summary>
    Dim m_objAlarmLanguage As DalnoMex.MyCol
    ''' <summary>
    ''' Running record number across all blocks; it is reset only here, so the first record ever
    ''' read gets index 1.
    ''' </summary>
    Dim m_intRecordsCounter As Int32
    Public Sub New()
        MyBase.New()
        _ShowColumnsHeader = True
        m_objHistoryRecord = New AlarmsHistoryData
        ' The 4 subtracted matches the Integer RecordIndex, which is never read from the buffer,
        ' and the added 1 matches the extra byte CopyData reads into alarm_code after each record.
        struct_size = (Utilities.sizeof(m_objHistoryRecord) + 1) - 4
        Utilities.DisposeObject(m_objHistoryRecord)
        m_strTableName = "Alarms"
        m_strListDBTableColumnsNames.Clear()
        m_strListDBTableColumnsNames.AddRange(New String() {"RecordIndex", "Num", "GrowthDay", "Time", "Message"})
        Me.CreateHistoryDBTable()
        select_last_row = True
        m_intRecordSize = struct_size
        ' The controller buffer is sized as 99 records of m_intRecordSize bytes.
        m_intControllersHistoryBufferSizeInBytes = 99L * m_intRecordSize
        m_intTableCommandID = Tablesi.History_Alarm
        m_intRecordsCounter = 0
        m_boolUseGraph = False
    End Sub
    Public Overrides Property AlarmLangCollection() As DalnoMex.MyCol
        Get
            Return m_objAlarmLanguage
        End Get
        Set(ByVal value As DalnoMex.MyCol)
            m_objAlarmLanguage = value
        End Set
    End Property
    Protected Overrides Sub AddReceivedRecordToDB()
        ' Takes the oldest queued record that CopyData produced and turns it into at most one new
        ' table row.
        m_objQueueRecord = m_objRecordsQueue.Dequeue()
        m_objTableRecordToAdd = m_dtObjTableDB.NewRow

        m_objTableRecordToAdd("GrowthDay") = m_objQueueRecord.Day
        m_objTableRecordToAdd("RecordIndex") = m_objQueueRecord.RecordIndex
        m_objTableRecordToAdd("Num") = m_objQueueRecord.RecordIndex
        m_objTableRecordToAdd("Message") = GetAlaramMessage(m_objQueueRecord.AlarmCode)
        m_objTableRecordToAdd("Time") = Utilities.FromNumToTime(m_objQueueRecord.Time)
        ' Duplicates are judged on the formatted time and message strings, so two different codes
        ' that format to the same text on the same day and time count as one alarm.
        Dim AlarmExistInTable = AlarmExist(m_objQueueRecord.Day, _
                                           m_objTableRecordToAdd("Time"), m_objTableRecordToAdd("Message"))
      
        If Not AlarmExistInTable Then
            ' Only rows actually added have their RecordIndex remembered in m_intListAddedIndexes.
            m_intListAddedIndexes.Add(Val(m_objTableRecordToAdd("RecordIndex")))
            m_dtObjTableDB.Rows.Add(m_objTableRecordToAdd)
        End If
        Utilities.DisposeObject(m_objQueueRecord)
        Utilities.DisposeObject(m_objTableRecordToAdd)
    End Sub

    ''' <summary>
    ''' The low byte of AlarmCode picks the message template and the high byte fills its '#'
    ''' placeholder. For example, code 773 has low byte 5 and high byte 3, so a template "Fan#fail"
    ''' becomes "Fan3 fail". Code 0 returns "....." without using the collection.
    ''' </summary>
    Private Function GetAlaramMessage(ByVal AlarmCode As Integer) As String
        Dim AlramToShow As Integer
        Dim AlarmMsg As String
        If AlarmCode = 0 Then
            GetAlaramMessage = "....."
            Exit Function
        End If
        ' Str puts a leading space before positive numbers, and Trim removes it so the key reads
        ' "Alarm_List_5" rather than "Alarm_List_ 5".
        GetAlaramMessage = CType(m_objAlarmLanguage("Alarm_List_" + Trim(Str(AlarmCode And 255))), String)
        AlramToShow = InStr(GetAlaramMessage, "#")
        If AlramToShow > 0 Then
            AlarmMsg = Strings.Left(GetAlaramMessage, AlramToShow - 1)
            ' For low byte 113, high bytes 1 to 6 become the letters A to F plus a space. Any
            ' other high byte leaves the template unchanged, '#' included.
            If (AlarmCode And 255) = 113 Then
                Select Case AlarmCode >> 8
                    Case 1
                        GetAlaramMessage = AlarmMsg & "A " & _
                                Strings.Right(GetAlaramMessage, Len(GetAlaramMessage) - AlramToShow)
                    Case 2
                        GetAlaramMessage = AlarmMsg & "B " & _
                                    Strings.Right(GetAlaramMessage, Len(GetAlaramMessage) - AlramToShow)
                    Case 3
                        GetAlaramMessage = AlarmMsg & "C " & _
                                    Strings.Right(GetAlaramMessage, Len(GetAlaramMessage) - AlramToShow)
                    Case 4
                        GetAlaramMessage = AlarmMsg & "D " & _
                                    Strings.Right(GetAlaramMessage, Len(GetAlaramMessage) - AlramToShow)
                    Case 5
                        GetAlaramMessage = AlarmMsg & "E " & _
                                    Strings.Right(GetAlaramMessage, Len(GetAlaramMessage) - AlramToShow)
                    Case 6
                        GetAlaramMessage = AlarmMsg & "F " & _
                                    Strings.Right(GetAlaramMessage, Len(GetAlaramMessage) - AlramToShow)
                End Select
            Else
                ' For low byte 82, only high byte 0 changes the template, and then '#' is replaced
                ' by a space.
                If ((AlarmCode And 255) = 82) Then
                    If (AlarmCode >> 8) = 0 Then
                        GetAlaramMessage = AlarmMsg & " " & _
                                        Strings.Right(GetAlaramMessage, Len(GetAlaramMessage) - AlramToShow)
                    End If
                Else
                    ' All other codes put the high byte's decimal value in place of '#', then a
                    ' space, then the text after '#'.
                    GetAlaramMessage = AlarmMsg & (AlarmCode >> 8).ToString & " " & _
                                    Strings.Right(GetAlaramMessage, Len(GetAlaramMessage) - AlramToShow)
                End If
            End If
        End If

    End Function
    Protected Overrides Sub SetLanguageColumnsNames()
        Dim i As Integer
        m_strListLanguageColumnsNames.Clear()
        m_strKeyListLanguageColumnsNames.Clear()
        ' Stops one short of the stored column count, so headers Col0 to Col3 match the four
        ' displayed columns once RecordIndex is removed.
        For i = 0 To m_strListDBTableColumnsNames.Count - 2
            m_strListLanguageColumnsNames.Add(Language("Ac2_AlarmHistory_Col" & i))
        Next

        m_strKeyListLanguageColumnsNames.Add(m_strTableName, m_strListLanguageColumnsNames)
    End Sub
    Private Function AlarmExist(ByVal AlarmDay As Integer, ByVal AlarmTime As String, ByVal Message As String) As Boolean
        ' A record with growth day 0 is reported as already present, so such records are never
        ' added to the table.
        If AlarmDay = 0 Then
            AlarmExist = True
            Exit Function
        End If
        Dim foundRows() As Data.DataRow
        ' Single quotes in the time and message are doubled so they stay inside the quoted
        ' DataTable filter literals.
        foundRows = m_dtObjTableDB.Select("GrowthDay=" & AlarmDay & _
        "and Time='" & Replace(AlarmTime, "'", "''") & "'" _
                                          & "and Message='" & Replace(Message, "'", "''") & "'")
        If foundRows.Length > 0 Then
            AlarmExist = True
        Else
            AlarmExist = False
        End If
    End Function

    Public Overrides Property CurrentControllerTableIndex() As Int64
        Get
            Return MyBase.CurrentControllerTableIndex
        End Get
        Set(ByVal value As Int64)
            ' The incoming value is ignored; the base index is always set to 99.
            MyBase.CurrentControllerTableIndex = 99
        End Set
    End Property
    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        Dim conv_buf_curr_ind As Integer = 1
        Dim alarm_code As Byte
        Try
            Dim rec_ind As Byte
            ' Each pass unpacks one record of the current block, and the loop counter is a Byte.
            For rec_ind = 0 To m_intNofRecordsInBlock - 1
                m_objHistoryRecord = New AlarmsHistoryData
                ' Fields are converted in the record's byte order: Code, AlarmCode, Day, Time,
                ' then one trailing byte, so reordering these calls changes which bytes land in
                ' which field.
                Utilities.ElementConverter(conv_buf, m_objHistoryRecord.Code, _
                                              data_direction, conv_buf_curr_ind, MyBase.IsBigEndian)
                Utilities.ElementConverter(conv_buf, m_objHistoryRecord.AlarmCode, _
                                          data_direction, conv_buf_curr_ind, MyBase.IsBigEndian)
                Utilities.ElementConverter(conv_buf, m_objHistoryRecord.Day, _
                                          data_direction, conv_buf_curr_ind, MyBase.IsBigEndian)
                Utilities.ElementConverter(conv_buf, m_objHistoryRecord.Time, _
                                          data_direction, conv_buf_curr_ind, MyBase.IsBigEndian)
                ' The trailing byte is read into alarm_code and then discarded; no field stores
                ' it.
                Utilities.ElementConverter(conv_buf, alarm_code, _
                                          data_direction, conv_buf_curr_ind, MyBase.IsBigEndian)
                m_intRecordsCounter += 1
                m_intCurrentPCIndex += m_intRecordSize
                m_intTotalNofRecordsToComplete -= 1
                ' The index is set before enqueueing, so queued records carry rising 1-based
                ' numbers that continue across blocks.
                m_objHistoryRecord.RecordIndex = m_intRecordsCounter
                m_objRecordsQueue.Enqueue(m_objHistoryRecord)
                Utilities.DisposeObject(m_objHistoryRecord)
            Next
        Catch ex As Exception
            Utilities.DisposeObject(m_objHistoryRecord)
            Throw
        End Try


    End Sub
  
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Dim i As Integer
        Try
            dg_display.TheDataGrid.ReadOnly = True
            For i = 0 To m_intTableTotalColumns - 1
                dg_display.TheDataGrid.Columns(i).HeaderText = m_strListLanguageColumnsNames(i)
                dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
            Next
            ' Column 3 of the displayed table is Message (after Num, GrowthDay and Time), so it is
            ' the only column aligned left.
            dg_display.ColumnAlignment(3) = DataGridViewContentAlignment.MiddleLeft
            dg_display.TheDataGrid.ReadOnly = True
        Catch ex As Exception
            Return False

        End Try
        Return True

    End Function
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        Dim objDT = m_dtObjTableDB.Copy
        ' The display receives a copy without RecordIndex, and the stored table keeps that column
        ' for duplicate tracking.
        objDT.Columns.Remove("RecordIndex")
        dg_table.Copy(objDT.Copy)
    End Sub
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalRows = m_dtObjTableDB.Rows.Count
        ' The one subtracted is for the RecordIndex column that
        ' ConvertDataFromStructureToDataTable removes before display.
        m_intTableTotalColumns = m_dtObjTableDB.Columns.Count - 1

    End Sub
End Class
