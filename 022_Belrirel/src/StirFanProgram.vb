' Edits the stir fan record's sixteen Program bytes as a 16-row grid. Column 0 shows the row
' number 1 to 16, and columns 1 to 5 are checkboxes for bits 0 to 4 of that row's byte. CopyData
' packs or unpacks the whole record through conv_buf in a fixed order, including fields the grid
' never shows. UpdateStruct first reads and unpacks the record, then rebuilds only Program from
' the checkboxes, so the other fields carry the values just read. Every public override acts only
' when Table_Version is 1.
Imports DalnoMex

Imports SolnoLio.cTable
Imports SolnoLio.IniParams

Public Class StirFanProgram
    Inherits SolnoLio.cTable
    Friend stir_fan As StirFan_struct
    Sub New()

        m_intTableCommandID = 45
        _ShowColumnsHeader = True
        ' Runs in the constructor, before CopyData indexes the record's arrays.
        stir_fan.initialize()
        m_strTableName = "Menu_2_6P"
        enable_send_to = True

    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        If Table_Version = 1 Then
            CopyDataVer1(data_direction)
        End If

    End Sub
    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)

        Dim i As Integer
        Dim k As Integer = 1

        ' The call order fixes the layout: Output, the sixteen Program bytes, Operate, the Sensor,
        ' Hum_On and Hum_Off pairs, five entries each of the level, time and on/off arrays, then
        ' Delsy_Prog_A, the two diffs, and the Diff_On and Diff_Off pairs.
        Utilities.ElementConverter(conv_buf, stir_fan.Output, data_direction, k, IsBigEndian)

        ' There is one Program byte per grid row, so this count of sixteen must match
        ' m_intTableTotalRows.
        For i = 0 To 15
            Utilities.ElementConverter(conv_buf, stir_fan.Program(i), data_direction, k, IsBigEndian)
        Next

        Utilities.ElementConverter(conv_buf, stir_fan.Operate, data_direction, k, IsBigEndian)

        Utilities.ElementConverter(conv_buf, stir_fan.Sensor(0), data_direction, k, IsBigEndian)
        Utilities.ElementConverter(conv_buf, stir_fan.Sensor(1), data_direction, k, IsBigEndian)

        Utilities.ElementConverter(conv_buf, stir_fan.Hum_On(0), data_direction, k, IsBigEndian)
        Utilities.ElementConverter(conv_buf, stir_fan.Hum_On(1), data_direction, k, IsBigEndian)

        Utilities.ElementConverter(conv_buf, stir_fan.Hum_Off(0), data_direction, k, IsBigEndian)
        Utilities.ElementConverter(conv_buf, stir_fan.Hum_Off(1), data_direction, k, IsBigEndian)

        For i = 0 To 4
            Utilities.ElementConverter(conv_buf, stir_fan.From_Level(i), data_direction, k, IsBigEndian)
        Next

        For i = 0 To 4
            Utilities.ElementConverter(conv_buf, stir_fan.To_Level(i), data_direction, k, IsBigEndian)
        Next

        For i = 0 To 4
            Utilities.ElementConverter(conv_buf, stir_fan.From_Time(i), data_direction, k, IsBigEndian)
        Next

        For i = 0 To 4
            Utilities.ElementConverter(conv_buf, stir_fan.To_Time(i), data_direction, k, IsBigEndian)
        Next

        For i = 0 To 4
            Utilities.ElementConverter(conv_buf, stir_fan.On_Time(i), data_direction, k, IsBigEndian)
        Next

        For i = 0 To 4
            Utilities.ElementConverter(conv_buf, stir_fan.Off_Time(i), data_direction, k, IsBigEndian)
        Next

        Utilities.ElementConverter(conv_buf, stir_fan.Delsy_Prog_A, data_direction, k, IsBigEndian)


        Utilities.ElementConverter(conv_buf, stir_fan.Sensor_Diff, data_direction, k, IsBigEndian)
        Utilities.ElementConverter(conv_buf, stir_fan.Heat_Diff, data_direction, k, IsBigEndian)

        Utilities.ElementConverter(conv_buf, stir_fan.Diff_On(0), data_direction, k, IsBigEndian)
        Utilities.ElementConverter(conv_buf, stir_fan.Diff_On(1), data_direction, k, IsBigEndian)

        Utilities.ElementConverter(conv_buf, stir_fan.Diff_Off(0), data_direction, k, IsBigEndian)
        Utilities.ElementConverter(conv_buf, stir_fan.Diff_Off(1), data_direction, k, IsBigEndian)

    End Sub
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        If Table_Version = 1 Then
            PrepareGridForDisplay = DisplayDataGridVer1(dg_display)
        Else

        End If

    End Function
    Private Function DisplayDataGridVer1(ByRef dg_display As datagridDisplay) As Boolean

        Dim j As Integer


        dg_display.TheDataGrid.Columns.Item(0).HeaderText = Language.Item("PPE_Stir_Fan0")
        dg_display.TheDataGrid.Columns.Item(1).HeaderText = "-" & Language.Item("PPE_Stir_Fan1") & "-"
        dg_display.TheDataGrid.Columns.Item(2).HeaderText = "-" & Language.Item("PPE_Stir_Fan2") & "-"
        dg_display.TheDataGrid.Columns.Item(3).HeaderText = "-" & Language.Item("PPE_Stir_Fan3") & "-"
        dg_display.TheDataGrid.Columns.Item(4).HeaderText = "-" & Language.Item("PPE_Stir_Fan4") & "-"
        dg_display.TheDataGrid.Columns.Item(5).HeaderText = "-" & Language.Item("PPE_Stir_Fan5") & "-"


        ' Every column except 0 becomes a checkbox column, while column 0 stays text, with a
        ' whole-number format for the row number.
        For j = 0 To m_intTableTotalColumns - 1
            If j > 0 Then
                dg_display.ColumnPresentation(j) = New DataGridViewCheckBoxCell
            End If
            dg_display.ColumnAlignment(j) = DataGridViewContentAlignment.MiddleCenter
        Next
        dg_display.ColumnFormat(0) = "{0:0}"

        ' Row numbers are generated from the row index and not stored, so column 0 cannot be
        ' edited.
        dg_display.TheDataGrid.Columns.Item(0).ReadOnly = True

        Return True
    End Function
    Public Overrides Sub SetRowsAndColsNum()

        If Table_Version = 1 Then
            ' Six columns are the row number plus five bit checkboxes, and sixteen rows match the
            ' Program bytes.
            m_intTableTotalColumns = 6
            m_intTableTotalRows = 16
        End If

    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        If Table_Version = 1 Then
            UpdateDataGridVer1(dg_table)
        End If

    End Sub
    Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)

        Dim i As Integer


        For i = 0 To m_intTableTotalRows - 1
            dg_table.AddData(i + 1, i, 0)
            ' Each cell gets the masked bit value, not 0 or 1. For Program = 5, columns 1 to 5 get
            ' 1, 0, 4, 0, 0. UpdateStructVer1 counts any cell other than "False" or "0" as
            ' checked, so these values read back as 5.
            dg_table.AddData(stir_fan.Program(i) And 1, i, 1)
            dg_table.AddData(stir_fan.Program(i) And 2, i, 2)
            dg_table.AddData(stir_fan.Program(i) And 4, i, 3)
            dg_table.AddData(stir_fan.Program(i) And 8, i, 4)
            dg_table.AddData(stir_fan.Program(i) And 16, i, 5)
        Next


    End Sub
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        If Table_Version = 1 Then
            UpdateStructVer1(dg_table)
        Else

        End If
    End Sub
    Private Sub UpdateStructVer1(ByVal dg_table As DalnoMex.datagridTable)

        Dim dummy_str(4) As String
        Dim j As Integer
        Dim i As Integer
        ' Reading and unpacking before the bits are rebuilt means every field outside Program
        ' takes its value from this read rather than from the copy last shown.
        ReadData(CByte(m_intControllerID), CUShort(0))

        CopyData(DalnoMex.DataDirection.FromByteToProperty)


        Dim k As Byte

        ' For each row, k starts at zero and j walks through 1, 2, 4, 8, 16 as r goes from 1 to 5,
        ' so column r sets bit r - 1. The largest result is 31, which fits in the Byte.
        For i = 0 To m_intTableTotalRows - 1
            k = 0
            j = 1
            For r = 1 To 5
                If dg_table(i, r, -1) <> "False" And dg_table(i, r, -1) <> "0" Then
                    k = CByte(k Or j)
                End If
                j *= 2
            Next
            stir_fan.Program(i) = k
        Next

    End Sub

    ''' <summary>
    ''' No per-cell check is made here, since columns 1 to 5 are checkboxes and column 0 is
    ''' read-only.
    ''' </summary>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)


    End Sub

End Class
