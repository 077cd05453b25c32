' Presents and edits a breeder controller's configuration record as a two-column grid of labels
' and values, on top of the broiler Configuration base class that holds m_structConfig and the
' Language lookup. The Display methods set up combo cells and formats: Ver4 and Ver3 first run the
' Ver2 setup and then replace rows whose choices differ. The UpdateDataGrid methods copy
' m_structConfig into the table in one of two row layouts. UpdateStructVer3 copies the edited grid
' back, so its row numbers must match the Ver3 layout that SetRowsAndColsNum sizes from
' Table_Version.
Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Imports Velvono = DalnoMex

Public Class Configuration
    Inherits AC2000_Broiler.Configuration

    Sub New()
        MyBase.m_strTableName = "Configuration"
        MyBase.enable_send_to = True
    End Sub

    ''' <summary>
    ''' Ver4 has no display setup of its own: it reuses the Ver3 setup and returns True.
    ''' </summary>
    Public Overrides Function DisplayDataGridVer4(ByRef dg_display As Velvono.datagridDisplay) As Boolean
        DisplayDataGridVer3(dg_display)
        Return True
    End Function
    ''' <summary>
    ''' Builds the base grid setup, with read-only labels in column 0 and values in column 1. Rows
    ''' 0, 1, 3 and, on old tables, 6 get combo cells; Ver3 builds on this and then replaces some of
    ''' these cells.
    ''' </summary>
    Public Overrides Function DisplayDataGridVer2(ByRef dg_display As Velvono.datagridDisplay) As Boolean
        Dim idx As Integer
        With dg_display
            .ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
            .TheDataGrid.Columns(0).ReadOnly = True
            .ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
            .TheDataGrid.Columns(0).HeaderText = CType(Language("Ac2_Config_Col1"), String).ToString
            .TheDataGrid.Columns(1).HeaderText = CType(Language("Ac2_Config_Col2"), String).ToString
            .CellPresentation(0, 1) = New DataGridViewComboBoxCell

            ' Row 0 choices are the Ac2_Yes_No0 then Ac2_Yes_No1 texts, so the first entry matches
            ' the text shown when empty_house is 1.
            For idx = 0 To 1
                .ComboCellList(0, 1) = Language("Ac2_Yes_No" & idx)
            Next
            .CellPresentation(1, 1) = New DataGridViewComboBoxCell


            For idx = 0 To 1
                .ComboCellList(1, 1) = Language("Measure" & idx)
            Next

            .CellPresentation(3, 1) = New DataGridViewComboBoxCell
            ' And binds tighter than Or, so this reads (type 2 and major version 7) or type 8.
            ' Type 8 at any version gets three ventilation choices, while type 2 at version 6 gets
            ' two.
            If (ControllerType = 2 And ControllerVersionMajor = 7 Or (ControllerType = 8)) Then
                For idx = 0 To 2
                    .ComboCellList(3, 1) = Language("Ac2_Config_Vent" & idx)
                Next
            Else
                For idx = 0 To 1
                    .ComboCellList(3, 1) = Language("Ac2_Config_Vent" & idx)
                Next
            End If
            ' Only tables of version 2 or lower put the curve combo on row 6, where the Ver2
            ' layout keeps auto_reduction.
            If Table_Version <= 2 Then
                If (MinMaxMode = 1) Then
                End If

                .CellPresentation(6, 1) = New DataGridViewComboBoxCell
                If (ControllerType = 2 And ControllerVersionMajor = 7 Or (ControllerType = 8)) Then
                    For idx = 0 To 2
                        .ComboCellList(6, 1) = Language("Curve" & idx)
                    Next
                Else
                    For idx = 0 To 2
                        .ComboCellList(6, 1) = Language("Curve" & idx)
                    Next
                End If
            End If
            .CellFormat(0, 1) = "{0:0}"
        End With
        Return True
    End Function

    ''' <summary>
    ''' Runs the Ver2 setup first, then overwrites rows 3, 4 and 7 for the Ver3 layout, where rows 3
    ''' and 4 are the two analog outputs and row 7 is auto_reduction.
    ''' </summary>
    Public Overrides Function DisplayDataGridVer3(ByRef dg_display As Velvono.datagridDisplay) As Boolean
        DisplayDataGridVer2(dg_display)
        Dim idx As Integer
        With dg_display
            ' Tables of version 5 or later split the variable fan into two choices, giving five
            ' entries per analog output instead of four. UpdateStructVer3 reads these cells
            ' through dg_display into analog_out, so entry order matters.
            If Table_Version >= 5 Then
                .CellPresentation(3, 1) = New DataGridViewComboBoxCell
                .ComboCellList(3, 1) = Language("None")
                .ComboCellList(3, 1) = Language("VariableFan1")
                .ComboCellList(3, 1) = Language("Light")
                .ComboCellList(3, 1) = Language("VariableHeat")
                .ComboCellList(3, 1) = Language("VariableFan2")

                .CellPresentation(4, 1) = New DataGridViewComboBoxCell
                .ComboCellList(4, 1) = Language("None")
                .ComboCellList(4, 1) = Language("VariableFan1")
                .ComboCellList(4, 1) = Language("Light")
                .ComboCellList(4, 1) = Language("VariableHeat")
                .ComboCellList(4, 1) = Language("VariableFan2")
            Else
                .CellPresentation(3, 1) = New DataGridViewComboBoxCell
                .ComboCellList(3, 1) = Language("None")
                .ComboCellList(3, 1) = Language("VariableFan")
                .ComboCellList(3, 1) = Language("Light")
                .ComboCellList(3, 1) = Language("VariableHeat")

                .CellPresentation(4, 1) = New DataGridViewComboBoxCell
                .ComboCellList(4, 1) = Language("None")
                .ComboCellList(4, 1) = Language("VariableFan")
                .ComboCellList(4, 1) = Language("Light")
                .ComboCellList(4, 1) = Language("VariableHeat")
            End If
            ' Row 7 offers three curve choices when MinMaxMode is 1 and two otherwise.
            .CellPresentation(7, 1) = New DataGridViewComboBoxCell
            If (MinMaxMode = 1) Then
                For idx = 0 To 2
                    .ComboCellList(7, 1) = Language("Curve" & idx)
                Next
            Else
                For idx = 0 To 1
                    .ComboCellList(7, 1) = Language("Curve" & idx)
                Next
            End If
            .CellFormat(0, 1) = "{0:0}"
        End With

        Return True
    End Function
    ''' <summary>
    ''' The Ver2 layout uses 17 rows (0 to 16). Version 3 and later tables add the second analog
    ''' output row, giving the 18 rows (0 to 17) that UpdateDataGridVer3 and UpdateStructVer3 use.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        MyBase.m_intTableTotalColumns = 2
        MyBase.m_intTableTotalRows = 17
        If Table_Version >= 3 Then

            MyBase.m_intTableTotalRows += 1
        End If
    End Sub
    ''' <summary>
    ''' Relies on m_intTableTotalRows, set by SetRowsAndColsNum, so the label loop covers every row
    ''' of the Ver3 layout.
    ''' </summary>
    Public Overrides Sub UpdateDataGridVer4(ByRef dg_table As Velvono.datagridTable)
        Me.UpdateDataGridVer3(dg_table, Me.m_intTableTotalRows)
        MyBase.UpdateHelpArray(dg_table)
    End Sub
    Public Overrides Sub UpdateDataGridVer3(ByRef dg_table As Velvono.datagridTable, ByVal NumberOfRows As Integer)
        Dim idx As Integer
        ' Labels come from the Ac2_Config_Row{n}_Ver3 texts, so row 4 reads Ac2_Config_Row4_Ver3.
        For idx = 0 To NumberOfRows - 1
            dg_table(idx, 0) = MyBase.Language("Ac2_Config_Row" & idx & "_Ver3")
        Next
        If (MyBase.m_structConfig.empty_house = 1) Then
            dg_table(0, 1) = MyBase.Language("Ac2_Yes_No0")
        Else
            dg_table(0, 1) = MyBase.Language("Ac2_Yes_No1")
        End If

        dg_table(1, 1) = MyBase.Language("Measure" & MyBase.m_structConfig.measure)
        dg_table(2, 1) = MyBase.m_structConfig.levels
        ' Rows 3 and 4 hold the two analog outputs. This extra row pushes tunnel_level, zones and
        ' auto_reduction down one row compared with UpdateDataGridVer2.
        dg_table(3, 1) = MyBase.GetAnalogOutputSelect(MyBase.m_structConfig.analog_out(0))
        dg_table(4, 1) = MyBase.GetAnalogOutputSelect(MyBase.m_structConfig.analog_out(1))
        dg_table(5, 1) = MyBase.m_structConfig.tunnel_level
        dg_table(6, 1) = MyBase.m_structConfig.zones
        dg_table(7, 1) = MyBase.Language("Curve" & MyBase.m_structConfig.auto_reduction)
        ' Rows 8 to 17 alternate open and close values. Index n sits at row 8 + 2n and its close
        ' at 9 + 2n, the same rows UpdateStructVer3 reads back.
        dg_table(8, 1) = MyBase.m_structConfig.open(0)
        dg_table(9, 1) = MyBase.m_structConfig.close(0)
        dg_table(10, 1) = MyBase.m_structConfig.open(1)
        dg_table(11, 1) = MyBase.m_structConfig.close(1)
        dg_table(12, 1) = MyBase.m_structConfig.open(2)
        dg_table(13, 1) = MyBase.m_structConfig.close(2)
        dg_table(14, 1) = MyBase.m_structConfig.open(3)
        dg_table(15, 1) = MyBase.m_structConfig.close(3)
        dg_table(16, 1) = MyBase.m_structConfig.open(4)
        dg_table(17, 1) = MyBase.m_structConfig.close(4)
        MyBase.UpdateHelpArray(dg_table)
    End Sub
    ''' <summary>
    ''' Fills the older 17-row layout, with Ac2_Config_Row{n} labels and a single speed row. Its
    ''' open and close pairs sit on rows 7 to 16.
    ''' </summary>
    Public Overrides Sub UpdateDataGridVer2(ByRef dg_table As Velvono.datagridTable)
        Dim idx As Integer
        For idx = 0 To m_intTableTotalRows - 1
            dg_table(idx, 0) = MyBase.Language("Ac2_Config_Row" & idx)

        Next
        If (MyBase.m_structConfig.empty_house = 1) Then
            dg_table(0, 1) = MyBase.Language("Ac2_Yes_No0")
        Else
            dg_table(0, 1) = MyBase.Language("Ac2_Yes_No1")
        End If

        dg_table(1, 1) = MyBase.Language("Measure" & MyBase.m_structConfig.measure)
        dg_table(2, 1) = MyBase.m_structConfig.levels
        dg_table(3, 1) = MyBase.Language("Ac2_Config_Vent" & MyBase.m_structConfig.speed)
        dg_table(4, 1) = MyBase.m_structConfig.tunnel_level
        dg_table(5, 1) = MyBase.m_structConfig.zones
        dg_table(6, 1) = MyBase.Language("Curve" & MyBase.m_structConfig.auto_reduction)
        dg_table(7, 1) = MyBase.m_structConfig.open(0)
        dg_table(8, 1) = MyBase.m_structConfig.close(0)
        dg_table(9, 1) = MyBase.m_structConfig.open(1)
        dg_table(10, 1) = MyBase.m_structConfig.close(1)
        dg_table(11, 1) = MyBase.m_structConfig.open(2)
        dg_table(12, 1) = MyBase.m_structConfig.close(2)
        dg_table(13, 1) = MyBase.m_structConfig.open(3)
        dg_table(14, 1) = MyBase.m_structConfig.close(3)
        dg_table(15, 1) = MyBase.m_structConfig.open(4)
        dg_table(16, 1) = MyBase.m_structConfig.close(4)
        MyBase.UpdateHelpArray(dg_table)
    End Sub
    ''' <summary>
    ''' Copies the edited grid back into m_structConfig using the Ver3 row layout. Free-entry rows
    ''' come from dg_table, while the combo rows (measure, analog outputs, auto_reduction) come from
    ''' dg_display. A cell that is not numeric or is out of range for Byte or Short makes its
    ''' conversion throw, after earlier fields were already stored.
    ''' </summary>
    Public Overrides Sub UpdateStructVer3(ByVal dg_table As Velvono.datagridTable, ByVal dg_display As Velvono.datagridDisplay)

        ' empty_house is set to 1 only when the cell text is exactly the Ac2_Yes_No0 text. Any other text
        ' stores 0.
        If dg_table(0, 1).ToString = CType(MyBase.Language("Ac2_Yes_No0"), String) Then
            m_structConfig.empty_house = CType("1", Byte)
        Else
            m_structConfig.empty_house = CType("0", Byte)
        End If
        m_structConfig.measure = CType(dg_display(1, 1), Byte)
        m_structConfig.levels = CType(dg_table(2, 1), Byte)
        m_structConfig.analog_out(0) = CType(dg_display(3, 1), Byte)
        m_structConfig.analog_out(1) = CType(dg_display(4, 1), Byte)
        m_structConfig.tunnel_level = CType(dg_table(5, 1), Byte)
        m_structConfig.zones = CType(dg_table(6, 1), Byte)
        m_structConfig.auto_reduction = CType(dg_display(7, 1), Byte)
        Dim idx As Integer
        Dim NumItems As Integer
        ' open values start at row 8 and skip the close rows. The count follows the array length,
        ' so five entries read rows 8, 10, 12, 14 and 16.
        Dim row_idx As Integer = 8
        NumItems = m_structConfig.open.Length - 1
        For idx = 0 To NumItems
            m_structConfig.open(idx) = CType(dg_table(row_idx, 1), Short)
            row_idx += 2
        Next idx
        ' close values start one row lower, so index 2 reads row 13.
        row_idx = 9
        NumItems = m_structConfig.close.Length - 1
        For idx = 0 To NumItems
            m_structConfig.close(idx) = CType(dg_table(row_idx, 1), Short)
            row_idx += 2
        Next idx
    End Sub

    ''' <summary>
    ''' Ver4 edits are saved the same way as Ver3, since UpdateDataGridVer4 fills the grid with the
    ''' Ver3 layout.
    ''' </summary>
    Public Overrides Sub UpdateStructVer4(ByVal dg_table As Velvono.datagridTable, ByVal dg_display As Velvono.datagridDisplay)
        UpdateStructVer3(dg_table, dg_display)
    End Sub
End Class
