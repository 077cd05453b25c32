' Holds a controller's alarm snapshot and turns it into status values and display text; it also
' defines one table that fills that snapshot from a byte buffer and another that sends a single
' alarm-reset byte. NetAlarm.CopyData decodes the buffer into a cNetAlarm, then calls SetAlarmID
' so that AlarmExist can compare snapshots by ID string. Alarm_Info packs the active alarm count
' in bits 8-15 and one reset flag per alarm in its low bits. Each Alarm entry carries the alarm
' code in its low byte and an attribute in its high byte. AlarmReset takes its value from a
' two-column grid and writes it to its buffer at index 1.
Imports System.Windows.Forms
Imports DalnoMex

Public Class cNetAlarm
    Public Alarm_Info As Short
    Public LangCollection As MyCol
    Public AlarmsIDs As List(Of String)
    Public Alarm As List(Of Short)


    ''' <summary>
    ''' Replaces this snapshot's lists with copies of the source lists, but LangCollection is shared
    ''' by reference rather than copied.
    ''' </summary>
    Public Sub Copy(ByVal FromSrc As cNetAlarm)
        Me.Alarm.Clear()
        Me.AlarmsIDs.Clear()
        Me.Alarm.AddRange(FromSrc.Alarm)
        Me.Alarm_Info = FromSrc.Alarm_Info
        Me.LangCollection = FromSrc.LangCollection
        Me.AlarmsIDs.AddRange(FromSrc.AlarmsIDs)

    End Sub
    Public Sub New()
        Me.Alarm = New List(Of Short)
        Me.AlarmsIDs = New List(Of String)
    End Sub


    'set list of string . a#status#attribute
    Public Sub SetAlarmID()
        Dim AlarmString As String
        Dim StringID As String
        If Me.AlarmsIDs Is Nothing Then
            Me.AlarmsIDs = New List(Of String)
        End If
        Me.AlarmsIDs.Clear()
        For localLoop As Short = 1 To AlarmCount
            ' If AlarmCount is larger than the list, the out-of-range read lands here and that
            ' entry is silently skipped.
            Try
                AlarmString = Me(localLoop - 1) & "#" & Me.AlarmStatus(localLoop).ToString & "#" & Me.AlarmAttribute(localLoop - 1).ToString
                StringID = AlarmString
                ' Identical entries produce a single ID, so AlarmsIDs can be shorter than
                ' AlarmCount.
                If Me.AlarmsIDs.Contains(StringID) = False Then
                    Me.AlarmsIDs.Add(StringID)
                End If
            Catch ex As Exception
            End Try
        Next
    End Sub

    Public Function AlarmExist(ByVal AlarmID As String) As Boolean
        Return Me.AlarmsIDs.Contains(AlarmID)
    End Function


    Public Function AlarmExist(ByVal AlarmCode As Short) As Boolean
        Return Me.Alarm.Contains(AlarmCode)
    End Function

    ''' <summary>
    ''' Takes the high byte of Alarm_Info, so the result is 0-255. Example: &amp;H0201 gives 2.
    ''' </summary>
    Public ReadOnly Property AlarmCount() As Integer
        Get
            Dim numbr As Short
            numbr = (Me.Alarm_Info >> 8) And &HFF
            Return numbr
        End Get
    End Property

    ''' <summary>
    ''' Index is 0-based, and only the low byte of the entry is returned.
    ''' </summary>
    Default Public ReadOnly Property AlarmCode(ByVal index As Integer) As Integer
        Get
            Return Me.Alarm(index) And &HFF
        End Get
    End Property

    ''' <summary>
    ''' When Alarm is Nothing or empty, this returns a one-element array holding 1 instead of an
    ''' empty array.
    ''' </summary>
    Public ReadOnly Property AlarmCodeList() As Short()
        Get
            If IsNothing(Me.Alarm) Then
                Dim dumalarmcodelist(0) As Short
                dumalarmcodelist(0) = 1
                Return dumalarmcodelist
            End If
            If (Me.Alarm.Count > 0) Then
                Dim localalarmcodelist(Me.Alarm.Count - 1) As Short
                For alarm_index As Short = 0 To (Me.Alarm.Count - 1)
                    localalarmcodelist(alarm_index) = ((Me.Alarm(alarm_index)) And &HFF)
                Next
                Return localalarmcodelist
            Else
                Dim localalarmcodelist(0) As Short
                localalarmcodelist(0) = 1
                Return localalarmcodelist
            End If
        End Get
    End Property

    Public ReadOnly Property AlarmAttribute(ByVal index As Integer) As Integer
        Get
            Return (Me.Alarm(index) >> 8) And &HFF
        End Get
    End Property

    ''' <summary>
    ''' Index is 1-based and tests bit (index-1) of Alarm_Info. Indexes above AlarmCount report
    ''' NO_ALARM. Otherwise a clear bit means ON and a set bit means RESET. Example: with
    ''' Alarm_Info=&amp;H0201, index 1 is RESET, index 2 is ON and index 3 is NO_ALARM.
    ''' </summary>
    Public ReadOnly Property AlarmStatus(ByVal index As Integer) As Alarm_Status
        Get
            Dim status As Short = 0
            status = ((Me.Alarm_Info >> ((index - 1) And &HF)) And &H1)
            If Me.AlarmCount >= index Then
                'index i active
                If status = 0 Then
                    'index i out of reset
                    Return Alarm_Status.ALARM_STATUS_ON
                Else
                    Return Alarm_Status.ALARM_STATUS_RESET
                End If
            End If
            Return Alarm_Status.ALARM_STATUS_NO_ALARM
        End Get
    End Property

    Public ReadOnly Property Global_Alarm_Status() As Alarm_Status
        Get
            If Me.AlarmCount = 0 Then
                Return Alarm_Status.ALARM_STATUS_NO_ALARM
            End If
            ' Reports ON only when all five low reset bits are clear. Any single alarm in reset
            ' makes the overall status RESET.
            If ((Me.Alarm_Info And &H1F) = 0) Then
                Return Alarm_Status.ALARM_STATUS_ON
            Else
                Return Alarm_Status.ALARM_STATUS_RESET
            End If

        End Get
    End Property

    'index between  1 - 5
    Public ReadOnly Property AlarmString(ByVal index As Integer) As String
        Get
            Dim j As Integer = 0
            Dim s As String = ""
            Dim s2 As String = ""
            If (LangCollection Is Nothing) Then
                Return ""
            End If
            s = LangCollection("Alarm_List_" & CStr(Me.AlarmCode(index - 1)))
            j = InStr(s, "#")
            If j > 0 Then
                s2 = Left(s, j - 1)
                If Me.AlarmAttribute(index - 1) <> 0 Then
                    s2 = s2 & CStr(Me.AlarmAttribute(index - 1))
                End If
                ' Right(s, Len(s) - j) keeps everything after the "#". Any later "#" characters
                ' stay untouched.
                s2 = s2 & Right(s, Len(s) - j)
                Return s2
            Else
                Return s
            End If
        End Get
    End Property

End Class

''' <summary>
''' Table wrapper whose properties use 1-based indexes and delegate to a cNetAlarm. The alarms field
''' stays Nothing until InitializeTable or the NetAlarm setter assigns it, so reading properties
''' before that fails.
''' </summary>
Public Class NetAlarm
    Inherits cTable

    Private alarms As cNetAlarm
    Private old_alarms As Integer


    Public Sub New()
        MyBase.New()
    End Sub


    Public Property NetAlarm() As cNetAlarm
        Get
            Return Me.alarms
        End Get
        Set(ByVal Value As cNetAlarm)

            ' Assigns the caller's object itself, so later CopyData calls overwrite that shared
            ' instance.
            Me.alarms = Value

        End Set
    End Property


    Public Property OldAlarms() As Integer
        Get
            Return Me.old_alarms
        End Get
        Set(ByVal Value As Integer)
            Me.old_alarms = Value
        End Set
    End Property


    Public ReadOnly Property AlarmInfo() As Short
        Get
            Return Me.alarms.Alarm_Info
        End Get
    End Property

    ''' <summary>
    ''' Converts the 1-based index to the list's 0-based position.
    ''' </summary>
    Default Public ReadOnly Property Alarm(ByVal index As Integer) As Short
        Get
            'index between 1 - 5
            Return Me.alarms.Alarm(index - 1)
        End Get
    End Property

    Public ReadOnly Property AlarmCount() As Integer
        Get
            Dim numbr As Short = 0
            numbr = (Me.AlarmInfo >> 8) And &HFF
            Return numbr
        End Get
    End Property

    Public ReadOnly Property AlarmCode(ByVal index As Integer) As Integer
        Get
            'index between  1 - 5
            Return Me.Alarm(index) And &HFF
        End Get
    End Property
    Public ReadOnly Property AlarmAttribute(ByVal index As Integer) As Integer
        Get
            'index between  1 - 5
            Return (Me.Alarm(index) >> 8) And &HFF
        End Get
    End Property

    ''' <summary>
    ''' Same text substitution as cNetAlarm.AlarmString, but it uses this table's Language lookup
    ''' instead of LangCollection. The 1-based index goes through AlarmCode and AlarmAttribute,
    ''' which do the conversion themselves.
    ''' </summary>
    Public ReadOnly Property AlarmString(ByVal index As Integer) As String
        Get
            Dim j As Integer = 0
            Dim s As String = ""
            Dim s2 As String = ""

            s = Me.Language("Alarm_List_" & CStr(Me.AlarmCode(index)))
            j = InStr(s, "#")
            If j > 0 Then
                s2 = Left(s, j - 1)
                If Me.AlarmAttribute(index) <> 0 Then
                    s2 = s2 & CStr(Me.AlarmAttribute(index))
                End If
                s2 = s2 & Right(s, Len(s) - j)
                Return s2
            Else
                Return s
            End If
        End Get
    End Property

    Public ReadOnly Property AlarmStatus(ByVal index As Integer) As Alarm_Status
        Get
            Dim status As Short = 0
            status = ((Me.AlarmInfo >> ((index - 1) And &HF)) And &H1)
            If Me.AlarmCount >= index Then
                'index i active
                If status = 0 Then
                    'index i out of reset
                    Return Alarm_Status.ALARM_STATUS_ON
                Else
                    Return Alarm_Status.ALARM_STATUS_RESET
                End If
            End If
            Return Alarm_Status.ALARM_STATUS_NO_ALARM
        End Get
    End Property

    Public ReadOnly Property Global_Alarm_Status() As Alarm_Status
        Get
            If Me.AlarmCount = 0 Then
                Return Alarm_Status.ALARM_STATUS_NO_ALARM
            End If

            If ((Me.AlarmInfo And &H1F) = 0) Then
                Return Alarm_Status.ALARM_STATUS_ON
            Else
                Return Alarm_Status.ALARM_STATUS_RESET
            End If

        End Get
    End Property

    ''' <summary>
    ''' Tests the same bit as AlarmStatus but does not check AlarmCount, so slots beyond the count
    ''' can still report True.
    ''' </summary>
    Public ReadOnly Property AlarmInReset(ByVal index As Integer) As Boolean
        Get
            'index between 1 - 5
            If ((Me.AlarmInfo >> ((index - 1) And &HF)) And &H1) <> 0 Then
                'Alarm index is in reset
                Return True
            End If
            Return False
        End Get
    End Property

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        Me.m_intTableCommandID = 2
        ' 12 bytes is one Short of Alarm_Info plus five Short alarm entries.
        Me.m_intTotalTableDataSize = 12
        Me.m_enumTableVersion = TableVersion.TABLE_VER0
        ' Creates the snapshot that CopyData fills and that every property of this class reads.
        alarms = New cNetAlarm
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Dim i As Integer
        Dim j As Integer = 1
        Dim alarm_code As Short
        ' The list is cleared before decoding, so it always ends up holding exactly the five
        ' entries read below.
        Me.alarms.Alarm.Clear()

        ' j is the running buffer position, starting at 1. Alarm_Info is read first and the five
        ' entries follow in order.
        Utilities.ElementConverter(Me.conv_buf, alarms.Alarm_Info, data_direction, j, Me.IsBigEndian)
        For i = 0 To 4
            Utilities.ElementConverter(Me.conv_buf, alarm_code, data_direction, j, Me.IsBigEndian)
            Me.alarms.Alarm.Add(alarm_code)
        Next
        ' Rebuilds the ID strings from the fresh data so that AlarmExist(String) reflects this
        ' read.
        Me.alarms.SetAlarmID()
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

    End Function

    Public Overrides Sub SetRowsAndColsNum()

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

    End Sub

