''' <summary>
''' Edits the per-relay emergency (backup) settings held in ten records, five for each emergency
''' relay card found at switch positions 7 and 8. CopyDataVer1 moves the records to or from the
''' shared conversion buffer, then rebuilds the card list and the two slot flags.
''' SetRowsAndColsNumVer1, DisplayDataGridVer1, UpdateDataGridVer1, UpdateStructVer1 and
''' ValueValidationVer1 all read that state, so CopyDataVer1 has to run before them. Records 0–4
''' belong to the card at position 7, whose relays are at layout positions 31–35, and records 5–9
''' belong to the card at position 8, at layout 36–40. Each row's relay type decides which of
''' difference, day and operation are shown, editable and stored, and heater differences are shown
''' negated. Apart from InitializeTable, each override does its work only when Table_Version is 1.
''' </summary>
Public Class EmergencySetting
    Inherits SolnoLio.cPlatinumTable

    ''' <summary>
    ''' Five records per emergency card times two possible cards; emerg_set uses ARRAY_SIZE - 1 as
    ''' its upper bound, which gives indices 0 to 9.
    ''' </summary>
    Private Const ARRAY_SIZE As Int16 = 10

#Region "Structures"

    ''' <summary>
    ''' Records in device order: indices 0–4 hold the relays of the card at switch position 7 and
    ''' 5–9 those of the card at position 8, even when only the second card is fitted, because
    ''' max_rel_cnt always starts at 5.
    ''' </summary>
    Dim emerg_set(ARRAY_SIZE - 1) As EmergencySetting_Struct

#End Region

#Region "Variables Definition"

    ''' <summary>
    ''' Supplies LowDiff and HighDiff for the upper label and receives temp_unit after each table
    ''' load; InitializeTable sets it from the related objects.
    ''' </summary>
    Private _Sys_EmergencySet As Sys_EmergencySet
    ''' <summary>
    ''' Indexed by switch position; after each data copy, positions 7 and 8 are checked for the
    ''' Config_Emergency card type.
    ''' </summary>
    Private _SwitchCards As SwitchCards

    ''' <summary>
    ''' True when position 7 holds an emergency card; it makes the first five rows belong to that
    ''' card and selects layout base 31 in validation.
    ''' </summary>
    Private m_boolEmergencyCardExistOnSlot6 As Boolean = False
    ''' <summary>
    ''' True when position 8 holds an emergency card; its rows always map to layout positions 36–40
    ''' and to records 5–9.
    ''' </summary>
    Private m_boolEmergencyCardExistOnSlot7 As Boolean = False

