Imports DalnoMex, SolnoLio

''' <summary>
''' Holds per-relay current settings for relays on mini-switch cards. CopyData moves 80 fixed-layout
''' records through conv_buf. When loading, it keeps only the mini-switch slots, in a sorted list
''' keyed by relay number. When sending, it takes those entries back in the same order and writes a
''' blank record for every other slot. SetRowsAndColsNum sizes the grid from that list, and grid row
''' j is always the j-th smallest relay number. ConvertDataFromStructureToDataTable, ValueValidation
''' and UpdateStruct all locate records by that row-to-key mapping. ValueValidation limits Min and
''' Max to bands derived from the read-only Nominal value.
''' </summary>
Public Class RelayCurrent
    Inherits cPlatinumTable

    ''' <summary>
    ''' Keyed by the 1-based relay number. Because the list is sorted, Keys(j) gives the record
    ''' shown in grid row j.
    ''' </summary>
    Protected m_objListRelayCurrent As New SortedList(Of Integer, CompleteRelayCurrentRecord)
    ''' <summary>
    ''' Shared working record. It is a structure, so a value taken from the list is a copy, and
    ''' edits reach the list only when it is added back.
    ''' </summary>
    Protected m_objRelayCurrentData As CompleteRelayCurrentRecord
    ''' <summary>
    ''' A record's Voltage byte indexes this list: 0 shows "110" and 1 shows "220".
    ''' </summary>
    Private m_listStrVoltCombo As New List(Of String)(New String() {"110", "220"})
    ''' <summary>
    ''' Filled by InitializeTable. A record's Alarm byte indexes it: 0 and 1 are the two yes/no
    ''' texts, and 2 is the no-alarm-at-zero text.
    ''' </summary>
    Private m_listStrAlarmCombo As New List(Of String)
    ''' <summary>
    ''' Columns 0 and 1 hold the relay number and the relay function. The named columns follow them
    ''' in order up to VOLT_COLUMN (6).
    ''' </summary>
    Const MIN_COLUMN As Byte = 2
    Const NOMINAL_COLUMN As Byte = 3
    Const MAX_COLUMN As Byte = 4
    Const ALARM_COLUMN As Byte = 5
    Const VOLT_COLUMN As Byte = 6
#Region " Ctor "
    Public Sub New()
        MyBase.New()
        Me.m_intTableCommandID = 25
        Me._ShowColumnsHeader = True
        Me.enable_send_to = True
        ' CopyData passes this size plus 2 to every element conversion.
        Me.m_intRecordSize = Len(New RelayCurrent_Struct)
    End Sub
