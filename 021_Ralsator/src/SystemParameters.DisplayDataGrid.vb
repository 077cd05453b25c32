' Shapes how the system-parameter table appears in a two-column grid and moves its data into the
' grid table, choosing a layout by Table_Version and ventilation mode. PrepareGridForDisplay and
' ConvertDataFromStructureToDataTable each branch on version and mode to a version-specific
' routine. Versions 5 and 6 use hard-coded row indexes, while version 7 and later read the combo,
' header and decimal rows from combo_rows, header_rows_list and Decimal_rows. SetRowsAndColsNum
' sets the row count those indexes fall within. For example, the 79 push-pull rows of version 5
' end at index 78, the last row Ver5P touches.
Imports Ralsator.modConsts
Imports DalnoMex
Imports SolnoLio
Partial Public Class SystemParameters
    Inherits cPlatinumTable




    ''' <summary>
    ''' Picks a display routine by Table_Version and ventilation mode, and non-push-pull tables in
    ''' versions 5 and 6 share the Ver5S layout. A version below 5 matches no branch, so the
    ''' function ends without a Return and yields False, the Boolean default.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        If Table_Version = 5 Then
            If m_enumVentMode = VentMode.PUSH_PULL Then
                Return DisplayDataGridVer5P(dg_display)
            Else
                Return DisplayDataGridVer5S(dg_display)
            End If

        ElseIf Table_Version = 6 Then
            If m_enumVentMode = VentMode.PUSH_PULL Then
                Return DisplayDataGridVer6P(dg_display)
            Else
                Return DisplayDataGridVer5S(dg_display)
            End If

        ElseIf Table_Version >= 7 Then
            Return DisplayDataGridVer7(dg_display)
        End If

    End Function
    ''' <summary>
    ''' Fixed layout for version 5 push-pull tables: column 0 holds read-only labels and column 1
    ''' the values, at row numbers hard-coded for the 79 rows SetRowsAndColsNum gives this case.
    ''' Returns True in every case.
    ''' </summary>
    Private Function DisplayDataGridVer5P(ByRef dg_display As datagridDisplay)

        Dim i As Integer


        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft

        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.Columns(0).ReadOnly = True


        ' Rows 7, 15, 18, 21, 22, 23, 68 and 78 become drop-downs, and each is given its list
        ' entries further down.
        dg_display.CellPresentation(7, 1) = New DataGridViewComboBoxCell

        dg_display.CellPresentation(15, 1) = New DataGridViewComboBoxCell

        dg_display.CellPresentation(18, 1) = New DataGridViewComboBoxCell

        dg_display.CellPresentation(21, 1) = New DataGridViewComboBoxCell

        dg_display.CellPresentation(22, 1) = New DataGridViewComboBoxCell

        dg_display.CellPresentation(23, 1) = New DataGridViewComboBoxCell


        dg_display.CellPresentation(68, 1) = New DataGridViewComboBoxCell

        dg_display.CellPresentation(78, 1) = New DataGridViewComboBoxCell

        ' header_rows is an array here, whereas version 7 walks header_rows_list.
        For i = 0 To header_rows.Length - 1

            dg_display.SetRowAsHeader(header_rows(i), 0)

        Next

        ' Each pass assigns the localized string for index i, so the yes/no rows read keys
        ' PP_Yes_No0 and PP_Yes_No1 and row 23 reads PP_Min_Vent_Press_Combo0 and
        ' PP_Min_Vent_Press_Combo1.
        For i = 0 To 1
            dg_display.ComboCellList(15, 1) = Language("PP_Yes_No" & i)
            dg_display.ComboCellList(21, 1) = Language("PP_Yes_No" & i)
            dg_display.ComboCellList(22, 1) = Language("PP_Yes_No" & i)
            dg_display.ComboCellList(78, 1) = Language("PP_Yes_No" & i)

            dg_display.ComboCellList(23, 1) = Language("PP_Min_Vent_Press_Combo" & i)

        Next

        ' Row 18 is assigned two location texts: the outside text upper-cased and the inside text
        ' as returned.
        dg_display.ComboCellList(18, 1) = CStr(Language("PP_Out")).ToUpper
        dg_display.ComboCellList(18, 1) = Language("PP_Inside")


        For i = 0 To 2
            dg_display.ComboCellList(7, 1) = Language("PP_Min_Vent_Combo" & i)
        Next

        ' Reads items 0 to 2, so m_strListActiveFeeder must hold at least three entries when this
        ' runs.
        For i = 0 To 2

            dg_display.ComboCellList(68, 1) = m_strListActiveFeeder.Item(i)

        Next

        ' "{0:0.0}" shows one decimal (12.34 as 12.3), while the "{0:0}" rows 66 and 67 show whole
        ' numbers (12.6 as 13).
        dg_display.CellFormat(1, 1) = "{0:0.0}"
        dg_display.CellFormat(2, 1) = "{0:0.0}"
        dg_display.CellFormat(3, 1) = "{0:0.0}"
        dg_display.CellFormat(4, 1) = "{0:0.0}"

        dg_display.CellFormat(6, 1) = "{0:0.0}"
        dg_display.CellFormat(8, 1) = "{0:0.0}"
        dg_display.CellFormat(10, 1) = "{0:0.0}"
        dg_display.CellFormat(11, 1) = "{0:0.0}"

        dg_display.CellFormat(17, 1) = "{0:0.0}"
        dg_display.CellFormat(24, 1) = "{0:0.0}"
        dg_display.CellFormat(25, 1) = "{0:0.0}"
        dg_display.CellFormat(35, 1) = "{0:0.0}"
        dg_display.CellFormat(36, 1) = "{0:0.0}"
        dg_display.CellFormat(48, 1) = "{0:0.0}"
        dg_display.CellFormat(49, 1) = "{0:0.0}"
        dg_display.CellFormat(54, 1) = "{0:0.0}"
        dg_display.CellFormat(55, 1) = "{0:0.0}"

        dg_display.CellFormat(70, 1) = "{0:0.0}"


        dg_display.CellFormat(71, 1) = "{0:0.0}"
        dg_display.CellFormat(66, 1) = "{0:0}"
        dg_display.CellFormat(67, 1) = "{0:0}"

        Return True

    End Function
    ''' <summary>
    ''' Version 6 push-pull layout, close to Ver5P but with an Attic choice on row 18 and later rows
    ''' three lower, e.g. 68 to 71 and 78 to 81. This fits the three rows SetRowsAndColsNum adds for
    ''' version 6, giving 82 rows whose last index is 81.
    ''' </summary>
    Private Function DisplayDataGridVer6P(ByRef dg_display As datagridDisplay)

        Dim i As Integer


        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft

        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.Columns(0).ReadOnly = True


        dg_display.CellPresentation(7, 1) = New DataGridViewComboBoxCell

        dg_display.CellPresentation(15, 1) = New DataGridViewComboBoxCell

        dg_display.CellPresentation(18, 1) = New DataGridViewComboBoxCell

        dg_display.CellPresentation(21, 1) = New DataGridViewComboBoxCell

        dg_display.CellPresentation(22, 1) = New DataGridViewComboBoxCell

        dg_display.CellPresentation(23, 1) = New DataGridViewComboBoxCell


        dg_display.CellPresentation(71, 1) = New DataGridViewComboBoxCell
        dg_display.CellPresentation(81, 1) = New DataGridViewComboBoxCell

        For i = 0 To header_rows.Length - 1

            dg_display.SetRowAsHeader(header_rows(i), 0)

        Next

        For i = 0 To 1
            dg_display.ComboCellList(15, 1) = Language("PP_Yes_No" & i)
            dg_display.ComboCellList(21, 1) = Language("PP_Yes_No" & i)
            dg_display.ComboCellList(22, 1) = Language("PP_Yes_No" & i)
            dg_display.ComboCellList(81, 1) = Language("PP_Yes_No" & i)
            dg_display.ComboCellList(23, 1) = Language("PP_Min_Vent_Press_Combo" & i)

        Next

        ' Row 7 gets three entries, but row 71 gets only feeder items 1 and 2 because the i > 0
        ' test skips item 0.
        For i = 0 To 2

            dg_display.ComboCellList(7, 1) = Language("PP_Min_Vent_Combo" & i)
            If i > 0 Then
                dg_display.ComboCellList(71, 1) = m_strListActiveFeeder.Item(i)
            End If
        Next

        ' Unlike version 5, all three location texts here are upper-cased.
        dg_display.ComboCellList(18, 1) = CStr(Language("PP_Out")).ToUpper
        dg_display.ComboCellList(18, 1) = CStr(Language("PP_Inside")).ToUpper
        dg_display.ComboCellList(18, 1) = CStr(Language("PP_Attic")).ToUpper

        dg_display.CellFormat(1, 1) = "{0:0.0}"
        dg_display.CellFormat(2, 1) = "{0:0.0}"
        dg_display.CellFormat(3, 1) = "{0:0.0}"
        dg_display.CellFormat(4, 1) = "{0:0.0}"

        dg_display.CellFormat(6, 1) = "{0:0.0}"
        dg_display.CellFormat(8, 1) = "{0:0.0}"
        dg_display.CellFormat(10, 1) = "{0:0.0}"
        dg_display.CellFormat(11, 1) = "{0:0.0}"

        dg_display.CellFormat(17, 1) = "{0:0.0}"
        dg_display.CellFormat(24, 1) = "{0:0.0}"
        dg_display.CellFormat(25, 1) = "{0:0.0}"
        dg_display.CellFormat(35, 1) = "{0:0.0}"
        dg_display.CellFormat(36, 1) = "{0:0.0}"
        dg_display.CellFormat(48, 1) = "{0:0.0}"
        dg_display.CellFormat(51, 1) = "{0:0.0}"
        dg_display.CellFormat(52, 1) = "{0:0.0}"
        dg_display.CellFormat(57, 1) = "{0:0.0}"
        dg_display.CellFormat(58, 1) = "{0:0.0}"
        dg_display.CellFormat(73, 1) = "{0:0.0}"
        dg_display.CellFormat(74, 1) = "{0:0.0}"

        ' Rows 69 and 70 take the whole-number format that rows 66 and 67 have in version 5.
        dg_display.CellFormat(69, 1) = "{0:0}"
        dg_display.CellFormat(70, 1) = "{0:0}"

        Return True

    End Function
    ''' <summary>
    ''' Layout for version 7 and later in both ventilation modes, driven entirely by combo_rows,
    ''' header_rows_list and Decimal_rows, so this method holds no fixed row numbers.
    ''' </summary>
    Private Function DisplayDataGridVer7(ByRef dg_display As datagridDisplay)

        Dim i As Integer
        Dim j As Integer
        Dim combo As combo_def
        Dim relay As Relays


        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        ' All combo cells are created in a first pass before any list is filled.
        For i = 0 To combo_rows.Count - 1
            combo = combo_rows(i)

            dg_display.CellPresentation(combo.grid_row, 1) = New DataGridViewComboBoxCell

        Next
        For i = 0 To combo_rows.Count - 1

            combo = combo_rows(i)
            ' relay restarts at NONE for each combo, so relay numbering does not carry over from
            ' one row to the next.
            relay = Relays.NONE
            ' j runs from 0 to nof_combo_rows inclusive, so a combo gets nof_combo_rows + 1
            ' entries; with nof_combo_rows = 2 it gets three.
            For j = 0 To combo.nof_combo_rows

                ' For a RelayCode_ combo, entry 0 falls through to the Else branch and comes from
                ' Language("RelayCode_0"); only later entries are built from relay names.
                If combo.name = "RelayCode_" And j > 0 Then

                    ' The first relay entry passes increase(NONE), after which relay is set to
                    ' TUN_FAN1 and each later entry passes increase(relay).
                    If relay = Relays.NONE Then
                        dg_display.ComboCellList(combo.grid_row, 1) = Me.GetRelayLanguageString(increase(relay))
                        relay = Relays.TUN_FAN1
                    Else
                        dg_display.ComboCellList(combo.grid_row, 1) = Me.GetRelayLanguageString(increase(relay))

                    End If

                Else
                    ' The feeder and location combos index their lists by j, so those lists must
                    ' hold at least nof_combo_rows + 1 items.
                    If combo.name = "PP_ActiveFeedBin" Then
                        dg_display.ComboCellList(combo.grid_row, 1) = m_strListActiveFeeder.Item(j)
                    ElseIf combo.name = "PP_Out_In" Then
                        dg_display.ComboCellList(combo.grid_row, 1) = m_listStrInOutAtticText.Item(j)
                    Else
                        ' Other combos read localized keys made from the name and j; a name X with
                        ' nof_combo_rows = 1 reads X0 and X1.
                        dg_display.ComboCellList(combo.grid_row, 1) = Language(combo.name & j)
                    End If

                End If

            Next

        Next

        For i = 0 To header_rows_list.Count - 1
            dg_display.SetRowAsHeader(header_rows_list(i), 0)
        Next

        ' Decimal_rows items are converted with CInt, and this version sets only the one-decimal
        ' format, with no whole-number rows.
        For i = 0 To Decimal_rows.Count - 1
            dg_display.CellFormat(CInt(Decimal_rows.Item(i)), 1) = "{0:0.0}"
        Next

        Return True

    End Function
    ''' <summary>
    ''' Layout for non-push-pull tables in both version 5 and version 6; its highest row, 65, is the
    ''' last index of the 66-row base count.
    ''' </summary>
    Private Function DisplayDataGridVer5S(ByRef dg_display As datagridDisplay)
        Dim i As Integer

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        dg_display.CellPresentation(5, 1) = New DataGridViewComboBoxCell

        dg_display.CellPresentation(6, 1) = New DataGridViewComboBoxCell
        dg_display.CellPresentation(7, 1) = New DataGridViewComboBoxCell

        dg_display.CellPresentation(12, 1) = New DataGridViewComboBoxCell

        dg_display.CellPresentation(15, 1) = New DataGridViewComboBoxCell
        dg_display.CellPresentation(16, 1) = New DataGridViewComboBoxCell
        dg_display.CellPresentation(17, 1) = New DataGridViewComboBoxCell
        dg_display.CellPresentation(18, 1) = New DataGridViewComboBoxCell
        dg_display.CellPresentation(19, 1) = New DataGridViewComboBoxCell

        dg_display.CellPresentation(27, 1) = New DataGridViewComboBoxCell

        dg_display.CellPresentation(42, 1) = New DataGridViewComboBoxCell

        dg_display.CellPresentation(55, 1) = New DataGridViewComboBoxCell

        dg_display.CellPresentation(65, 1) = New DataGridViewComboBoxCell

        For i = 0 To header_rows.Length - 1

            dg_display.SetRowAsHeader(header_rows(i), 0)

        Next

        ' All twelve rows here get two entries each, from yes/no, vent pressure, slow/fast and
        ' stop/continue keys with suffix 0 and 1.
        For i = 0 To 1
            dg_display.ComboCellList(5, 1) = Language("PP_Yes_No" & i)
            dg_display.ComboCellList(6, 1) = Language("PP_Yes_No" & i)
            dg_display.ComboCellList(15, 1) = Language("PP_Yes_No" & i)
            dg_display.ComboCellList(16, 1) = Language("PP_Yes_No" & i)
            dg_display.ComboCellList(17, 1) = Language("PP_Yes_No" & i)
            dg_display.ComboCellList(18, 1) = Language("PP_Yes_No" & i)
            dg_display.ComboCellList(19, 1) = Language("PP_Yes_No" & i)
            dg_display.ComboCellList(42, 1) = Language("PP_Yes_No" & i)
            dg_display.ComboCellList(65, 1) = Language("PP_Yes_No" & i)
            dg_display.ComboCellList(7, 1) = Language("PP_Min_Vent_Press_Combo" & i)
            dg_display.ComboCellList(12, 1) = Language("PP_Slow_Fast" & i)
            dg_display.ComboCellList(27, 1) = Language("PP_Stop_Cont" & i)

        Next


        ' Row 55, like Ver5P's row 68, needs three feeder entries.
        For i = 0 To 2

            dg_display.ComboCellList(55, 1) = m_strListActiveFeeder.Item(i)

        Next

        dg_display.CellFormat(1, 1) = "{0:0.0}"
        dg_display.CellFormat(2, 1) = "{0:0.0}"
        dg_display.CellFormat(23, 1) = "{0:0.0}"
        dg_display.CellFormat(29, 1) = "{0:0.0}"
        dg_display.CellFormat(32, 1) = "{0:0.0}"
        dg_display.CellFormat(33, 1) = "{0:0.0}"
        dg_display.CellFormat(57, 1) = "{0:0.0}"
        dg_display.CellFormat(58, 1) = "{0:0.0}"

        dg_display.CellFormat(53, 1) = "{0:0}"
        dg_display.CellFormat(54, 1) = "{0:0}"

        Return True

    End Function
    ''' <summary>
    ''' Sets five table columns, two of them displayed, and the row count the display routines index
    ''' into. Rows start at 66, or 79 for push-pull. Version 6 adds 3, version 7 adds 3, versions 8
    ''' to 10 add 4 and version 11 adds 8. Any other version, including 5, adds nothing.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 5   ' scale
        m_intNumberOFColumnsToDisplay = 2

        m_intTableTotalRows = 66
        If m_enumVentMode = VentMode.PUSH_PULL Then
            m_intTableTotalRows = 79
        End If
        Select Case Table_Version

            Case 6
                m_intTableTotalRows += 3
            Case 7
                m_intTableTotalRows += 3
                ' These extra rows test the raw mode value 0, not the PUSH_PULL name used above.
                If m_enumVentMode = 0 Then
                    m_intTableTotalRows += 2
                End If
            ' With version 9 and a mode that is neither PUSH_PULL nor 0, the count is 66 + 4 = 70;
            ' with mode 0 two more rows are added.
            Case 8 To 10
                m_intTableTotalRows += 4
                If m_enumVentMode = 0 Then
                    m_intTableTotalRows += 2
                End If


            Case 11
                m_intTableTotalRows += 8
                If m_enumVentMode = 0 Then
                    m_intTableTotalRows += 1
                End If


        End Select
    End Sub
    ''' <summary>
    ''' Copies the data into dg_table by the same version split as PrepareGridForDisplay. Versions 6
    ''' and up test VentMode = 0 rather than m_enumVentMode, and version 7 and up has separate P and
    ''' S routines. UpdateHelpArray then runs in every case, even below version 5, where no update
    ''' routine runs.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        If Table_Version = 5 Then ' The routine was initially written for a 1 column matrix. When we added a 2nd column for scale
            'we kept the routine for the 1st column and added relevant code for the 2nd column


            If m_enumVentMode = VentMode.PUSH_PULL Then
                UpdateDataGridVer5P(dg_table)
            Else
                UpdateDataGridVer5S(dg_table)
            End If
        ElseIf Table_Version = 6 Then ' The routine was initially written for a 1 column matrix. When we added a 2nd column for scale
            'we kept the routine for the 1st column and added relevant code for the 2nd column


            If VentMode = 0 Then
                UpdateDataGridVer6P(dg_table)
            Else
                UpdateDataGridVer5S(dg_table)
            End If

        ElseIf Table_Version >= 7 Then ' The routine was initially written for a 1 column matrix. When we added a 2nd column for scale
            'we kept the routine for the 1st column and added relevant code for the 2nd column


            If VentMode = 0 Then
                UpdateDataGridVer7P(dg_table)
            Else
                UpdateDataGridVer7S(dg_table)
            End If

        End If
        UpdateHelpArray(dg_table)

    End Sub


End Class
