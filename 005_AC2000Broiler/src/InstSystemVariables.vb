' Holds one installation "System Variables" table as a flat array of Single values, one per grid
' row, and moves it between the controller buffer, a three-column grid and back. InitializeTable
' sizes the array from the table version and controller type and minor version, and
' SetRowsAndColsNum then takes the row count from that size. CopyData fills or empties Vars
' through conv_buf. ConvertDataFromStructureToDataTable turns values into grid text, with unit
' conversion and combo labels. ValueValidation checks edits against help_array, and UpdateStruct
' turns grid text back into Vars. Row 27, the pressure unit code, is also pushed into PressureUnit
' and into UpdateVariables' byte list.
Imports SolnoLio
Imports DalnoMex
Imports System.Windows.Forms

Public Class InstSystemVariables
    Inherits cAC2000Table

    ''' <summary>
    ''' Index equals grid row number. The declared bound 55 gives 56 elements, which InitializeTable
    ''' may replace; every size-dependent branch below tests Vars.Length rather than the version.
    ''' </summary>
    Private Vars(55) As Single

    ''' <summary>
    ''' Only identifies the table to the base class; the array keeps its default size until
    ''' InitializeTable runs.
    ''' </summary>
    Sub New()

        MyBase.new()

        'update table name and ID
        m_intTableCommandID = Tablesi.InstSystemVariables  'System Variables
        m_strTableName = "System Variables"
        enable_send_to = True

    End Sub

    ''' <summary>
    ''' CByte rounds the Single to the nearest whole number (2.0 gives 2), and throws for values
    ''' outside 0 to 255.
    ''' </summary>
    Public ReadOnly Property PressureUnitValue As Byte
        Get
            Return CByte(Vars(27))
        End Get
    End Property

    ''' <summary>
    ''' The base class is initialized first because Table_Version, ACType and ControllerVersionMinor
    ''' are tested right after it.
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        'resize data arrays
        Select Case Table_Version
            ' Versions 1 and 3 keep the 56-element default.
            Case 1, 3 'new sysvars - As C66XV4, until Table version 2 nothing was showing this table on PC software
            Case 2
                ' ReDim without Preserve makes a fresh zeroed array, so this must happen before
                ' any data is copied in; bound 54 gives 55 rows.
                ReDim Vars(54)
            Case 4  'new sysvars - As C66XV4, until Table version 2 nothing was showing this table on PC software
                'Temp3 introduction
                ReDim Vars(56)
            ' Any other version grows to 58 rows only from a minor version threshold that depends
            ' on controller type. For example, an AC2500 at minor 10 stays at 56 rows, while
            ' another type at minor 10 gets 58.
            Case Else
                With ACType
                    Select Case ACType
                        Case AC2000Type.AC2500
                            If ControllerVersionMinor >= 11 Then
                                'new sysvars- As C66XV4, until Table version 2 nothing was showing this table on PC software
                                ReDim Vars(57)
                            End If
                        Case Else
                            If ControllerVersionMinor >= 10 Then
                                ReDim Vars(57)
                            End If
                    End Select
                End With
        End Select

    End Sub
    ''' <summary>
    ''' Versions below 2 move no data, so Vars stays as initialized.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)


        If Table_Version >= 2 Then
            Call CopyDataVer3(data_direction)
        End If
    End Sub

    ''' <summary>
    ''' Walks Vars in index order, so the buffer layout must match the array order exactly. The
    ''' running position i starts at 1 and goes to ElementConverter on every call along with the
    ''' direction and endianness flag. A failure on one element is swallowed and the loop goes on to
    ''' the next.
    ''' </summary>
    Private Sub CopyDataVer3(ByVal data_direction As DataDirection)

        Dim index As Integer
        Dim i As Integer

        'reset index
        i = 1
        For index = 0 To Vars.Length - 1
            Try
                Utilities.ElementConverter(conv_buf, Vars(index), data_direction, i, IsBigEndian)
            Catch ex As System.Exception
            End Try
        Next index

    End Sub

    ''' <summary>
    ''' Reports False for versions below 2, matching CopyData and UpdateStruct, which also do
    ''' nothing for them.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        If Table_Version >= 2 Then
            Return DisplayDataGridVer3(dg_display)
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Column 2 holds the editable values; columns 0 and 1 are made read-only below, so only values
    ''' can change.
    ''' </summary>
    Private Function DisplayDataGridVer3(ByRef dg_display As datagridDisplay) As Boolean

        'define column header names
        Dim index As Integer

        dg_display.TheDataGrid.ReadOnly = False

        For index = 0 To m_intTableTotalColumns - 1
            ' Header text comes from language keys built from the column index, e.g.
            ' "Ac2_Inst_Variable_Col2" for the value column.
            dg_display.TheDataGrid.Columns(index).HeaderText = Language.Item("Ac2_Inst_Variable_Col" & index.ToString).ToString
        Next

        'make first column centric
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.TheDataGrid.Columns(1).ReadOnly = True
        'make second column left
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(2) = DataGridViewContentAlignment.MiddleCenter

        ''set column specific cell format
        dg_display.ColumnFormat(0) = "{0.0}"
        ' Rows 0 to 8 get one decimal, and row 3 is then reset to whole numbers on the next line;
        ' the later assignment wins.
        For index = 0 To 8
            dg_display.CellFormat(index, 2) = "{0:0.0}"
        Next
        dg_display.CellFormat(3, 2) = "{0:0}"

        dg_display.CellFormat(10, 2) = "{0:0.0}"
        dg_display.CellFormat(11, 2) = "{0:0.0}"
        dg_display.CellFormat(12, 2) = "{0:0.0}"
        dg_display.CellFormat(13, 2) = "{0:0.0}"
        dg_display.CellFormat(16, 2) = "{0:0.0}"
        dg_display.CellFormat(17, 2) = "{0:0.0}"
        dg_display.CellFormat(18, 2) = "{0:0.0}"
        dg_display.CellFormat(19, 2) = "{0:0.0}"
        dg_display.CellFormat(20, 2) = "{0:0.0}"
        dg_display.CellFormat(21, 2) = "{0:0.0}"
        dg_display.CellFormat(24, 2) = "{0:0.0}"
        dg_display.CellFormat(25, 2) = "{0:0.0}"
        dg_display.CellFormat(26, 2) = "{0:0.0}"
        dg_display.CellFormat(31, 2) = "{0:0.0}"
        dg_display.CellFormat(44, 2) = "{0:0}"
        dg_display.CellFormat(45, 2) = "{0:0.0}"
        dg_display.CellFormat(46, 2) = "{0:0.0}"
        dg_display.CellFormat(47, 2) = "{0:0}"
        dg_display.CellFormat(48, 2) = "{0:0.0}"
        dg_display.CellFormat(49, 2) = "{0:0.0}"
        dg_display.CellFormat(50, 2) = "{0:0.0}"
        dg_display.CellFormat(51, 2) = "{0:0}"
        dg_display.CellFormat(52, 2) = "{0:0.0}"
        dg_display.CellFormat(53, 2) = "{0:0.0}"

        ' The Or means this applies to every controller type except AC2500, and to AC2500 only
        ' from minor version 7.
        If ACType <> AC2000Type.AC2500 Or ControllerVersionMinor >= 7 Then
            dg_display.CellFormat(56, 2) = "{0:0.0}"  'CO2PPM_Temp3
        End If


        ' The split between integer and one-decimal rows moves by version: AC2500 minor 2 has rows
        ' 30 to 34 as integers, while all others start integers at 32 and keep 35 integer.
        If ACType = AC2000Type.AC2500 And ControllerVersionMinor = 2 Then
            'second co2 parameters
            For index = 30 To 34
                dg_display.CellFormat(index, 2) = "{0:0}"
            Next

            'co2 temp diff hysteresis parameters
            For index = 35 To 42
                dg_display.CellFormat(index, 2) = "{0:0.0}"
            Next

        Else

            'second co2 parameters
            For index = 32 To 35
                dg_display.CellFormat(index, 2) = "{0:0}"
            Next

            'co2 temp diff hysteresis parameters
            For index = 36 To 42
                dg_display.CellFormat(index, 2) = "{0:0.0}"
            Next

        End If


        'define row header names
        For index = 0 To m_intTableTotalRows - 1
            ' The first column shows a one-based parameter number, so row 0 shows 1.
            dg_display.Item(index, 0) = index + 1.ToString
            dg_display.Item(index, 1) = Language.Item("Ac2_Inst_Variable" & index.ToString).ToString
        Next

        'If the table version is 3, inst_variable 51 is not used in EL control
        If ControllerType = 3 And Table_Version < 4 Then
            ' Only the label changes here; the row stays editable, unlike the version 5 case
            ' below.
            dg_display.Item(51, 1) = Language.Item("Ac2_COMMON_Not_Used").ToString
        End If

        ' On these controllers row 51 is relabeled, zeroed and locked, so the user cannot send a
        ' value for it.
        If Table_Version >= 5 And ACType <> AC2000Type.AC2500 Then
            'new param 51 (Fix10B) is not AC2500
            dg_display.Item(51, 1) = Language.Item("Ac2_COMMON_Not_Used").ToString
            dg_display.Item(51, 2) = 0
            dg_display.TheDataGrid.Rows(51).ReadOnly = True
        End If


        'define combo box list --------------------------------------------
        dg_display.CellPresentation(23, 2) = New DataGridViewComboBoxCell
        For index = 7 To 8
            dg_display.ComboCellList(23, 2) = Language.Item("Ac2_Inst_Var_Combo" & index)
        Next
        dg_display.CellPresentation(27, 2) = New DataGridViewComboBoxCell
        For index = 0 To 4
            dg_display.ComboCellList(27, 2) = Language.Item("Ac2_Inst_Var_Combo" & index)
        Next

        dg_display.CellPresentation(42, 2) = New DataGridViewComboBoxCell
        For index = 5 To 6
            dg_display.ComboCellList(42, 2) = Language.Item("Ac2_Inst_Var_Combo" & index)
        Next

        'param 28 (fan test mode enable/disabled)
        If Table_Version >= 5 Then
            dg_display.Item(28, 1) = Language.Item("Ac2_COMMON_Not_Used").ToString
            dg_display.Item(35, 1) = Language.Item("Ac2_COMMON_Not_Used").ToString
            dg_display.Item(36, 1) = Language.Item("Ac2_COMMON_Not_Used").ToString
            dg_display.Item(47, 1) = Language.Item("Ac2_COMMON_Not_Used").ToString
            dg_display.Item(48, 1) = Language.Item("Ac2_COMMON_Not_Used").ToString
            dg_display.Item(28, 2) = 0
            dg_display.Item(35, 2) = 0
            dg_display.Item(36, 2) = 0
            dg_display.Item(47, 2) = 0
            dg_display.Item(48, 2) = 0
            dg_display.TheDataGrid.Rows(28).ReadOnly = True
            dg_display.TheDataGrid.Rows(35).ReadOnly = True
            dg_display.TheDataGrid.Rows(36).ReadOnly = True
            dg_display.TheDataGrid.Rows(47).ReadOnly = True
            dg_display.TheDataGrid.Rows(48).ReadOnly = True
        Else
            dg_display.CellPresentation(28, 2) = New DataGridViewComboBoxCell
            For index = 5 To 6
                dg_display.ComboCellList(28, 2) = Language.Item("Ac2_Inst_Var_Combo" & index)
            Next
        End If

        'param 57 is EL unique
        If Vars.Length >= 58 Then
            dg_display.Item(57, 1) = Language.Item("Ac2_Inst_Variable57").ToString
            dg_display.CellPresentation(57, 2) = New DataGridViewComboBoxCell
            For index = 9 To 10
                dg_display.ComboCellList(57, 2) = Language.Item("Ac2_Inst_Var_Combo" & index)
            Next
        End If

        '20.0.11 additions - change headers only for row 12, 26
        If ControllerVersionMinor >= 11 Then
            dg_display.Item(12, 1) = Language.Item("Ac2_Inst_VariableNew12").ToString
            dg_display.Item(26, 1) = Language.Item("Ac2_Inst_VariableNew26").ToString
        End If

        Return True

    End Function

    ''' <summary>
    ''' The row count follows Vars.Length, so it matches the version-dependent size only if it runs
    ''' after InitializeTable's ReDim.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 3
        m_intTableTotalRows = Vars.Length
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)


        If Table_Version >= 2 Then
            Call UpdateDataGridVer3(dg_table)
        End If

    End Sub

    ''' <summary>
    ''' First writes every raw value as text, then overwrites selected rows with converted or label
    ''' text. Last, it snapshots the grid into help_array, which ValueValidation uses to undo
    ''' rejected edits.
    ''' </summary>
    Private Sub UpdateDataGridVer3(ByRef dg_table As datagridTable)

        'fill the data grid
        For index As Integer = 0 To m_intTableTotalRows - 1
            dg_table(index, 2) = Vars(index).ToString
        Next

        'diff units to view in C or F
        dg_table(0, 2) = DiffToView(Vars(0))
        dg_table(4, 2) = DiffToView(Vars(4))
        dg_table(5, 2) = DiffToView(Vars(5))
        dg_table(6, 2) = DiffToView(Vars(6))
        dg_table(7, 2) = DiffToView(Vars(7))
        dg_table(8, 2) = DiffToView(Vars(8))
        dg_table(10, 2) = DiffToView(Vars(10))
        dg_table(11, 2) = DiffToView(Vars(11))
        dg_table(13, 2) = DiffToView(Vars(13))
        dg_table(35, 2) = DiffToView(Vars(35))
        dg_table(37, 2) = DiffToView(Vars(37))
        dg_table(39, 2) = TempToView(Vars(39), False)
        dg_table(44, 2) = Vars(44)
        dg_table(52, 2) = DiffToView(Vars(52))
        dg_table(53, 2) = DiffToView(Vars(53))
        If Vars.Length >= 57 Then
            dg_table(56, 2) = DiffToView(Vars(56))  'CO2PPM_Temp3.ToString
        End If

        ' A code of 1 shows as Combo7 and anything else as Combo8; UpdateStructVer1 maps Combo7
        ' back to 1 and all else to 0.
        If CDbl(Vars(23).ToString) = 1 Then
            dg_table(23, 2) = Language.Item("Ac2_Inst_Var_Combo7")
        Else
            dg_table(23, 2) = Language.Item("Ac2_Inst_Var_Combo8")
        End If

        ' Codes 0 to 4 map to Combo0 to Combo4 in order, e.g. 2 shows Combo2. Any other value
        ' shows "Err", which UpdateStructVer1 later saves as 0.
        If CDbl(Vars(27).ToString) = 0 Then
            dg_table(27, 2) = Language.Item("Ac2_Inst_Var_Combo0")
        ElseIf CDbl(Vars(27).ToString) = 1 Then
            dg_table(27, 2) = Language.Item("Ac2_Inst_Var_Combo1")
        ElseIf CDbl(Vars(27).ToString) = 2 Then
            dg_table(27, 2) = Language.Item("Ac2_Inst_Var_Combo2")
        ElseIf CDbl(Vars(27).ToString) = 3 Then
            dg_table(27, 2) = Language.Item("Ac2_Inst_Var_Combo3")
        ElseIf CDbl(Vars(27).ToString) = 4 Then
            dg_table(27, 2) = Language.Item("Ac2_Inst_Var_Combo4")
        Else
            dg_table(27, 2) = "Err"
        End If

        'update preference to pressure unit
        PressureUnit = CByte(Vars(27))


        ' For rows 28 and 42, 1 shows as Combo5 and any other code as Combo6.
        If CDbl(Vars(28).ToString) = 1 Then
            dg_table(28, 2) = Language.Item("Ac2_Inst_Var_Combo5")
        Else
            dg_table(28, 2) = Language.Item("Ac2_Inst_Var_Combo6")
        End If

        If CDbl(Vars(42).ToString) = 1 Then
            dg_table(42, 2) = Language.Item("Ac2_Inst_Var_Combo5")
        Else
            dg_table(42, 2) = Language.Item("Ac2_Inst_Var_Combo6")
        End If

        If Vars.Length >= 57 Then
            dg_table(56, 2) = DiffToView(Vars(56))  'CO2PPM_Temp3.ToString
        End If

        'param 57 is EL unique
        If Vars.Length >= 58 Then
            ' Here the mapping is reversed: 0 shows as Combo9 and any other value as Combo10.
            If CDbl(Vars(57).ToString) = 0 Then
                dg_table(57, 2) = Language.Item("Ac2_Inst_Var_Combo9")
            Else
                dg_table(57, 2) = Language.Item("Ac2_Inst_Var_Combo10")
            End If
        End If

        UpdateHelpArray(dg_table)

    End Sub

    ''' <summary>
    ''' Only versions 2 and up are written back. The AbortTransmit argument is not passed on, so it
    ''' always stays as the caller set it.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)


        If Table_Version >= 2 Then
            Call UpdateStructVer1(dg_table, dg_display)
        End If

    End Sub

    ''' <summary>
    ''' First copies plain numeric rows with CSng, leaving out combo rows 23, 27 and 28. It then
    ''' overwrites the unit-converted rows with their transmit form and decodes the combo rows from
    ''' their label text, so this order must be kept.
    ''' </summary>
    Private Sub UpdateStructVer1(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)

        Dim index As Integer

        'first group --------------------------------------
        For index = 0 To 22
            'line 13
            Vars(index) = CSng(dg_table(index, 2))
        Next


        For index = 24 To 26
            'line 15
            Vars(index) = CSng(dg_table(index, 2))
        Next

        For index = 29 To 41
            'line 22
            Vars(index) = CSng(dg_table(index, 2))
        Next

        'new param 43 (Fix 10B) is not AC2500
        If Table_Version >= 5 And ACType <> AC2000Type.AC2500 Then
            ' Row 57, which holds combo text, is not read here.
            For index = 43 To Math.Min(m_intTableTotalRows - 1, 56)
                'line 22
                Vars(index) = CSng(dg_table(index, 2))
            Next
        Else
            ' The per-row Try lets rows whose text is not numeric, such as the row 57 combo label,
            ' be skipped. Row 57 is then set from its label further down.
            For index = 43 To m_intTableTotalRows - 1
                'line 22
                '#10B remarked to avoid errors on new param that don't transmit in new software version
                Try
                    Vars(index) = CSng(dg_table(index, 2))
                Catch ex As System.Exception
                End Try
            Next
        End If

        ' Label text is compared exactly with the current language strings, so a grid filled under
        ' another language falls through to the Else value.
        If dg_table(23, 2) = Language.Item("Ac2_Inst_Var_Combo7") Then
            'line 13
            Vars(23) = 1
        Else
            Vars(23) = 0
        End If


        ' These DiffToTransmit calls replace the raw CSng values stored above for the same rows,
        ' turning the displayed unit back into transmit form.
        Vars(0) = DiffToTransmit(dg_table(0, 2))   'line 13


        Vars(4) = DiffToTransmit(dg_table(4, 2))    'line 14
        Vars(5) = DiffToTransmit(dg_table(5, 2))
        Vars(6) = DiffToTransmit(dg_table(6, 2))
        Vars(7) = DiffToTransmit(dg_table(7, 2))
        Vars(8) = DiffToTransmit(dg_table(8, 2))


        Vars(10) = DiffToTransmit(dg_table(10, 2))    'line 15
        Vars(11) = DiffToTransmit(dg_table(11, 2))    'line 15

        Vars(13) = DiffToTransmit(dg_table(13, 2))     'line 16

        Vars(35) = DiffToTransmit(dg_table(35, 2))
        Vars(37) = DiffToTransmit(dg_table(37, 2))   'line 18

        ' Row 39 is a temperature rather than a difference, matching TempToView on display.
        Vars(39) = TempToTransmit(dg_table(39, 2))

        Vars(44) = CSng(dg_table(44, 2))

        Vars(45) = CSng(dg_table(45, 2))   'not used currenty in PC FW

        Vars(52) = DiffToTransmit(dg_table(52, 2))
        Vars(53) = DiffToTransmit(dg_table(53, 2))

        If Vars.Length >= 57 Then    'line 53
            Vars(56) = DiffToTransmit(dg_table(56, 2))  'CO2PPM_Temp3.ToString
        End If


        ' Unrecognized text, including "Err", saves as 0, so a round trip of an out-of-range code
        ' such as 7 comes back as 0.
        If dg_table(27, 2) = Language.Item("Ac2_Inst_Var_Combo0") Then
            'line 18
            Vars(27) = 0
        ElseIf dg_table(27, 2) = Language.Item("Ac2_Inst_Var_Combo1") Then
            Vars(27) = 1
        ElseIf dg_table(27, 2) = Language.Item("Ac2_Inst_Var_Combo2") Then
            Vars(27) = 2
        ElseIf dg_table(27, 2) = Language.Item("Ac2_Inst_Var_Combo3") Then
            Vars(27) = 3
        ElseIf dg_table(27, 2) = Language.Item("Ac2_Inst_Var_Combo4") Then
            Vars(27) = 4
        Else
            Vars(27) = 0
        End If

        'pressure unit preference takes value from the instalation variable
        PressureUnit = CByte(Vars(27))

        'end of first group --------------------------------

        If dg_table(28, 2) = Language.Item("Ac2_Inst_Var_Combo5") Then
            Vars(28) = 1
        Else
            Vars(28) = 0
        End If

        If dg_table(42, 2) = Language.Item("Ac2_Inst_Var_Combo5") Then
            Vars(42) = 1
        Else
            Vars(42) = 0
        End If

        If Vars.Length >= 57 Then
            Vars(56) = DiffToTransmit(dg_table(56, 2))  'CO2PPM_Temp3.ToString
        End If

        'param 57 is EL unique
        If Vars.Length >= 58 Then
            ' Combo9 saves as 0 and anything else as 1, the reverse of the Combo5 and Combo7 rows.
            If dg_table(57, 2) = Language.Item("Ac2_Inst_Var_Combo9") Then
                Vars(57) = 0
            Else
                Vars(57) = 1
            End If
        End If

    End Sub

    ''' <summary>
    ''' A rejected value is replaced by the last accepted one from help_array, and an accepted value
    ''' becomes the new entry there. So help_array always holds the most recent valid value for each
    ''' cell.
    ''' </summary>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

        Dim l_range_min As Object = 0
        Dim l_range_max As Object = 0
        Dim l_new_val As Object = dg_table(row_num, col_num)

        'no need to check parameters that select from pre-defined list
        If row_num = 23 Or row_num = 27 Or row_num = 28 Or row_num = 42 Or row_num = 57 Then
            Exit Sub
        End If



        'check if entered value is valid
        Try
            ' Both a failed check and an exception from it restore the previous value without any
            ' message.
            If Not Utilities.CheckMinus(l_new_val) Or Not IsNumeric(l_new_val) Then
                dg_table(row_num, col_num) = help_array(row_num, col_num)
                Exit Sub
            End If
        Catch ex As Exception
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End Try

        Select Case row_num
            Case 1 To 2 'New parameters that missing
                l_range_min = 0.2
                l_range_max = 10

            ' Difference limits are scaled by unit: 0.3 to 20 degrees Celsius becomes 0.5 to 36 in
            ' Fahrenheit, about the 9/5 ratio.
            Case 0, 11, 13, 52, 53
                If temp_unit = TempUnits.Fahrenheit Then
                    l_range_min = 0.5
                    l_range_max = 36
                Else
                    l_range_min = 0.3
                    l_range_max = 20
                End If

            Case 3, 29
                l_range_min = 0
                l_range_max = 20

            Case 7
                ' Row 7 converts its Celsius limits with DiffToView, so the limits follow the
                ' current unit without a separate Fahrenheit branch.
                l_range_min = DiffToView(0.3)
                l_range_max = DiffToView(20)

            Case 3, 4 To 6, 8, 10, 37, 35  '5_2
                If temp_unit = TempUnits.Fahrenheit Then
                    l_range_min = 0
                    l_range_max = 36
                Else
                    l_range_min = 0
                    l_range_max = 20
                End If
            Case 55 'temp5
                l_range_min = 0
                l_range_max = 20

            Case 9, 15, 42, 47, 30, 54, 43  'New parameters that missing - All for Row 31
                l_range_min = 0
                l_range_max = 99

            Case 31 To 34, 36  '5_2
                l_range_min = CDbl(0)
                l_range_max = CDbl(99.9)
            Case 12, 18, 20, 24 To 27, 41, 46, 38, 40, 45, 48   'Old rows with new text and new parameters
                                                                'New parameters that missing 44, 45, 46
                l_range_min = 0
                l_range_max = 99.9

            Case 44
                l_range_min = 0
                l_range_max = 20


            Case 39 ' row(39) = running mode...
                ' Limits go through ACTempToView so they match the shown unit. The top limit drops
                ' from 50 to 40 when SensorTemperatureLimit is 0.
                l_range_min = ACTempToView(0, False)
                l_range_max = ACTempToView(50, False)
                If SensorTemperatureLimit = 0 Then
                    l_range_min = ACTempToView(0, False)
                    l_range_max = ACTempToView(40, False)
                End If

            Case 1
                l_range_min = 5
                l_range_max = 36

            Case 14, 49, 50
                l_range_min = 0
                l_range_max = 24

            Case 16 To 17, 19, 21
                l_range_min = 0
                l_range_max = 10

            Case 22
                l_range_min = 0
                l_range_max = 200

            Case 51

                l_range_min = 1
                l_range_max = 7

            Case 56

                l_range_min = DiffToView(0)
                l_range_max = DiffToView(20)

            Case Else

        End Select

        'format correct output form
        Select Case row_num
            ' For these rows the limits become one-decimal strings, e.g. 20 becomes "20.0", so the
            ' message matches the cell format.
            Case 0 To 2, 4 To 6, 8, 10 To 13, 16 To 21, 24 To 26, 31 To 32, 35 To 38, 40 To 41, 45 To 50, 52 To 53
                l_range_min = Format(l_range_min, "0.0")
                l_range_max = Format(l_range_max, "0.0")
        End Select

        If Utilities.CheckMinMaxValue(l_new_val, l_range_min, l_range_max) = False Then
            Utilities.ShowMinMaxMsg(Language("Ac2_Msg0"), l_range_min, l_range_max)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            help_array(row_num, col_num) = l_new_val
        End If


    End Sub

    ''' <summary>
    ''' Sends only the pressure unit code from row 27, at the position Utilities.increase returns
    ''' for an index starting at 0. CByte throws if the code is outside 0 to 255.
    ''' </summary>
    Public Overrides Sub UpdateVariables(ByRef paramsList() As Byte)
        Dim idx As Integer = 0
        paramsList(Utilities.increase(idx)) = CByte(Vars(27))
    End Sub

End Class