#End Region
#Region "Overrides Functions"
    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' Item order must match the stored Alarm values 0, 1 and 2, because
        ' ConvertDataFromStructureToDataTable indexes this list by them.
        Me.m_listStrAlarmCombo = New List(Of String)(New String() {Me.Language("PP_Yes_No" & CByte(0)), Me.Language("PP_Yes_No" & CByte(1)), Me.Language("RelayCurrentNoAlarmAtZero")})
    End Sub
    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        Dim rec_size As Integer = Me.m_intRecordSize + 2
        Dim i As Integer
        Dim dummy As Byte
        Try
            If data_direction = DataDirection.FromDataSourceToController Then
                ' Clearing first keeps a repeated load from adding a relay number that is already
                ' a key, which SortedList.Add rejects.
                Me.m_objListRelayCurrent.Clear()
            End If
            ' There are 80 record slots, and slot l belongs to relay l + 1. Every slot is
            ' converted, even one that is not kept.
            For l As Integer = 0 To 79
                If data_direction = DataDirection.FromDataSourceToController Then
                    Me.m_objRelayCurrentData = New CompleteRelayCurrentRecord
                Else
                    ' When sending, the list must hold one entry per mini-switch slot. Counter i
                    ' walks the keys in ascending order, which matches the ascending slots they
                    ' were loaded from. For example, if slots 2 and 5 are mini-switch relays,
                    ' Keys(0) = 3 fills slot 2 and Keys(1) = 6 fills slot 5.
                    If Me.m_enumListRelaySwitchCardType(l) = SWITCHED_CARD_TYPE.MINI_SWITCH Then
                        Me.m_objRelayCurrentData = Me.m_objListRelayCurrent.Item(Me.m_objListRelayCurrent.Keys(i))
                        i += 1
                    Else
                        ' Other slots still receive a full, empty record, so the record positions
                        ' of later slots stay aligned.
                        Me.m_objRelayCurrentData = New CompleteRelayCurrentRecord
                    End If
                End If

                ' The order of these calls, not the order of fields in the structure, sets the
                ' record layout.
                With Me.m_objRelayCurrentData.ControllerData
                    Utilities.ElementConverterA(Me.conv_buf, .Calibrated, data_direction, rec_size) 'calibrated
                    Utilities.ElementConverterA(Me.conv_buf, .Alarm, data_direction, rec_size) 'Alarm
                    Utilities.ElementConverterA(Me.conv_buf, .Voltage, data_direction, rec_size) 'voltage
                    ' This byte sits between Voltage and Cal_off in the record and is not stored
                    ' in the structure.
                    Utilities.ElementConverterA(Me.conv_buf, dummy, data_direction, rec_size)
                    Utilities.ElementConverterA(Me.conv_buf, .Cal_off, data_direction, rec_size) 'Cal_off
                    Utilities.ElementConverterA(Me.conv_buf, .Cal_on, data_direction, rec_size) 'Cal_on
                    Utilities.ElementConverterA(Me.conv_buf, .Nominal, data_direction, rec_size) 'Nominal
                    Utilities.ElementConverterA(Me.conv_buf, .Min, data_direction, rec_size) 'min
                    Utilities.ElementConverterA(Me.conv_buf, .Max, data_direction, rec_size) 'max
                End With

                If Me.m_enumListRelaySwitchCardType(l) = SWITCHED_CARD_TYPE.MINI_SWITCH And data_direction = DataDirection.FromDataSourceToController Then
                    ' The function comes from the relay layout at the 1-based relay number.
                    Me.m_objRelayCurrentData.RelayFunction = Me._RelaysLayout(l + 1)
                    Me.m_objRelayCurrentData.RelayNumber = l + 1
                    Me.m_objRelayCurrentData.IsAuger = False
                    ' A relay whose function lies in the auger range loses the lower limit in
                    ' ValueValidation.
                    If Me._RelaysLayout(l + 1) >= modConsts.Relays.AUGER1 And Me._RelaysLayout(l + 1) <= modConsts.Relays.AUGER4 Then
                        Me.m_objRelayCurrentData.IsAuger = True
                    End If
                    ' Each slot is visited once after the clear, so every relay number is added
                    ' only once.
                    Me.m_objListRelayCurrent.Add(Me.m_objRelayCurrentData.RelayNumber, Me.m_objRelayCurrentData)
                End If
            Next
        Catch ex As Exception
            ' The error is logged with the controller and command IDs and then rethrown to the
            ' caller.
            Utilities.WriteErrorToFile("RelayCurrent", "CopyData", Me.m_intControllerID, Me.m_intTableCommandID, ex.ToString, 0, False, "", False)
            Throw ex
        End Try
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.TheDataGrid.Columns(0).HeaderText = Me.Language.Item("PP_Relay")
        dg_display.TheDataGrid.Columns(1).HeaderText = Me.Language.Item("PP_Function")
        dg_display.TheDataGrid.Columns(MIN_COLUMN).HeaderText = Me.Language.Item("PP_Min")
        dg_display.TheDataGrid.Columns(NOMINAL_COLUMN).HeaderText = Me.Language.Item("PP_Nominal")
        dg_display.TheDataGrid.Columns(MAX_COLUMN).HeaderText = Me.Language.Item("PP_Max")
        dg_display.TheDataGrid.Columns(ALARM_COLUMN).HeaderText = Me.Language.Item("PP_Alarm")
        dg_display.TheDataGrid.Columns(VOLT_COLUMN).HeaderText = Me.Language.Item("PP_Volt")

        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.TheDataGrid.Columns(1).ReadOnly = True
        ' Nominal cannot be edited, because ValueValidation derives both limits from it.
        dg_display.TheDataGrid.Columns(NOMINAL_COLUMN).ReadOnly = True

        For i As Integer = 0 To Me.m_intTableTotalColumns - 1
            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
        Next
        ' Min, Nominal and Max show one decimal place, the same format ValueValidation uses for
        ' its limits.
        dg_display.ColumnFormat(MIN_COLUMN) = "{0:0.0}"
        dg_display.ColumnFormat(NOMINAL_COLUMN) = "{0:0.0}"
        dg_display.ColumnFormat(MAX_COLUMN) = "{0:0.0}"
        ' Every row gets its own alarm and voltage combos. Items are supplied in list order, and
        ' UpdateStruct reads the selection back from dg_display as the stored byte.
        For r As Integer = 0 To Me.m_intTableTotalRows - 1
            dg_display.CellPresentation(r, ALARM_COLUMN) = New DataGridViewComboBoxCell
            For i As Integer = 0 To Me.m_listStrAlarmCombo.Count - 1
                dg_display.ComboCellList(r, ALARM_COLUMN) = Me.m_listStrAlarmCombo(i)
            Next
            dg_display.CellPresentation(r, VOLT_COLUMN) = New DataGridViewComboBoxCell
            For i As Integer = 0 To Me.m_listStrVoltCombo.Count - 1
                dg_display.ComboCellList(r, VOLT_COLUMN) = Me.m_listStrVoltCombo(i)
            Next
        Next
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        ' One row for each mini-switch relay found by the last load.
        Me.m_intTableTotalRows = Me.m_objListRelayCurrent.Count
        ' Seven columns: relay number, function, Min, Nominal, Max, Alarm and Voltage.
        Me.m_intTableTotalColumns = 7
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        For j As Integer = 0 To Me.m_intTableTotalRows - 1
            Me.m_objRelayCurrentData = Me.m_objListRelayCurrent.Item(Me.m_objListRelayCurrent.Keys(j))
            dg_table.AddData(Me.m_objRelayCurrentData.RelayNumber, j, 0)
            dg_table.AddData(Me.GetRelayLanguageString(Me.m_objRelayCurrentData.RelayFunction), j, 1)
            dg_table.AddData(Me.m_objRelayCurrentData.ControllerData.Min, j, MIN_COLUMN)
            dg_table.AddData(Me.m_objRelayCurrentData.ControllerData.Nominal, j, NOMINAL_COLUMN)
            dg_table.AddData(Me.m_objRelayCurrentData.ControllerData.Max, j, MAX_COLUMN)
            ' Alarm must be 0 to 2 and Voltage must be 0 or 1, because those are the index ranges
            ' of the two combo lists.
            dg_table.AddData(Me.m_listStrAlarmCombo(Me.m_objRelayCurrentData.ControllerData.Alarm), j, ALARM_COLUMN)
            dg_table.AddData(Me.m_listStrVoltCombo(Me.m_objRelayCurrentData.ControllerData.Voltage), j, VOLT_COLUMN)
        Next
        MyBase.UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        For j As Integer = 0 To Me.m_intTableTotalRows - 1
            ' The record is copied out and its key removed, then the edited copy is re-added under
            ' the same relay number. It goes back into the same sorted position, so Keys(j) still
            ' matches row j on later passes.
            Me.m_objRelayCurrentData = Me.m_objListRelayCurrent.Item(Me.m_objListRelayCurrent.Keys(j))
            Me.m_objListRelayCurrent.Remove(Me.m_objListRelayCurrent.Keys(j))
            Me.m_objRelayCurrentData.ControllerData.Min = CSng(dg_table(j, MIN_COLUMN))
            Me.m_objRelayCurrentData.ControllerData.Nominal = CSng(dg_table(j, NOMINAL_COLUMN))
            Me.m_objRelayCurrentData.ControllerData.Max = CSng(dg_table(j, MAX_COLUMN))
            ' The combo columns are read from dg_display, while the numeric columns come from
            ' dg_table.
            Me.m_objRelayCurrentData.ControllerData.Alarm = CByte(dg_display(j, ALARM_COLUMN))
            Me.m_objRelayCurrentData.ControllerData.Voltage = CByte(dg_display(j, VOLT_COLUMN))
            Me.m_objListRelayCurrent.Add(Me.m_objRelayCurrentData.RelayNumber, Me.m_objRelayCurrentData)
        Next
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        ' The alarm and voltage columns are combos and are not checked here.
        If col_num > MAX_COLUMN Then Exit Sub
        Dim min_val As Object = 0
        Dim max_val As Object = 0
        Dim current_val As Object = dg_table(row_num, col_num)
        Dim nominal_val As Object = dg_table(row_num, NOMINAL_COLUMN)
        ' The row's record is found through the j-th sorted key, the same mapping used to fill the
        ' grid.
        Dim is_auger As Boolean = Me.m_objListRelayCurrent.Item(Me.m_objListRelayCurrent.Keys(row_num)).IsAuger
        If current_val.ToString = "" Then
            ' An empty or rejected entry is replaced by the last accepted value held in
            ' help_array.
            dg_table(row_num, col_num) = Me.help_array(row_num, col_num)
        Else
            If Utilities.CheckMinus(current_val) = False Then
                dg_table(row_num, col_num) = Me.help_array(row_num, col_num)
            Else
                If Utilities.CheckMinus(current_val) = False Or IsNumeric(current_val) = False Then
                    dg_table(row_num, col_num) = Me.help_array(row_num, col_num)
                Else
                    Select Case col_num
                        ' For example, with a nominal value of 10.0, a non-auger relay allows Min
                        ' from 7.0 to 9.0, while an auger allows Min from 0 to 9.0.
                        Case MIN_COLUMN
                            If Not is_auger Then
                                min_val = String.Format("{0:0.0}", nominal_val * 0.7)
                            Else
                                min_val = 0
                            End If
                            max_val = String.Format("{0:0.0}", 0.9 * nominal_val)
                        ' With a nominal value of 10.0, a non-auger relay allows Max from 11.0 to
                        ' 13.0, while an auger allows Max from 0 to 13.0.
                        Case MAX_COLUMN
                            If Not is_auger Then
                                min_val = String.Format("{0:0.0}", 1.1 * nominal_val)
                            Else
                                min_val = 0
                            End If
                            max_val = String.Format("{0:0.0}", 1.3 * nominal_val)
                    End Select

                    ' The limits are checked and shown as one-decimal strings.
                    If Utilities.CheckMinMaxValue(current_val, min_val, max_val) = False Then
                        Utilities.ShowMinMaxMsg(Me.Language.Item("PB_Message5"), min_val, max_val)
                        dg_table(row_num, col_num) = Me.help_array(row_num, col_num)
                    Else
                        ' The accepted value is stored, so a later rejected entry in this cell
                        ' falls back to it.
                        Me.help_array(row_num, col_num) = current_val
                    End If
                End If
            End If
        End If
    End Sub

#End Region
#Region " Structures "
    ''' <summary>
    ''' RelayNumber is the 1-based slot, and it is also the sorted-list key. IsAuger is set once, at
    ''' load time.
    ''' </summary>
    Protected Structure CompleteRelayCurrentRecord
        Dim ControllerData As RelayCurrent_Struct
        Dim RelayFunction As Integer 'as read from controller
        Dim RelayNumber As Integer 'as printed on relay board
        Dim IsAuger As Boolean
    End Structure

    ''' <summary>
    ''' Holds the values CopyData moves for one relay, except the spare byte. Alarm and Voltage are
    ''' indexes into the two combo lists.
    ''' </summary>
    Protected Structure RelayCurrent_Struct
        Public Calibrated As Byte
        Public Alarm As Byte
        Public Voltage As Byte
        Public Cal_off As Single
        Public Cal_on As Single
        Public Nominal As Single
        Public Min As Single
        Public Max As Single
    End Structure
#End Region


End Class
