' Turns blocks of alarm-history records from the controller into table rows of message, time and
' date. CopyData reads each record's index, source code and clock from conv_buf into a
' Message_Struct and queues it. AddReceivedRecordToDB later takes one queued record per call,
' builds the alarm text with GetAlaramMessage from the collection in AlarmLangCollection, and
' splits the clock into time and date. The constructor fixes the column list before it creates the
' table, and SetLanguageColumns gives each column a header name for PrepareGridForDisplay.
Imports DalnoMex.Utilities
Imports DalnoMex
Imports ZalviNo
Imports SolnoLio

Public Class HistoryAlarms
    Inherits cHistoryTable

    Protected m_intOffset As Integer
    Protected m_objLanguage As MyCol

    ''' <summary>
    ''' Language collection that GetAlaramMessage looks alarm texts up in; it must be set before
    ''' records are added, since every non-zero code is looked up in it.
    ''' </summary>
    Public Overrides Property AlarmLangCollection As MyCol
        Get
            Return m_objLanguage
        End Get
        Set(value As MyCol)
            m_objLanguage = value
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

    Public Sub New()
        _ShowColumnsHeader = True
        'calculate record struct size
        m_objHistoryRecord = New Message_Struct()
        ' The record size comes from a throwaway instance and is kept in m_intRecordSize below.
        struct_size = sizeof(m_objHistoryRecord)
        DisposeObject(m_objHistoryRecord)

        ' The column list is edited before CreateHistoryDBTable, so the table is built with
        ' Message, Time and Date in place of GrowthDay.
        m_strListDBTableColumnsNames.Remove("GrowthDay")
        m_strListDBTableColumnsNames.AddRange(New String() {"Message", "Time", "Date"})

        m_strTableName = "Alarms"
        CreateHistoryDBTable()
        select_last_row = True
        m_intRecordSize = struct_size
        m_intTableCommandID = 28
    End Sub

    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

    End Sub

    Public Overrides Sub CopyData(data_direction As DataDirection)
        Dim Conv_Offset As Short = 0

        Try
            For i As Short = 0 To m_intNofRecordsInBlock - 1
                m_objHistoryRecord = New Message_Struct()

                ' The three fields are converted in this order through the shared Conv_Offset, so
                ' the order must match the record layout in the block.
                ElementConverter(conv_buf, m_objHistoryRecord.RecordIndex, data_direction, Conv_Offset, IsBigEndian)
                ElementConverter(conv_buf, m_objHistoryRecord.SourceCode, data_direction, Conv_Offset, IsBigEndian)
                ElementConverter(conv_buf, m_objHistoryRecord.Clock, data_direction, Conv_Offset, IsBigEndian)

                ' After the loop this holds the index of the block's last record.
                m_intCurrentPCIndex = m_objHistoryRecord.RecordIndex
                m_objRecordsQueue.Enqueue(m_objHistoryRecord)

                DisposeObject(m_objHistoryRecord)
            Next
        Catch ex As Exception
            DisposeObject(m_objHistoryRecord)
            Throw
        Finally

        End Try 'try catch
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        For col As Integer = 0 To m_intTableTotalColumns - 1
            ' Header names start at the second language entry, so grid columns 0 to 2 take names 1
            ' to 3; the loop runs over m_intTableTotalColumns, which SetRowsAndColsNum sets to 3.
            dg_display.TheDataGrid.Columns(col).HeaderText = m_strListLanguageColumnsNames(col + 1)
        Next

        dg_display.ColumnWidth(0) = 200
        dg_display.ColumnWidth(1) = 100
        dg_display.ColumnWidth(2) = 100
        dg_display.ColumnAlignment(0) = Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(2) = Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.ReadOnly = True
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 3
        m_intTableTotalRows = m_intCurrentControllerIndex

    End Sub

#Region "DB"
    Protected Overrides Sub AddReceivedRecordToDB()
        ' One queued record is taken per call, in the order CopyData queued them.
        m_objQueueRecord = m_objRecordsQueue.Dequeue()

        m_objTableRecordToAdd = m_dtObjTableDB.NewRow()
        m_objTableRecordToAdd.Item("RecordIndex") = m_objQueueRecord.RecordIndex
        m_intListAddedIndexes.Add(Val(m_objTableRecordToAdd.Item("RecordIndex")))
        m_objTableRecordToAdd.Item("Message") = GetAlaramMessage(m_objQueueRecord.SourceCode)
        m_objTableRecordToAdd.Item("Time") = FromDosTimeFormatToTime(m_objQueueRecord.Clock, Date_Part.TimeOnly)
        m_objTableRecordToAdd.Item("Date") = FromDosTimeFormatToTime(m_objQueueRecord.Clock, Date_Part.DateOnly)
        m_dtObjTableDB.Rows.Add(m_objTableRecordToAdd)
        DisposeObject(m_objQueueRecord)
        DisposeObject(m_objTableRecordToAdd)
    End Sub
#End Region

    ''' <summary>
    ''' The low byte of the code picks the text key, and the high byte, if not zero, replaces the
    ''' first '#' in the text. Str puts a leading space before a positive number, which Trim removes
    ''' from the key. For a code of 773 (3*256+5) the key is Alarm_List_5, and a text 'A#B' becomes
    ''' 'A3B'; a code of 5 gives 'AB'. Code 0 gives '.....', which has no '#' and is returned as is.
    ''' </summary>
    Private Function GetAlaramMessage(ByVal AlarmCode As Integer) As String
        Dim message As String
        Dim alarmText As String
        Dim pos As Integer

        If AlarmCode = 0 Then
            alarmText = "....."
        Else
            'get the alarm message number and parameters
            alarmText = m_objLanguage("Alarm_List_" & Trim(Str(AlarmCode And 255)))
        End If

        'if old or test alarm
        pos = InStr(alarmText, "#")
        If pos > 0 Then

            message = Microsoft.VisualBasic.Left(alarmText, pos - 1)

            If Fix(AlarmCode / 256) <> 0 Then message = message & Fix(AlarmCode / 256)

            message = message & Microsoft.VisualBasic.Right(alarmText, Len(alarmText) - pos)
            alarmText = message
        End If

        Return alarmText
    End Function

    Protected Overrides Sub SetLanguageColumns()
        ' Both lists are emptied first, so a repeated call does not add names or the table key
        ' twice.
        m_strListLanguageColumnsNames.Clear()
        m_strKeyListLanguageColumnsNames.Clear()

        'add columns语言名
        Dim col_name As String = "RFS6_His_Alarms_Col"
        ' Each column gets a language key of RFS6_His_Alarms_Col plus its position, so the name
        ' list matches the column list in length and order.
        For col As Integer = 0 To m_strListDBTableColumnsNames.Count - 1
            m_strListLanguageColumnsNames.Add(Language(col_name & col).ToString)
        Next

        'add collection of the language of the current table to the global language collection ID list that is going to be added to the existing Global language collection 
        m_strKeyListLanguageColumnsNames.Add(m_strTableName, m_strListLanguageColumnsNames)
    End Sub

#Region "Structures"

    Structure Message_Struct
        Dim RecordIndex As UInt16
        Dim SourceCode As UInt16
        Dim Clock As UInt32
    End Structure

#End Region

End Class
