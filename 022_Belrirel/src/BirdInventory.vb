' Shows a bird inventory table in an editable grid and converts it to and from a byte buffer. The
' buffer's totals go into bird_inv (three entries per array) through CopyData, and
' UpdateDataGridVer1 lays them out in the grid together with a day's entry from the related
' HistoryMortality object. The user types mortality, culled and moved amounts into rows 0 to 2,
' and ValueValidationVer1 adds each change to the related day and total rows. UpdateStructVer1
' then copies the entries into com_bird_inv and clears them, and CopyData with direction 0 writes
' that structure out with two entries per array.
Imports DalnoMex
Imports SolnoLio

Public Class BirdInventory
    Inherits cTable

    Public Enum FemaleMale
        Male = 0
        Female = 1
    End Enum

    Private bird_inv As BirdInventory_Struct
    Private com_bird_inv As ComBirdInv_Struct
    ''' <summary>
    ''' Late-bound reference to the related object whose type name is HistoryMortality;
    ''' UpdateDataGridVer1 reads its HisMortality entries by index.
    ''' </summary>
    Private m_objHistoryMortality As New Object

    Public Sub New()
        ' Command 14 reads the full record; CopyDataVer1 switches to 118 before the first outgoing
        ' write.
        m_intTableCommandID = 14
        MyBase._ShowColumnsHeader = True
        bird_inv.Initialize()
        com_bird_inv.Initialize()
        ' The record size is taken from the read structure, which has three entries per array.
        m_intRecordSize = Len(bird_inv)
    End Sub

    ''' <summary>
    ''' Default indexed property over the outgoing mortality counts, where Male selects element 0
    ''' and Female element 1; AddCulled and AddMoved follow the same pattern.
    ''' </summary>
    Default Public Property AddMortality(ByVal FemaleMale As FemaleMale) As Integer
        Get
            Return com_bird_inv.Add_Mortality(FemaleMale)
        End Get
        Set(ByVal value As Integer)
            com_bird_inv.Add_Mortality(FemaleMale) = value
        End Set
    End Property

    Public Property AddCulled(ByVal FemaleMale As FemaleMale) As Integer
        Get
            Return com_bird_inv.Add_Culled(FemaleMale)
        End Get
        Set(ByVal value As Integer)
            com_bird_inv.Add_Culled(FemaleMale) = value
        End Set
    End Property

    Public Property AddMoved(ByVal FemaleMale As FemaleMale) As Integer
        Get
            Return com_bird_inv.Add_Moved(FemaleMale)
        End Get
        Set(ByVal value As Integer)
            com_bird_inv.Add_Moved(FemaleMale) = value
        End Set
    End Property

    ''' <summary>
    ''' After the base class stores the related objects, any object whose runtime type name is
    ''' HistoryMortality is kept; if several match, the last one wins.
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        For i = 0 To _RelatedObjects.Count - 1
            Select Case _RelatedObjects(i).GetType.Name
                Case "HistoryMortality"
                    m_objHistoryMortality = _RelatedObjects(i)
            End Select
        Next
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Select Case Table_Version
            Case 1
                CopyDataVer1(data_direction)
        End Select
    End Sub

    ''' <summary>
    ''' The ElementConverter calls run in a fixed order, so conv_buf is read or written in that
    ''' sequence and any change to the order changes the byte layout.
    ''' </summary>
    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)
        Dim step_ver As Integer = 1

        Try
            ' Direction 1 fills bird_inv from the buffer: three Total_Mortality entries, then
            ' three Total_Culled, three Total_Moved and three Initial_Chicks.
            If data_direction = 1 Then
                Utilities.ElementConverter(conv_buf, bird_inv.Total_Mortality(0), data_direction, step_ver, IsBigEndian)
                Utilities.ElementConverter(conv_buf, bird_inv.Total_Mortality(1), data_direction, step_ver, IsBigEndian)
                Utilities.ElementConverter(conv_buf, bird_inv.Total_Mortality(2), data_direction, step_ver, IsBigEndian)
                Utilities.ElementConverter(conv_buf, bird_inv.Total_Culled(0), data_direction, step_ver, IsBigEndian)
                Utilities.ElementConverter(conv_buf, bird_inv.Total_Culled(1), data_direction, step_ver, IsBigEndian)
                Utilities.ElementConverter(conv_buf, bird_inv.Total_Culled(2), data_direction, step_ver, IsBigEndian)
                Utilities.ElementConverter(conv_buf, bird_inv.Total_Moved(0), data_direction, step_ver, IsBigEndian)
                Utilities.ElementConverter(conv_buf, bird_inv.Total_Moved(1), data_direction, step_ver, IsBigEndian)
                Utilities.ElementConverter(conv_buf, bird_inv.Total_Moved(2), data_direction, step_ver, IsBigEndian)
                Utilities.ElementConverter(conv_buf, bird_inv.Initial_Chicks(0), data_direction, step_ver, IsBigEndian)
                Utilities.ElementConverter(conv_buf, bird_inv.Initial_Chicks(1), data_direction, step_ver, IsBigEndian)
                Utilities.ElementConverter(conv_buf, bird_inv.Initial_Chicks(2), data_direction, step_ver, IsBigEndian)
            ElseIf data_direction = 0 Then
                ' The first outgoing write switches to command 118 and shrinks the total data size
                ' by the sizes of the four index-2 elements, because only elements 0 and 1 of each
                ' array are sent; the check on the ID keeps the size from being reduced twice.
                If m_intTableCommandID <> 118 Then
                    m_intTableCommandID = 118
                    m_intTotalTableDataSize -= Len(bird_inv.Total_Mortality(2)) + Len(bird_inv.Total_Culled(2)) + _
                            Len(bird_inv.Total_Moved(2)) + Len(bird_inv.Initial_Chicks(2))
                End If
                Utilities.ElementConverter(conv_buf, com_bird_inv.Add_Mortality(0), data_direction, step_ver, IsBigEndian)
                Utilities.ElementConverter(conv_buf, com_bird_inv.Add_Mortality(1), data_direction, step_ver, IsBigEndian)
                Utilities.ElementConverter(conv_buf, com_bird_inv.Add_Culled(0), data_direction, step_ver, IsBigEndian)
                Utilities.ElementConverter(conv_buf, com_bird_inv.Add_Culled(1), data_direction, step_ver, IsBigEndian)
                Utilities.ElementConverter(conv_buf, com_bird_inv.Add_Moved(0), data_direction, step_ver, IsBigEndian)
                Utilities.ElementConverter(conv_buf, com_bird_inv.Add_Moved(1), data_direction, step_ver, IsBigEndian)
                Utilities.ElementConverter(conv_buf, com_bird_inv.Initial_Chicks(0), data_direction, step_ver, IsBigEndian)
                Utilities.ElementConverter(conv_buf, com_bird_inv.Initial_Chicks(1), data_direction, step_ver, IsBigEndian)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "BirdInventory::CopyDataVer1")
        End Try
    End Sub

    ''' <summary>
    ''' A version other than 1 falls through without a Return, so the function gives its default
    ''' value, False.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Select Case Table_Version
            Case 1
                Return DisplayDataGridVer1(dg_display)
            Case Else

        End Select
    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As datagridDisplay) As Boolean

        dg_display.CaptionText = m_strTableCaption
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft

        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.TheDataGrid.Columns(0).HeaderText = ""

        ' Column 3 holds the sum of columns 1 and 2 (see ValueValidationVer1), so it is read-only
        ' like the label column.
        dg_display.TheDataGrid.Columns(3).ReadOnly = True
        dg_display.TheDataGrid.Columns(1).HeaderText = Language("PPE_Bird_Inventory_Head0")
        dg_display.TheDataGrid.Columns(2).HeaderText = Language("PPE_Bird_Inventory_Head1")
        dg_display.TheDataGrid.Columns(3).HeaderText = Language("PPE_Bird_Inventory_Head2")

        For i = 1 To 3
            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
        Next

        Dim j As Integer

        ' Rows 4 and below are read-only in every column; row 4 is an unlabeled separator shaded
        ' MediumPurple and rows 5 to 10 are shaded LightGray.
        For i = 0 To m_intTableTotalColumns - 1
            For j = 4 To m_intTableTotalRows - 1
                dg_display.TheDataGrid.Rows(j).Cells(i).ReadOnly = True
                If j > 4 Then
                    dg_display.TheDataGrid.Rows(j).Cells(i).Style.BackColor = Color.LightGray
                Else
                    dg_display.TheDataGrid.Rows(j).Cells(i).Style.BackColor = Color.MediumPurple
                End If
            Next
        Next

        dg_display.ColumnFormat(1) = "{0:0}"
        dg_display.ColumnFormat(2) = "{0:0}"
        dg_display.ColumnFormat(3) = "{0:0}"

        dg_display.TheDataGrid.Columns(0).DividerWidth = 2
        dg_display.TheDataGrid.Columns(2).DividerWidth = 2

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        Select Case Table_Version
            Case 1
                ' Column 0 holds labels and columns 1 to 3 hold values; the 11 rows are entry rows
                ' 0 to 3, separator row 4 and read-only rows 5 to 10.
                m_intTableTotalColumns = 4
                m_intTableTotalRows = 11
        End Select
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Select Case Table_Version
            Case 1
                UpdateDataGridVer1(dg_table)
        End Select
    End Sub

    ''' <summary>
    ''' Fills the grid from bird_inv and the history object, then snapshots the result with
    ''' UpdateHelpArray so that later edits can be compared with it.
    ''' </summary>
    Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)
        Dim i As Integer
        Dim HisMort As Integer

        Try
            ' The growth day selects the history entry: values of 0 or below become day 1 and
            ' values above 80 are capped at 80, and the entry index is the day minus 1, so day 25
            ' reads HisMortality(24).
            If m_intGrowthDay > 0 Then
                HisMort = m_intGrowthDay
            Else
                HisMort = 1
            End If

            ' Labels 1 to 4 go into rows 0 to 3; labels 5 to 10 skip row 4 and go into rows 5 to
            ' 10.
            For i = 0 To 3
                dg_table.AddData(Language("PPE_Bird_Inventory" & i + 1), i, 0)
            Next i
            For i = 4 To 9
                dg_table.AddData(Language("PPE_Bird_Inventory" & i + 1), i + 1, 0)
            Next i

            ' Rows 0 to 2 start at zero because they hold new amounts to add, not totals; row 4 is
            ' blanked.
            For i = 1 To 3
                dg_table(0, i, -1) = "0"
                dg_table(1, i, -1) = "0"
                dg_table(2, i, -1) = "0"
                dg_table(4, i, -1) = ""
            Next i

            ' In every row, column 1 shows array element 1, column 2 shows element 2 and column 3
            ' shows element 0.
            dg_table(3, 1, -1) = bird_inv.Initial_Chicks(1)
            dg_table(3, 2, -1) = bird_inv.Initial_Chicks(2)
            dg_table(3, 3, -1) = bird_inv.Initial_Chicks(0)

            If HisMort > 80 Then
                HisMort = 80
            End If

            dg_table(5, 1, -1) = m_objHistoryMortality.HisMortality(HisMort - 1).Mortality(1)
            dg_table(5, 2, -1) = m_objHistoryMortality.HisMortality(HisMort - 1).Mortality(2)
            dg_table(5, 3, -1) = m_objHistoryMortality.HisMortality(HisMort - 1).Mortality(0)
            dg_table(6, 1, -1) = m_objHistoryMortality.HisMortality(HisMort - 1).Culled(1)
            dg_table(6, 2, -1) = m_objHistoryMortality.HisMortality(HisMort - 1).Culled(2)
            dg_table(6, 3, -1) = m_objHistoryMortality.HisMortality(HisMort - 1).Culled(0)
            dg_table(7, 1, -1) = bird_inv.Total_Mortality(1)
            dg_table(7, 2, -1) = bird_inv.Total_Mortality(2)
            dg_table(7, 3, -1) = bird_inv.Total_Mortality(0)
            dg_table(8, 1, -1) = bird_inv.Total_Culled(1)
            dg_table(8, 2, -1) = bird_inv.Total_Culled(2)
            dg_table(8, 3, -1) = bird_inv.Total_Culled(0)
            dg_table(9, 1, -1) = bird_inv.Total_Moved(1)
            dg_table(9, 2, -1) = bird_inv.Total_Moved(2)
            dg_table(9, 3, -1) = bird_inv.Total_Moved(0)
            ' Remaining birds equal initial chicks minus moved, culled and mortality; for example,
            ' 1000 - 10 - 5 - 20 gives 965.
            dg_table(10, 1, -1) = bird_inv.Initial_Chicks(1) - bird_inv.Total_Moved(1) - bird_inv.Total_Culled(1) - bird_inv.Total_Mortality(1)
            dg_table(10, 2, -1) = bird_inv.Initial_Chicks(2) - bird_inv.Total_Moved(2) - bird_inv.Total_Culled(2) - bird_inv.Total_Mortality(2)
            dg_table(10, 3, -1) = bird_inv.Initial_Chicks(0) - bird_inv.Total_Moved(0) - bird_inv.Total_Culled(0) - bird_inv.Total_Mortality(0)

            MyBase.UpdateHelpArray(dg_table)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "BirdInventory::UpdateDataGridVer1")
        End Try
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Select Case Table_Version
            Case 1
                UpdateStructVer1(dg_table)
        End Select
    End Sub

    ''' <summary>
    ''' Copies grid rows 0 to 3 into com_bird_inv, with column 1 going to element 0 and column 2 to
    ''' element 1.
    ''' </summary>
    Private Sub UpdateStructVer1(ByVal dg_table As datagridTable)
        Dim i As Integer

        Try
            For i = 1 To 2
                com_bird_inv.Add_Mortality(i - 1) = dg_table(0, i, -1)
                com_bird_inv.Add_Culled(i - 1) = dg_table(1, i, -1)
                com_bird_inv.Add_Moved(i - 1) = dg_table(2, i, -1)
                com_bird_inv.Initial_Chicks(i - 1) = dg_table(3, i, -1)
            Next i

            ' The added amounts in rows 0 to 2 are reset to zero in both the grid and help_array
            ' after they are copied, so the next edit starts from zero; row 3 (Initial_Chicks) is
            ' left as it is.
            For i = 0 To 2
                dg_table(i, 1, -1) = 0
                dg_table(i, 2, -1) = 0
                dg_table(i, 3, -1) = 0
                help_array(i, 1) = 0
                help_array(i, 2) = 0
                help_array(i, 3) = 0
            Next i
        Catch ex As Exception
            MessageBox.Show(ex.Message, "BirdInventory::UpdateStructVer1")
        End Try
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Select Case Table_Version
            Case 1
                ValueValidationVer1(row_num, col_num, dg_table)
        End Select
    End Sub

    ''' <summary>
    ''' help_array holds the last accepted value of each cell, and any rejected input is replaced by
    ''' that value.
    ''' </summary>
    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim i As Integer
        Dim min_val, max_val, val As Object
        min_val = 0
        max_val = 0
        val = dg_table(row_num, col_num, -1)

        Try
            If dg_table(row_num, col_num, -1).ToString = Chr(0) Then
                dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
                Exit Sub
            End If

            ' Input containing a period (Chr(46)) is rejected, so only whole numbers are accepted.
            If InStr(1, CType(val, String), Chr(46)) Then
                dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
                Exit Sub
            End If

            If Not CheckMinus(val) Or Not IsNumeric(val) Then
                dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
                Exit Sub
            End If

            ' Changes in columns 1 and 2 of the edited row against their last accepted values; the
            ' column that was not edited still matches help_array, so its change is 0.
            Dim diff_f As Integer = dg_table(row_num, 1, -1) - help_array(row_num, 1)
            Dim diff_m As Integer = dg_table(row_num, 2, -1) - help_array(row_num, 2)

            Select Case col_num
                Case 1, 2
                    Select Case row_num
                        ' Mortality entry: a change is added to the day's mortality in row 5 and
                        ' the total mortality in row 7. For example, typing 3 where the cell held
                        ' 0 gives diff_f = 3 and raises row 5 and row 7 of column 1 by 3.
                        Case 0
                            max_val = 9999
                            min_val = -999
                            If CheckMinMaxValue(val, min_val, max_val) Then
                                dg_table(5, 1, -1) += diff_f
                                dg_table(5, 2, -1) += diff_m
                                dg_table(7, col_num, -1) += diff_f
                                dg_table(7, col_num, -1) += diff_m
                            Else
                                ShowMinMaxMsg(Language("PPE_Message3"), min_val, max_val)
                                dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
                                Exit Sub
                            End If

                        ' Culled entry: the change is added to the day's culled count in row 6 and
                        ' the total culled in row 8.
                        Case 1
                            max_val = 9999
                            min_val = -999
                            If CheckMinMaxValue(val, min_val, max_val) Then
                                dg_table(6, 1, -1) += diff_f
                                dg_table(6, 2, -1) += diff_m
                                dg_table(8, col_num, -1) += diff_f
                                dg_table(8, 2, -1) += diff_m
                            Else
                                ShowMinMaxMsg(Language("PPE_Message3"), min_val, max_val)
                                dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
                                Exit Sub
                            End If

                        ' Moved entry: only the total in row 9 is updated, because there is no
                        ' per-day moved row.
                        Case 2
                            max_val = 9999
                            min_val = -999
                            If CheckMinMaxValue(val, min_val, max_val) Then
                                dg_table(9, 1, -1) += diff_f
                                dg_table(9, 2, -1) += diff_m
                            Else
                                ShowMinMaxMsg(Language("PPE_Message3"), min_val, max_val)
                                dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
                                Exit Sub
                            End If

                        ' Initial chicks accept 0 to 99999; nothing else is adjusted here, and the
                        ' remaining-birds row below picks up the new value.
                        Case 3
                            max_val = 99999
                            min_val = 0
                            If CheckMinMaxValue(val, min_val, max_val) Then

                            Else
                                ShowMinMaxMsg(Language("PPE_Message3"), min_val, max_val)
                                dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
                                Exit Sub
                            End If
                    End Select
            End Select

            ' Recalculates remaining birds for the edited column, then sets column 3 to the sum of
            ' columns 1 and 2 in every row except separator row 4.
            dg_table(10, col_num, -1) = CType(dg_table(3, col_num, -1), Integer) - CType(dg_table(9, col_num, -1), Integer) - CType(dg_table(8, col_num, -1), Integer) - CType(dg_table(7, col_num, -1), Integer)
            For i = 0 To m_intTableTotalRows - 1
                If i = 4 Then
                    Continue For
                End If
                dg_table(i, 3, -1) = CType(dg_table(i, 1, -1), Integer) + CType(dg_table(i, 2, -1), Integer)
            Next

            ' The value is stored as accepted only after all checks have passed, so it becomes the
            ' baseline for the next change computed in this row.
            help_array(row_num, col_num) = dg_table(row_num, col_num, -1)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "BirdInventory::ValueValidationVer1")
        End Try
    End Sub

End Class