#End Region

    ''' <summary>
    ''' Sets the table identity and display options; with the card list empty, the card-dependent
    ''' methods treat the table as having no card until CopyDataVer1 runs.
    ''' </summary>
    Public Sub New()
        m_intTableCommandID = 60
        _ShowColumnsHeader = True
        enable_send_to = True
        m_boolShowUpLabel = True
        m_intArrayEmergencyCardSlotLocation.Clear()
    End Sub

    ''' <summary>
    ''' Runs the base setup first, then keeps each related object whose runtime type name matches;
    ''' objects of other types are ignored, and a type that is absent leaves its field Nothing.
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        For cnt As Integer = 0 To _RelatedObjects.Count - 1
            Select Case _RelatedObjects(cnt).GetType.Name
                Case "Sys_EmergencySet"
                    _Sys_EmergencySet = CType(_RelatedObjects(cnt), Sys_EmergencySet)
                Case "SwitchCards"
                    _SwitchCards = CType(_RelatedObjects(cnt), SwitchCards)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' For other table versions, both the records and the card state stay untouched.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        If Table_Version = 1 Then
            CopyDataVer1(data_direction)
        End If
    End Sub

    ''' <summary>
    ''' Copies each record's fields between conv_buf and emerg_set in the given direction, then
    ''' recomputes which switch positions hold emergency cards.
    ''' </summary>
    Private Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)
        Dim i As Integer
        Dim j As Integer = 0
        ' m_intTotalTableDataSize bounds the walk through the buffer; positions start at 1.
        Dim k As Integer = m_intTotalTableDataSize
        Dim Lenght As Integer
        ' The record stride in the buffer is the length of one structure; with a stride of 6 and a
        ' total size of 60, i takes 1, 7, ..., 55 and j covers records 0 to 9.
        Lenght = Len(emerg_set(0))
        For i = 1 To k Step Lenght
            ' Within each record, Day sits at offset 0, Operation at offset 2 and Diff at offset 4
            ' from i.
            DalnoMex.Utilities.ElementConverter(conv_buf, emerg_set(j).Day, data_direction, i)
            DalnoMex.Utilities.ElementConverter(conv_buf, emerg_set(j).Operation, data_direction, i + 2)
            DalnoMex.Utilities.ElementConverter(conv_buf, emerg_set(j).Diff, data_direction, i + 4)
            j = j + 1
        Next

        ' Card state is rebuilt from scratch on every copy, so a card that is no longer configured
        ' stops counting.
        m_intArrayEmergencyCardSlotLocation.Clear()
        m_boolEmergencyCardExistOnSlot6 = False
        m_boolEmergencyCardExistOnSlot7 = False
        ' Switch position 7 is the card marked as slot 6; it is added first, so when both cards
        ' exist the list is 7, 8 and the table gets ten rows.
        If _SwitchCards(7) = DalnoMex.RelayCardType.Config_Emergency Then m_intArrayEmergencyCardSlotLocation.Add(7) : m_boolEmergencyCardExistOnSlot6 = True ' On Slot 6
        If _SwitchCards(8) = DalnoMex.RelayCardType.Config_Emergency Then m_intArrayEmergencyCardSlotLocation.Add(8) : m_boolEmergencyCardExistOnSlot7 = True ' On Slot 7
    End Sub

    ''' <summary>
    ''' For any version other than 1, returns False so no grid is prepared.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        If Table_Version = 1 Then
            Return DisplayDataGridVer1(dg_display)
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Sets headers, alignment, number format, per-cell locking and combo editors; when no
    ''' emergency card exists, it returns False after showing a message.
    ''' </summary>
    Private Function DisplayDataGridVer1(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Dim i As Integer
        Dim k As Integer
        Dim j As Integer

        If m_intArrayEmergencyCardSlotLocation.Count = 0 Then 'No Card
            MessageBox.Show(CStr(Language.Item("Emergency_Card_Not_Exist"))) : Return False
        Else
            ' Columns hold the layout position, relay name, difference, day and operation,
            ' matching what UpdateDataGridVer1 writes into columns 0–4.
            dg_display.TheDataGrid.Columns(0).HeaderText = CStr(Language.Item("PP_R_Layout0"))
            dg_display.TheDataGrid.Columns(1).HeaderText = CStr(Language.Item("PP_R_Layout1"))
            dg_display.TheDataGrid.Columns(2).HeaderText = CStr(Language.Item("PP_P_Venets_Levels2"))
            dg_display.TheDataGrid.Columns(3).HeaderText = CStr(Language.Item("PP_Install_Setup_His_Res12"))
            dg_display.TheDataGrid.Columns(4).HeaderText = CStr(Language.Item("PP_Backup_Caption2"))

            ' Every column is centered first, then column 1 is overridden so relay names are
            ' left-aligned.
            For i = 0 To (m_intTableTotalColumns - 1)
                dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
            Next

            dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleLeft

            ' Differences display with one decimal, so 2 shows as 2.0.
            dg_display.ColumnFormat(2) = "{0:0.0}"

            dg_display.TheDataGrid.Columns(0).ReadOnly = True 'control ID # can't be edited
            dg_display.TheDataGrid.Columns(1).ReadOnly = True 'control Description can't be edited

            ' k ends as 5 when the first card is present and 0 otherwise, and becomes the first
            ' row of the second card.
            k = 0
            If m_boolEmergencyCardExistOnSlot6 Then 'Emergency_set 1st part
                For i = 0 To 4
                    ' The layout value of the row's relay decides which cells stay editable; a
                    ' value of 0 means no relay and locks all three value cells.
                    Select Case _RelaysLayout(31 + i)
                        Case 0 ' NOT EXIST
                            dg_display.TheDataGrid.Rows(i).Cells(2).ReadOnly = True 'Diff can't be edited
                            dg_display.TheDataGrid.Rows(i).Cells(3).ReadOnly = True 'Day can't be edited
                            dg_display.TheDataGrid.Rows(i).Cells(4).ReadOnly = True 'OP can't be edited
                            dg_display.TheDataGrid.Rows(i).Cells(2).Style.BackColor = Color.LightGray
                            dg_display.TheDataGrid.Rows(i).Cells(3).Style.BackColor = Color.LightGray
                            dg_display.TheDataGrid.Rows(i).Cells(4).Style.BackColor = Color.LightGray
                        ' Heating relays keep only the difference editable.
                        Case Relays.HEAT1 To Relays.RADIANT8IGNITION
                            dg_display.TheDataGrid.Rows(i).Cells(4).ReadOnly = True 'OP can't be edited
                            dg_display.TheDataGrid.Rows(i).Cells(3).ReadOnly = True 'Day can't be edited
                            dg_display.TheDataGrid.Rows(i).Cells(3).Style.BackColor = Color.LightGray
                            dg_display.TheDataGrid.Rows(i).Cells(4).Style.BackColor = Color.LightGray
                        ' Fan rows get a two-item combo for operation, and their difference and
                        ' day stay editable.
                        Case Relays.TUN_FAN1 To Relays.STIRFAN15 ' FANS
                            dg_display.CellPresentation(i, 4) = New DataGridViewComboBoxCell
                            dg_display.ComboCellList(i, 4) = m_listStrMinVentTemp(0)
                            dg_display.ComboCellList(i, 4) = m_listStrMinVentTemp(1)
                        ' Cooling relays and foggers, like heaters, keep only the difference
                        ' editable.
                        Case Relays.COOL1 To Relays.FOGGER4 ' COOLING FOGGERS
                            dg_display.TheDataGrid.Rows(i).Cells(4).ReadOnly = True 'OP can't be edited
                            dg_display.TheDataGrid.Rows(i).Cells(3).ReadOnly = True 'Day can't be edited
                            dg_display.TheDataGrid.Rows(i).Cells(3).Style.BackColor = Color.LightGray
                            dg_display.TheDataGrid.Rows(i).Cells(4).Style.BackColor = Color.LightGray
                        ' Relays from CURT1_Op to AS_RELAY_80 get an on/off combo, and only the
                        ' operation stays editable.
                        Case Relays.CURT1_Op To Relays.AS_RELAY_80 ' OPENING RELAYS
                            ' ******* CURTAIN/ CONTROLLER OPERATION FAN /OPENING/COOLING FANS AND 0-10 VOLT HEATER ON OR OFF *******
                            dg_display.CellPresentation(i, 4) = New DataGridViewComboBoxCell
                            dg_display.ComboCellList(i, 4) = m_listStrOnOff(0)
                            dg_display.ComboCellList(i, 4) = m_listStrOnOff(1)
                            dg_display.TheDataGrid.Rows(i).Cells(2).ReadOnly = True 'Diff can't be edited
                            dg_display.TheDataGrid.Rows(i).Cells(3).ReadOnly = True 'Day can't be edited
                            dg_display.TheDataGrid.Rows(i).Cells(2).Style.BackColor = Color.LightGray
                            dg_display.TheDataGrid.Rows(i).Cells(3).Style.BackColor = Color.LightGray
                    End Select
                    k = k + 1
                Next
            End If
            ' The second card reads its layout from j + i: with both cards i runs 5–9 and j is 31,
            ' and with only the second card i runs 0–4 and j is 36; either way this gives
            ' positions 36–40.
            If k = 0 Then j = 36 Else j = 31
            If m_boolEmergencyCardExistOnSlot7 Then 'Emergency_set 2nd part
                ' The last row is m_intTableTotalRows - 1, which SetRowsAndColsNumVer1 set to 9 or
                ' 4.
                For i = k To m_intTableTotalRows - 1
                    Select Case _RelaysLayout(j + i)
                        Case 0 ' NOT EXIST
                            dg_display.TheDataGrid.Rows(i).Cells(2).ReadOnly = True 'Diff can't be edited
                            dg_display.TheDataGrid.Rows(i).Cells(3).ReadOnly = True 'Day can't be edited
                            dg_display.TheDataGrid.Rows(i).Cells(4).ReadOnly = True 'OP can't be edited
                            dg_display.TheDataGrid.Rows(i).Cells(2).Style.BackColor = Color.LightGray
                            dg_display.TheDataGrid.Rows(i).Cells(3).Style.BackColor = Color.LightGray
                            dg_display.TheDataGrid.Rows(i).Cells(4).Style.BackColor = Color.LightGray
                        Case Relays.HEAT1 To Relays.RADIANT8IGNITION
                            dg_display.TheDataGrid.Rows(i).Cells(4).ReadOnly = True 'OP can't be edited
                            dg_display.TheDataGrid.Rows(i).Cells(3).ReadOnly = True 'Day can't be edited
                            dg_display.TheDataGrid.Rows(i).Cells(3).Style.BackColor = Color.LightGray
                            dg_display.TheDataGrid.Rows(i).Cells(4).Style.BackColor = Color.LightGray
                        Case Relays.TUN_FAN1 To Relays.STIRFAN15 ' FANS
                            dg_display.CellPresentation(i, 4) = New DataGridViewComboBoxCell
                            dg_display.ComboCellList(i, 4) = m_listStrMinVentTemp(0)
                            dg_display.ComboCellList(i, 4) = m_listStrMinVentTemp(1)
                        Case Relays.COOL1 To Relays.FOGGER4 ' COOLING FOGGERS
                            dg_display.TheDataGrid.Rows(i).Cells(4).ReadOnly = True 'OP can't be edited
                            dg_display.TheDataGrid.Rows(i).Cells(3).ReadOnly = True 'Day can't be edited
                            dg_display.TheDataGrid.Rows(i).Cells(3).Style.BackColor = Color.LightGray
                            dg_display.TheDataGrid.Rows(i).Cells(4).Style.BackColor = Color.LightGray
                        Case Relays.CURT1_Op To Relays.AS_RELAY_80 ' OPENING RELAYS
                            dg_display.CellPresentation(i, 4) = New DataGridViewComboBoxCell
                            dg_display.ComboCellList(i, 4) = m_listStrOnOff(0)
                            dg_display.ComboCellList(i, 4) = m_listStrOnOff(1)
                            dg_display.TheDataGrid.Rows(i).Cells(2).ReadOnly = True 'Diff can't be edited
                            dg_display.TheDataGrid.Rows(i).Cells(3).ReadOnly = True 'Day can't be edited
                            dg_display.TheDataGrid.Rows(i).Cells(2).Style.BackColor = Color.LightGray
                            dg_display.TheDataGrid.Rows(i).Cells(3).Style.BackColor = Color.LightGray
                    End Select
                Next
            End If
            ' The upper label shows the system low and high differences with one decimal, so
            ' InitializeTable must have found a Sys_EmergencySet.
            m_strUpperInfoLabelText = CStr(Language.Item("PP_Message_Backup")) & " - " & CStr(Language.Item("PP_Message_Backup1")) & "  " & String.Format("{0:0.0}", _Sys_EmergencySet.LowDiff) & "  " & CStr(Language.Item("PP_Message_Backup2")) & "  " & String.Format("{0:0.0}", _Sys_EmergencySet.HighDiff)
            Return True
        End If

    End Function

    ''' <summary>
    ''' For versions other than 1, the grid size is left unchanged.
    ''' </summary>
    Public Overloads Overrides Sub SetRowsAndColsNum()
        If Table_Version = 1 Then
            SetRowsAndColsNumVer1()
        End If
    End Sub

    Private Overloads Sub SetRowsAndColsNumVer1()
        ' With no card, the previous row and column counts are kept.
        If m_intArrayEmergencyCardSlotLocation.Count = 0 Then Exit Sub 'no card
        ' One card gives 5 rows and two cards give 10; there are always 5 columns.
        m_intTableTotalRows = 5 * m_intArrayEmergencyCardSlotLocation.Count
        m_intTableTotalColumns = 5
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        If Table_Version = 1 Then
            UpdateDataGridVer1(dg_table)
        End If
    End Sub

    ''' <summary>
    ''' Fills the table from the records, choosing by relay type which cells get values and which
    ''' stay empty, then stores the defaults and the temperature unit.
    ''' </summary>
    Private Sub UpdateDataGridVer1(ByRef dg_table As DalnoMex.datagridTable)
        If m_intArrayEmergencyCardSlotLocation.Count = 0 Then Exit Sub 'no card
        Dim i As Integer
        Dim k As Integer
        Dim j As Integer
        Dim max_rel_cnt As Integer

        ' k counts the first card's rows, ending at 5 or 0, and is the starting row of the second
        ' card.
        k = 0
        If m_boolEmergencyCardExistOnSlot6 Then 'Emergency_set 1st part
            For i = 0 To 4
                ' Column 0 shows the layout position itself, 31–35 for these rows.
                dg_table.AddData(i + 31, i, 0)
                dg_table.AddData(GetRelayLanguageString(CInt(_RelaysLayout(31 + i))), i, 1)

                ' A difference is shown only for an existing relay up to FOGGER4 (heating, fans,
                ' cooling); relays above FOGGER4 get none.
                If CInt(_RelaysLayout(31 + i)) <= Relays.FOGGER4 And _RelaysLayout(31 + i) <> 0 Then
                    'diff
                    dg_table.AddData(DiffToView(emerg_set(i).Diff), i, 2)
                    ' Heater differences are displayed negated: a converted value of 1.5 is
                    ' rewritten as -1.5, which ValueValidationVer1 checks against the range down
                    ' to DiffToView(-25.0) and UpdateStructVer1 negates back.
                    If _RelaysLayout(31 + i) <= Relays.RADIANT8IGNITION Then dg_table.AddData(Val(dg_table(i, 2)) * -1, i, 2)
                    ' Day applies only to fans, whose layout values lie above RADIANT8IGNITION and
                    ' below COOL1.
                    If CInt(_RelaysLayout(31 + i)) > Relays.RADIANT8IGNITION And CInt(_RelaysLayout(31 + i)) < Relays.COOL1 Then
                        'day
                        dg_table.AddData(emerg_set(i).Day, i, 3)
                    Else
                        dg_table.AddData("", i, 3)
                    End If
                Else
                    ' Empty cells mark values that do not apply to this relay.
                    dg_table.AddData("", i, 2)
                    dg_table.AddData("", i, 3)
                End If

                'op
                If CInt(_RelaysLayout(31 + i)) > Relays.FOGGER4 Then 'cooling fans
                    ' Operation is used as an index into a two-entry list; relays above FOGGER4
                    ' show the on/off text, so Operation 1 shows m_listStrOnOff(1).
                    dg_table.AddData(m_listStrOnOff(CInt(emerg_set(i).Operation)), i, 4)
                ElseIf CInt(_RelaysLayout(31 + i)) > Relays.RADIANT8IGNITION And CInt(_RelaysLayout(31 + i)) < Relays.COOL1 Then ' fans venets
                    ' Fans show their operation from the minimum-vent-temperature list; heaters,
                    ' cooling relays and empty layouts show nothing.
                    dg_table.AddData(m_listStrMinVentTemp(CInt(emerg_set(i).Operation)), i, 4)
                Else
                    dg_table.AddData("", i, 4)
                End If
                k = k + 1
            Next

        End If
        ' This is the same base choice as in DisplayDataGridVer1, so the second card's rows always
        ' read layout 36–40.
        If k = 0 Then j = 36 Else j = 31
        ' The second card's records start at index 5 regardless of which rows they occupy.
        max_rel_cnt = 5

        If m_boolEmergencyCardExistOnSlot7 Then 'Emergency_set 2nd part
            For i = k To m_intTableTotalRows - 1
                ' Column 0 shows layout positions 36–40.
                dg_table.AddData(i + j, i, 0)
                dg_table.AddData(GetRelayLanguageString(CInt(_RelaysLayout(j + i))), i, 1)

                If CInt(_RelaysLayout(j + i)) <= Relays.FOGGER4 And _RelaysLayout(j + i) <> 0 Then
                    'diff
                    dg_table.AddData(DiffToView(emerg_set(max_rel_cnt).Diff), i, 2)
                    ' This is the same heater sign flip as for the first card.
                    If _RelaysLayout(j + i) <= Relays.RADIANT8IGNITION Then dg_table.AddData(Val(dg_table(i, 2)) * -1, i, 2)
                    If CInt(_RelaysLayout(j + i)) > Relays.RADIANT8IGNITION And CInt(_RelaysLayout(j + i)) < Relays.COOL1 Then
                        'day
                        dg_table.AddData(emerg_set(max_rel_cnt).Day, i, 3)
                    Else
                        dg_table.AddData("", i, 3)
                    End If
                Else
                    dg_table.AddData("", i, 2)
                    dg_table.AddData("", i, 3)
                End If

                'op
                If CInt(_RelaysLayout(j + i)) > Relays.FOGGER4 Then 'cooling fans
                    dg_table.AddData(m_listStrOnOff(CInt(emerg_set(max_rel_cnt).Operation)), i, 4)
                ElseIf CInt(_RelaysLayout(j + i)) > Relays.RADIANT8IGNITION And CInt(_RelaysLayout(j + i)) < Relays.COOL1 Then 'fans venets
                    dg_table.AddData(m_listStrMinVentTemp(CInt(emerg_set(max_rel_cnt).Operation)), i, 4)
                Else
                    dg_table.AddData("", i, 4)
                End If
                ' The record index advances with the row, so with only the second card row 0 uses
                ' record 5 and row 4 uses record 9.
                max_rel_cnt = max_rel_cnt + 1
            Next
        End If


        'the following 2 tables must be the last functions performed, do not change that order!
        'sets the initial default value in the help array
        UpdateHelpArray(dg_table)


        ' Passes the current temp_unit to the system emergency object after every table fill.
        _Sys_EmergencySet.TemperatureUnit = temp_unit

    End Sub

    ''' <summary>
    ''' AbortTransmit is never changed here, and for versions other than 1 the records stay as they
    ''' were.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If Table_Version = 1 Then
            UpdateStructVer1(dg_table, dg_display)
        End If
    End Sub

    ''' <summary>
    ''' Works as the inverse of UpdateDataGridVer1, writing edited cells back with the same
    ''' row-to-layout and row-to-record mapping; fields that do not apply to a relay keep their
    ''' previous record values.
    ''' </summary>
    Private Sub UpdateStructVer1(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As DalnoMex.datagridDisplay)
        Dim i As Integer
        Dim k As Integer
        Dim j As Integer
        Dim max_rel_cnt As Integer


        ' k again ends at 5 or 0 and becomes the starting row of the second card.
        k = 0
        If m_boolEmergencyCardExistOnSlot6 Then 'Emergency_set 1st part
            For i = 0 To 4
                'if diff, day and op displayed
                If CInt(_RelaysLayout(31 + i)) <= Relays.FOGGER4 And _RelaysLayout(31 + i) <> 0 Then
                    'diff
                    emerg_set(i).Diff = DiffToTransmit(dg_table(i, 2))
                    ' Undoes the display negation for heaters, so the stored value has the sign it
                    ' had before UpdateDataGridVer1 flipped it.
                    If CInt(_RelaysLayout(31 + i)) <= Relays.RADIANT8IGNITION Then
                        emerg_set(i).Diff = emerg_set(i).Diff * -1
                    End If

                    ' Day is written back only for fans, matching where it was shown.
                    If CInt(_RelaysLayout(31 + i)) > Relays.RADIANT8IGNITION And CInt(_RelaysLayout(31 + i)) < Relays.COOL1 Then 'fans
                        emerg_set(i).Day = dg_table(i, 3)
                    End If
                End If


                ' Operation is read from dg_display rather than dg_table, both for relays above
                ' FOGGER4 and for fans; heaters, cooling relays and empty layouts leave it
                ' unchanged.
                If CInt(_RelaysLayout(31 + i)) > Relays.FOGGER4 Then 'cooling fans
                    emerg_set(i).Operation = dg_display(i, 4)
                ElseIf CInt(_RelaysLayout(31 + i)) > Relays.RADIANT8IGNITION And CInt(_RelaysLayout(31 + i)) < Relays.COOL1 Then 'fans
                    emerg_set(i).Operation = dg_display(i, 4)
                End If
                k = k + 1
            Next
        End If

        ' The second card maps to layout 36–40 whatever rows it occupies.
        If k = 0 Then j = 36 Else j = 31
        ' The second card writes records 5–9.
        max_rel_cnt = 5


        If m_boolEmergencyCardExistOnSlot7 Then 'Emergency_set 2nd part
            For i = k To m_intTableTotalRows - 1
                'if diff, day and op displayed
                If CInt(_RelaysLayout(j + i)) <= Relays.FOGGER4 And _RelaysLayout(j + i) <> 0 Then
                    'diff
                    emerg_set(max_rel_cnt).Diff = DiffToTransmit(dg_table(i, 2))
                    If CInt(_RelaysLayout(j + i)) <= Relays.RADIANT8IGNITION Then
                        emerg_set(max_rel_cnt).Diff = emerg_set(max_rel_cnt).Diff * -1
                    End If

                    If CInt(_RelaysLayout(j + i)) > Relays.RADIANT8IGNITION And CInt(_RelaysLayout(j + i)) < Relays.COOL1 Then 'fans
                        emerg_set(max_rel_cnt).Day = dg_table(i, 3)
                    End If
                End If

                If CInt(_RelaysLayout(j + i)) > Relays.FOGGER4 Then 'cooling fans
                    emerg_set(max_rel_cnt).Operation = dg_display(i, 4)
                ElseIf CInt(_RelaysLayout(j + i)) > Relays.RADIANT8IGNITION And CInt(_RelaysLayout(j + i)) < Relays.COOL1 Then 'fans
                    emerg_set(max_rel_cnt).Operation = dg_display(i, 4)
                End If
                max_rel_cnt = max_rel_cnt + 1
            Next
        End If

    End Sub

    ''' <summary>
    ''' Called for an edited cell; for versions other than 1, the value is accepted without checks.
    ''' </summary>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        If Table_Version = 1 Then
            ValueValidationVer1(row_num, col_num, dg_table)
        End If
    End Sub

    ''' <summary>
    ''' Checks one edited cell and restores its last accepted value from help_array on empty,
    ''' non-numeric, CheckMinus-rejected or out-of-range input; a value that passes is stored in
    ''' help_array as the new fallback.
    ''' </summary>
    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Dim min As Object = 0
        Dim max As Object = 0
        Dim cell_value As Object = dg_table(row_num, col_num)

        ' Empty input restores the previous value without a message.
        If cell_value.ToString = "" Then 'check if empty
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            ' The layout base depends on the first card: with it, row 7 maps to 31 + 7 = 38, and
            ' without it, row 2 maps to 36 + 2 = 38, the same relay.
            If m_boolEmergencyCardExistOnSlot6 Then
                Select Case _RelaysLayout(row_num + 31)
                    ' Heaters and empty layouts are checked against DiffToView(-25.0) up to 0 in
                    ' any column, matching the sign flip applied when the table was filled.
                    Case 0 To Relays.RADIANT8IGNITION  'in DIFF all venets are same
                        If ((DalnoMex.Utilities.CheckMinus(cell_value) = False Or Not IsNumeric(cell_value))) Then
                            dg_table(row_num, col_num) = help_array(row_num, col_num) : Return
                        Else
                            max = 0 : min = DiffToView(-25.0)
                        End If
                    Case Else
                        ' Other relay types are checked column by column.
                        Select Case col_num
                            Case 2
                                If (DalnoMex.Utilities.CheckMinus(cell_value) = False Or Not IsNumeric(cell_value)) Then
                                    dg_table(row_num, col_num) = help_array(row_num, col_num) : Return
                                Else
                                    ' Difference limits pass through DiffToView so they are in the
                                    ' same form as the displayed differences.
                                    max = DiffToView(25.0) : min = DiffToView(0.0)
                                End If
                            Case 3
                                If (DalnoMex.Utilities.CheckMinus(cell_value) = False Or Not IsNumeric(cell_value)) Then
                                    dg_table(row_num, col_num) = help_array(row_num, col_num) : Return
                                Else
                                    ' Day accepts whole range 0 to 999.
                                    min = 0 : max = 999
                                End If
                            ' Operation comes from a combo list, so no range check is made and
                            ' help_array is not updated.
                            Case 4
                                Exit Sub
                        End Select
                End Select
            Else
                ' Without the first card, rows map to layout 36 onward, and the same rules apply
                ' as in the branch above.
                Select Case _RelaysLayout(row_num + 36)
                    Case 0 To Relays.RADIANT8IGNITION  'in DIFF all venets are same
                        If ((DalnoMex.Utilities.CheckMinus(cell_value) = False Or Not IsNumeric(cell_value))) Then
                            dg_table(row_num, col_num) = help_array(row_num, col_num) : Return
                        Else
                            max = 0 : min = DiffToView(-25.0)
                        End If
                    Case Else
                        Select Case col_num
                            Case 2
                                If (DalnoMex.Utilities.CheckMinus(cell_value) = False Or Not IsNumeric(cell_value)) Then
                                    dg_table(row_num, col_num) = help_array(row_num, col_num) : Return
                                Else
                                    max = DiffToView(25.0) : min = DiffToView(0.0)
                                End If
                            Case 3
                                If (DalnoMex.Utilities.CheckMinus(cell_value) = False Or Not IsNumeric(cell_value)) Then
                                    dg_table(row_num, col_num) = help_array(row_num, col_num) : Return
                                Else
                                    min = 0 : max = 999
                                End If
                            Case 4
                                Exit Sub

                        End Select
                End Select
            End If

            ' On failure the limits are shown in a message and the previous value is put back; on
            ' success the value becomes the fallback for later edits.
            If Not (DalnoMex.Utilities.CheckMinMaxValue(cell_value, min, max)) Then
                DalnoMex.Utilities.ShowMinMaxMsg(CStr(Me.Language.Item("PB_Message5")), min, max)
                dg_table(row_num, col_num) = help_array(row_num, col_num)
            Else
                help_array(row_num, col_num) = cell_value
            End If
        End If

    End Sub

End Class
