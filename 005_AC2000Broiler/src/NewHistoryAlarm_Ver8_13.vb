' Builds the same "Alarms" display table as the other alarm-history reader, but for a record
' layout with a 16-bit Code and no trailing byte. CopyData unpacks each record in the order Code,
' Day, Time, AlarmCode, numbers it and queues it. AddReceivedRecordToDB then dequeues records one
' at a time, takes the message from Code, and adds a row only when day, time and message are new.
' The hidden RecordIndex column drives the one-column difference between the stored table and the
' grid.
Imports DalnoMex

Public Class NewHistoryAlarm_Ver8_13
    Inherits HistoryBaseClass

#Region " Record Structure "
    ''' <summary>
    ''' Code is 16-bit in this layout, and it is the field that selects the alarm message.
    ''' </summary>
    Private Structure AlarmsHistoryData
        Dim RecordIndex As Integer
        Dim Code As UInt16
        Dim AlarmCode As UInt16
        Dim Day As UInt16
        Dim Time As Int16
    End Structure
#End Region
    Dim m_objAlarmLanguage As DalnoMex.MyCol
    Dim m_intRecordsCounter As Int32
    Public Sub New()
        MyBase.New()
        _ShowColumnsHeader = True
        m_objHistoryRecord = New AlarmsHistoryData
        ' Only the 4 bytes of the locally assigned RecordIndex are subtracted, because this layout
        ' has no trailing byte.
        struct_size = Utilities.sizeof(m_objHistoryRecord) - 4
        Utilities.DisposeObject(m_objHistoryRecord)
        m_strTableName = "Alarms"
        m_strListDBTableColumnsNames.Clear()
        m_strListDBTableColumnsNames.AddRange(New String() {"RecordIndex", "Num", "GrowthDay", "Time", "Message"})
        Me.CreateHistoryDBTable()
        select_last_row = True
        m_intRecordSize = struct_size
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
        m_objQueueRecord = m_objRecordsQueue.Dequeue()
        m_objTableRecordToAdd = m_dtObjTableDB.NewRow

        m_objTableRecordToAdd("GrowthDay") = m_objQueueRecord.Day
        m_objTableRecordToAdd("RecordIndex") = m_objQueueRecord.RecordIndex
        m_objTableRecordToAdd("Num") = m_objQueueRecord.RecordIndex
        ' The message is built from Code. AlarmCode is read from the buffer but is not used for
        ' the row.
        m_objTableRecordToAdd("Message") = GetAlaramMessage(m_objQueueRecord.Code)
        m_objTableRecordToAdd("Time") = Utilities.FromNumToTime(m_objQueueRecord.Time)
        ' A matching day, time and message, or a growth day of 0, keeps the record out of the
        ' table.
        Dim AlarmExistInTable = AlarmExist(m_objQueueRecord.Day, _
                                           m_objTableRecordToAdd("Time"), m_objTableRecordToAdd("Message"))

        If Not AlarmExistInTable Then
            m_intListAddedIndexes.Add(Val(m_objTableRecordToAdd("RecordIndex")))
            m_dtObjTableDB.Rows.Add(m_objTableRecordToAdd)
        End If
        Utilities.DisposeObject(m_objQueueRecord)
        Utilities.DisposeObject(m_objTableRecordToAdd)
    End Sub

    ''' <summary>
    ''' Same formatting rule as the other reader. For example, Code 625 has low byte 113 and high
    ''' byte 2, so '#' becomes "B ".
    ''' </summary>
    Private Function GetAlaramMessage(ByVal AlarmCode As Integer) As String
        Dim AlramToShow As Integer
        Dim AlarmMsg As String
        If AlarmCode = 0 Then
            GetAlaramMessage = "....."
            Exit Function
        End If
        GetAlaramMessage = CType(m_objAlarmLanguage("Alarm_List_" + Trim(Str(AlarmCode And 255))), String)
        AlramToShow = InStr(GetAlaramMessage, "#")
        If AlramToShow > 0 Then
            AlarmMsg = Strings.Left(GetAlaramMessage, AlramToShow - 1)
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
                If ((AlarmCode And 255) = 82) Then
                    ' A low byte of 82 with a non-zero high byte returns the template text with
                    ' '#' still in it.
                    If (AlarmCode >> 8) = 0 Then
                        GetAlaramMessage = AlarmMsg & " " & _
                                        Strings.Right(GetAlaramMessage, Len(GetAlaramMessage) - AlramToShow)
                    End If
                Else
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
        ' Builds one header fewer than the stored columns, leaving out RecordIndex.
        For i = 0 To m_strListDBTableColumnsNames.Count - 2
            m_strListLanguageColumnsNames.Add(Language("Ac2_AlarmHistory_Col" & i))
        Next

        m_strKeyListLanguageColumnsNames.Add(m_strTableName, m_strListLanguageColumnsNames)
    End Sub
    Private Function AlarmExist(ByVal AlarmDay As Integer, ByVal AlarmTime As String, ByVal Message As String) As Boolean
        ' Growth day 0 is treated as a duplicate, so the row is skipped.
        If AlarmDay = 0 Then
            AlarmExist = True
            Exit Function
        End If
        Dim foundRows() As Data.DataRow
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
            ' Any assignment stores 99 in the base property instead of the given value.
            MyBase.CurrentControllerTableIndex = 99
        End Set
    End Property
    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        Dim conv_buf_curr_ind As Integer = 1
        Dim alarm_code As Byte
     
        Try
            ' The Byte alarm_code serves only as the loop counter over the block's records.
            For alarm_code = 0 To m_intNofRecordsInBlock - 1
                m_objHistoryRecord = New AlarmsHistoryData
                ' Conversion order is Code, Day, Time, AlarmCode, which differs from the field
                ' declaration order, so the calls must follow the buffer layout and not the
                ' structure.
                Utilities.ElementConverter(conv_buf, m_objHistoryRecord.Code, _
                                              data_direction, conv_buf_curr_ind, MyBase.IsBigEndian)
                Utilities.ElementConverter(conv_buf, m_objHistoryRecord.Day, _
                                          data_direction, conv_buf_curr_ind, MyBase.IsBigEndian)
                Utilities.ElementConverter(conv_buf, m_objHistoryRecord.Time, _
                                          data_direction, conv_buf_curr_ind, MyBase.IsBigEndian)
                Utilities.ElementConverter(conv_buf, m_objHistoryRecord.AlarmCode, _
                                         data_direction, conv_buf_curr_ind, MyBase.IsBigEndian)

                m_intRecordsCounter += 1
                m_intCurrentPCIndex += m_intRecordSize
                m_intTotalNofRecordsToComplete -= 1

                ' RecordIndex continues from the previous block because the counter is never reset
                ' after construction.
                m_objHistoryRecord.RecordIndex = m_intRecordsCounter
                m_objRecordsQueue.Enqueue(m_objHistoryRecord)
                Utilities.DisposeObject(m_objHistoryRecord)
            Next
        Catch ex As Exception
            Utilities.DisposeObject(m_objHistoryRecord)
            Throw
        End Try


    End Sub
    ''' <summary>
    ''' Any exception while labelling columns makes the method return False instead of propagating.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Dim i As Integer
        Try
            dg_display.TheDataGrid.ReadOnly = True
            For i = 0 To m_intTableTotalColumns - 1
                dg_display.TheDataGrid.Columns(i).HeaderText = m_strListLanguageColumnsNames(i)
                dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
            Next
            dg_display.ColumnAlignment(3) = DataGridViewContentAlignment.MiddleLeft
            dg_display.TheDataGrid.ReadOnly = True
        Catch ex As Exception
            Return False

        End Try
        Return True

    End Function
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        Dim objDT = m_dtObjTableDB.Copy
        ' Removing RecordIndex leaves Num, GrowthDay, Time and Message, which matches the headers
        ' and the left alignment of column 3.
        objDT.Columns.Remove("RecordIndex")
        dg_table.Copy(objDT.Copy)
    End Sub
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalRows = m_dtObjTableDB.Rows.Count
        ' Columns are counted without RecordIndex so the header loop stays within the four display
        ' headers.
        m_intTableTotalColumns = m_dtObjTableDB.Columns.Count - 1

    End Sub
End Class
