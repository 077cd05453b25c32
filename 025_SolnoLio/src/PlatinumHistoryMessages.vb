Imports System.Windows.Forms
Imports DalnoMex
''' <summary>
''' Reads the controller's message history as fixed-size records. PC and controller buffer positions
''' are kept in bytes; the records counter counts whole records.
''' </summary>
Public Class PlatinumHistoryMessages : Inherits cPlatinumHistoryBaseClass

    Private m_objAlarmLanguage As MyCol
    Private m_intRecordsCounter As Integer
    Protected m_intMaxNumberOfMessages As Integer
    Protected m_strListTableColumnsHeaderKeys As New List(Of String)

    Public Sub New()
        _ShowColumnsHeader = True
        m_strListDBTableColumnsNames.Clear()
        Select_Last_Row = True 'i added it to wait as a bypass until we would implement the days index (growth day)
        m_intRecordsCounter = 0 'initialize the records counter
        m_boolUseGraph = False
    End Sub

    ''' <summary>
    ''' Record size is measured from the sample ControllerData, and the buffer size follows from it.
    ''' For example, 100 messages of 12 bytes give a 1200-byte buffer.
    ''' </summary>
    Sub New(ByVal ControllerData As Object, MaxMessages As Integer) 'full ctor, used to create dedicated record type
        _ShowColumnsHeader = True
        m_objHistoryRecord = New MessagesHistoryRecordData(ControllerData)
        struct_size = Utilities.sizeof(m_objHistoryRecord.ControllerData)
        ' The size must be read before the temporary record is passed to DisposeObject.
        DalnoMex.Utilities.DisposeObject(m_objHistoryRecord)

        m_strListDBTableColumnsNames.Clear()
        Select_Last_Row = True 'i added it to wait as a bypass until we would implement the days index (growth day)
        m_intRecordSize = struct_size
        m_intRecordsCounter = 0 'initialize the records counter
        m_intMaxNumberOfMessages = MaxMessages
        m_intControllersHistoryBufferSizeInBytes = MaxMessages * m_intRecordSize
        m_boolUseGraph = False
    End Sub

    Sub New(ByVal MaxMessages As Integer)
        _ShowColumnsHeader = True
        m_strListDBTableColumnsNames.Clear()
        Select_Last_Row = True 'i added it to wait as a bypass until we would implement the days index (growth day)
        m_intRecordsCounter = 0 'initialize the records counter
        m_intMaxNumberOfMessages = MaxMessages
    End Sub

    ''' <summary>
    ''' Uses m_intMaxNumberOfMessages, so MaxMessages must be set first. Otherwise the buffer size
    ''' becomes zero.
    ''' </summary>
    Protected WriteOnly Property ControllerData As Object
        Set(value As Object)
            m_objHistoryRecord = New MessagesHistoryRecordData(value)
            struct_size = Utilities.sizeof(m_objHistoryRecord.ControllerData)
            DalnoMex.Utilities.DisposeObject(m_objHistoryRecord)
            m_intRecordSize = struct_size
            m_intControllersHistoryBufferSizeInBytes = m_intMaxNumberOfMessages * m_intRecordSize
        End Set
    End Property

    Public Overrides Property PCTableIndex As Long
        Get
            ' While records are still pending, the index is recomputed from m_intCalcIndexA, which
            ' advances by one record size per record.
            If m_intTotalNofRecordsToComplete <> 0 Then
                m_intCurrentPCIndex = m_intCalcIndexA / m_intRecordSize
            End If

            Return m_intCurrentPCIndex
        End Get
        Set(ByVal value As Long)
            Utilities.WriteLoggerFile("PlatinumHistoryMessages", "PCTableIndex",
                            CByte(m_intControllerID), m_intTableCommandID, "PC index received from DB: " & value,
                            0, True, False, "", False, False)
            m_intCurrentPCIndex = value
            ' The value is a byte offset, so the counter is its quotient by the record size. For
            ' example, 640 with 32-byte records gives 20. The division is floating point and is
            ' rounded when assigned to Integer.
            m_intRecordsCounter = value / m_intRecordSize
            Utilities.WriteLoggerFile("PlatinumHistoryMessages", "PCTableIndex",
                            CByte(m_intControllerID), m_intTableCommandID, "Records Counter: " & m_intRecordsCounter,
                            0, True, False, "", False, False)
            ' Totals are computed only when none are pending, so setting the index again mid-read
            ' does not restart the count.
            If m_intTotalNofRecordsToComplete = 0 Then
                CalcTotalRecordsToRead()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The table starts with its record count (a Short) and its records follow it: a read from offset
    ''' 0 takes the count with the records (CopyData starts after it), a later one starts at its
    ''' record, after the count.
    ''' </summary>
    Protected Overrides Sub CalculateOffsetAndByteToRead()
        MyBase.CalculateOffsetAndByteToRead()
        If _BytesToRead = 0 Then Return
        If m_intOffset = 0 Then _BytesToRead += 2US Else m_intOffset += 2
    End Sub

    Public Overrides Property AlarmLangCollection As MyCol
        Get
            Return m_objAlarmLanguage
        End Get
        Set(value As MyCol)
            m_objAlarmLanguage = value
        End Set
    End Property


    Protected Overrides Sub CalculateControllerIndexAtFirstBufferEntry()
        Dim intCtrlieIndex As Integer
        ' Number of whole buffers the controller index has passed. Zero means the buffer has not
        ' wrapped and nothing is changed. Fix drops the fraction, so 250*10/1000 = 2.5 gives
        ' 2.
        intCtrlieIndex = CInt(Fix(m_intCurrentControllerIndex * m_intRecordSize / m_intControllersHistoryBufferSizeInBytes))
        If intCtrlieIndex <> 0 Then
            m_boolControllerBufferSpin = True
            ' With 100 messages and controller index 250, this gives 50 + 100*(2-1) = 150.
            m_intControllerIndexAtFirstBufferEntry = CInt((m_intCurrentControllerIndex Mod m_intMaxNumberOfMessages) + (m_intMaxNumberOfMessages * (intCtrlieIndex - 1)))
            m_intCalcGrowthDayAtControllerBufferFirstEntry = m_intControllerIndexAtFirstBufferEntry
            ' Byte offset of the first unread record: the buffer size minus the bytes not yet
            ' copied to the PC. It is clamped to 0 when more records are unread than the buffer
            ' holds.
            m_intControllerBufferIndex = m_intControllersHistoryBufferSizeInBytes - ((m_intCurrentControllerIndex - (m_intCurrentPCIndex / m_intRecordSize)) * m_intRecordSize)
            If m_intControllerBufferIndex < 0 Then m_intControllerBufferIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' The low byte of AlarmCode selects the text, and AlarmCode/256 replaces the first '#'. For
    ''' example, 773 (3*256+5) looks up prefix&amp;"5" and puts 3 in place of '#'. A zero high part
    ''' just removes the '#'. A zero code shows "....." without a lookup.
    ''' </summary>
    Protected Function GetAlaramMessage(ByVal AlarmCode As Integer, ByVal MessageKeyPrefix As String) As String
        Dim strAlarmMessage As String
        Dim str1 As String
        Dim intHashPos As Integer

        If AlarmCode = 0 Then
            strAlarmMessage = "....."
        Else
            ' Str puts a leading space before positive numbers, so Trim is needed to form the key.
            strAlarmMessage = m_objAlarmLanguage.Item(MessageKeyPrefix & Trim(Str(AlarmCode And 255)))
        End If

        intHashPos = InStr(strAlarmMessage, "#") 'first occurrence of Hash sign to be replaced with number

        If intHashPos > 0 Then
            str1 = Left$(strAlarmMessage, intHashPos - 1) 'stringwise, from 1st byte up to hash byte minus 1
            If Fix(AlarmCode / 256) <> 0 Then
                str1 = str1 & Fix(AlarmCode / 256)
            End If
            str1 = str1 & Right$(strAlarmMessage, Len(strAlarmMessage) - intHashPos)
            strAlarmMessage = str1
        End If

        Return strAlarmMessage
    End Function

    Protected Function GetEventMessage(ByVal EventCode As Integer, ByVal Number As String,
                                       ByVal MessageKeyPrefix As String) As String
        Dim strEventMessage As String
        Dim str1 As String
        Dim intHashPos As Integer

        strEventMessage = Language(MessageKeyPrefix & Trim(EventCode.ToString))
        If EventCode = 42 Or EventCode = 43 Then
            ' For events 42 and 43, Number packs two 4-bit fields shown as "high.low". For
            ' example, 53 (0x35) becomes "3.5". Number must be numeric here or CLng throws.
            Number = CStr((CLng(Number) And 240) / 16) & "." & CStr(CLng(Number) And 15)
        End If

        intHashPos = InStr(strEventMessage, "#")

        If intHashPos > 0 Then
            str1 = Left$(strEventMessage, intHashPos - 1)
            ' Unlike alarms, the '#' is kept and the number follows it after a space.
            str1 = str1 & " #" & Number
            str1 = str1 & Right$(strEventMessage, Len(strEventMessage) - intHashPos)
            strEventMessage = str1
        End If

        Return strEventMessage
    End Function

    Protected Overrides Sub SetLanguageColumnsNames()
        Dim intIndex As Integer

        m_strListLanguageColumnsNames.Clear()
        m_strKeyListLanguageColumnsNames.Clear()

        ' The empty entry stands for column 0, so header key i names grid column i+1.
        m_strListLanguageColumnsNames.Add("")

        For intIndex = 0 To m_strListTableColumnsHeaderKeys.Count - 1
            m_strListLanguageColumnsNames.Add(Language.Item(m_strListTableColumnsHeaderKeys(intIndex)))
        Next intIndex

        m_strKeyListLanguageColumnsNames.Add(m_strTableName, m_strListLanguageColumnsNames)
    End Sub

    ''' <summary>
    ''' Runs once per record read. It advances all byte offsets by one record and sets RecordIndex
    ''' before the record is queued, so the queued record carries its own index.
    ''' </summary>
    Protected Overrides Sub AdvancedOffsetsAndGrowthDay()
        m_intCalcIndexA += m_intRecordSize
        m_intTotalNofRecordsToComplete -= 1
        m_intControllerBufferIndex += m_intRecordSize


        m_intRecordsCounter += 1
        m_objHistoryRecord.RecordIndex = m_intRecordsCounter

        ' The last pending record has been read, so the PC index catches up with the controller
        ' index.
        If m_intTotalNofRecordsToComplete = 0 Then
            ' last record was already get from PC we copy the controller curent index
            m_intCurrentPCIndex = m_intCurrentControllerIndex
        End If

        m_objRecordsQueue.Enqueue(m_objHistoryRecord)

        Utilities.DisposeObject(m_objHistoryRecord)
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Dim intIndex As Integer

        ' Needs SetRowsAndColsNum and SetLanguageColumnsNames first. The names list must have at
        ' least m_intTableTotalColumns entries.
        For intIndex = 0 To m_intTableTotalColumns - 1
            dg_display.ColumnAlignment(intIndex) = DataGridViewContentAlignment.MiddleCenter
            dg_display.TheDataGrid.Columns(intIndex).HeaderText = m_strListLanguageColumnsNames(intIndex)
        Next intIndex
        dg_display.TheDataGrid.ReadOnly = True
        ' Must follow the loop, which centres every column.
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleLeft
        Return True
    End Function

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        dg_table.Copy(m_dtObjTableDB.Copy)
    End Sub

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalRows = m_dtObjTableDB.Rows.Count
        m_intTableTotalColumns = m_dtObjTableDB.Columns.Count
    End Sub


    Protected Class MessagesControllerData 'fake class only used as type for (messages) construction
        Public Day As Short
    End Class

    Protected Enum MessagesStructMember
        Number
        Source
        Day
        DayOff
        [Time]
        TimeOff
        dummy
        ''' <summary>
        ''' The names Belrirel's NewHistoryAlarm and NewHistoryEvent (2.82) fill the record under.
        ''' </summary>
        CONTROLLER_NUMBER = Number
        CONTROLLER_SOURCE = Source
        CONTROLLER_DAY = Day
        CONTROLLER_DAY_OFF = DayOff
        CONTROLLER_TIME = [Time]
        CONTROLLER_TIME_OFF = TimeOff
    End Enum

    Protected Structure MessagesHistoryRecordData 'fake structure only used as type for construction
        Public RecordIndex As Integer
        Public ControllerData As Object

        Public Sub New(ByVal objControllerData As Object) 'making the compiler happy with fields init.
            ControllerData = objControllerData
        End Sub

        ''' <summary>
        ''' ControllerData is Object, so these member accesses are late-bound. A member missing on
        ''' the actual object fails only at run time.
        ''' </summary>
        Public Sub UpdateData(MemberToUpdate As MessagesStructMember, Value As Object)
            Select Case MemberToUpdate
                Case MessagesStructMember.Day
                    ControllerData.Day = Value
                Case MessagesStructMember.DayOff
                    ControllerData.DayOff = Value
                Case MessagesStructMember.Number
                    ControllerData.Number = Value
                Case MessagesStructMember.Source
                    ControllerData.Source = Value
                Case MessagesStructMember.Time
                    ControllerData.Time = Value
                Case MessagesStructMember.TimeOff
                    ControllerData.TimeOff = Value
                Case MessagesStructMember.dummy
                    ControllerData.dummy = Value
            End Select
        End Sub
    End Structure

End Class
