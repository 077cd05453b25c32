' Edits a device table of static-pressure settings: six minimum-ventilation values, four tunnel
' values and two attic values. CopyData moves those twelve fields between Pressure_Struct and
' conv_buf in either direction. ConvertDataFromStructureToDataTable lays them out as labelled grid
' rows under three header rows, converting each with PressureToView, and records the header and
' value rows in two lists that PrepareGridForDisplay reads afterwards, so it must run first. Each
' edit goes through ValueValidation, which checks the cell against a unit-dependent range and its
' paired low or high value and restores the help_array copy on rejection. UpdateStruct reads the
' values back by their column-2 keys through PressureToTransmit.
Imports DalnoMex
Public Class StaticPressure_Standatd
    Inherits cPlatinumProTable

    ''' <summary>
    ''' Working copy of the twelve pressure settings; it is the source and target of both the buffer
    ''' exchange in CopyData and the grid exchange in ConvertDataFromStructureToDataTable and
    ''' UpdateStruct.
    ''' </summary>
    Dim Pressure_Struct As STD_Pressure_Struct
    Dim header_rows() As Byte


    ''' <summary>
    ''' Grid rows to be drawn as section headers, filled by ConvertDataFromStructureToDataTable and
    ''' consumed by PrepareGridForDisplay.
    ''' </summary>
    Dim header_rows_list As New List(Of Integer)
    ''' <summary>
    ''' Grid rows holding pressure values, which PrepareGridForDisplay formats according to the
    ''' pressure unit.
    ''' </summary>
    Dim Decimal_rows As New List(Of Object)
    Public Sub New()
        ' Identifies this table to the base class as command 41; the grid is shown without a
        ' column header row.
        m_intTableCommandID = 41

        _ShowColumnsHeader = False
        enable_send_to = True

    End Sub

    ''' <summary>
    ''' Walks the fields in one fixed order for both directions. Here LowTarget(1) comes right after
    ''' LowTarget(0), unlike the grid, where each low is paired with its high. Reordering these
    ''' calls changes which buffer position each field is read from or written to.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)

        ' The buffer position starts at 1 and the same variable is handed to every converter call.
        Dim ind = 1

        Utilities.ElementConverterA(conv_buf, Pressure_Struct.MV.LowTarget(0), data_direction, ind)
        Utilities.ElementConverterA(conv_buf, Pressure_Struct.MV.LowTarget(1), data_direction, ind)
        Utilities.ElementConverterA(conv_buf, Pressure_Struct.MV.HighTarget(0), data_direction, ind)
        Utilities.ElementConverterA(conv_buf, Pressure_Struct.MV.HighTarget(1), data_direction, ind)
        Utilities.ElementConverterA(conv_buf, Pressure_Struct.MV.LowAlarm, data_direction, ind)
        Utilities.ElementConverterA(conv_buf, Pressure_Struct.MV.HighAlarm, data_direction, ind)

        Utilities.ElementConverterA(conv_buf, Pressure_Struct.TUNNEL.LowTarget, data_direction, ind)
        Utilities.ElementConverterA(conv_buf, Pressure_Struct.TUNNEL.HighTarget, data_direction, ind)
        Utilities.ElementConverterA(conv_buf, Pressure_Struct.TUNNEL.LowAlarm, data_direction, ind)
        Utilities.ElementConverterA(conv_buf, Pressure_Struct.TUNNEL.HighAlarm, data_direction, ind)

        Utilities.ElementConverterA(conv_buf, Pressure_Struct.ATTIC.LowTarget, data_direction, ind)
        Utilities.ElementConverterA(conv_buf, Pressure_Struct.ATTIC.HighTarget, data_direction, ind)

    End Sub

    ''' <summary>
    ''' The base initialisation runs first; then the pressure structure is reset with init.
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)


        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        Pressure_Struct.init()
    End Sub


    ''' <summary>
    ''' Column 0 holds the read-only labels and column 1 the editable values. Only value rows get a
    ''' number format, so header rows stay plain text.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean


        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        Dim i As Integer = 0
        ' Marks each header row recorded while the table was filled; with an empty list no row is
        ' styled as a header.
        For i = 0 To header_rows_list.Count - 1
            dg_display.SetRowAsHeader(header_rows_list(i), 0)
        Next


        dg_display.ColumnSpecialPresentation(1) = Column_Special_Presentation._Decimal
        ' Picks the decimal places from the current pressure unit. Pa, 1mmH2O and mmH2O show three
        ' decimals, 50Pa shows whole numbers and hPa shows two. A unit not listed leaves the cell
        ' format unchanged.
        For i = 0 To Decimal_rows.Count - 1
            Select Case m_objProgramSetup.PressureUnit
                Case PressureUnits.Pa
                    dg_display.CellFormat(Decimal_rows(i), 1) = "{0:0.000}"
                Case PressureUnits._50PA
                    dg_display.CellFormat(Decimal_rows(i), 1) = "{0:0}"
                Case PressureUnits._1mmH2O
                    dg_display.CellFormat(Decimal_rows(i), 1) = "{0:0.000}"
                Case PressureUnits._mmH2O
                    dg_display.CellFormat(Decimal_rows(i), 1) = "{0:0.000}"
                Case PressureUnits._HPA
                    dg_display.CellFormat(Decimal_rows(i), 1) = "{0:0.00}"
            End Select

            ' Column 2 holds the row's lookup key. Any row whose key contains "Attic" is reset to
            ' three decimals, whatever the unit, so with 50Pa an attic value shows as 0.000 style
            ' rather than as a whole number.
            If dg_display.Item(Decimal_rows(i), 2).ToString.Contains("Attic") Then
                dg_display.CellFormat(Decimal_rows(i), 1) = "{0:0.000}"
            End If

        Next


        Return True



    End Function

    Public Overrides Sub SetRowsAndColsNum()
        ' Columns 0 to 3 are filled with the label, the displayed value, the lookup key and the
        ' row index. Fifteen rows are three headers plus twelve values.
        m_intTableTotalColumns = 5
        m_intNumberOFColumnsToDisplay = 2
        m_intTableTotalRows = 15
    End Sub

    ''' <summary>
    ''' Builds the rows top to bottom from one counter, new_header_row_num, which advances once per
    ''' row. Each value row gets a translated label, the converted value, a fixed key used later by
    ''' UpdateStruct and ValueValidation, and its own row index in column 3. Each low row sits
    ''' directly above its paired high row, and ValueValidation relies on that when it reads row_num
    ''' + 1 or row_num - 1.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)


        Dim row As Integer = 0
        Dim new_header_row_num As Integer = 0
        Dim header_row_num As Integer = 0
        Dim Decimal_row_num As Integer = 0
        With dg_table
            ' Records the current counter value as a header row before the header text is written
            ' and the counter moves past it.
            header_rows_list.Insert(Utilities.increase(header_row_num), new_header_row_num)
            .Cell(Utilities.increase(new_header_row_num), 0) = Language("Static_pressure_STD_MinVentHeader")

            '1
            .Cell(new_header_row_num, 0) = Language("StaticPressure_FirstLow")
            .Cell(new_header_row_num, 1) = PressureToView(Pressure_Struct.MV.LowTarget(0))
            ' This key must match the name UpdateStruct looks up and the names ValueValidation
            ' tests; a renamed key breaks both.
            .Cell(new_header_row_num, 2) = "StaticPressure_FirstLow"
            Decimal_rows.Insert(Utilities.increase(Decimal_row_num), new_header_row_num)
            .Cell(new_header_row_num, 3) = Utilities.increase(new_header_row_num)

            '2
            .Cell(new_header_row_num, 0) = Language("StaticPressure_FirstHigh")
            .Cell(new_header_row_num, 1) = PressureToView(Pressure_Struct.MV.HighTarget(0))
            .Cell(new_header_row_num, 2) = "StaticPressure_FirstHigh"
            Decimal_rows.Insert(Utilities.increase(Decimal_row_num), new_header_row_num)
            .Cell(new_header_row_num, 3) = Utilities.increase(new_header_row_num)

            '3
            .Cell(new_header_row_num, 0) = Language("StaticPressure_SecondLow")
            .Cell(new_header_row_num, 1) = PressureToView(Pressure_Struct.MV.LowTarget(1))
            .Cell(new_header_row_num, 2) = "StaticPressure_SecondLow"
            Decimal_rows.Insert(Utilities.increase(Decimal_row_num), new_header_row_num)
            .Cell(new_header_row_num, 3) = Utilities.increase(new_header_row_num)

            '4
            .Cell(new_header_row_num, 0) = Language("StaticPressure_SecondHigh")
            .Cell(new_header_row_num, 1) = PressureToView(Pressure_Struct.MV.HighTarget(1))
            .Cell(new_header_row_num, 2) = "StaticPressure_SecondHigh"
            Decimal_rows.Insert(Utilities.increase(Decimal_row_num), new_header_row_num)
            .Cell(new_header_row_num, 3) = Utilities.increase(new_header_row_num)

            '5
            .Cell(new_header_row_num, 0) = Language("StaticPressure_LowAlarm")
            .Cell(new_header_row_num, 1) = PressureToView(Pressure_Struct.MV.LowAlarm)
            ' The MV and tunnel alarm keys carry a suffix, so the two rows with the same
            ' translated label stay distinguishable by key.
            .Cell(new_header_row_num, 2) = "StaticPressure_LowAlarm_MV"
            Decimal_rows.Insert(Utilities.increase(Decimal_row_num), new_header_row_num)
            .Cell(new_header_row_num, 3) = Utilities.increase(new_header_row_num)

            '6
            .Cell(new_header_row_num, 0) = Language("StaticPressure_HighAlarm")
            .Cell(new_header_row_num, 1) = PressureToView(Pressure_Struct.MV.HighAlarm)
            .Cell(new_header_row_num, 2) = "StaticPressure_HighAlarm_MV"
            Decimal_rows.Insert(Utilities.increase(Decimal_row_num), new_header_row_num)
            .Cell(new_header_row_num, 3) = Utilities.increase(new_header_row_num)

            '7
            header_rows_list.Insert(Utilities.increase(header_row_num), new_header_row_num)
            .Cell(Utilities.increase(new_header_row_num), 0) = Language("Static_pressure_STD_TunnelVentHeader")

            '8
            .Cell(new_header_row_num, 0) = Language("StaticPressure_Low")
            .Cell(new_header_row_num, 1) = PressureToView(Pressure_Struct.TUNNEL.LowTarget)
            .Cell(new_header_row_num, 2) = "StaticPressure_Low_Tunnel"
            Decimal_rows.Insert(Utilities.increase(Decimal_row_num), new_header_row_num)
            .Cell(new_header_row_num, 3) = Utilities.increase(new_header_row_num)

            '9
            .Cell(new_header_row_num, 0) = Language("StaticPressure_High")
            .Cell(new_header_row_num, 1) = PressureToView(Pressure_Struct.TUNNEL.HighTarget)
            .Cell(new_header_row_num, 2) = "StaticPressure_High_Tunnel"
            Decimal_rows.Insert(Utilities.increase(Decimal_row_num), new_header_row_num)
            .Cell(new_header_row_num, 3) = Utilities.increase(new_header_row_num)

            '10
            .Cell(new_header_row_num, 0) = Language("StaticPressure_LowAlarm")
            .Cell(new_header_row_num, 1) = PressureToView(Pressure_Struct.TUNNEL.LowAlarm)
            .Cell(new_header_row_num, 2) = "StaticPressure_LowAlarm_Tunnel"
            Decimal_rows.Insert(Utilities.increase(Decimal_row_num), new_header_row_num)
            .Cell(new_header_row_num, 3) = Utilities.increase(new_header_row_num)

            '11
            .Cell(new_header_row_num, 0) = Language("StaticPressure_HighAlarm")
            .Cell(new_header_row_num, 1) = PressureToView(Pressure_Struct.TUNNEL.HighAlarm)
            .Cell(new_header_row_num, 2) = "StaticPressure_HighAlarm_Tunnel"
            Decimal_rows.Insert(Utilities.increase(Decimal_row_num), new_header_row_num)
            .Cell(new_header_row_num, 3) = Utilities.increase(new_header_row_num)

            '12
            header_rows_list.Insert(Utilities.increase(header_row_num), new_header_row_num)
            .Cell(Utilities.increase(new_header_row_num), 0) = Language("Static_pressure_STD_AtticHeader")

            '13
            .Cell(new_header_row_num, 0) = Language("StaticPressure_Low")
            .Cell(new_header_row_num, 1) = PressureToView(Pressure_Struct.ATTIC.LowTarget)
            .Cell(new_header_row_num, 2) = "StaticPressure_Low_Attic"
            Decimal_rows.Insert(Utilities.increase(Decimal_row_num), new_header_row_num)
            .Cell(new_header_row_num, 3) = Utilities.increase(new_header_row_num)

            '14
            .Cell(new_header_row_num, 0) = Language("StaticPressure_High")
            .Cell(new_header_row_num, 1) = PressureToView(Pressure_Struct.ATTIC.HighTarget)
            .Cell(new_header_row_num, 2) = "StaticPressure_High_Attic"
            Decimal_rows.Insert(Utilities.increase(Decimal_row_num), new_header_row_num)
            .Cell(new_header_row_num, 3) = Utilities.increase(new_header_row_num)

        End With

        ' Lets the base class capture the freshly filled cells into help_array, the last-accepted
        ' copy that ValueValidation restores on rejection.
        MyBase.UpdateHelpArray(dg_table)
    End Sub
    ''' <summary>
    ''' Reverses ConvertDataFromStructureToDataTable. Each value is found by its column-2 key, not
    ''' by row number, and is converted back with PressureToTransmit. AbortTransmit is never set
    ''' here.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        Pressure_Struct.MV.LowTarget(0) = PressureToTransmit(Utilities.GetValueFromGridByName(dg_table, "StaticPressure_FirstLow", 0, 0, Nothing))
        Pressure_Struct.MV.HighTarget(0) = PressureToTransmit(Utilities.GetValueFromGridByName(dg_table, "StaticPressure_FirstHigh", 0, 0, Nothing))
        Pressure_Struct.MV.LowTarget(1) = PressureToTransmit(Utilities.GetValueFromGridByName(dg_table, "StaticPressure_SecondLow", 0, 0, Nothing))
        Pressure_Struct.MV.HighTarget(1) = PressureToTransmit(Utilities.GetValueFromGridByName(dg_table, "StaticPressure_SecondHigh", 0, 0, Nothing))
        Pressure_Struct.MV.LowAlarm = PressureToTransmit(Utilities.GetValueFromGridByName(dg_table, "StaticPressure_LowAlarm_MV", 0, 0, Nothing))
        Pressure_Struct.MV.HighAlarm = PressureToTransmit(Utilities.GetValueFromGridByName(dg_table, "StaticPressure_HighAlarm_MV", 0, 0, Nothing))

        Pressure_Struct.TUNNEL.LowTarget = PressureToTransmit(Utilities.GetValueFromGridByName(dg_table, "StaticPressure_Low_Tunnel", 0, 0, Nothing))
        Pressure_Struct.TUNNEL.HighTarget = PressureToTransmit(Utilities.GetValueFromGridByName(dg_table, "StaticPressure_High_Tunnel", 0, 0, Nothing))
        Pressure_Struct.TUNNEL.LowAlarm = PressureToTransmit(Utilities.GetValueFromGridByName(dg_table, "StaticPressure_LowAlarm_Tunnel", 0, 0, Nothing))
        Pressure_Struct.TUNNEL.HighAlarm = PressureToTransmit(Utilities.GetValueFromGridByName(dg_table, "StaticPressure_HighAlarm_Tunnel", 0, 0, Nothing))

        Pressure_Struct.ATTIC.LowTarget = PressureToTransmit(Utilities.GetValueFromGridByName(dg_table, "StaticPressure_Low_Attic", 0, 0, Nothing))
        Pressure_Struct.ATTIC.HighTarget = PressureToTransmit(Utilities.GetValueFromGridByName(dg_table, "StaticPressure_High_Attic", 0, 0, Nothing))

    End Sub
    ''' <summary>
    ''' Runs on a single edited cell. A rejected value is replaced by the help_array copy, and an
    ''' accepted one becomes the new help_array copy, so the next rejection falls back to it.
    ''' </summary>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)


        Dim NewValue = dg_table.Cell(row_num, col_num)


        ' An emptied cell is treated as a cancelled edit and gets its previous value back.
        If NewValue.ToString = "" Then
            dg_table.Cell(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        If Utilities.CheckMinus(NewValue) = False Or IsNumeric(NewValue) = False Then
            dg_table.Cell(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        Else

            Dim relevent_grid As String = dg_table.Cell(row_num, 2)
            ' A zero low alarm only triggers a warning. It does not reject the value, and zero
            ' still passes the range check below because the lower bound for alarm rows is 0.
            If relevent_grid.Contains("LowAlarm") = True And NewValue = 0 Then
                Dim Msg As String = ""
                Msg = Language("PP_MessagePressure0") & vbNewLine
                Msg = Msg & Language("PP_MessagePressure1") & vbNewLine
                Msg = Msg & Language("PP_MessagePressure2") & vbNewLine
                Msg = Msg & Language("PP_MessagePressure3")
                MessageBox.Show(Msg, m_strTableCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
            Dim min_val As Object = 0
            Dim max_val As Object = 0
            Dim rew As Single

            ' Sets the widest allowed range for the unit in use and rew, the smallest gap a low
            ' setting must keep below its high. For example, with Pa the range is 0 to 1.021 and
            ' the gap is 0.035; with 50Pa it is 0 to 102 and 5.
            Select Case m_objProgramSetup.PressureUnit
                Case PressureUnits.Pa ' Pa
                    max_val = 1.021
                    min_val = 0
                    rew = 0.035
                    Select Case row_num
                        Case 3
                            max_val = dg_table.Cell(2, col_num)
                        Case 5, 10, 13 'force certan differences between close high-low
                            min_val = 0.05
                        Case 4
                            min_val = dg_table.Cell(1, col_num)
                        Case 8
                            max_val = dg_table.Cell(7, col_num)
                        Case 9
                            min_val = dg_table.Cell(7, col_num)
                    End Select

                Case PressureUnits._1mmH2O ' 1mmH2O
                    max_val = 0.41
                    min_val = 0

                    rew = 0.014
                    Select Case row_num
                        Case 3
                            max_val = dg_table.Cell(2, col_num)
                        Case 5, 10, 13 'force certan differences between close high-low
                            min_val = 0.02
                        Case 4
                            min_val = dg_table.Cell(1, col_num)
                        Case 8
                            max_val = dg_table.Cell(7, col_num)
                        Case 9
                            min_val = dg_table.Cell(7, col_num)
                    End Select


                Case PressureUnits._50PA ' 50Pa
                    max_val = 102
                    min_val = 0


                    rew = 5
                    Select Case row_num
                        Case 3
                            max_val = dg_table.Cell(2, col_num)
                        Case 5, 10, 13 'force certan differences between close high-low
                            min_val = 5
                        Case 4
                            min_val = dg_table.Cell(1, col_num)
                        Case 8
                            max_val = dg_table.Cell(7, col_num)
                        Case 9
                            min_val = dg_table.Cell(7, col_num)
                    End Select
                Case PressureUnits._mmH2O ' mmH2O
                    max_val = 1.041
                    min_val = 0

                    rew = 0.036
                    Select Case row_num
                        Case 3
                            max_val = dg_table.Cell(2, col_num)
                        Case 5, 10, 13 'force certan differences between close high-low
                            min_val = 0.051
                        Case 4
                            min_val = dg_table.Cell(1, col_num)
                        Case 8
                            max_val = dg_table.Cell(7, col_num)
                        Case 9
                            min_val = dg_table.Cell(7, col_num)
                    End Select
                Case PressureUnits._HPA ' hPA
                    max_val = 10.41
                    min_val = 0

                    rew = 0.36
                    Select Case row_num
                        Case 3
                            max_val = dg_table.Cell(2, col_num)
                        Case 5, 10, 13 'force certan differences between close high-low
                            min_val = 0.51
                        Case 4
                            min_val = dg_table.Cell(1, col_num)
                        Case 8
                            max_val = dg_table.Cell(7, col_num)
                        Case 9
                            min_val = dg_table.Cell(7, col_num)
                    End Select
            End Select

            ' The lookup key has the final say over the bounds. For a low row the range becomes 0
            ' up to the high value on the next row minus rew. For a high row the minimum becomes
            ' the low value on the previous row plus rew, and the maximum stays the unit maximum.
            ' Every other row keeps the unit maximum with a minimum of 0. Example with Pa: if
            ' FirstHigh is 0.5, FirstLow may be 0 to 0.465; if FirstLow is 0.2, FirstHigh may be
            ' 0.235 to 1.021.
            Select Case relevent_grid
                Case "StaticPressure_FirstLow", "StaticPressure_SecondLow", "StaticPressure_Low_Tunnel", "StaticPressure_Low_Attic"
                    min_val = 0
                    ' Formatting to three decimals before CSng rounds the derived bound, so 0.5 -
                    ' 0.035 becomes exactly 0.465 rather than a value with extra binary digits.
                    max_val = CSng(String.Format("{0:0.000}", dg_table.Cell(row_num + 1, col_num) - rew))
                Case "StaticPressure_FirstHigh", "StaticPressure_SecondHigh", "StaticPressure_High_Tunnel", "StaticPressure_High_Attic"
                    min_val = CSng(String.Format("{0:0.000}", dg_table.Cell(row_num - 1, col_num) + rew))
                Case Else
                    min_val = 0
            End Select

            ' When the value is out of range, the user sees the computed limits and the cell
            ' reverts; otherwise it becomes the value restored on any later rejection.
            If Utilities.CheckMinMaxValue(NewValue, min_val, max_val) = False Then
                Utilities.ShowMinMaxMsg(Language("PB_Message5"), min_val, max_val)
                dg_table.Cell(row_num, col_num) = help_array(row_num, col_num)
            Else
                help_array(row_num, col_num) = NewValue
            End If
        End If


    End Sub


End Class