End Class

''' <summary>
''' One-row table whose second cell holds the alarm-reset choice. That value is written as a single
''' byte to the controller under command ID 3.
''' </summary>
Public Class AlarmReset
    Inherits cTable

    Private alarm_reset As Byte

    Public Sub New()
        MyBase.New()
        Me.m_intTableCommandID = 3
        Me.m_enumTableVersion = TableVersion.TABLE_VER0
        Me.m_intTotalTableDataSize = 1
        Me._ShowColumnsHeader = False
        Me.enable_send_to = True
    End Sub

    ''' <summary>
    ''' Reads nothing. It only resizes the buffer and records the controller ID, then always reports
    ''' success.
    ''' </summary>
    Public Overrides Function ReadData(ByVal Primery As Byte, ByVal offset As UInt16) As Boolean
        ReDim Me.conv_buf(Me.m_intTotalTableDataSize)
        Me.m_intControllerID = Primery
        Return True
    End Function

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        If data_direction = DataDirection.TO_BYTES Then
            m_intTotalTableDataSize = 1
            ' ReDim(1) gives a two-byte buffer. The value goes at index 1, the same offset at
            ' which NetAlarm starts decoding.
            ReDim Me.conv_buf(1)
            Me.conv_buf(1) = Me.alarm_reset
        Else

        End If
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        If Me.m_enumTableVersion = TableVersion.TABLE_VER0 Then
            Return Me.DisplayDataGridVer0(dg_display)
        Else

        End If
    End Function

    ''' <summary>
    ''' Column 0 shows a read-only label and cell (0,1) becomes a combo box. Errors are shown in a
    ''' message box, and the function then returns False by default.
    ''' </summary>
    Private Function DisplayDataGridVer0(ByRef dg_display As datagridDisplay) As Boolean
        Try
            'set alignments for al the row 0, example .. not necessary
            dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
            dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
            'set Alarm Reset equal to cell(0,0) to readonly
            dg_display.TheDataGrid.Columns(0).ReadOnly = True
            dg_display.CellPresentation(0, 1) = New DataGridViewComboBoxCell

            ' Three language texts are assigned in turn to the combo list of cell (0,1).
            dg_display.ComboCellList(0, 1) = Language("COMMON_no_yes0")
            dg_display.ComboCellList(0, 1) = Language("COMMON_Siren_Only")
            dg_display.ComboCellList(0, 1) = Language("COMMON_no_yes1")
            Return True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "AlarmReset::DisplayDataGridVer0")
        End Try
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        Me.m_intTableTotalColumns = 2
        Me.m_intTableTotalRows = 1
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        If Me.m_enumTableVersion = TableVersion.TABLE_VER0 Then
            Me.UpdateDataGridVer0(dg_table)
        End If
    End Sub

    Private Sub UpdateDataGridVer0(ByRef dg_table As datagridTable)

        Try
            ' Fills the label cell, and the value cell always starts on the "COMMON_no_yes0" text
            ' rather than the stored alarm_reset value.
            dg_table.AddData(Language("COMMON_Alarm_Reset"), 0, 0)
            dg_table.AddData(Language("COMMON_no_yes0"), 0, 1)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "AlarmReset::UpdateDataGridVer0")
        End Try
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If Me.m_enumTableVersion = TableVersion.TABLE_VER0 Then
            UpdateStructVer0(dg_table, dg_display)
        Else
        End If
    End Sub

    ''' <summary>
    ''' Reads the grid's cell (0,1) into the byte sent by CopyData, relying on an implicit
    ''' conversion. A failed conversion is shown in a message box and leaves the previous value in
    ''' place.
    ''' </summary>
    Private Sub UpdateStructVer0(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)

        Try
            'Copy value from datagrid cell(0,1)
            Me.alarm_reset = dg_display(0, 1)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "AlarmReset::UpdateStructVer0")
        End Try

    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

    End Sub

End Class
