' Keeps twelve curtain records and moves them between the byte buffer conv_buf and a 9-row by
' 13-column grid. CopyData packs or unpacks every record in a fixed field order.
' ConvertDataFromStructureToDataTable lays each record out as one grid column, with the row labels
' in column 0. UpdateStruct reads the edited columns back into the records, and ValueValidation
' keeps each edited cell within the limits for its row. SetRowsAndColsNum must run before the grid
' methods, since their loops depend on its column and row counts, and each public override acts
' only when Table_Version is 1.
Imports DalnoMex

Public Class NaturalCurtains
    Inherits SolnoLio.cTable

    ''' <summary>
    ''' Index 0 to 11 gives twelve records, and record n is shown in grid column n + 1, so this size
    ''' must stay equal to the column count minus one.
    ''' </summary>
    Dim nat_curt(11) As NaturalCurtains_Struct

    Sub New()

        m_intTableCommandID = 46

        _ShowColumnsHeader = True

        m_strTableName = "Menu_2_7P"

        enable_send_to = True

    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        If Table_Version = 1 Then
            CopyDataVer1(data_direction)
        End If

    End Sub
    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)

        Dim i As Integer
        ' One k is shared by every converter call across all twelve records, starting at 1.
        Dim k As Integer = 1
        For i = 0 To 11

            ' The order of these calls, not the grid's row order, sets the record layout in
            ' conv_buf: _Step, Wind_Program, Wind_Step, Dummy, Delay, the two wind directions,
            ' Wind_Delay, then both diffs. Reordering them changes the bytes exchanged.
            Utilities.ElementConverter(conv_buf, nat_curt(i)._Step, data_direction, k, IsBigEndian)

            Utilities.ElementConverter(conv_buf, nat_curt(i).Wind_Program, data_direction, k, IsBigEndian)
            Utilities.ElementConverter(conv_buf, nat_curt(i).Wind_Step, data_direction, k, IsBigEndian)

            ' Dummy is packed and unpacked to keep its place in the layout, but it never appears
            ' in the grid.
            Utilities.ElementConverter(conv_buf, nat_curt(i).Dummy, data_direction, k, IsBigEndian)
            Utilities.ElementConverter(conv_buf, nat_curt(i).Delay, data_direction, k, IsBigEndian)

            Utilities.ElementConverter(conv_buf, nat_curt(i).Wind_Dir_From, data_direction, k, IsBigEndian)
            Utilities.ElementConverter(conv_buf, nat_curt(i).Wind_Dir_To, data_direction, k, IsBigEndian)

            Utilities.ElementConverter(conv_buf, nat_curt(i).Wind_Delay, data_direction, k, IsBigEndian)


            Utilities.ElementConverter(conv_buf, nat_curt(i).Open_Diff, data_direction, k, IsBigEndian)
            Utilities.ElementConverter(conv_buf, nat_curt(i).Close_diff, data_direction, k, IsBigEndian)

        Next
    End Sub
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        If Table_Version = 1 Then
            PrepareGridForDisplay = DisplayDataGridVer1(dg_display)
        Else

        End If

    End Function
    Private Function DisplayDataGridVer1(ByRef dg_display As datagridDisplay) As Boolean

        Dim j As Integer

        ' Columns 1 to 12 each hold one record, and rows 0 and 1 (the open and close diffs) are
        ' shown with one decimal.
        For j = 1 To m_intTableTotalColumns - 1
            dg_display.ColumnAlignment(j) = DataGridViewContentAlignment.MiddleCenter
            dg_display.CellFormat(0, j) = "{0:0.0}"
            dg_display.CellFormat(1, j) = "{0:0.0}"
            dg_display.TheDataGrid.Columns.Item(j).HeaderText = "- " & j & " -"
        Next

        ' Column 0 carries the row labels, so it is read-only and frozen to stay visible while the
        ' twelve record columns scroll.
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.TheDataGrid.Columns.Item(0).ReadOnly = True
        dg_display.TheDataGrid.Columns.Item(0).HeaderText = Language.Item("PPE_Natural_Curtains9")
        dg_display.TheDataGrid.Columns.Item(0).Frozen = True
        dg_display.TheDataGrid.Columns.Item(0).DividerWidth = 3

        Return True
    End Function
    Public Overrides Sub SetRowsAndColsNum()

        If Table_Version = 1 Then
            ' Thirteen columns are one label column plus the twelve records, and nine rows are the
            ' nine fields shown for each record.
            m_intTableTotalColumns = 13
            m_intTableTotalRows = 9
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
            ' Row labels use the language keys PPE_Natural_Curtains0 to 8, and key 9 is the column
            ' 0 header.
            dg_table(i, 0) = Language.Item("PPE_Natural_Curtains" & i)
        Next

        For r = 1 To m_intTableTotalColumns - 1

            ' The diffs pass through DiffToView here and through DiffToTransmit on the way back,
            ' so the grid holds display values while the record holds transmitted values.
            dg_table(0, r) = DiffToView(nat_curt(r - 1).Open_Diff)
            dg_table(1, r) = DiffToView(nat_curt(r - 1).Close_diff)
            dg_table(2, r) = nat_curt(r - 1)._Step
            dg_table(3, r) = nat_curt(r - 1).Delay
            dg_table(4, r) = nat_curt(r - 1).Wind_Program
            dg_table(5, r) = nat_curt(r - 1).Wind_Dir_From
            dg_table(6, r) = nat_curt(r - 1).Wind_Dir_To
            dg_table(7, r) = nat_curt(r - 1).Wind_Delay
            dg_table(8, r) = nat_curt(r - 1).Wind_Step

        Next
        ' Called after the grid is filled, giving ValueValidation the last accepted value of each
        ' cell to restore.
        UpdateHelpArray(dg_table)

    End Sub
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        If Table_Version = 1 Then
            UpdateStructVer1(dg_table, dg_display)
        Else

        End If
    End Sub
    Private Sub UpdateStructVer1(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As datagridDisplay)

        For r = 1 To m_intTableTotalColumns - 1

            ' Reverses UpdateDataGridVer1, so column r goes back into record r - 1. The CByte and
            ' CShort conversions throw on cells outside their range, so they depend on
            ' ValueValidation having kept each cell within the limits set below.
            nat_curt(r - 1).Open_Diff = DiffToTransmit(CSng(dg_table(0, r)))
            nat_curt(r - 1).Close_diff = DiffToTransmit(CSng(dg_table(1, r)))


            nat_curt(r - 1)._Step = CByte(dg_table(2, r))
            nat_curt(r - 1).Delay = CShort(dg_table(3, r))
            nat_curt(r - 1).Wind_Program = CByte(dg_table(4, r))
            nat_curt(r - 1).Wind_Dir_From = CShort(dg_table(5, r))
            nat_curt(r - 1).Wind_Dir_To = CShort(dg_table(6, r))
            nat_curt(r - 1).Wind_Delay = CShort(dg_table(7, r))
            nat_curt(r - 1).Wind_Step = CByte(dg_table(8, r))
        Next r


    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

        If Table_Version = 1 Then
            ValueValidationVer1(row_num, col_num, dg_table)
        End If

    End Sub
    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

        Dim min_val As Object = 0
        Dim max_val As Object = 0


        Dim cellValue As Object = dg_table(row_num, col_num)

        ' An empty cell, one that fails CheckMinus, or a non-numeric one is reset to the last
        ' accepted value in help_array without a message.
        If cellValue.ToString = "" Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        ElseIf Not CheckMinus(cellValue) Or Not IsNumeric(cellValue) Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else

            ' The open row's minimum is taken from close + 0.3, and the close row's maximum from
            ' open - 0.3. With close at 2.0, for example, open must be at least the converted 2.3,
            ' so open stays above close whichever row is edited.
            Select Case row_num

                Case 0 'Set min max for open difference
                    min_val = DiffToView(CSng(dg_table(1, col_num) + 0.3))
                    max_val = DiffToView(CSng(20.0))

                Case 1 'Set min max for close difference
                    min_val = DiffToView(CSng(-40))
                    max_val = DiffToView(CSng(DiffToView(dg_table(0, col_num) - 0.3)))

                Case 2 'Set min max for step
                    min_val = 0
                    max_val = 100

                ' Delay and Wind_Delay share the range 10 to 999.
                Case 3, 7 ' Set Min Max For Delay
                    min_val = 10
                    max_val = 999

                Case 4 ' Set Min Max For Wind Program
                    min_val = 0
                    max_val = 4

                Case 5, 6 ' Set Min Max For wind direction
                    min_val = 0
                    max_val = 360


                Case 8  'Set min max for wind step
                    min_val = 1
                    max_val = 10


            End Select

            ' Out-of-range input shows its limits and is reverted, while an accepted value becomes
            ' the new fallback in help_array.
            If Not CheckMinMaxValue(cellValue, min_val, max_val) Then
                ShowMinMaxMsg(Language.Item("PPE_Message3"), min_val, max_val)
                dg_table(row_num, col_num) = help_array(row_num, col_num)
            Else
                help_array(row_num, col_num) = cellValue
            End If
        End If
    End Sub
End Class
