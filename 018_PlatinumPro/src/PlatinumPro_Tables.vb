' Two controller tables built on cPlatinumProTable. FailSave keeps one byte flag per alarm type in
' enum order, moves those flags to and from conv_buf, shows them as a two-column grid with a check
' box per alarm, and rebuilds them from the grid text before sending. ActiveAlarm keeps a list of
' alarm records whose count sets the grid rows. It takes its maximum alarm count from the table
' size the controller reports divided by the record size, and builds alarm text from a language
' CSV file. InitializeTable sets the record size, so a TableSize assignment made while it is still
' zero leaves MaxActiveAlarms unchanged.
Imports DalnoMex
#Region " FailSave "
Public Class FailSave
    Inherits cPlatinumProTable
    ''' <summary>
    ''' Holds one byte per alarm type, indexed by the enum value; UpdateStruct stores 0 for
    ''' unselected and 1 for selected.
    ''' </summary>
    Private m_listenumAlarmsTypeFailSaveState As New List(Of Byte)
    Private enum AlarmsTypeForFailSave
        HighTemeprature
        LowTemeprature
        LowStaticPressure
        HighStaticPressure
        AverageTemperatureFail
        AUX
        ''' <summary>
        ''' TotalAlarmsForSaveFail is the count of the alarm types above (6) because the enum starts
        ''' at 0. It is the loop bound and the row count, so any new alarm type must go before it.
        ''' </summary>
        TotalAlarmsForSaveFail
    End Enum
    ''' <summary>
    ''' Scratch byte passed by reference to ElementConverterA, shared by the receive, transmit and
    ''' grid-update loops.
    ''' </summary>
    Private m_enumFailSaveState As Byte

    Sub New()
        MyBase.New()
        m_intTableCommandID = 145
        enable_send_to = True
        _ShowColumnsHeader = True
    End Sub
    Protected Overrides Sub CopyDataForReceive()
        ' x is the buffer position handed by reference to every converter call, starting at 1.
        Dim x As Integer = 1
        ' Cleared first so each receive leaves exactly six entries rather than appending to
        ' earlier ones.
        m_listenumAlarmsTypeFailSaveState.Clear()
        For i As Byte = 0 To AlarmsTypeForFailSave.TotalAlarmsForSaveFail - 1
            Utilities.ElementConverterA(conv_buf, m_enumFailSaveState, DataDirection.receive, x)
            m_listenumAlarmsTypeFailSaveState.Add(m_enumFailSaveState)
        Next
    End Sub
    Protected Overrides Sub CopyDataForTransmit()
        Dim x As Integer = 1
        For i As Byte = 0 To AlarmsTypeForFailSave.TotalAlarmsForSaveFail - 1
            ' Indexes the list directly, so it must already hold six entries from a receive or
            ' from UpdateStruct; an empty list throws here.
            m_enumFailSaveState = m_listenumAlarmsTypeFailSaveState(i)
            Utilities.ElementConverterA(conv_buf, m_enumFailSaveState, DataDirection.transmit, x)
            m_listenumAlarmsTypeFailSaveState(i) = m_enumFailSaveState
        Next
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        ' The grid stays hidden while the check box column and headers are set, then is shown
        ' again.
        dg_display.TheDataGrid.Visible = False
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnPresentation(1) = New DataGridViewCheckBoxCell
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.TheDataGrid.Columns(0).HeaderText = Language("AlarmType").ToString
        dg_display.TheDataGrid.Columns(1).HeaderText = Language("PP_Select").ToString
        dg_display.TheDataGrid.Visible = True
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2
        m_intTableTotalRows = AlarmsTypeForFailSave.TotalAlarmsForSaveFail
    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        ' Row labels are placed by enum value; AverageTemperatureFail uses the all-house-sensors
        ' text.
        dg_table(AlarmsTypeForFailSave.HighTemeprature, 0) = Language("PP_HighTemperature")
        dg_table(AlarmsTypeForFailSave.LowTemeprature, 0) = Language("PP_LowTemperature")
        dg_table(AlarmsTypeForFailSave.LowStaticPressure, 0) = Language("PP_LowStaticPressure")
        dg_table(AlarmsTypeForFailSave.HighStaticPressure, 0) = Language("PP_HighStaticPressure")
        dg_table(AlarmsTypeForFailSave.AverageTemperatureFail, 0) = Language("PP_AllHouseSensorsFail")
        dg_table(AlarmsTypeForFailSave.AUX, 0) = Language("PP_Aux")
        For i = 0 To AlarmsTypeForFailSave.TotalAlarmsForSaveFail - 1
            dg_table.AddData(m_listenumAlarmsTypeFailSaveState(i), i, 1)
        Next
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, _
    ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        m_listenumAlarmsTypeFailSaveState.Clear()
        For Row As Integer = 0 To AlarmsTypeForFailSave.TotalAlarmsForSaveFail - 1
            m_enumFailSaveState = 0
            ' Any cell text other than exactly "False" counts as selected, so an empty cell
            ' becomes 1.
            If dg_table(Row, 1) <> "False" Then m_enumFailSaveState = 1
            m_listenumAlarmsTypeFailSaveState.Add(m_enumFailSaveState)
        Next
    End Sub

