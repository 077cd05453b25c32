' Shows a controller's curtain and attic settings as an editable two-column grid and moves them
' between a byte buffer, a version-specific struct and the grid. Table_Version picks the struct
' type, row count, buffer field order, row layout, cell formats and value limits, and
' m_enumVentMode (precision or standard) picks between two row sets within most versions. Data
' comes in through CopyData into curtain_levels, goes into the grid through
' ConvertDataFromStructureToDataTable, which also seeds help_array, and is formatted by
' PrepareGridForDisplay. Edits are checked cell by cell in ValueValidation, which falls back to
' help_array, and UpdateStruct writes the grid back into curtain_levels. For version 7 the rows
' carry their field name and row number in extra columns, and the display step reads layout lists
' that the table-filling step builds.
Imports DalnoMex
Imports DalnoMex.Utilities
Imports SolnoLio

''' <summary>
''' Each public override branches on Table_Version, and the private helpers then mostly branch on
''' vent mode. Versions 4 and 5 share one helper for copying, filling, displaying and writing back,
''' and that helper tests Table_Version again inside. For validation, however, version 5 standard
''' mode is routed to the version 6 checker.
''' </summary>
Public Class Sys_VentAndCurtainLevels
    Inherits cPlatinumTable

    ''' <summary>
    ''' Holds a Sys_CurtainsSetup_Struct below version 7 and a Sys_CurtainsSetup_Struct_Ver7 from
    ''' version 7 on. Because it is declared Object, members such as Step_Size are resolved at run
    ''' time. Any member named in a code path must exist on the struct that version created, or the
    ''' access fails at run time.
    ''' </summary>
    Private curtain_levels As Object
    Private header_rows() As Byte
    ''' <summary>
    ''' Row indexes of the version 7 section headers, in the order they were met.
    ''' UpdateDataGridVer7_* fills it and DisplayDataGridVer7 reads it to style those rows. In both
    ''' version 7 layouts the headers land on rows 0 and 7.
    ''' </summary>
    Private header_rows_list As New List(Of Integer)
    ''' <summary>
    ''' combo_def entries added through define_grid_cell_combo. DisplayDataGridVer7 reads each
    ''' entry's grid_row, nof_combo_rows and name to build the drop-down lists. In the standard
    ''' layout these are rows 6 (relay lock) and 11 (attic stop fan), and in precision row 6
    ''' (power-up calibration).
    ''' </summary>
    Private combo_rows As New List(Of Object)
    ''' <summary>
    ''' Version 7 rows whose value cell is formatted with one decimal. The only row added is
    ''' TemperatureToDisableAttic, which is row 12 in both modes.
    ''' </summary>
    Private Decimal_rows As New List(Of Object)

    ''' <summary>
    ''' Sets the command type this table answers to and hides the column header row. The table name
    ''' is left empty.
    ''' </summary>
    Sub New()
        m_intTableCommandID = e_CommandType.cmdSys_Curtain_Levels
        _ShowColumnsHeader = False
        m_strTableName = ""
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)

        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' The struct is chosen only after the base initialisation, so it follows whatever
        ' Table_Version holds at that point. Every version below 7, including any below 3, gets
        ' the older struct.
        If Table_Version < 7 Then
            curtain_levels = New Sys_CurtainsSetup_Struct
        Else
            curtain_levels = New Sys_CurtainsSetup_Struct_Ver7
        End If

    End Sub

    ''' <summary>
    ''' Each row count here equals the number of rows the matching UpdateDataGrid helper writes. For
    ''' example, version 4 precision mode has 8 rows (0 to 7), and version 7 has 13 in both modes:
    ''' two headers plus eleven fields.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()

        ' Column 0 holds the label and column 1 the value. In version 7, column 2 holds the
        ' field's name key and column 3 its row number. Only the first two columns are displayed.
        m_intTableTotalColumns = 5
        m_intNumberOFColumnsToDisplay = 2

        ' A version outside 3 to 7 leaves m_intTableTotalRows as it was.
        If Table_Version = 3 Then
            If m_enumVentMode = VentMode.PrecisionMode Then m_intTableTotalRows = 5 Else m_intTableTotalRows = 6
        ElseIf Table_Version = 4 Then
            If m_enumVentMode = VentMode.PrecisionMode Then m_intTableTotalRows = 8 Else m_intTableTotalRows = 6
        ElseIf Table_Version = 5 Then
            If m_enumVentMode = VentMode.PrecisionMode Then m_intTableTotalRows = 8 Else m_intTableTotalRows = 9
        ElseIf Table_Version = 6 Then
            If m_enumVentMode = VentMode.PrecisionMode Then m_intTableTotalRows = 9 Else m_intTableTotalRows = 9
        ElseIf Table_Version = 7 Then
            If m_enumVentMode = VentMode.PrecisionMode Then m_intTableTotalRows = 13 Else m_intTableTotalRows = 13
        End If

    End Sub

    ''' <summary>
    ''' Versions 6 and 7 share one copy routine, which adds the two attic time fields for version 7.
    ''' A version below 3 copies nothing.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        If Table_Version = 3 Then
            Call CopyDataVer3(data_direction)
        ElseIf Table_Version = 4 Or Table_Version = 5 Then
            Call CopyDataVer4(data_direction)
        ElseIf Table_Version >= 6 Then
            Call CopyDataVer6AndUp(data_direction)
        End If
    End Sub

    Private Sub CopyDataVer3(ByVal data_direction As DataDirection)
        ' The shared index i starts at 1 and is passed to each call in turn, so the order of these
        ' calls is the order of the fields in conv_buf. Moving, adding or removing a call shifts
        ' every field after it.
        Dim i As Integer = 1

        ElementConverterA(conv_buf, curtain_levels.Step_Size, data_direction, i)
        ElementConverterA(conv_buf, curtain_levels.Curtain_Step, data_direction, i)
        ElementConverterA(conv_buf, curtain_levels.Stage_Delay, data_direction, i)
        ElementConverterA(conv_buf, curtain_levels.CurtRelayLock, data_direction, i)

        ' Version 3 goes straight from CurtRelayLock to the second inlet fields. The attic fields
        ' that later versions place here are not part of this layout.
        ElementConverterA(conv_buf, curtain_levels.Inlet2_Level, data_direction, i)
        ElementConverterA(conv_buf, curtain_levels.Inlet2_Calib, data_direction, i)

        ElementConverterA(conv_buf, curtain_levels.Inlet2_Day, data_direction, i)
        ElementConverterA(conv_buf, curtain_levels.TR_Curt_Stop_Fan, data_direction, i)
        ElementConverterA(conv_buf, curtain_levels.Curt_Stop_Fan, data_direction, i)

    End Sub

    ''' <summary>
    ''' Same order as version 3, with Attic_To_Level placed after CurtRelayLock and Attic_Stop_Fan
    ''' and Attic_To_Day placed among the inlet fields. TemperatureToDisableAttic comes last.
    ''' Versions 4 and 5 share this buffer layout even though their grids differ.
    ''' </summary>
    Private Sub CopyDataVer4(ByVal data_direction As DataDirection)
        Dim i As Integer = 1
        ElementConverterA(conv_buf, curtain_levels.Step_Size, data_direction, i)
        ElementConverterA(conv_buf, curtain_levels.Curtain_Step, data_direction, i)
        ElementConverterA(conv_buf, curtain_levels.Stage_Delay, data_direction, i)
        ElementConverterA(conv_buf, curtain_levels.CurtRelayLock, data_direction, i)
        ElementConverterA(conv_buf, curtain_levels.Attic_To_Level, data_direction, i)
        ElementConverterA(conv_buf, curtain_levels.Inlet2_Level, data_direction, i)
        ElementConverterA(conv_buf, curtain_levels.Inlet2_Calib, data_direction, i)
        ElementConverterA(conv_buf, curtain_levels.Attic_Stop_Fan, data_direction, i)
        ElementConverterA(conv_buf, curtain_levels.Attic_To_Day, data_direction, i)
        ElementConverterA(conv_buf, curtain_levels.Inlet2_Day, data_direction, i)
        ElementConverterA(conv_buf, curtain_levels.TR_Curt_Stop_Fan, data_direction, i)
        ElementConverterA(conv_buf, curtain_levels.Curt_Stop_Fan, data_direction, i)
        ElementConverterA(conv_buf, curtain_levels.TemperatureToDisableAttic, data_direction, i)
    End Sub

    ''' <summary>
    ''' Same as version 4 up to Attic_Stop_Fan, then Power_Up_Calib and a dummy slot. The dummy call
    ''' must stay, because dropping it would move every later field one slot earlier.
    ''' </summary>
    Private Sub CopyDataVer6AndUp(ByVal data_direction As DataDirection)
        Dim i As Integer = 1
        ElementConverterA(conv_buf, curtain_levels.Step_Size, data_direction, i)
        ElementConverterA(conv_buf, curtain_levels.Curtain_Step, data_direction, i)
        ElementConverterA(conv_buf, curtain_levels.Stage_Delay, data_direction, i)
        ElementConverterA(conv_buf, curtain_levels.CurtRelayLock, data_direction, i)
        ElementConverterA(conv_buf, curtain_levels.Attic_To_Level, data_direction, i)
        ElementConverterA(conv_buf, curtain_levels.Inlet2_Level, data_direction, i)
        ElementConverterA(conv_buf, curtain_levels.Inlet2_Calib, data_direction, i)
        ElementConverterA(conv_buf, curtain_levels.Attic_Stop_Fan, data_direction, i)
        ElementConverterA(conv_buf, curtain_levels.Power_Up_Calib, data_direction, i)
        Call ElementConverterA(conv_buf, curtain_levels.dummy, data_direction, i)
        ElementConverterA(conv_buf, curtain_levels.Attic_To_Day, data_direction, i)
        ElementConverterA(conv_buf, curtain_levels.Inlet2_Day, data_direction, i)
        ElementConverterA(conv_buf, curtain_levels.TR_Curt_Stop_Fan, data_direction, i)
        ElementConverterA(conv_buf, curtain_levels.Curt_Stop_Fan, data_direction, i)
        ' In version 7 the two attic times sit between Curt_Stop_Fan and
        ' TemperatureToDisableAttic. That puts the temperature two fields later than in version 6.
        If Table_Version = 7 Then
            ElementConverterA(conv_buf, curtain_levels.AtticFromTime, data_direction, i)
            ElementConverterA(conv_buf, curtain_levels.AtticToTime, data_direction, i)
        End If
        ElementConverterA(conv_buf, curtain_levels.TemperatureToDisableAttic, data_direction, i)
    End Sub

    ''' <summary>
    ''' Versions 4 and 5 share a display routine. Any version outside 3 to 7 reaches End Function
    ''' without a Return, so the result is False, the default for Boolean.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        If Table_Version = 3 Then
            Return DisplayDataGridVer3(dg_display)
        ElseIf Table_Version = 4 Or Table_Version = 5 Then
            Return DisplayDataGridVer4(dg_display)
        ElseIf Table_Version = 6 Then
            Return DisplayDataGridVer6(dg_display)
        ElseIf Table_Version = 7 Then
            Return DisplayDataGridVer7(dg_display)
        End If

    End Function

    Private Function DisplayDataGridVer3(ByRef dg_display As datagridDisplay) As Boolean

        Dim i As Integer
        Dim Note As New Label

        ' Labels in column 0 are made read-only, so only column 1 values can be edited.
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        ' Precision mode has 5 plain numeric rows, so every row gets whole-number formatting
        ' ("{0:0}") and the explanatory note is shown.
        If m_enumVentMode = VentMode.PrecisionMode Then

            For i = 0 To m_intTableTotalRows - 1
                dg_display.CellFormat(i, 1) = "{0:0}"
            Next

            ' The note label is looked up by name among the grid parent's controls, so that parent
            ' must contain a control called lblNote. Its three lines come from three language keys
            ' joined with CR/LF.
            Note = dg_display.TheDataGrid.Parent.Controls.Item("lblNote")
            Note.Visible = True
            Note.Text = Language("PP_Message_Curtain1") & vbCrLf
            Note.Text &= Language("PP_Message_Curtain2") & vbCrLf
            Note.Text &= Language("PP_Message_Curtain3")

        Else

            ' Stopping at m_intTableTotalRows - 2 formats rows 0 to 4 only. Row 5 is the relay
            ' lock, which becomes a yes/no combo below.
            For i = 0 To m_intTableTotalRows - 2
                dg_display.CellFormat(i, 1) = "{0:0}"
            Next
            ' The two options are added in the order PP_Yes_No0, PP_Yes_No1. UpdateDataGridVer3
            ' shows CurtRelayLock as "PP_Yes_No" followed by its value, so a value of 0 matches
            ' the first option.
            dg_display.CellPresentation(5, 1) = New DataGridViewComboBoxCell
            dg_display.ComboCellList(5, 1) = Language("PP_Yes_No0")
            dg_display.ComboCellList(5, 1) = Language("PP_Yes_No1")

        End If

        Return True

    End Function

    Private Function DisplayDataGridVer4(ByRef dg_display As datagridDisplay) As Boolean

        Dim i As Integer
        Dim Note As New Label

        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        If m_enumVentMode = VentMode.PrecisionMode Then

            For i = 0 To m_intTableTotalRows - 1
                ' In precision mode row 6 is TemperatureToDisableAttic, so it is skipped here and
                ' given one decimal on the next line instead of a whole-number format.
                If i = 6 Then Continue For
                dg_display.CellFormat(i, 1) = "{0:0}"
            Next

            dg_display.CellFormat(6, 1) = "{0:0.0}"

            Note = dg_display.TheDataGrid.Parent.Controls.Item("lblNote")
            Note.Visible = True
            Note.Text = Language("PP_Message_Curtain1") & vbCrLf
            Note.Text &= Language("PP_Message_Curtain2") & vbCrLf
            Note.Text &= Language("PP_Message_Curtain3")

        Else

            ' Rows 0 up to the next-to-last get whole-number formatting. For version 4 that is
            ' rows 0 to 4; for version 5 it is rows 0 to 7, which takes in the combo rows and the
            ' temperature row.
            For i = 0 To m_intTableTotalRows - 2
                dg_display.CellFormat(i, 1) = "{0:0}"
            Next

            dg_display.CellPresentation(5, 1) = New DataGridViewComboBoxCell
            dg_display.ComboCellList(5, 1) = Language("PP_Yes_No0")
            dg_display.ComboCellList(5, 1) = Language("PP_Yes_No1")

            ' Version 5 standard mode adds the attic rows, and row 7 (Attic_Stop_Fan) becomes a
            ' relay picker. It offers PP_NONE first, then the names for relay codes 65 through 94,
            ' for 31 entries in all.
            If Table_Version = 5 Then
                dg_display.CellPresentation(7, 1) = New DataGridViewComboBoxCell
                dg_display.ComboCellList(7, 1) = Language("PP_NONE")
                For i = 65 To 94
                    dg_display.ComboCellList(7, 1) = GetRelayLanguageString(i)
                Next i
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Version 6 uses the same row positions as version 4/5. Precision mode adds a ninth row, row
    ''' 8, for Power_Up_Calib.
    ''' </summary>
    Private Function DisplayDataGridVer6(ByRef dg_display As datagridDisplay) As Boolean

        Dim i As Integer
        Dim Note As New Label

        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        If m_enumVentMode = VentMode.PrecisionMode Then

            For i = 0 To m_intTableTotalRows - 1
                If i = 6 Then Continue For
                dg_display.CellFormat(i, 1) = "{0:0}"
            Next

            dg_display.CellFormat(6, 1) = "{0:0.0}"

            Note = dg_display.TheDataGrid.Parent.Controls.Item("lblNote")
            Note.Visible = True
            Note.Text = Language("PP_Message_Curtain1") & vbCrLf
            Note.Text &= Language("PP_Message_Curtain2") & vbCrLf
            Note.Text &= Language("PP_Message_Curtain3")

            ' The loop above already gave row 8 a number format. Replacing its presentation with a
            ' combo turns it into a yes/no choice in the same order as UpdateDataGridVer6 builds
            ' the key from Power_Up_Calib.
            dg_display.CellPresentation(8, 1) = New DataGridViewComboBoxCell
            dg_display.ComboCellList(8, 1) = Language("PP_Yes_No0")
            dg_display.ComboCellList(8, 1) = Language("PP_Yes_No1")

        Else

            For i = 0 To m_intTableTotalRows - 2
                dg_display.CellFormat(i, 1) = "{0:0}"
            Next

            dg_display.CellPresentation(5, 1) = New DataGridViewComboBoxCell
            dg_display.ComboCellList(5, 1) = Language("PP_Yes_No0")
            dg_display.ComboCellList(5, 1) = Language("PP_Yes_No1")

            ' Same 31-entry relay list as version 5: PP_NONE, then the relays for codes 65 to 94.
            ' UpdateDataGridVer6 labels a stored value n above 0 with relay n + RADIANT16IGNITION.
            dg_display.CellPresentation(7, 1) = New DataGridViewComboBoxCell
            dg_display.ComboCellList(7, 1) = Language("PP_NONE")
            For i = 65 To 94
                dg_display.ComboCellList(7, 1) = GetRelayLanguageString(i)
            Next i

            ' Row 8 is TemperatureToDisableAttic in standard mode. The formatting loop stops
            ' before it, so it gets one decimal here.
            dg_display.CellFormat(8, 1) = "{0:0.0}"

        End If

        Return True
    End Function

    ''' <summary>
    ''' Nothing here is tied to fixed row numbers. Headers, combos and one-decimal rows all come
    ''' from the lists that UpdateDataGridVer7_Standard or _Precision fill. If those have not run
    ''' first, the lists are empty and only the alignment and read-only settings apply.
    ''' </summary>
    Private Function DisplayDataGridVer7(ByRef dg_display As datagridDisplay) As Boolean

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        ' All combo rows become combo cells first. The option lists are filled in a separate pass
        ' below.
        For i = 0 To combo_rows.Count - 1
            Dim roww = CType(combo_rows(i), combo_def)
            dg_display.CellPresentation(roww.grid_row, 1) = New DataGridViewComboBoxCell
        Next

        For i = 0 To combo_rows.Count - 1
            Dim roww = CType(combo_rows(i), combo_def)
            Dim rego_rego As Relays = Relays.NONE
            ' The upper bound is inclusive, so nof_combo_rows = 1 gives two options and 30 gives
            ' thirty-one. For example, a "PP_Yes_No" row gets Language("PP_Yes_No0") and
            ' Language("PP_Yes_No1").
            For j = 0 To roww.nof_combo_rows
                ' For the relay picker, entry 0 still comes from Language("RelayCode_0"). Every
                ' later entry is a relay name instead of a numbered language key.
                If roww.name = "RelayCode_" And j > 0 Then
                    ' rego_rego is declared with an initialiser inside the outer loop, so it
                    ' starts at NONE for each combo row. On the first relay entry it jumps to
                    ' TUN_FAN1, and increase then steps it once per entry, giving thirty
                    ' consecutive relays for nof_combo_rows = 30.
                    If rego_rego = Relays.NONE Then rego_rego = Relays.TUN_FAN1
                    dg_display.ComboCellList(roww.grid_row, 1) = GetRelayLanguageString(increase(rego_rego))
                Else
                    dg_display.ComboCellList(roww.grid_row, 1) = Language(roww.name & j)
                End If
            Next
        Next

        ' Each recorded header row, for example rows 0 and 7, is styled as a header from column 0.
        For i = 0 To header_rows_list.Count - 1
            dg_display.SetRowAsHeader(header_rows_list.Item(i), 0)
        Next
        ' Value cells of the rows listed in Decimal_rows show one decimal, so a temperature such
        ' as 21.5 is not rounded to a whole number.
        For i = 0 To Decimal_rows.Count - 1
            dg_display.CellFormat(Decimal_rows.Item(i), 1) = "{0:0.0}"
        Next

        Return True

    End Function

    ''' <summary>
    ''' Each helper writes labels into column 0 and values into column 1. Each one ends by
    ''' refreshing help_array, which validation uses to restore a rejected entry.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        If Table_Version = 3 Then
            Call UpdateDataGridVer3(dg_table)
        ElseIf Table_Version = 4 Or Table_Version = 5 Then
            Call UpdateDataGridVer4(dg_table)
        ElseIf Table_Version = 6 Then
            Call UpdateDataGridVer6(dg_table)
        ElseIf Table_Version = 7 Then
            Call UpdateDataGridVer7(dg_table)
        End If

    End Sub

    Private Sub UpdateDataGridVer3(ByRef dg_table As datagridTable)

        Dim i As Integer

        If m_enumVentMode = VentMode.PrecisionMode Then

            For i = 0 To m_intTableTotalRows - 1
                ' Addition binds tighter than &, so row i gets key PP_Set_Points(i+43). Row 0
                ' reads PP_Set_Points43 and row 4 reads PP_Set_Points47.
                dg_table(i, 0) = Language("PP_Set_Points" & i + 43)
            Next

            dg_table(0, 1) = curtain_levels.Curtain_Step
            dg_table(1, 1) = curtain_levels.TR_Curt_Stop_Fan
            dg_table(2, 1) = curtain_levels.Inlet2_Day
            dg_table(3, 1) = curtain_levels.Inlet2_Level
            dg_table(4, 1) = curtain_levels.Inlet2_Calib

        Else

            For i = 0 To m_intTableTotalRows - 1
                ' In standard mode the keys run from PP_S_Set_Points37 for row 0 to
                ' PP_S_Set_Points42 for row 5.
                dg_table(i, 0) = Language("PP_S_Set_Points" & i + 37)
            Next

            dg_table(0, 1) = curtain_levels.Step_Size
            dg_table(1, 1) = curtain_levels.Curtain_Step
            dg_table(2, 1) = curtain_levels.Stage_Delay
            dg_table(3, 1) = curtain_levels.TR_Curt_Stop_Fan
            dg_table(4, 1) = curtain_levels.Curt_Stop_Fan
            ' The lock is shown as translated text: a CurtRelayLock of 1 looks up PP_Yes_No1.
            ' Because the table cell then holds text rather than a number, UpdateStructVer3 reads
            ' this row from dg_display instead.
            dg_table(5, 1) = Language("PP_Yes_No" & curtain_levels.CurtRelayLock)
        End If
        ' help_array is filled from the values just written, so the first invalid edit in any cell
        ' reverts to the value loaded from the struct.
        Call UpdateHelpArray(dg_table)
    End Sub

    Private Sub UpdateDataGridVer4(ByRef dg_table As datagridTable)

        Dim i As Integer

        If m_enumVentMode = VentMode.PrecisionMode Then

            ' From this version on, precision labels come from keys named after the struct field,
            ' not from numbered set-point keys.
            dg_table(0, 0) = Language("Sys_CurtainsSetup_Struct.Curtain_Step")
            dg_table(0, 1) = curtain_levels.Curtain_Step

            dg_table(1, 0) = Language("Sys_CurtainsSetup_Struct.TR_Curt_Stop_Fan")
            dg_table(1, 1) = curtain_levels.TR_Curt_Stop_Fan

            dg_table(2, 0) = Language("Sys_CurtainsSetup_Struct.Inlet2_Day")
            dg_table(2, 1) = curtain_levels.Inlet2_Day

            dg_table(3, 0) = Language("Sys_CurtainsSetup_Struct.Inlet2_Level")
            dg_table(3, 1) = curtain_levels.Inlet2_Level

            dg_table(4, 0) = Language("Sys_CurtainsSetup_Struct.Attic_To_Day")
            dg_table(4, 1) = curtain_levels.Attic_To_Day

            dg_table(5, 0) = Language("Sys_CurtainsSetup_Struct.Attic_To_Level")
            dg_table(5, 1) = curtain_levels.Attic_To_Level

            dg_table(6, 0) = Language("Sys_CurtainsSetup_Struct.TemperatureToDisableAttic")
            ' TempToView converts the stored temperature into the display unit. UpdateStruct
            ' applies TempToTransmit on the way back, so a value typed in the grid is never stored
            ' unconverted.
            dg_table(6, 1) = TempToView(curtain_levels.TemperatureToDisableAttic)

            dg_table(7, 0) = Language("Sys_CurtainsSetup_Struct.Inlet2_Calib")
            dg_table(7, 1) = curtain_levels.Inlet2_Calib

        Else

            ' Version 4 standard mode keeps the version 3 numbered labels and rows. Version 5
            ' switches to field-named keys and adds rows 6 to 8 for the attic settings.
            If Table_Version = 4 Then
                For i = 0 To m_intTableTotalRows - 1
                    dg_table(i, 0) = Language("PP_S_Set_Points" & i + 37)
                Next

                dg_table(0, 1) = curtain_levels.Step_Size
                dg_table(1, 1) = curtain_levels.Curtain_Step
                dg_table(2, 1) = curtain_levels.Stage_Delay
                dg_table(3, 1) = curtain_levels.TR_Curt_Stop_Fan
                dg_table(4, 1) = curtain_levels.Curt_Stop_Fan
                dg_table(5, 1) = Language("PP_Yes_No" & curtain_levels.CurtRelayLock)

            ElseIf Table_Version = 5 Then
                dg_table(0, 0) = Language("Sys_CurtainsSetup_Struct.Step_Size")
                dg_table(0, 1) = curtain_levels.Step_Size

                dg_table(1, 0) = Language("Sys_CurtainsSetup_Struct.Curtain_Step")
                dg_table(1, 1) = curtain_levels.Curtain_Step

                dg_table(2, 0) = Language("Sys_CurtainsSetup_Struct.Stage_Delay")
                dg_table(2, 1) = curtain_levels.Stage_Delay

                dg_table(3, 0) = Language("Sys_CurtainsSetup_Struct.TR_Curt_Stop_Fan")
                dg_table(3, 1) = curtain_levels.TR_Curt_Stop_Fan

                dg_table(4, 0) = Language("Sys_CurtainsSetup_Struct.Curt_Stop_Fan")
                dg_table(4, 1) = curtain_levels.Curt_Stop_Fan

                dg_table(5, 0) = Language("Sys_CurtainsSetup_Struct.CurtRelayLock")
                dg_table(5, 1) = Language("PP_Yes_No" & curtain_levels.CurtRelayLock)

                dg_table(6, 0) = Language("Sys_CurtainsSetup_Struct.Attic_To_Day")
                dg_table(6, 1) = curtain_levels.Attic_To_Day

                dg_table(7, 0) = Language("Sys_CurtainsSetup_Struct.Attic_Stop_Fan")
                ' A stored 0 means no relay and shows PP_NONE. Any positive n shows the name of
                ' relay n + RADIANT16IGNITION, so n = 1 names the relay just after
                ' RADIANT16IGNITION.
                If curtain_levels.Attic_Stop_Fan > 0 Then
                    dg_table(7, 1) = GetRelayLanguageString(curtain_levels.Attic_Stop_Fan + Relays.RADIANT16IGNITION)
                Else
                    dg_table(7, 1) = Language("PP_NONE")
                End If

                dg_table(8, 0) = Language("Sys_CurtainsSetup_Struct.TemperatureToDisableAttic")
                dg_table(8, 1) = TempToView(curtain_levels.TemperatureToDisableAttic)

            End If

        End If
        Call UpdateHelpArray(dg_table)
    End Sub

    ''' <summary>
    ''' This helper matches the version 4/5 layout, and precision mode adds a ninth row for
    ''' Power_Up_Calib. Both modes write rows 0 to 8.
    ''' </summary>
    Private Sub UpdateDataGridVer6(ByRef dg_table As datagridTable)

        If m_enumVentMode = VentMode.PrecisionMode Then

            dg_table(0, 0) = Language("Sys_CurtainsSetup_Struct.Curtain_Step")
            dg_table(0, 1) = curtain_levels.Curtain_Step

            dg_table(1, 0) = Language("Sys_CurtainsSetup_Struct.TR_Curt_Stop_Fan")
            dg_table(1, 1) = curtain_levels.TR_Curt_Stop_Fan

            dg_table(2, 0) = Language("Sys_CurtainsSetup_Struct.Inlet2_Day")
            dg_table(2, 1) = curtain_levels.Inlet2_Day

            dg_table(3, 0) = Language("Sys_CurtainsSetup_Struct.Inlet2_Level")
            dg_table(3, 1) = curtain_levels.Inlet2_Level

            dg_table(4, 0) = Language("Sys_CurtainsSetup_Struct.Attic_To_Day")
            dg_table(4, 1) = curtain_levels.Attic_To_Day

            dg_table(5, 0) = Language("Sys_CurtainsSetup_Struct.Attic_To_Level")
            dg_table(5, 1) = curtain_levels.Attic_To_Level

            dg_table(6, 0) = Language("Sys_CurtainsSetup_Struct.TemperatureToDisableAttic")
            dg_table(6, 1) = TempToView(curtain_levels.TemperatureToDisableAttic)

            dg_table(7, 0) = Language("Sys_CurtainsSetup_Struct.Inlet2_Calib")
            dg_table(7, 1) = curtain_levels.Inlet2_Calib

            dg_table(8, 0) = Language("Sys_CurtainsSetup_Struct.Power_Up_Calib")
            ' Power_Up_Calib is shown through the same PP_Yes_No key scheme as the relay lock, so
            ' 0 or 1 becomes translated text.
            dg_table(8, 1) = Language("PP_Yes_No" & curtain_levels.Power_Up_Calib)

        Else

            If Table_Version >= 5 Then
                dg_table(0, 0) = Language("Sys_CurtainsSetup_Struct.Step_Size")
                dg_table(0, 1) = curtain_levels.Step_Size

                dg_table(1, 0) = Language("Sys_CurtainsSetup_Struct.Curtain_Step")
                dg_table(1, 1) = curtain_levels.Curtain_Step

                dg_table(2, 0) = Language("Sys_CurtainsSetup_Struct.Stage_Delay")
                dg_table(2, 1) = curtain_levels.Stage_Delay

                dg_table(3, 0) = Language("Sys_CurtainsSetup_Struct.TR_Curt_Stop_Fan")
                dg_table(3, 1) = curtain_levels.TR_Curt_Stop_Fan

                dg_table(4, 0) = Language("Sys_CurtainsSetup_Struct.Curt_Stop_Fan")
                dg_table(4, 1) = curtain_levels.Curt_Stop_Fan

                dg_table(5, 0) = Language("Sys_CurtainsSetup_Struct.CurtRelayLock")
                dg_table(5, 1) = Language("PP_Yes_No" & curtain_levels.CurtRelayLock)

                dg_table(6, 0) = Language("Sys_CurtainsSetup_Struct.Attic_To_Day")
                dg_table(6, 1) = curtain_levels.Attic_To_Day

                dg_table(7, 0) = Language("Sys_CurtainsSetup_Struct.Attic_Stop_Fan")
                If curtain_levels.Attic_Stop_Fan > 0 Then
                    dg_table(7, 1) = GetRelayLanguageString(curtain_levels.Attic_Stop_Fan + Relays.RADIANT16IGNITION)
                Else
                    dg_table(7, 1) = Language("PP_NONE")
                End If

                dg_table(8, 0) = Language("Sys_CurtainsSetup_Struct.TemperatureToDisableAttic")
                dg_table(8, 1) = TempToView(curtain_levels.TemperatureToDisableAttic)

            End If

        End If
        Call UpdateHelpArray(dg_table)

    End Sub

    ''' <summary>
    ''' Only this version fills the layout lists that DisplayDataGridVer7 reads, and each mode has
    ''' its own row sequence.
    ''' </summary>
    Private Sub UpdateDataGridVer7(ByRef dg_table As datagridTable)

        If m_enumVentMode = VentMode.PrecisionMode Then
            UpdateDataGridVer7_Precision(dg_table)
        Else
            UpdateDataGridVer7_Standard(dg_table)
        End If

        Call UpdateHelpArray(dg_table)

    End Sub

    ''' <summary>
    ''' Builds the 13-row standard layout with l as a running row counter. Row 0 is the curtain
    ''' header, 1 to 5 are numeric curtain fields and 6 is the relay lock combo. Row 7 is the attic
    ''' header, 8 is Attic_To_Day, 9 and 10 are the attic times, 11 is the stop-fan relay combo and
    ''' 12 is the temperature.
    ''' </summary>
    Private Sub UpdateDataGridVer7_Standard(ByRef dg_table As datagridTable)

        Dim i As Integer = 0
        Dim j As Integer = 0    ' header row count
        Dim k As Integer = 0    ' decimal row count
        Dim l As Integer = 0    ' row num

        With dg_table
            ' j counts headers, so the first header goes in at index 0 and the second at index 1.
            ' List.Insert needs an index no larger than the list's count, so this relies on
            ' increase handing back the value before advancing it.
            header_rows_list.Insert(increase(j), l)
            .Item(l, 0) = Language("Sys_Param_Curtains_Header")
            ' A header row gets its label in column 0 and an empty value cell. increase(l) then
            ' moves the counter to the first field row. No name is written in column 2, so name
            ' lookups never match a header.
            .Item(increase(l), 1) = ""
            .Item(l, 0) = Language("Sys_CurtainsSetup_Struct.Step_Size")
            .Item(l, 1) = curtain_levels.Step_Size
            ' Column 2 holds the untranslated key. UpdateStructVer7_* and ValueValidationVer7 look
            ' rows up by this key, so a row can move without breaking either one.
            .Item(l, 2) = "Sys_CurtainsSetup_Struct.Step_Size"
            ' Column 3 receives the current row number, and l then moves on to the next row.
            .Item(l, 3) = increase(l)
            .Item(l, 0) = Language("Sys_CurtainsSetup_Struct.Curtain_Step")
            .Item(l, 1) = curtain_levels.Curtain_Step
            .Item(l, 2) = "Sys_CurtainsSetup_Struct.Curtain_Step"
            .Item(l, 3) = increase(l)
            .Item(l, 0) = Language("Sys_CurtainsSetup_Struct.Stage_Delay")
            .Item(l, 1) = curtain_levels.Stage_Delay
            .Item(l, 2) = "Sys_CurtainsSetup_Struct.Stage_Delay"
            .Item(l, 3) = increase(l)
            .Item(l, 0) = Language("Sys_CurtainsSetup_Struct.TR_Curt_Stop_Fan")
            .Item(l, 1) = curtain_levels.TR_Curt_Stop_Fan
            .Item(l, 2) = "Sys_CurtainsSetup_Struct.TR_Curt_Stop_Fan"
            .Item(l, 3) = increase(l)
            .Item(l, 0) = Language("Sys_CurtainsSetup_Struct.Curt_Stop_Fan")
            .Item(l, 1) = curtain_levels.Curt_Stop_Fan
            .Item(l, 2) = "Sys_CurtainsSetup_Struct.Curt_Stop_Fan"
            .Item(l, 3) = increase(l)
            .Item(l, 0) = Language("Sys_CurtainsSetup_Struct.CurtRelayLock")
            .Item(l, 1) = Language("PP_Yes_No" & curtain_levels.CurtRelayLock)
            .Item(l, 2) = "Sys_CurtainsSetup_Struct.CurtRelayLock"
            ' Combo rows store their row number without advancing. The advance happens in the
            ' define_grid_cell_combo call below, which registers this row and then moves l on.
            .Item(l, 3) = l
            ' Registers row 6 as a combo with option indexes 0 and 1, both labelled from PP_Yes_No
            ' keys.
            define_grid_cell_combo(increase(l), 1, "PP_Yes_No", combo_rows)
            header_rows_list.Insert(increase(j), l)
            .Item(l, 0) = Language("Sys_Param_Attic_Header")
            .Item(increase(l), 1) = ""
            .Item(l, 0) = Language("Sys_CurtainsSetup_Struct.Attic_To_Day")
            .Item(l, 1) = curtain_levels.Attic_To_Day
            .Item(l, 2) = "Sys_CurtainsSetup_Struct.Attic_To_Day"
            .Item(l, 3) = increase(l)
            .Item(l, 0) = Language("Sys_CurtainsSetup_Struct.Attic_From_Time")
            ' The attic times are stored as numbers and shown as time text. UpdateStructVer7_*
            ' turns them back with FromTimeToNum.
            .Item(l, 1) = FromNumToTime(curtain_levels.AtticFromTime)
            .Item(l, 2) = "Sys_CurtainsSetup_Struct.Attic_From_Time"
            .Item(l, 3) = increase(l)
            .Item(l, 0) = Language("Sys_CurtainsSetup_Struct.Attic_To_Time")
            .Item(l, 1) = FromNumToTime(curtain_levels.AtticToTime)
            .Item(l, 2) = "Sys_CurtainsSetup_Struct.Attic_To_Time"
            .Item(l, 3) = increase(l)
            .Item(l, 0) = Language("Sys_CurtainsSetup_Struct.Attic_Stop_Fan")
            ' A stored value of 0 keeps Relays.NONE. A positive value n is mapped to relay n +
            ' RADIANT16IGNITION, the same offset the older versions use.
            Dim atf As Relays = Relays.NONE
            If curtain_levels.Attic_Stop_Fan > 0 Then
                atf = CType(curtain_levels.Attic_Stop_Fan + Relays.RADIANT16IGNITION, Relays)
            End If
            .Item(l, 1) = GetRelayLanguageString(atf)
            .Item(l, 2) = "Sys_CurtainsSetup_Struct.Attic_Stop_Fan"
            .Item(l, 3) = l
            ' Row 11 becomes a relay picker whose entry 0 comes from Language("RelayCode_0"),
            ' followed by thirty relay names.
            define_grid_cell_combo(increase(l), 30, "RelayCode_", combo_rows)
            .Item(l, 0) = Language("Sys_CurtainsSetup_Struct.TemperatureToDisableAttic")
            .Item(l, 1) = TempToView(curtain_levels.TemperatureToDisableAttic)
            .Item(l, 2) = "Sys_CurtainsSetup_Struct.TemperatureToDisableAttic"
            ' Row 12 is recorded as a one-decimal row while l still points at it. The next line
            ' then stores 12 in column 3 and advances l to 13, which equals m_intTableTotalRows.
            Decimal_rows.Insert(increase(k), l)
            .Item(l, 3) = increase(l)
        End With

    End Sub

    ''' <summary>
    ''' Builds the 13-row precision layout. Row 0 is the curtain header and rows 1 to 5 are the
    ''' curtain step, fan and inlet fields. Row 6 is the Power_Up_Calib combo and row 7 the attic
    ''' header. Rows 8 to 11 are the attic day, level and two times, and row 12 is the temperature.
    ''' </summary>
    Private Sub UpdateDataGridVer7_Precision(ByRef dg_table As datagridTable)

        Dim i As Integer = 0
        Dim j As Integer = 0    ' header row count
        Dim k As Integer = 0    ' decimal row count
        Dim l As Integer = 0    ' row num

        With dg_table
            header_rows_list.Insert(increase(j), l)
            .Item(l, 0) = Language("Sys_Param_Curtains_Header")
            .Item(increase(l), 1) = ""
            .Item(l, 0) = Language("Sys_CurtainsSetup_Struct.Curtain_Step")
            .Item(l, 1) = curtain_levels.Curtain_Step
            .Item(l, 2) = "Sys_CurtainsSetup_Struct.Curtain_Step"
            .Item(l, 3) = increase(l)
            .Item(l, 0) = Language("Sys_CurtainsSetup_Struct.TR_Curt_Stop_Fan")
            .Item(l, 1) = curtain_levels.TR_Curt_Stop_Fan
            .Item(l, 2) = "Sys_CurtainsSetup_Struct.TR_Curt_Stop_Fan"
            .Item(l, 3) = increase(l)
            .Item(l, 0) = Language("Sys_CurtainsSetup_Struct.Inlet2_Day")
            .Item(l, 1) = curtain_levels.Inlet2_Day
            .Item(l, 2) = "Sys_CurtainsSetup_Struct.Inlet2_Day"
            .Item(l, 3) = increase(l)
            .Item(l, 0) = Language("Sys_CurtainsSetup_Struct.Inlet2_Level")
            .Item(l, 1) = curtain_levels.Inlet2_Level
            .Item(l, 2) = "Sys_CurtainsSetup_Struct.Inlet2_Level"
            .Item(l, 3) = increase(l)
            .Item(l, 0) = Language("Sys_CurtainsSetup_Struct.Inlet2_Calib")
            .Item(l, 1) = curtain_levels.Inlet2_Calib
            .Item(l, 2) = "Sys_CurtainsSetup_Struct.Inlet2_Calib"
            .Item(l, 3) = increase(l)
            .Item(l, 0) = Language("Sys_CurtainsSetup_Struct.Power_Up_Calib")
            .Item(l, 1) = Language("PP_Yes_No" & curtain_levels.Power_Up_Calib)
            .Item(l, 2) = "Sys_CurtainsSetup_Struct.Power_Up_Calib"
            .Item(l, 3) = l
            ' Row 6 gets the two PP_Yes_No options. Its row number stays in column 3 so that
            ' UpdateStructVer7_Precision can find the row and read the selection from dg_display.
            define_grid_cell_combo(increase(l), 1, "PP_Yes_No", combo_rows)
            header_rows_list.Insert(increase(j), l)
            .Item(l, 0) = Language("Sys_Param_Attic_Header")
            .Item(increase(l), 1) = ""
            .Item(l, 0) = Language("Sys_CurtainsSetup_Struct.Attic_To_Day")
            .Item(l, 1) = curtain_levels.Attic_To_Day
            .Item(l, 2) = "Sys_CurtainsSetup_Struct.Attic_To_Day"
            .Item(l, 3) = increase(l)
            .Item(l, 0) = Language("Sys_CurtainsSetup_Struct.Attic_To_Level")
            .Item(l, 1) = curtain_levels.Attic_To_Level
            .Item(l, 2) = "Sys_CurtainsSetup_Struct.Attic_To_Level"
            .Item(l, 3) = increase(l)
            .Item(l, 0) = Language("Sys_CurtainsSetup_Struct.Attic_From_Time")
            .Item(l, 1) = FromNumToTime(curtain_levels.AtticFromTime)
            .Item(l, 2) = "Sys_CurtainsSetup_Struct.Attic_From_Time"
            .Item(l, 3) = increase(l)
            .Item(l, 0) = Language("Sys_CurtainsSetup_Struct.Attic_To_Time")
            .Item(l, 1) = FromNumToTime(curtain_levels.AtticToTime)
            .Item(l, 2) = "Sys_CurtainsSetup_Struct.Attic_To_Time"
            .Item(l, 3) = increase(l)
            .Item(l, 0) = Language("Sys_CurtainsSetup_Struct.TemperatureToDisableAttic")
            .Item(l, 1) = TempToView(curtain_levels.TemperatureToDisableAttic)
            .Item(l, 2) = "Sys_CurtainsSetup_Struct.TemperatureToDisableAttic"
            Decimal_rows.Insert(increase(k), l)
            .Item(l, 3) = increase(l)
        End With
    End Sub

    ''' <summary>
    ''' AbortTransmit is left untouched on every version path.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If Table_Version = 3 Then
            Call UpdateStructVer3(dg_table, dg_display)
        ElseIf Table_Version = 4 Or Table_Version = 5 Then
            Call UpdateStructVer4(dg_table, dg_display)
        ElseIf Table_Version = 6 Then
            Call UpdateStructVer6(dg_table, dg_display)
        ElseIf Table_Version = 7 Then
            Call UpdateStructVer7(dg_table, dg_display)
        End If
    End Sub

    ''' <summary>
    ''' The CByte and CShort conversions throw if a cell does not hold a convertible number or holds
    ''' one outside the target type. The limits that ValueValidation applies all fall inside these
    ''' types' ranges.
    ''' </summary>
    Private Sub UpdateStructVer3(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)

        If m_enumVentMode = VentMode.PrecisionMode Then

            curtain_levels.Curtain_Step = CByte(dg_table(0, 1))
            curtain_levels.TR_Curt_Stop_Fan = CShort(dg_table(1, 1))
            curtain_levels.Inlet2_Day = CShort(dg_table(2, 1))
            curtain_levels.Inlet2_Level = CByte(dg_table(3, 1))
            curtain_levels.Inlet2_Calib = CByte(dg_table(4, 1))

        Else

            curtain_levels.Step_Size = CByte(dg_table(0, 1))
            curtain_levels.Curtain_Step = CShort(dg_table(1, 1))
            curtain_levels.Stage_Delay = CShort(dg_table(2, 1))
            curtain_levels.TR_Curt_Stop_Fan = CShort(dg_table(3, 1))
            curtain_levels.Curt_Stop_Fan = CShort(dg_table(4, 1))
            ' The lock cell in dg_table holds translated text, so the value comes from the display
            ' grid's cell at row 5 instead.
            curtain_levels.CurtRelayLock = CByte(dg_display.Item(5, 1))

        End If
    End Sub

    Private Sub UpdateStructVer4(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)

        If m_enumVentMode = VentMode.PrecisionMode Then

            curtain_levels.Curtain_Step = CByte(dg_table(0, 1))
            curtain_levels.TR_Curt_Stop_Fan = CShort(dg_table(1, 1))
            curtain_levels.Inlet2_Day = CShort(dg_table(2, 1))
            curtain_levels.Inlet2_Level = CByte(dg_table(3, 1))
            curtain_levels.Attic_To_Day = CShort(dg_table(4, 1))
            curtain_levels.Attic_To_Level = CShort(dg_table(5, 1))
            ' The temperature is parsed as Single and converted from the display unit back to the
            ' transmitted form, the reverse of the TempToView call used when filling the grid.
            curtain_levels.TemperatureToDisableAttic = TempToTransmit(CSng(dg_table(6, 1)))
            curtain_levels.Inlet2_Calib = CByte(dg_table(7, 1))

        Else

            curtain_levels.Step_Size = CByte(dg_table(0, 1))
            curtain_levels.Curtain_Step = CShort(dg_table(1, 1))
            curtain_levels.Stage_Delay = CShort(dg_table(2, 1))
            curtain_levels.TR_Curt_Stop_Fan = CShort(dg_table(3, 1))
            curtain_levels.Curt_Stop_Fan = CShort(dg_table(4, 1))
            curtain_levels.CurtRelayLock = CByte(dg_display.Item(5, 1))

            ' Version 5 standard mode also writes back the attic day, the stop-fan relay (read
            ' from the display grid's combo cell) and the temperature.
            If Table_Version = 5 Then
                curtain_levels.Attic_To_Day = CShort(dg_table(6, 1))
                curtain_levels.Attic_Stop_Fan = CByte(dg_display.Item(7, 1))
                curtain_levels.TemperatureToDisableAttic = TempToTransmit(CSng(dg_table(8, 1)))
            End If
        End If
    End Sub

    Private Sub UpdateStructVer6(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)

        If m_enumVentMode = VentMode.PrecisionMode Then

            curtain_levels.Curtain_Step = CByte(dg_table(0, 1))
            curtain_levels.TR_Curt_Stop_Fan = CShort(dg_table(1, 1))
            curtain_levels.Inlet2_Day = CShort(dg_table(2, 1))
            curtain_levels.Inlet2_Level = CByte(dg_table(3, 1))
            curtain_levels.Attic_To_Day = CShort(dg_table(4, 1))
            curtain_levels.Attic_To_Level = CShort(dg_table(5, 1))
            curtain_levels.TemperatureToDisableAttic = TempToTransmit(CSng(dg_table(6, 1)))
            curtain_levels.Inlet2_Calib = CByte(dg_table(7, 1))
            ' As with the relay lock, Power_Up_Calib is read from the display grid because the
            ' table cell holds translated yes/no text.
            curtain_levels.Power_Up_Calib = CByte(dg_display.Item(8, 1))

        Else

            curtain_levels.Step_Size = CByte(dg_table(0, 1))
            curtain_levels.Curtain_Step = CShort(dg_table(1, 1))
            curtain_levels.Stage_Delay = CShort(dg_table(2, 1))
            curtain_levels.TR_Curt_Stop_Fan = CShort(dg_table(3, 1))
            curtain_levels.Curt_Stop_Fan = CShort(dg_table(4, 1))
            curtain_levels.CurtRelayLock = CByte(dg_display.Item(5, 1))

            If Table_Version >= 5 Then
                curtain_levels.Attic_To_Day = CShort(dg_table(6, 1))
                curtain_levels.Attic_Stop_Fan = CByte(dg_display.Item(7, 1))
                curtain_levels.TemperatureToDisableAttic = TempToTransmit(CSng(dg_table(8, 1)))
            End If
        End If

    End Sub

    ''' <summary>
    ''' Version 7 reads fields by their key in column 2, not by fixed row numbers.
    ''' </summary>
    Private Sub UpdateStructVer7(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)

        If m_enumVentMode = VentMode.PrecisionMode Then
            UpdateStructVer7_Precision(dg_table, dg_display)
        Else
            UpdateStructVer7_Standard(dg_table, dg_display)
        End If

    End Sub

    ''' <summary>
    ''' GetValueFromGridByName finds each value through the key the table-filling step stored in
    ''' column 2, so it depends on those keys matching exactly. The combo row is located by name and
    ''' then read from dg_display.
    ''' </summary>
    Private Sub UpdateStructVer7_Precision(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        curtain_levels.Curtain_Step = CByte(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Curtain_Step"))
        curtain_levels.TR_Curt_Stop_Fan = CShort(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.TR_Curt_Stop_Fan"))
        curtain_levels.Inlet2_Day = CShort(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Inlet2_Day"))
        curtain_levels.Inlet2_Level = CByte(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Inlet2_Level"))
        curtain_levels.Inlet2_Calib = CByte(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Inlet2_Calib"))
        curtain_levels.Power_Up_Calib = CByte(dg_display.Item(GetRowNumFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Power_Up_Calib"), 1))
        curtain_levels.Attic_To_Day = CShort(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_To_Day"))
        curtain_levels.Attic_To_Level = CShort(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_To_Level"))
        ' The cell holds time text written by FromNumToTime. FromTimeToNum converts it back to the
        ' stored number, and ValueValidationVer7 has already reverted any entry that failed its
        ' time-of-day check.
        curtain_levels.AtticFromTime = FromTimeToNum(CStr(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_From_Time")))
        curtain_levels.AtticToTime = FromTimeToNum(CStr(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_To_Time")))
        curtain_levels.TemperatureToDisableAttic = TempToTransmit(CSng(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.TemperatureToDisableAttic")))
    End Sub

    ''' <summary>
    ''' Same approach as the precision variant, covering the standard row set. Its two combo rows,
    ''' CurtRelayLock and Attic_Stop_Fan, are read from dg_display.
    ''' </summary>
    Private Sub UpdateStructVer7_Standard(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        curtain_levels.Step_Size = CByte(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Step_Size"))
        curtain_levels.Curtain_Step = CByte(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Curtain_Step"))
        curtain_levels.Stage_Delay = CShort(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Stage_Delay"))
        curtain_levels.TR_Curt_Stop_Fan = CShort(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.TR_Curt_Stop_Fan"))
        curtain_levels.Curt_Stop_Fan = CShort(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Curt_Stop_Fan"))
        curtain_levels.CurtRelayLock = CByte(dg_display.Item(GetRowNumFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.CurtRelayLock"), 1))
        curtain_levels.Attic_To_Day = CShort(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_To_Day"))
        curtain_levels.Attic_Stop_Fan = CByte(dg_display.Item(GetRowNumFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_Stop_Fan"), 1))
        curtain_levels.AtticFromTime = FromTimeToNum(CStr(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_From_Time")))
        curtain_levels.AtticToTime = FromTimeToNum(CStr(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_To_Time")))
        curtain_levels.TemperatureToDisableAttic = TempToTransmit(CSng(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.TemperatureToDisableAttic")))
    End Sub

    ''' <summary>
    ''' Routing goes by row layout, not only by version. Version 5 precision rows match version 4,
    ''' so they use the version 4 checker. Version 5 standard rows (attic day at 6, relay at 7,
    ''' temperature at 8) match version 6 standard, so they use the version 6 checker.
    ''' </summary>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        If Table_Version = 3 Then
            Call ValueValidationVer3(row_num, col_num, dg_table)
        ElseIf Table_Version = 4 Or (Table_Version = 5 And m_enumVentMode = VentMode.PrecisionMode) Then
            Call ValueValidationVer4(row_num, col_num, dg_table)
        ElseIf Table_Version = 6 Or Table_Version = 5 Then
            Call ValueValidationVer6(row_num, col_num, dg_table)
        ElseIf Table_Version >= 7 Then
            Call ValueValidationVer7(row_num, col_num, dg_table)
        End If
    End Sub

    ''' <summary>
    ''' An empty or non-numeric entry, or one outside the row's limits, restores the last accepted
    ''' value from help_array. An entry inside the limits becomes the new last accepted value.
    ''' </summary>
    Private Sub ValueValidationVer3(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

        Dim minval, maxval As Object

        minval = 0
        maxval = 0

        Dim val4chk As Object = dg_table(row_num, col_num)

        If val4chk.ToString = "" Then

            dg_table(row_num, col_num) = help_array(row_num, col_num)

        Else

            ' In standard mode row 5 is the yes/no combo, so it is left as chosen without any
            ' numeric check.
            If m_enumVentMode = VentMode.StandardMode And row_num = 5 Then Exit Sub

            If CheckMinus(val4chk) = False Or IsNumeric(val4chk) = False Then

                dg_table(row_num, col_num) = help_array(row_num, col_num)

            Else

                If m_enumVentMode = VentMode.PrecisionMode Then

                    ' Any row without a Case keeps both limits at 0.
                    Select Case row_num

                        Case 0
                            maxval = 99
                            minval = 3

                        Case 1
                            maxval = 500
                            minval = 0

                        Case 2
                            maxval = 999
                            minval = 1

                        Case 3
                            maxval = 30
                            minval = 1

                        Case 4
                            maxval = 99
                            minval = 3

                    End Select

                Else

                    Select Case row_num

                        Case 0
                            maxval = 100
                            minval = 0

                        Case 1
                            maxval = 99
                            minval = 3

                        Case 2
                            maxval = 5
                            minval = 1

                        Case 3
                            maxval = 500
                            minval = 0

                        Case 4
                            maxval = 400
                            minval = 0

                    End Select

                End If

                ' For example, 120 in standard row 0 (limits 0 to 100) shows PP_Message5 with 0
                ' and 100 and puts back the previous value.
                If CheckMinMaxValue(val4chk, minval, maxval) = False Then

                    Call ShowMinMaxMsg(CStr(Language("PP_Message5")), minval, maxval)

                    dg_table(row_num, col_num) = help_array(row_num, col_num)

                Else

                    help_array(row_num, col_num) = val4chk
                End If

            End If
        End If

    End Sub

    ''' <summary>
    ''' Used for version 4 in both modes and for version 5 in precision mode. Both share the 8-row
    ''' precision layout and the 6-row standard layout, where row 5 is the combo.
    ''' </summary>
    Private Sub ValueValidationVer4(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

        Dim minval, maxval As Object

        minval = 0
        maxval = 0

        Dim val4chk As Object = dg_table(row_num, col_num)

        If val4chk.ToString = "" Then

            dg_table(row_num, col_num) = help_array(row_num, col_num)

        Else

            If m_enumVentMode = VentMode.StandardMode And row_num = 5 Then Exit Sub

            If CheckMinus(val4chk) = False Or IsNumeric(val4chk) = False Then

                dg_table(row_num, col_num) = help_array(row_num, col_num)

            Else

                If m_enumVentMode = VentMode.PrecisionMode Then

                    Select Case row_num

                        Case 0
                            maxval = 99
                            minval = 3

                        Case 1
                            maxval = 500
                            minval = 0

                        Case 2
                            maxval = 999
                            minval = 1

                        Case 3
                            maxval = 30
                            minval = 1

                        Case 4
                            maxval = 999
                            minval = 0

                        Case 5
                            maxval = 30
                            minval = 0

                        Case 6
                            ' The limits are passed through TempToView, so they are compared in
                            ' the same unit the user sees in the cell.
                            maxval = TempToView(50)
                            minval = TempToView(0.5)

                        Case 7
                            maxval = 99
                            minval = 3

                    End Select

                Else

                    Select Case row_num

                        Case 0
                            maxval = 100
                            minval = 0

                        Case 1
                            maxval = 99
                            minval = 3

                        Case 2
                            maxval = 5
                            minval = 1

                        Case 3
                            maxval = 500
                            minval = 0

                        Case 4
                            maxval = 400
                            minval = 0

                    End Select

                End If


                If CheckMinMaxValue(val4chk, minval, maxval) = False Then

                    Call ShowMinMaxMsg(CStr(Language("PP_Message5")), minval, maxval)

                    dg_table(row_num, col_num) = help_array(row_num, col_num)

                Else

                    help_array(row_num, col_num) = val4chk
                End If

            End If
        End If

    End Sub

    ''' <summary>
    ''' Used for version 6 in both modes and for version 5 in standard mode. In standard mode row 6
    ''' is Attic_To_Day, row 7 the relay combo and row 8 the temperature.
    ''' </summary>
    Private Sub ValueValidationVer6(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

        Dim minval, maxval As Object

        minval = 0
        maxval = 0

        Dim val4chk As Object = dg_table(row_num, col_num)

        If val4chk.ToString = "" Then

            dg_table(row_num, col_num) = help_array(row_num, col_num)

        Else

            ' And binds tighter than Or, so this skips row 5 (the relay lock) and row 7 (the
            ' stop-fan relay) in standard mode only.
            If m_enumVentMode = VentMode.StandardMode And row_num = 5 Or (m_enumVentMode = VentMode.StandardMode And row_num = 7) Then Exit Sub
            ' In Precision mode row 8 is the Power_Up_Calib combo and is not range-checked.
            If m_enumVentMode = VentMode.PrecisionMode And row_num = 8 Then Exit Sub

            If CheckMinus(val4chk) = False Or IsNumeric(val4chk) = False Then

                dg_table(row_num, col_num) = help_array(row_num, col_num)

            Else

                If m_enumVentMode = VentMode.PrecisionMode Then

                    Select Case row_num

                        Case 0
                            maxval = 99
                            minval = 3

                        Case 1
                            maxval = 500
                            minval = 0

                        Case 2
                            maxval = 999
                            ' Inlet2_Day may go down to -2 here, while the version 3 and 4
                            ' checkers start at 1.
                            minval = -2

                        Case 3
                            maxval = 30
                            minval = 1

                        Case 4
                            maxval = 999
                            minval = 1

                        Case 5
                            maxval = 30
                            minval = 1

                        Case 6
                            ' In Fahrenheit the limits are given directly. Using F = C × 9/5 + 32,
                            ' 0.5 becomes 32.9 and 70 becomes 158, which matches the Celsius
                            ' arguments passed to TempToView in the other branch.
                            If temp_unit = TempUnits.F Then
                                maxval = CDbl(158)
                                minval = CDbl(32.9)
                            Else
                                maxval = TempToView(70)
                                minval = TempToView(0.5)
                            End If

                        Case 7
                            maxval = 99
                            minval = 3

                    End Select

                Else

                    Select Case row_num

                        Case 0
                            maxval = 100
                            minval = 0

                        Case 1
                            maxval = 99
                            minval = 3

                        Case 2
                            maxval = 5
                            minval = 1

                        Case 3
                            maxval = 500
                            minval = 0

                        Case 4
                            maxval = 400
                            minval = 0

                        Case 6
                            maxval = 999
                            minval = 1

                        Case 8
                            ' The standard-mode temperature in row 8 uses TempToView for both
                            ' units, unlike the precision branch above.
                            maxval = TempToView(70)
                            minval = TempToView(0.5)

                    End Select

                End If

                If CheckMinMaxValue(val4chk, minval, maxval) = False Then
                    Call ShowMinMaxMsg(CStr(Language("PP_Message5")), minval, maxval)
                    dg_table(row_num, col_num) = help_array(row_num, col_num)
                Else
                    help_array(row_num, col_num) = val4chk
                End If

            End If
        End If

    End Sub

    ''' <summary>
    ''' Version 7 rows carry their field name in column 2, so the limits go by name, the same as
    ''' version 6 gives those fields. Headers and the combo rows (relay lock, power-up
    ''' calibration, attic stop fan) are not checked; the attic times must be HH:MM.
    ''' </summary>
    Private Sub ValueValidationVer7(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

        Dim minval, maxval As Object
        ' Column 2 holds the key written by UpdateDataGridVer7_*. Stripping the struct prefix
        ' leaves the bare field name, for example "Stage_Delay". Header rows have no key, so their
        ' name comes out empty.
        Dim field_name As String = CStr(dg_table(row_num, 2) & "").Replace("Sys_CurtainsSetup_Struct.", "")
        Dim val4chk As Object = dg_table(row_num, col_num)

        ' Headers and the three combo rows are not edited as free values, so they are passed
        ' through untouched.
        Select Case field_name
            Case "", "CurtRelayLock", "Power_Up_Calib", "Attic_Stop_Fan"
                Exit Sub
        End Select

        If val4chk.ToString = "" Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        ' Time rows are judged only by IsTimeOfDay, with no numeric range. A rejected entry is
        ' restored from help_array without showing a message.
        If field_name = "Attic_From_Time" Or field_name = "Attic_To_Time" Then
            If IsTimeOfDay(val4chk) Then
                help_array(row_num, col_num) = val4chk
            Else
                dg_table(row_num, col_num) = help_array(row_num, col_num)
            End If
            Exit Sub
        End If

        If CheckMinus(val4chk) = False Or IsNumeric(val4chk) = False Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        minval = 0
        maxval = 0
        ' These limits repeat the version 6 values for the same fields, now matched by name. For
        ' example, Stage_Delay is limited to 1 to 5 in standard mode.
        Select Case field_name
            Case "Step_Size"
                minval = 0 : maxval = 100
            Case "Curtain_Step", "Inlet2_Calib"
                minval = 3 : maxval = 99
            Case "Stage_Delay"
                minval = 1 : maxval = 5
            Case "TR_Curt_Stop_Fan"
                minval = 0 : maxval = 500
            Case "Curt_Stop_Fan"
                minval = 0 : maxval = 400
            Case "Inlet2_Day"
                minval = -2 : maxval = 999
            Case "Inlet2_Level", "Attic_To_Level"
                minval = 1 : maxval = 30
            Case "Attic_To_Day"
                minval = 1 : maxval = 999
            Case "TemperatureToDisableAttic"
                If temp_unit = TempUnits.F Then
                    maxval = CDbl(158)
                    minval = CDbl(32.9)
                Else
                    maxval = TempToView(70)
                    minval = TempToView(0.5)
                End If
        End Select

        ' A value out of range shows PP_Message5 with the limits and is restored. An accepted
        ' value becomes the new fallback for its cell.
        If CheckMinMaxValue(val4chk, minval, maxval) = False Then
            Call ShowMinMaxMsg(CStr(Language("PP_Message5")), minval, maxval)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            help_array(row_num, col_num) = val4chk
        End If

    End Sub

End Class
