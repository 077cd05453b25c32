Imports SolnoLio
Imports DalnoMex

''' <summary>
''' Bird inventory grid. Column 0 holds labels and columns 1, 2 and 3 hold male, female and total.
''' Rows 0 to 3 take entries (mortality, culled, moved, initial count). Row 4 is a helper row, and
''' rows 5 to 8 are computed totals and the current count.
''' </summary>
Public Class BirdInventory
    Inherits cPlatinumTable

    ''' <summary>
    ''' Counts read from the controller, indexed 0 male, 1 female, 2 total.
    ''' </summary>
    Dim bird_inv As BirdInventory_Struct
    ''' <summary>
    ''' Values sent to the controller: additions entered on rows 0 to 2 and the initial count,
    ''' indexed the same way.
    ''' </summary>
    Dim com_bird_inv As ComBirdInv_Struct
    Dim cEmptyTable As cTable 'cTable

    Dim AddDeadRow As Byte = 0
    Dim AddCulledRow As Byte = 1
    Dim AddMovedRow As Byte = 3
    Dim InitBirdNumberRow As Byte = 4
    Dim DayDeadRow As Byte = 0
    Dim DayCulledRow As Byte = 1
    Dim dayMovedRow As Byte = 3
    Dim BirdNumberRow As Byte = 4

    Sub New()
        m_intTableCommandID = 12
        _ShowColumnsHeader = True
        bird_inv.Initialize()
        com_bird_inv.Initialize()

    End Sub

    ''' <summary>
    ''' Keeps the related object whose runtime type name is exactly "cEmptyTable". If none is
    ''' passed, cEmptyTable stays Nothing and CopyDataVer1 fails when writing to the struct, so only
    ''' its error message box appears.
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        Dim LoopTo As Integer = _RelatedObjects.Count - 1
        For i As Integer = 0 To LoopTo
            Select Case _RelatedObjects.Item(i).GetType().Name
                Case "cEmptyTable"
                    cEmptyTable = CType(_RelatedObjects.Item(i), cTable)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Only version 1 is handled; for any other version the data is left untouched.
    ''' </summary>
    Public Overrides Sub CopyData(data_direction As DalnoMex.DataDirection)
        If Me.Table_Version = 1 Then
            CopyDataVer1(data_direction)
        End If
    End Sub

    ''' <summary>
    ''' The order of the ElementConverterA calls is the buffer layout: mortality, culled, moved,
    ''' initial, each as male, female, total. Both branches must keep the same 12-element sequence,
    ''' each with size argument 1.
    ''' </summary>
    Private Sub CopyDataVer1(data_direction As DalnoMex.DataDirection)
        Dim data_size As Integer = 1

        Try
            If data_direction = DataDirection.DATA_TO_CONTROLLER Then
                ' The command ID, version and size come from cEmptyTable before packing, so the
                ' outgoing data carries that table's header values.
                m_intTableCommandID = cEmptyTable.TableCmd
                Me.Table_Version = cEmptyTable.Table_Version
                m_intTotalTableDataSize = CInt(cEmptyTable.TableSize)
                ' Outgoing data carries the male and female additions from com_bird_inv, but the
                ' total slot comes from bird_inv.
                Utilities.ElementConverterA(conv_buf, com_bird_inv.Add_Mortality(0), data_direction, data_size)
                Utilities.ElementConverterA(conv_buf, com_bird_inv.Add_Mortality(1), data_direction, data_size)
                Utilities.ElementConverterA(conv_buf, bird_inv.Total_Mortality(2), data_direction, data_size)

                Utilities.ElementConverterA(conv_buf, com_bird_inv.Add_Culled(0), data_direction, data_size)
                Utilities.ElementConverterA(conv_buf, com_bird_inv.Add_Culled(1), data_direction, data_size)
                Utilities.ElementConverterA(conv_buf, bird_inv.Total_Culled(2), data_direction, data_size)

                Utilities.ElementConverterA(conv_buf, com_bird_inv.Add_Moved(0), data_direction, data_size)
                Utilities.ElementConverterA(conv_buf, com_bird_inv.Add_Moved(1), data_direction, data_size)
                Utilities.ElementConverterA(conv_buf, bird_inv.Total_Moved(2), data_direction, data_size)

                Utilities.ElementConverterA(conv_buf, com_bird_inv.Initial_Chicks(0), data_direction, data_size)
                Utilities.ElementConverterA(conv_buf, com_bird_inv.Initial_Chicks(1), data_direction, data_size)
                Utilities.ElementConverterA(conv_buf, bird_inv.Initial_Chicks(2), data_direction, data_size)
            Else
                ' The incoming direction fills bird_inv with full totals in the same order.
                Utilities.ElementConverterA(conv_buf, bird_inv.Total_Mortality(0), data_direction, data_size)
                Utilities.ElementConverterA(conv_buf, bird_inv.Total_Mortality(1), data_direction, data_size)
                Utilities.ElementConverterA(conv_buf, bird_inv.Total_Mortality(2), data_direction, data_size)
                Utilities.ElementConverterA(conv_buf, bird_inv.Total_Culled(0), data_direction, data_size)
                Utilities.ElementConverterA(conv_buf, bird_inv.Total_Culled(1), data_direction, data_size)
                Utilities.ElementConverterA(conv_buf, bird_inv.Total_Culled(2), data_direction, data_size)
                Utilities.ElementConverterA(conv_buf, bird_inv.Total_Moved(0), data_direction, data_size)
                Utilities.ElementConverterA(conv_buf, bird_inv.Total_Moved(1), data_direction, data_size)
                Utilities.ElementConverterA(conv_buf, bird_inv.Total_Moved(2), data_direction, data_size)
                Utilities.ElementConverterA(conv_buf, bird_inv.Initial_Chicks(0), data_direction, data_size)
                Utilities.ElementConverterA(conv_buf, bird_inv.Initial_Chicks(1), data_direction, data_size)
                Utilities.ElementConverterA(conv_buf, bird_inv.Initial_Chicks(2), data_direction, data_size)
            End If
        Catch ex As Exception
            ' Errors are shown and swallowed, so the struct may be left partly filled.
            MessageBox.Show(ex.Message, "BirdInventory::CopyDataVer1")
        End Try
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        ' For any version other than 1 this falls through and returns False.
        If Me.Table_Version = 1 Then
            Return DisplayDataGridVer1(dg_display)
        End If
    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.CaptionText = m_strTableCaption
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.TheDataGrid.Columns(0).HeaderText = ""
        ' Column 3 is read-only because ValueValidationVer1 computes it as male plus female.
        dg_display.TheDataGrid.Columns(3).ReadOnly = True
        'Set column header captions
        dg_display.TheDataGrid.Columns(1).HeaderText = CStr(Language("PP_BIRD_INVENTORY_male"))
        dg_display.TheDataGrid.Columns(2).HeaderText = CStr(Language("PP_BIRD_INVENTORY_female"))
        dg_display.TheDataGrid.Columns(3).HeaderText = CStr(Language("PP_BIRD_INVENTORY_total"))

        'Here each column will be centered
        For col_loop As Integer = 1 To 3
            dg_display.ColumnAlignment(col_loop) = DataGridViewContentAlignment.MiddleCenter
        Next

        For col_loop As Integer = 0 To m_intTableTotalColumns - 1
            For row_loop As Integer = 0 To m_intTableTotalRows - 1
                ' On entry rows 0 to 3 only the total cell is greyed. Row 4 is marked purple and
                ' rows 5 to 8 grey, and every cell from row 4 down is read-only.
                If row_loop < 4 Then
                    dg_display.TheDataGrid.Rows(row_loop).Cells(3).Style.BackColor = Color.LightGray
                Else
                    dg_display.TheDataGrid.Rows(row_loop).Cells(col_loop).ReadOnly = True
                    If row_loop > 4 Then
                        dg_display.TheDataGrid.Rows(row_loop).Cells(col_loop).Style.BackColor = Color.LightGray
                    Else
                        dg_display.TheDataGrid.Rows(row_loop).Cells(col_loop).Style.BackColor = Color.MediumPurple
                    End If
                End If
            Next
        Next

        ' "{0:0}" shows whole numbers only.
        dg_display.ColumnFormat(1) = "{0:0}"
        dg_display.ColumnFormat(2) = "{0:0}"
        dg_display.ColumnFormat(3) = "{0:0}"
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        If Me.Table_Version = 1 Then
            ' Four columns (label, male, female, total) by nine rows. The row and column numbers
            ' used in every Ver1 method depend on this.
            m_intTableTotalColumns = 4
            m_intTableTotalRows = 9
        End If
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        If Me.Table_Version = 1 Then
            UpdateDataGridVer1(dg_table)
        End If
    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)
        ' In case of a valid value, I do not try to validate it.  This is because the validation will be after the user 
        '   press "enter" or change the focus to another control. Any value he will insert into the table, will automatically
        '   update the struct in the Table_ValueChanged method. Based on data in the struct, display grid will be
        '   updated from here. So the validation will be once the table will be updated from within the struct and not
        '   from controls in edit
        Try
            Dim grow_num As Integer 'row number
            Dim day As Integer

            'This is because mortality story starts from medium day. So I need to show it for day 1
            If m_intGrowthDay <= 0 Then
                day = 1
            Else
                day = m_intGrowthDay
            End If

            'First 4 rows
            For grow_num = 0 To 3
                ' Labels PP_BIRD_INVENTORY1 to 4 go on entry rows 0 to 3.
                dg_table.AddData(Language("PP_BIRD_INVENTORY" & Trim(Str(grow_num + 1))), grow_num, 0)
            Next

            'skip 4-th row and start from 5
            Dim line_num As Integer = 5
            ' Labels PP_BIRD_INVENTORY7 to 10 go on rows 5 to 8, and row 4 gets no label.
            For grow_num = 7 To 10
                dg_table.AddData(Language("PP_BIRD_INVENTORY" & grow_num), line_num, 0)
                line_num += 1
            Next

            ' Rows 0 to 2 hold additions rather than totals, so each refresh resets them to "0"
            ' and clears helper row 4. Row 3 is filled from the struct next.
            For grow_num = 1 To 3
                dg_table.Item(0, grow_num) = "0"
                dg_table.Item(1, grow_num) = "0"
                dg_table.Item(2, grow_num) = "0"
                dg_table.Item(4, grow_num) = ""
            Next

            'What is number of chicks at the beginning of growth period
            dg_table.Item(3, 1) = bird_inv.Initial_Chicks(0)
            dg_table.Item(3, 2) = bird_inv.Initial_Chicks(1)
            dg_table.Item(3, 3) = bird_inv.Initial_Chicks(2)

            'Total mortality.
            dg_table.Item(5, 1) = bird_inv.Total_Mortality(0)
            dg_table.Item(5, 2) = bird_inv.Total_Mortality(1)
            dg_table.Item(5, 3) = bird_inv.Total_Mortality(2)

            'Total culled.
            dg_table.Item(6, 1) = bird_inv.Total_Culled(0)
            dg_table.Item(6, 2) = bird_inv.Total_Culled(1)
            dg_table.Item(6, 3) = bird_inv.Total_Culled(2)

            'Total moved.
            dg_table.Item(7, 1) = bird_inv.Total_Moved(0)
            dg_table.Item(7, 2) = bird_inv.Total_Moved(1)
            dg_table.Item(7, 3) = bird_inv.Total_Moved(2)

            'Current number.
            dg_table.Item(8, 1) = bird_inv.Initial_Chicks(0) - bird_inv.Total_Moved(0) - bird_inv.Total_Culled(0) - bird_inv.Total_Mortality(0)
            dg_table.Item(8, 2) = bird_inv.Initial_Chicks(1) - bird_inv.Total_Moved(1) - bird_inv.Total_Culled(1) - bird_inv.Total_Mortality(1)
            dg_table.Item(8, 3) = bird_inv.Initial_Chicks(2) - bird_inv.Total_Moved(2) - bird_inv.Total_Culled(2) - bird_inv.Total_Mortality(2)

            ' help_array is the baseline that ValueValidationVer1 restores from and subtracts, so
            ' it is refreshed only after the grid is filled.
            UpdateHelpArray(dg_table)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "BirdInventory::UpdateDataGridVer1")
        End Try

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If Me.Table_Version = 1 Then
            UpdateStructVer1(dg_table)
        End If
    End Sub

    ''' <summary>
    ''' Grid columns 1 and 2 map to struct index 0 (male) and 1 (female). CShort throws on values
    ''' outside the Short range, and that error is caught below.
    ''' </summary>
    Private Sub UpdateStructVer1(ByVal dg_table As datagridTable)
        Try
            For loop_row As Integer = 1 To 2
                com_bird_inv.Add_Mortality(loop_row - 1) = CShort(dg_table.Item(0, loop_row))
                com_bird_inv.Add_Culled(loop_row - 1) = CShort(dg_table.Item(1, loop_row))
                com_bird_inv.Add_Moved(loop_row - 1) = CInt(dg_table.Item(2, loop_row))
                com_bird_inv.Initial_Chicks(loop_row - 1) = CInt(dg_table.Item(3, loop_row))
            Next

            ' In case of a valid value, I do not try to validate it.  This is because the validation will be after the user 
            '   press "enter" or change the focus to another control. Any value he will insert into the table, will automatically
            '   update the struct in the Table_ValueChanged method. Based on data in the struct, display grid will be
            '   updated from above. So it is the UpdateStruct task to make the validation

            'Pay attention, we can make all help_array as part of the struct. that is why the following code is acceptable
            For loop_row As Integer = 0 To 2
                ' After copying, rows 0 to 2 are zeroed in both the grid and help_array. The next
                ' additions then start from 0, and the next Diff is taken against 0.
                dg_table.Item(loop_row, 1) = 0
                dg_table.Item(loop_row, 2) = 0
                dg_table.Item(loop_row, 3) = 0

                ' I am forcing to all values in the help array a "0" value in order to
                '   avoid reading old values outside our String trying to write in the table. 
                'It happened in Campaigns table, Forcing table, ClearActivity table and SupplyBirds table
                DirectCast(help_array, Object(,))(loop_row, 1) = 0
                DirectCast(help_array, Object(,))(loop_row, 2) = 0
                DirectCast(help_array, Object(,))(loop_row, 3) = 0
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "BirdInventory::UpdateStructVer1")
        End Try

    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        If Me.Table_Version = 1 Then
            ValueValidationVer1(row_num, col_num, dg_table)
        End If
    End Sub

    ''' <summary>
    ''' Any rejected input restores the last accepted value from help_array and exits before any
    ''' totals change.
    ''' </summary>
    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim loop_row As Integer
        Dim low_limit As Object = 0
        Dim high_limit As Object = 0
        Dim val As Object = dg_table.Item(row_num, col_num) 'This variable will be used as the checked value

        Try
            'If user left the cell as blank no need to validate cause it will be treated as 0 value later
            'So I am putting the previous value in the cell to avoid a discrepancy of seeing a blank cell and getting error.
            If dg_table.Item(row_num, col_num).ToString = "" Then
                dg_table.Item(row_num, col_num) = DirectCast(help_array, Object(,))(row_num, col_num)
                Exit Sub
            Else
                ' InStr returns the position of "." and any nonzero position counts as True, so
                ' decimal input is rejected.
                If (InStr(1, val, ".")) Then
                    dg_table.Item(row_num, col_num) = DirectCast(help_array, Object(,))(row_num, col_num)
                    Exit Sub
                End If
            End If

            ' First check for minus value
            If Not Utilities.CheckMinus(val) Or Not IsNumeric(val) Then
                dg_table.Item(row_num, col_num) = DirectCast(help_array, Object(,))(row_num, col_num)
                Exit Sub
            End If

            ' Diff is the new value minus the last accepted value in the same row. For example,
            ' male mortality going from 5 to 8 gives Diff1 = 3, which raises total mortality (row
            ' 5) by 3. The column not being edited normally matches help_array and gives 0.
            Dim Diff1 As Object = dg_table.Item(row_num, 1) - DirectCast(help_array, Object(,))(row_num, 1)
            Dim Diff2 As Object = dg_table.Item(row_num, 2) - DirectCast(help_array, Object(,))(row_num, 2)

            Select Case col_num
                Case 1, 2 'Male/Female
                    Select Case row_num
                        Case 0 'mortality. ##Shared between male-female##
                            ' The range goes down to -999 so that an earlier addition can be taken
                            ' back.
                            high_limit = 9999
                            low_limit = -999
                            'value validation
                            If Utilities.CheckMinMaxValue(val, low_limit, high_limit) Then
                                dg_table.Item(5, 1) += Diff1
                                dg_table.Item(5, 2) += Diff2
                                dg_table.Item(8, col_num) += Diff1
                                dg_table.Item(8, col_num) += Diff2
                            Else
                                Utilities.ShowMinMaxMsg(Language("PB_Message5"), low_limit, high_limit)
                                dg_table.Item(row_num, col_num) = DirectCast(help_array, Object(,))(row_num, col_num)
                                Exit Sub
                            End If

                        Case 1 'culled. ##Shared between male-female##
                            high_limit = 9999
                            low_limit = -999
                            'value validation
                            If Utilities.CheckMinMaxValue(val, low_limit, high_limit) Then
                                dg_table.Item(6, 1) += Diff1
                                dg_table.Item(6, 2) += Diff2
                                dg_table.Item(8, col_num) += Diff1
                                dg_table.Item(8, 2) += Diff2
                            Else
                                Utilities.ShowMinMaxMsg(Language("PB_Message5"), low_limit, high_limit)
                                dg_table.Item(row_num, col_num) = DirectCast(help_array, Object(,))(row_num, col_num)
                                Exit Sub
                            End If

                        Case 2
                            high_limit = 9999
                            low_limit = -999
                            'value validation
                            If Utilities.CheckMinMaxValue(val, low_limit, high_limit) Then
                                dg_table.Item(7, 1) += Diff1
                                dg_table.Item(7, 2) += Diff2
                                dg_table.Item(8, 1) += Diff1
                                dg_table.Item(8, 2) += Diff2
                            Else
                                Utilities.ShowMinMaxMsg(Language("PB_Message5"), low_limit, high_limit)
                                dg_table.Item(row_num, col_num) = DirectCast(help_array, Object(,))(row_num, col_num)
                                Exit Sub
                            End If

                        Case 3
                            ' Initial count is limited to 0 to 99999 and adjusts no running total.
                            ' The current count is recalculated below.
                            high_limit = 99999
                            low_limit = 0
                            'value validation
                            If Utilities.CheckMinMaxValue(val, low_limit, high_limit) Then
                            Else
                                Utilities.ShowMinMaxMsg(Language("PB_Message5"), low_limit, high_limit)
                                dg_table.Item(row_num, col_num) = DirectCast(help_array, Object(,))(row_num, col_num)
                                Exit Sub
                            End If
                    End Select

            End Select

            ' The current count for the edited column is always recomputed from rows 3, 7, 6 and
            ' 5, whatever the running adjustments above produced.
            dg_table.Item(8, col_num) = CInt(dg_table.Item(3, col_num)) - CInt(dg_table.Item(7, col_num)) - CInt(dg_table.Item(6, col_num)) - CInt(dg_table.Item(5, col_num))

            'Now sum up the 2 cells(one for every column) into the total cell of the row
            For loop_row = 0 To Me.m_intTableTotalRows - 1
                'we jump over helper row
                If loop_row <> 4 Then
                    dg_table.Item(loop_row, 3) = CInt(dg_table.Item(loop_row, 1)) + CInt(dg_table.Item(loop_row, 2))
                End If
            Next

            ' The accepted value becomes the baseline for the next Diff. This must stay last so
            ' that every rejected path leaves the old baseline in place.
            DirectCast(help_array, Object(,))(row_num, col_num) = dg_table.Item(row_num, col_num)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "BirdInventory::ValueValidationVer1")
        End Try
    End Sub

    ''' <summary>
    ''' Fills the outgoing additions from outside the grid: female values come first in the
    ''' parameter list, and moved is always 0. With no Try here, a value beyond the Short range
    ''' makes CShort throw to the caller.
    ''' </summary>
    Public Sub UpdateMortality(ByVal AddedFemaleMortality As Integer, ByVal AddFemaleCulled As Integer, ByVal AddedMaleMortality As Integer, ByVal AddMaleCulled As Integer)
        Dim male As Int16 = 0
        Dim female As Int16 = 1
        com_bird_inv.Add_Mortality(male) = CShort(AddedMaleMortality)
        com_bird_inv.Add_Culled(male) = CShort(AddMaleCulled)
        com_bird_inv.Add_Moved(male) = 0
        ' Just because the values are needed by the macro
        com_bird_inv.Initial_Chicks(male) = bird_inv.Initial_Chicks(male)
        com_bird_inv.Add_Mortality(female) = CShort(AddedFemaleMortality)
        com_bird_inv.Add_Culled(female) = CShort(AddFemaleCulled)
        com_bird_inv.Add_Moved(female) = 0
        ' Just because the values are needed by the macro
        com_bird_inv.Initial_Chicks(female) = bird_inv.Initial_Chicks(female)
    End Sub

End Class
