' Edits the emergency (backup) relay table: each row pairs one relay position with a temperature
' difference, a day and an operation choice. Data moves from the raw buffer into emerg_set
' (CopyData), then into the grid table (ConvertDataFromStructureToDataTable), and edited cells go
' back into emerg_set (UpdateStruct). Up to two emergency relay cards are handled, at switch-card
' slots 7 and 8. Card 7 owns relay positions 31–35 and emerg_set entries 0–4, and card 8 owns
' positions 36–40 and entries 5–9. InitializeTable must run first, because every later method uses
' the related SwitchCards, RelayLayout and Sys_EmergencySet objects without checking for Nothing.
Imports System.Diagnostics.Eventing.Reader
Imports SolnoLio
Imports DalnoMex
Imports System.Windows.Forms
Imports DalnoMex.Utilities
Imports Belrirel.cStartup

Public Class EmergencySetting
    Inherits cPlatinumTable


    ''' <summary>
    ''' Ten records cover two cards of five relays each.
    ''' </summary>
    Const ARRAY_SIZE As Short = 10
    ''' <summary>
    ''' Entries 0–4 belong to card 7 and entries 5–9 to card 8, whichever grid rows show them.
    ''' </summary>
    Private emerg_set(ARRAY_SIZE - 1) As EmergencySetting_Struct
    '-----------------------------------------------------------
    Private m_objSwitchCards As SwitchCards
    ''' <summary>
    ''' Indexed by relay position, where positions 31–40 are the emergency outputs. The value at
    ''' each position picks how a row is edited and shown.
    ''' </summary>
    Private m_objRelayLayout As RelayLayout
    ''' <summary>
    ''' Supplies the LowDiff/HighDiff values for the upper label, and receives the temperature unit.
    ''' </summary>
    Private m_objSys_EmergencySet As Sys_EmergencySet
    '-----------------------------------------------------------

    Public Sub New()
        ' These values go to base-class fields and are not read anywhere else in this class.
        m_intTableCommandID = 50
        _ShowColumnsHeader = True
        m_strTableName = "Menu_2_11P"
        enable_send_to = True
        m_boolShowUpLabel = True
    End Sub

    ''' <param name="TablePreferncesSet">list of preferences (operator level)</param>
    ''' <param name="RelatedObjects">list of related objects</param>
    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional ByVal RelatedObjects As Generic.List(Of Object) = Nothing)
        ' The base call fills _RelatedObjects, which the loop below scans.
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        For i = 0 To _RelatedObjects.Count - 1

            ' Objects are matched by runtime type name. An object whose type is not listed is
            ' ignored, and if a type appears twice, the later one wins.
            Select Case _RelatedObjects(i).GetType.Name
                Case "SwitchCards" : m_objSwitchCards = _RelatedObjects(i)
                Case "RelayLayout" : m_objRelayLayout = _RelatedObjects(i)
                Case "Sys_EmergencySet" : m_objSys_EmergencySet = _RelatedObjects(i)
            End Select
        Next
    End Sub


    Public Overrides Sub CopyData(data_direction As DataDirection)
        ' Only version 1 is handled; for any other version the method does nothing.
        Select Case Table_Version
            Case 1 : Call CopyDataVer1(data_direction)
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' i is the running read/write position in conv_buf, shared by all three ElementConverter
    ''' calls.
    ''' </summary>
    Private Sub CopyDataVer1(data_direction As DataDirection)
        Dim i As Integer
        i = 1
        Dim element As Integer
        Dim j As Integer

        ' The loop steps by the size of one record, so it runs once per record in the table data.
        ' element starts at 0 and moves one slot per pass.
        For j = 1 To m_intTotalTableDataSize Step Len(emerg_set(0))
            ' The field order Day, Operation, Diff must match the record layout in the buffer.
            ElementConverter(conv_buf, emerg_set(element).Day, data_direction, i, IsBigEndian)
            ElementConverter(conv_buf, emerg_set(element).Operation, data_direction, i, IsBigEndian)
            ElementConverter(conv_buf, emerg_set(element).Diff, data_direction, i, IsBigEndian)
            element = element + 1
        Next
        ' The label shows LowDiff and HighDiff to one decimal, for example 1.5 and 3.0.
        m_strUpperInfoLabelText = Language("PPE_Message_Backup0") & " - " & Language("PPE_Message_Backup1") & "  " & String.Format("{0:0.0}", m_objSys_EmergencySet.LowDiff) & "  " & Language("PPE_Message_Backup2")
        m_strUpperInfoLabelText &= "  " & String.Format("{0:0.0}", m_objSys_EmergencySet.HighDiff)
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        ' For any version other than 1, the Function returns its default value, False.
        Select Case Table_Version
            Case 1 : PrepareGridForDisplay = DisplayDataGridVer1(dg_display)
            Case Else

        End Select
    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As datagridDisplay) As Boolean

        Dim col As Integer, row As Integer, iRelayNum As Integer


        ' Without an emergency card, the user is told and the grid is reported as not prepared.
        If m_objSwitchCards.EmergencyCardExist = False Then
            MessageBox.Show(CStr(Language("PPE_Massage_Backup")))
            Return False
        End If
        dg_display.TheDataGrid.Columns(0).HeaderText = Language("PPE_Emergency_Setting0")
        dg_display.TheDataGrid.Columns(1).HeaderText = Language("PPE_Emergency_Setting1")
        dg_display.TheDataGrid.Columns(2).HeaderText = Language("PPE_Emergency_Setting2")
        dg_display.TheDataGrid.Columns(3).HeaderText = Language("PPE_Emergency_Setting3")
        dg_display.TheDataGrid.Columns(4).HeaderText = Language("PPE_Emergency_Setting4")

        For col = 0 To m_intTableTotalColumns - 1
            dg_display.ColumnAlignment(col) = DataGridViewContentAlignment.MiddleCenter
        Next
        ' Column 1 holds the relay name, so it is left-aligned while every other column is
        ' centred. Columns 0 and 1, the number and the name, are never editable.
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnFormat(2) = "{0:0.0}"
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.TheDataGrid.Columns(1).ReadOnly = True
        Dim is_there_34 As Integer
        is_there_34 = 0

        ' Card 7 rows 0–4 map to relay positions 31–35. The kind of relay at each position decides
        ' which of columns 2–4 stay editable; locked cells are also greyed.
        If m_objSwitchCards(7) = RelayCardType.NoAlarmDesignedCard Then

            For row = 0 To 4
                Select Case m_objRelayLayout(31 + row)
                    Case Relays.NONE
                        dg_display.TheDataGrid.Rows(row).Cells(2).ReadOnly = True
                        dg_display.TheDataGrid.Rows(row).Cells(3).ReadOnly = True
                        dg_display.TheDataGrid.Rows(row).Cells(4).ReadOnly = True
                        dg_display.TheDataGrid.Rows(row).Cells(2).Style.BackColor = Color.LightGray
                        dg_display.TheDataGrid.Rows(row).Cells(3).Style.BackColor = Color.LightGray
                        dg_display.TheDataGrid.Rows(row).Cells(4).Style.BackColor = Color.LightGray

                    ' Relays 1–40 edit only the difference in column 2.
                    Case 1 To 40
                        dg_display.TheDataGrid.Rows(row).Cells(4).ReadOnly = True
                        dg_display.TheDataGrid.Rows(row).Cells(3).ReadOnly = True
                        dg_display.TheDataGrid.Rows(row).Cells(3).Style.BackColor = Color.LightGray
                        dg_display.TheDataGrid.Rows(row).Cells(4).Style.BackColor = Color.LightGray

                    ' Relays 41–87 keep the difference and day editable and get a combo in column
                    ' 4. The combo offers PPE_Backup3/PPE_Backup4, the same strings
                    ' UpdateDataGridVer1 shows as Operation+3 for this range.
                    Case 41 To 87
                        dg_display.CellPresentation(row, 4) = New DataGridViewComboBoxCell
                        dg_display.ComboCellList(row, 4) = Language("PPE_Backup3")
                        dg_display.ComboCellList(row, 4) = Language("PPE_Backup4")

                    ' Relays 89–96 edit only column 2, like 1–40.
                    Case 89 To 96
                        dg_display.TheDataGrid.Rows(row).Cells(4).ReadOnly = True
                        dg_display.TheDataGrid.Rows(row).Cells(3).ReadOnly = True
                        dg_display.TheDataGrid.Rows(row).Cells(3).Style.BackColor = Color.LightGray
                        dg_display.TheDataGrid.Rows(row).Cells(4).Style.BackColor = Color.LightGray

                    ' Relays 101–185 edit only the operation combo, which uses
                    ' PPE_Backup1/PPE_Backup2 to match Operation+1 in UpdateDataGridVer1.
                    Case 101 To 185
                        dg_display.CellPresentation(row, 4) = New DataGridViewComboBoxCell
                        dg_display.ComboCellList(row, 4) = Language("PPE_Backup1")
                        dg_display.ComboCellList(row, 4) = Language("PPE_Backup2")
                        dg_display.TheDataGrid.Rows(row).Cells(2).ReadOnly = True
                        dg_display.TheDataGrid.Rows(row).Cells(3).ReadOnly = True
                        dg_display.TheDataGrid.Rows(row).Cells(2).Style.BackColor = Color.LightGray
                        dg_display.TheDataGrid.Rows(row).Cells(3).Style.BackColor = Color.LightGray
                End Select

                ' After the card 7 loop this counter is 5, otherwise 0. It is both the first row
                ' for card 8 and the switch for the relay base below.
                is_there_34 = is_there_34 + 1

            Next
        End If
        ' Card 8 rows use base 36 when they start at row 0. When they follow card 7 they use base
        ' 31, so row 5 + 31 still gives position 36.
        If is_there_34 = 0 Then
            iRelayNum = 36
        Else
            iRelayNum = 31
        End If


        If m_objSwitchCards(8) = RelayCardType.NoAlarmDesignedCard Then
            ' Both cards (10 rows): rows 5–9 go to positions 36–40. Only card 8 (5 rows): rows 0–4
            ' go to 36–40. Only card 7: the range runs 5 to 4 and is skipped.
            For row = is_there_34 To m_intTableTotalRows - 1
                Select Case m_objRelayLayout(iRelayNum + row)
                    Case Relays.NONE
                        dg_display.TheDataGrid.Rows(row).Cells(2).ReadOnly = True
                        dg_display.TheDataGrid.Rows(row).Cells(3).ReadOnly = True
                        dg_display.TheDataGrid.Rows(row).Cells(4).ReadOnly = True
                        dg_display.TheDataGrid.Rows(row).Cells(2).Style.BackColor = Color.LightGray
                        dg_display.TheDataGrid.Rows(row).Cells(3).Style.BackColor = Color.LightGray
                        dg_display.TheDataGrid.Rows(row).Cells(4).Style.BackColor = Color.LightGray

                    Case 1 To 40
                        dg_display.TheDataGrid.Rows(row).Cells(4).ReadOnly = True
                        dg_display.TheDataGrid.Rows(row).Cells(3).ReadOnly = True
                        dg_display.TheDataGrid.Rows(row).Cells(3).Style.BackColor = Color.LightGray
                        dg_display.TheDataGrid.Rows(row).Cells(4).Style.BackColor = Color.LightGray

                    Case 41 To 87
                        dg_display.CellPresentation(row, 4) = New DataGridViewComboBoxCell
                        dg_display.ComboCellList(row, 4) = Language("PPE_Backup3")
                        dg_display.ComboCellList(row, 4) = Language("PPE_Backup4")

                    Case 89 To 96
                        dg_display.TheDataGrid.Rows(row).Cells(4).ReadOnly = True
                        dg_display.TheDataGrid.Rows(row).Cells(3).ReadOnly = True
                        dg_display.TheDataGrid.Rows(row).Cells(3).Style.BackColor = Color.LightGray
                        dg_display.TheDataGrid.Rows(row).Cells(4).Style.BackColor = Color.LightGray

                    Case 101 To 185
                        dg_display.CellPresentation(row, 4) = New DataGridViewComboBoxCell
                        dg_display.ComboCellList(row, 4) = Language("PPE_Backup1")
                        dg_display.ComboCellList(row, 4) = Language("PPE_Backup2")
                        dg_display.TheDataGrid.Rows(row).Cells(2).ReadOnly = True
                        dg_display.TheDataGrid.Rows(row).Cells(3).ReadOnly = True
                        dg_display.TheDataGrid.Rows(row).Cells(2).Style.BackColor = Color.LightGray
                        dg_display.TheDataGrid.Rows(row).Cells(3).Style.BackColor = Color.LightGray
                End Select
            Next
        End If


        Return True
    End Function


    Public Overrides Sub SetRowsAndColsNum()
        Select Case Table_Version
            Case 1 : Call SetRowsAndColsNumVer1()
            Case Else

        End Select
    End Sub

    Private Sub SetRowsAndColsNumVer1()
        ' Without an emergency card the row and column counts are left unchanged.
        If m_objSwitchCards.EmergencyCardExist = False Then
            'error
            Return
        End If

        ' Ten rows are used only when both slots hold the emergency card type. One such card, or
        ' none, gives five.
        If m_objSwitchCards(7) = RelayCardType.NoAlarmDesignedCard AndAlso m_objSwitchCards(8) = RelayCardType.NoAlarmDesignedCard Then
            m_intTableTotalRows = 10
        Else
            m_intTableTotalRows = 5
        End If
        m_intTableTotalColumns = 5
    End Sub


    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        Select Case Table_Version
            Case 1 : Call UpdateDataGridVer1(dg_table)
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' This method and UpdateStructVer1 use the same row-to-relay and row-to-element mapping, so
    ''' that edited values return to the same emerg_set slots.
    ''' </summary>
    Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)
        Dim row As Integer
        If m_objSwitchCards.EmergencyCardExist = False Then
            'error
            Return
        End If
        Dim is_there_34 As Integer
        is_there_34 = 0

        If m_objSwitchCards(7) = RelayCardType.NoAlarmDesignedCard Then

            For row = 0 To 4

                ' Column 0 shows the relay position number, for example 31 for row 0.
                dg_table.AddData(row + 31, row, 0)

                dg_table.AddData(GetRelayLanguageString(m_objRelayLayout(31 + row)), row, 1)

                ' Difference and day apply only to real relays up to 96. Any other row gets blank
                ' cells in columns 2 and 3.
                If m_objRelayLayout(31 + row) <= 96 And m_objRelayLayout(31 + row) <> Relays.NONE Then
                    dg_table.AddData(DiffToView(emerg_set(row).Diff), row, 2)

                    If m_objRelayLayout(31 + row) <= 40 Then
                        ' Relays 1–40 show the difference negated. If Diff converts to 2.0, the
                        ' cell shows -2.0, and UpdateStructVer1 negates it back on save.
                        dg_table.AddData(Val(dg_table.item(row, 2)) * -1, row, 2)
                    End If
                    If m_objRelayLayout(31 + row) > 40 And m_objRelayLayout(31 + row) < 89 Then
                        dg_table.AddData(emerg_set(row).Day, row, 3)
                    Else
                        dg_table.AddData("", row, 3)
                    End If
                Else
                    dg_table.AddData("", row, 2)
                    dg_table.AddData("", row, 3)
                End If

                ' The operation index picks a language key. For relays above 96, Operation 0 shows
                ' PPE_Backup1. For relays 41–88, the offset is 3, so 0 shows PPE_Backup3.
                If m_objRelayLayout(31 + row) > 96 Then
                    dg_table.AddData(Language("PPE_Backup" & CStr(emerg_set(row).Operation + 1)), row, 4)
                Else
                    If m_objRelayLayout(31 + row) > 40 And m_objRelayLayout(31 + row) < 89 Then
                        dg_table.AddData(Language("PPE_Backup" & CStr(emerg_set(row).Operation + 3)), row, 4)
                    Else
                        dg_table.AddData("", row, 4)
                    End If
                End If
                is_there_34 = is_there_34 + 1
            Next
        End If
        Dim iRelayNum As Integer
        If is_there_34 = 0 Then
            iRelayNum = 36
        Else
            iRelayNum = 31
        End If
        Dim element As Integer
        ' Card 8 values always come from entries 5–9, even when they show in rows 0–4.
        element = 5
        If m_objSwitchCards(8) = RelayCardType.NoAlarmDesignedCard Then
            For row = is_there_34 To m_intTableTotalRows - 1

                dg_table.AddData(row + iRelayNum, row, 0)
                dg_table.AddData(GetRelayLanguageString(m_objRelayLayout(iRelayNum + row)), row, 1)

                If m_objRelayLayout(iRelayNum + row) <= 96 And m_objRelayLayout(iRelayNum + row) <> Relays.NONE Then
                    dg_table.AddData(DiffToView(emerg_set(element).Diff), row, 2)

                    If m_objRelayLayout(iRelayNum + row) <= 40 Then
                        dg_table.AddData(Val(dg_table.item(row, 2)) * -1, row, 2)
                    End If
                    If m_objRelayLayout(iRelayNum + row) > 40 And m_objRelayLayout(iRelayNum + row) < 89 Then
                        dg_table.AddData(emerg_set(element).Day, row, 3)
                    Else
                        dg_table.AddData("", row, 3)
                    End If
                Else
                    dg_table.AddData("", row, 2)
                    dg_table.AddData("", row, 3)

                End If

                If m_objRelayLayout(iRelayNum + row) > 96 Then
                    dg_table.AddData(Language("PPE_Backup" & CStr(emerg_set(element).Operation + 1)), row, 4)
                Else
                    If m_objRelayLayout(iRelayNum + row) > 40 And m_objRelayLayout(iRelayNum + row) < 89 Then
                        dg_table.AddData(Language("PPE_Backup" & CStr(emerg_set(element).Operation + 3)), row, 4)
                    Else
                        dg_table.AddData("", row, 4)
                    End If
                End If
                element = element + 1

            Next
        End If

        ' help_array keeps the last accepted cell values, which ValueValidationVer1 restores when
        ' an entry is rejected.
        Call UpdateHelpArray(dg_table)

        'take care of emergency set since not working with menuPreferences
        m_objSys_EmergencySet.TemperatureUnit = temp_unit

    End Sub


    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        Select Case Table_Version
            Case 1 : Call UpdateStructVer1(dg_table, dg_display)
            Case Else
        End Select
    End Sub


    ''' <summary>
    ''' This is the reverse of UpdateDataGridVer1. Cells of rows whose relay kind hides them are not
    ''' written back, so their emerg_set values stay as they were.
    ''' </summary>
    Private Sub UpdateStructVer1(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)

        Dim row As Integer
        Dim is_there_34 As Integer
        is_there_34 = 0
        If m_objSwitchCards(7) = RelayCardType.NoAlarmDesignedCard Then
            For row = 0 To 4


                If m_objRelayLayout(31 + row) <= 96 And m_objRelayLayout(31 + row) <> Relays.NONE Then
                    emerg_set(row).Diff = DiffToTransmit(dg_table.item(row, 2))

                    If m_objRelayLayout(31 + row) <= 40 Then
                        ' This undoes the display negation for relays 1–40, so Diff is stored with
                        ' the opposite sign to the cell.
                        emerg_set(row).Diff = emerg_set(row).Diff * -1
                    End If
                    If m_objRelayLayout(31 + row) > 40 And m_objRelayLayout(31 + row) < 89 Then
                        emerg_set(row).Day = dg_table.item(row, 3)
                    End If
                End If


                If m_objRelayLayout(31 + row) > 96 Then
                    ' Operation is taken from the display grid, not dg_table, because column 4 is
                    ' a combo for these relay ranges.
                    emerg_set(row).Operation = dg_display.item(row, 4)
                Else
                    If m_objRelayLayout(31 + row) > 40 And m_objRelayLayout(31 + row) < 89 Then
                        emerg_set(row).Operation = dg_display.item(row, 4)
                    End If
                End If
                is_there_34 = is_there_34 + 1
            Next
        End If
        Dim iRelayNum As Integer
        If is_there_34 = 0 Then
            iRelayNum = 36
        Else
            iRelayNum = 31
        End If
        Dim element As Integer
        ' Card 8 writes to entries 5–9, the same slots UpdateDataGridVer1 read them from.
        element = 5
        If m_objSwitchCards(8) = RelayCardType.NoAlarmDesignedCard Then
            For row = is_there_34 To m_intTableTotalRows - 1

                If m_objRelayLayout(iRelayNum + row) <= 96 And m_objRelayLayout(iRelayNum + row) <> Relays.NONE Then
                    emerg_set(element).Diff = DiffToTransmit(dg_table.item(row, 2))
                    If m_objRelayLayout(iRelayNum + row) <= 40 Then
                        emerg_set(element).Diff = emerg_set(element).Diff * -1
                    End If
                    If m_objRelayLayout(iRelayNum + row) > 40 And m_objRelayLayout(iRelayNum + row) < 89 Then
                        emerg_set(element).Day = dg_table.item(row, 3)
                    End If

                End If

                If m_objRelayLayout(iRelayNum + row) > 96 Then
                    emerg_set(element).Operation = dg_display.item(row, 4)
                Else
                    If m_objRelayLayout(iRelayNum + row) > 40 And m_objRelayLayout(iRelayNum + row) < 89 Then
                        emerg_set(element).Operation = dg_display.item(row, 4)
                    End If
                End If
                element = element + 1
            Next
        End If

    End Sub

    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable)
        Select Case Table_Version
            Case 1 : Call ValueValidationVer1(row_num, col_num, dg_table)
            Case Else
        End Select

    End Sub

    ''' <summary>
    ''' An empty or invalid entry restores the cell from help_array, the last accepted value. An
    ''' accepted entry replaces that saved value.
    ''' </summary>
    Private Sub ValueValidationVer1(row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable)
        Dim min_value, max_value As Object

        min_value = 0
        max_value = 0

        Dim value As Object
        value = dg_table.item(row_num, col_num)

        ' Clearing a cell is treated as cancelling the edit.
        If value.ToString = "" Then
            dg_table.item(row_num, col_num) = help_array(row_num, col_num)
            Return
        End If

        Dim relay_num As Integer
        ' With card 7 fitted, rows map from position 31. Otherwise only card 8 rows exist,
        ' starting at 36. With both cards, row 5 + 31 still reaches 36.
        If m_objSwitchCards(7) = RelayCardType.NoAlarmDesignedCard Then
            relay_num = m_objRelayLayout(row_num + 31)

            ' Relays from Relays.NONE up to 40 have only column 2 editable, and take a negative
            ' difference from DiffToView(-25) up to 0.
            If relay_num >= Relays.NONE AndAlso relay_num <= 40 Then
                ' Or evaluates both checks; if either one fails, the previous value is restored.
                If CheckMinus(value) = False Or IsNumeric(value) = False Then
                    dg_table.item(row_num, col_num) = help_array(row_num, col_num)
                    Return
                End If

                max_value = 0

                min_value = DiffToView(-25)
            Else
                Select Case col_num

                    ' For the other relays, the difference runs from DiffToView(0) to
                    ' DiffToView(25).
                    Case 2
                        If CheckMinus(value) = False Or IsNumeric(value) = False Then
                            dg_table.item(row_num, col_num) = help_array(row_num, col_num)
                            Return
                        End If
                        max_value = DiffToView(25)
                        min_value = DiffToView(0)
                    Case 3
                        If CheckMinus(value) = False Or IsNumeric(value) = False Then
                            dg_table.item(row_num, col_num) = help_array(row_num, col_num)
                            Return
                        End If
                        ' The day column accepts 0 to 999.
                        min_value = 0
                        max_value = 999
                    ' The operation combo offers only fixed choices, so it is not range-checked.
                    Case 4
                        Return
                End Select
            End If
        Else
            relay_num = m_objRelayLayout(row_num + 36)

            If relay_num >= Relays.NONE AndAlso relay_num <= 40 Then
                If CheckMinus(value) = False Or IsNumeric(value) = False Then
                    dg_table.item(row_num, col_num) = help_array(row_num, col_num)
                    Return
                End If

                max_value = 0

                min_value = DiffToView(-25)
            Else
                Select Case col_num

                    Case 2
                        If CheckMinus(value) = False Or IsNumeric(value) = False Then
                            dg_table.item(row_num, col_num) = help_array(row_num, col_num)
                            Return
                        End If
                        max_value = DiffToView(25)
                        min_value = DiffToView(0)
                    Case 3
                        If CheckMinus(value) = False Or IsNumeric(value) = False Then
                            dg_table.item(row_num, col_num) = help_array(row_num, col_num)
                            Return
                        End If
                        min_value = 0
                        max_value = 999
                    Case 4
                        Return
                End Select
            End If
        End If
        ' An out-of-range value shows the allowed limits and is reverted; an in-range one becomes
        ' the new fallback.
        If CheckMinMaxValue(value, min_value, max_value) = False Then
            ShowMinMaxMsg(Language("PPE_Message3"), min_value, max_value)
            dg_table.item(row_num, col_num) = help_array(row_num, col_num)
        Else
            help_array(row_num, col_num) = value
        End If
    End Sub


End Class