End Class
#End Region
''' <summary>
''' Reads the controller's active alarm records and reports overall or per-alarm status and
''' localized alarm text.
''' </summary>
Public Class ActiveAlarm
    Inherits cPlatinumProTable

    Public LangCollection As MyCol
    Private m_intMaxActiveAlarmsParameter As Int32

    Private m_objActiveAlarm As ActiveAlarm_Struct
    Private m_listStructActiveAlarm As New List(Of ActiveAlarm_Struct)
    Public AlarmsFile As String

    Public Sub Copy(ByVal FromSrc As ActiveAlarm)
        LangCollection = FromSrc.LangCollection
    End Sub
    Sub New()
        MyBase.New()
        m_intTableCommandID = 7
        _ShowColumnsHeader = False
        enable_send_to = True
        ' Lets the TableSize setter below derive MaxActiveAlarms from the size the controller
        ' sends.
        m_boolReadTableSizeFromController = True
        AlarmsFile = LanguageFolder & "Alarm.csv"
    End Sub

    Overrides Property TableSize() As Int32
        Get
            Return MyBase.TableSize
        End Get
        Set(ByVal value As Int32)
            m_intTotalTableDataSize = value
            If m_boolReadTableSizeFromController = True And m_intRecordSize > 0 Then
                ' The / operator yields a Double that is rounded to even when stored in Int32:
                ' 100/8 = 12.5 gives 12, while 108/8 = 13.5 gives 14.
                m_intMaxActiveAlarmsParameter = m_intTotalTableDataSize / m_intRecordSize
            End If
        End Set
    End Property
    ReadOnly Property MaxActiveAlarms() As Int32
        Get
            Return m_intMaxActiveAlarmsParameter
        End Get
    End Property
    ReadOnly Property ListStructActiveAlarm() As List(Of ActiveAlarm_Struct)
        Get
            Return m_listStructActiveAlarm
        End Get
    End Property

    Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, _
    Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' Resets the structure to its default so that sizeof measures an empty ActiveAlarm_Struct.
        m_objActiveAlarm = Nothing
        m_intRecordSize = Utilities.sizeof(m_objActiveAlarm)
        Table_Version = 0
        SetRowsAndColsNum()
    End Sub

    Public Overrides Sub SetRowsAndColsNum()

        m_intTableTotalColumns = 5
        m_intTableTotalRows = 0
        ' Counts one row per stored alarm, so an empty list gives zero rows.
        For alarmIndex As Integer = 0 To m_listStructActiveAlarm.Count - 1
            m_intTableTotalRows += 1
        Next
    End Sub

    ''' <summary>
    ''' Ignores data_direction and always runs the receive copy.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Me.CopyDataForReceive()
    End Sub
    Public Structure ActiveAlarm_Struct
        Dim Code As UInt16
        Dim State As AlarmState
        Dim Day As Short
        Dim Time As UInt16
    End Structure
    Public ReadOnly Property Global_Alarm_Status() As Alarm_Status
        Get
            If MaxActiveAlarms = 0 Then
                Return Alarm_Status.AS_No_Alarms
            Else
                ' Tests the bitmask of the single m_objActiveAlarm record, not the list.
                If (m_objActiveAlarm.State And AlarmState.AS_Active_alarms_bmsk) = 0 Then
                    Return Alarm_Status.AS_No_Active_Alarms
                Else
                    Return Alarm_Status.AS_Active_Alarms
                End If
            End If

        End Get
    End Property
    Default Public ReadOnly Property AlarmStatus(ByVal index As Integer) As Alarm_Status
        Get
            ' An index equal to MaxActiveAlarms still passes. Apart from this bound the index is
            ' unused, and State comes from m_objActiveAlarm.
            If Not (MaxActiveAlarms < index) Then
                If (m_objActiveAlarm.State And AlarmState.AS_Inactive) <> 0 Then
                    Return Alarm_Status.AS_No_Active_Alarms
                Else
                    Return Alarm_Status.AS_Active_Alarms
                End If
            Else
                Return Alarm_Status.AS_No_Alarms
            End If
        End Get
    End Property
    Public Function CheckActiveAlarm() As Byte
        For line As Integer = 0 To m_listStructActiveAlarm.Count - 1
            ' Uses exact equality rather than a bitmask and returns at the first match, converting
            ' the status to Byte.
            If m_listStructActiveAlarm(line).State = AlarmState.AS_Active Then Return Alarm_Status.AS_Active_Alarms
        Next
        Return Alarm_Status.AS_No_Alarms
    End Function
    Public Function CheckResetAlarm() As Byte
        For line As Integer = 0 To m_listStructActiveAlarm.Count - 1
            If m_listStructActiveAlarm(line).State = AlarmState.AS_Acknowledge Then Return Alarm_Status.AS_Reset_Alarms
        Next
        Return Alarm_Status.AS_No_Reset_Alarms
    End Function
    Public Function GetAlaramMessage(ByVal AlarmCode As Integer, ByVal SelectedLanguage As Lang) As String

        Dim strMessage As String
        Dim strAlarm As String
        Dim nLoc As Integer

        ' Rebuilds the path and reloads the CSV on every call, replacing LangCollection.
        AlarmsFile = LanguageFolder & "Alarm.csv"
        LangCollection = Utilities.Load_International_Msg(SelectedLanguage, AlarmsFile)
        If AlarmCode = 0 Then
            strMessage = "....."
        Else
            ' The key uses only the low byte: code 773 (3*256+5) looks up "Alarm_List_5".
            strMessage = LangCollection("Alarm_List_" & Trim(Str(AlarmCode And 255)))
        End If

        ' A "#" in the message is replaced by the high part of the code. For 773, Fix(773/256)=3,
        ' so "A#B" becomes "A3B". When the high part is 0 the "#" is simply removed, and code 0
        ' gives "....." with no placeholder.
        nLoc = InStr(strMessage, "#")
        If nLoc > 0 Then
            strAlarm = Left(strMessage, nLoc - 1)
            If Fix(AlarmCode / 256) <> 0 Then strAlarm = strAlarm & Fix(AlarmCode / 256)
            strAlarm = strAlarm & Right(strMessage, Len(strMessage) - (nLoc))
            strMessage = strAlarm
        End If

        Return strMessage
    End Function

End Class
