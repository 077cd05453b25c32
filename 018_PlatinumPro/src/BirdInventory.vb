' Keeps a flock inventory table with male, female and total columns for initial count, mortality,
' culled and moved birds, plus a remaining count, and moves it between a grid and a byte buffer.
' CopyData reads stored totals from conv_buf or writes entered additions to it, using the
' Short-based structures for MemoryVersion 0 to 14 and the Integer-based New ones otherwise.
' ConvertDataFromStructureToDataTable fills the grid from the totals, ValueValidation checks each
' edit against help_array and updates totals live, and UpdateStruct moves edits into the command
' structure and clears the entry rows. InitializeTable must run before an old-version send, which
' reads cEmptyTable.
Imports DalnoMex
Imports DalnoMex.Utilities
Imports SolnoLio
Imports System.Windows.Forms
Imports System.Drawing

Public Class BirdInventory
    Inherits cPlatinumProTable


    ''' <summary>
    ''' Totals read from the device for MemoryVersion 0 to 14: index 0 is male, 1 is female and 2 is
    ''' the total, matching grid columns 1, 2 and 3.
    ''' </summary>
    Private bird_inv As BirdInventory_Struct
    ''' <summary>
    ''' Same totals layout as bird_inv, used when MemoryVersion is outside 0 to 14.
    ''' </summary>
    Private Bird_Inv_New As BirdInventory_StructNew
    ''' <summary>
    ''' Additions entered by the user for MemoryVersion 0 to 14, with only male (index 0) and female
    ''' (index 1) entries; the total sent for each group comes from bird_inv index 2 instead.
    ''' </summary>
    Private com_bird_inv As ComBirdInv_Struct
    ''' <summary>
    ''' Additions for MemoryVersion outside 0 to 14; their totals are taken from Bird_Inv_New index
    ''' 2 when sending.
    ''' </summary>
    Private Com_Bird_Inv_New As ComBirdInv_StructNew

    ''' <summary>
    ''' Set only by InitializeTable; the old-version send in CopyData reads its TableCmd,
    ''' Table_Version and TableSize, so it must have been found among the related objects before
    ''' that send.
    ''' </summary>
    Dim cEmptyTable As cTable

    Private AddDeadRow As Byte = 0
    Private AddCulledRow As Byte = 1
    Private AddMovedRow As Byte = 3
    Private InitBirdNumberRow As Byte = 4
    Private DayDeadRow As Byte = 0
    Private DayCulledRow As Byte = 1
    Private dayMovedRow As Byte = 3
    Private BirdNumberRow As Byte = 4

    ''' <summary>
    ''' Every structure's arrays are allocated here, because CopyData, UpdateStruct and
    ''' ConvertDataFromStructureToDataTable index them without allocating them first.
    ''' </summary>
    Public Sub New()

        m_intTableCommandID = 12
        _ShowColumnsHeader = True
        enable_send_to = True
        bird_inv.Initialize()
        Bird_Inv_New.Initialize()
        com_bird_inv.Initialize()
        Com_Bird_Inv_New.Initialize()

    End Sub

    ''' <summary>
    ''' After base initialization, scans the related objects by runtime type name and keeps the one
    ''' named cEmptyTable; if several match, the last one wins, and if none match the field stays
    ''' Nothing.
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        Dim iLoop As Integer
        Dim Name As String
        Dim item As Object
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        For iLoop = 0 To _RelatedObjects.Count - 1
            item = _RelatedObjects(iLoop)
            Name = item.GetType.Name
            Select Case Name
                Case "cEmptyTable"
                    cEmptyTable = _RelatedObjects(iLoop)
            End Select
        Next

    End Sub
    ''' <summary>
    ''' The order of the ElementConverterA calls sets the field order in conv_buf, so both
    ''' directions walk the same sequence of twelve values: mortality, culled, moved and initial
    ''' count, each as male, female, total. index starts at 1 and is handed to every call in turn.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        Dim index As Integer = 1
        ' Versions 0 to 14 use the structures with Short mortality and culled arrays; any other
        ' value, including a negative one, takes the New path.
        If MemoryVersion >= 0 AndAlso MemoryVersion <= 14 Then
            With Me
                If data_direction = DataDirection.WindowsToDevice Then
                    ' Only the old-version send refreshes command ID, table version and total size
                    ' from cEmptyTable; the New path keeps whatever values are already set.
                    m_intTableCommandID = cEmptyTable.TableCmd
                    .Table_Version = cEmptyTable.Table_Version
                    m_intTotalTableDataSize = cEmptyTable.TableSize
                    With com_bird_inv
                        ' When sending, the male and female slots carry the additions from
                        ' com_bird_inv, while the third slot carries the running total that
                        ' UpdateStruct stored in bird_inv index 2.
                        ElementConverterA(conv_buf, .Add_Mortality(0), data_direction, index)
                        ElementConverterA(conv_buf, .Add_Mortality(1), data_direction, index)
                        ElementConverterA(conv_buf, bird_inv.Total_Mortality(2), data_direction, index)

                        ElementConverterA(conv_buf, .Add_Culled(0), data_direction, index)
                        ElementConverterA(conv_buf, .Add_Culled(1), data_direction, index)
                        ElementConverterA(conv_buf, bird_inv.Total_Culled(2), data_direction, index)

                        ElementConverterA(conv_buf, .Add_Moved(0), data_direction, index)
                        ElementConverterA(conv_buf, .Add_Moved(1), data_direction, index)
                        ElementConverterA(conv_buf, bird_inv.Total_Moved(2), data_direction, index)

                        ElementConverterA(conv_buf, .Initial_Chicks(0), data_direction, index)
                        ElementConverterA(conv_buf, .Initial_Chicks(1), data_direction, index)
                        ElementConverterA(conv_buf, bird_inv.Initial_Chicks(2), data_direction, index)

                    End With
                Else
                    With bird_inv
                        ' Receiving fills all three entries of each group in bird_inv, which
                        ' ConvertDataFromStructureToDataTable then shows in the grid.
                        ElementConverterA(conv_buf, .Total_Mortality(0), data_direction, index)
                        ElementConverterA(conv_buf, .Total_Mortality(1), data_direction, index)
                        ElementConverterA(conv_buf, .Total_Mortality(2), data_direction, index)
                        ElementConverterA(conv_buf, .Total_Culled(0), data_direction, index)
                        ElementConverterA(conv_buf, .Total_Culled(1), data_direction, index)
                        ElementConverterA(conv_buf, .Total_Culled(2), data_direction, index)
                        ElementConverterA(conv_buf, .Total_Moved(0), data_direction, index)
                        ElementConverterA(conv_buf, .Total_Moved(1), data_direction, index)
                        ElementConverterA(conv_buf, .Total_Moved(2), data_direction, index)
                        ElementConverterA(conv_buf, .Initial_Chicks(0), data_direction, index)
                        ElementConverterA(conv_buf, .Initial_Chicks(1), data_direction, index)
                        ElementConverterA(conv_buf, .Initial_Chicks(2), data_direction, index)

                    End With
                End If
            End With
        Else
            With Me
                If data_direction = DataDirection.WindowsToDevice Then
                    ' Same send layout as the old path: two additions from Com_Bird_Inv_New, then
                    ' the total that UpdateStruct placed in Bird_Inv_New index 2.
                    ElementConverterA(conv_buf, Com_Bird_Inv_New.Add_Mortality(0), data_direction, index)
                    ElementConverterA(conv_buf, Com_Bird_Inv_New.Add_Mortality(1), data_direction, index)
                    ElementConverterA(conv_buf, Bird_Inv_New.Total_Mortality(2), data_direction, index)

                    ElementConverterA(conv_buf, Com_Bird_Inv_New.Add_Culled(0), data_direction, index)
                    ElementConverterA(conv_buf, Com_Bird_Inv_New.Add_Culled(1), data_direction, index)
                    ElementConverterA(conv_buf, Bird_Inv_New.Total_Culled(2), data_direction, index)

                    ElementConverterA(conv_buf, Com_Bird_Inv_New.Add_Moved(0), data_direction, index)
                    ElementConverterA(conv_buf, Com_Bird_Inv_New.Add_Moved(1), data_direction, index)
                    ElementConverterA(conv_buf, Bird_Inv_New.Total_Moved(2), data_direction, index)

                    ElementConverterA(conv_buf, Com_Bird_Inv_New.Initial_Chicks(0), data_direction, index)
                    ElementConverterA(conv_buf, Com_Bird_Inv_New.Initial_Chicks(1), data_direction, index)
                    ElementConverterA(conv_buf, Bird_Inv_New.Initial_Chicks(2), data_direction, index)
                Else
                    ' Receive into Bird_Inv_New in the same twelve-value order as the old path.
                    ElementConverterA(conv_buf, Bird_Inv_New.Total_Mortality(0), data_direction, index)
                    ElementConverterA(conv_buf, Bird_Inv_New.Total_Mortality(1), data_direction, index)
                    ElementConverterA(conv_buf, Bird_Inv_New.Total_Mortality(2), data_direction, index)
                    ElementConverterA(conv_buf, Bird_Inv_New.Total_Culled(0), data_direction, index)
                    ElementConverterA(conv_buf, Bird_Inv_New.Total_Culled(1), data_direction, index)
                    ElementConverterA(conv_buf, Bird_Inv_New.Total_Culled(2), data_direction, index)
                    ElementConverterA(conv_buf, Bird_Inv_New.Total_Moved(0), data_direction, index)
                    ElementConverterA(conv_buf, Bird_Inv_New.Total_Moved(1), data_direction, index)
                    ElementConverterA(conv_buf, Bird_Inv_New.Total_Moved(2), data_direction, index)
                    ElementConverterA(conv_buf, Bird_Inv_New.Initial_Chicks(0), data_direction, index)
                    ElementConverterA(conv_buf, Bird_Inv_New.Initial_Chicks(1), data_direction, index)
                    ElementConverterA(conv_buf, Bird_Inv_New.Initial_Chicks(2), data_direction, index)

                End If
            End With
        End If

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Dim iRow As Integer
        Dim iCol As Integer
        dg_display.CaptionText = m_strTableCaption
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        ' Column 0 holds the row labels and column 3 holds the male plus female sums that
        ' ValueValidation recomputes, so neither is typed into directly.
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.TheDataGrid.Columns(0).HeaderText = ""
        dg_display.TheDataGrid.Columns(3).ReadOnly = True
        dg_display.TheDataGrid.Columns(1).HeaderText = Language("PP_BIRD_INVENTORY_male")
        dg_display.TheDataGrid.Columns(2).HeaderText = Language("PP_BIRD_INVENTORY_female")
        dg_display.TheDataGrid.Columns(3).HeaderText = Language("PP_BIRD_INVENTORY_total")
        For iCol = 1 To 3
            dg_display.ColumnAlignment(iCol) = DataGridViewContentAlignment.MiddleCenter
        Next
        For iCol = 0 To m_intTableTotalColumns - 1
            For iRow = 0 To m_intTableTotalRows - 1
                ' Rows 4 to 8 are read-only: row 4 is the purple separator and rows 5 to 8 are
                ' gray computed totals. In rows 0 to 3, only the total cell in column 3 is grayed.
                If iRow >= 4 Then
                    dg_display.TheDataGrid.Rows(iRow).Cells(iCol).ReadOnly = True
                    If iRow > 4 Then
                        dg_display.TheDataGrid.Rows(iRow).Cells(iCol).Style.BackColor = Color.LightGray
                    Else
                        dg_display.TheDataGrid.Rows(iRow).Cells(iCol).Style.BackColor = Color.MediumPurple
                    End If
                Else
                    dg_display.TheDataGrid.Rows(iRow).Cells(3).Style.BackColor = Color.LightGray
                End If

            Next
        Next
        ' For MemoryVersion 23 and above, the scale mode locks the male or female column;
        ' ScaleNone and ScaleAll leave both editable.
        If MemoryVersion >= 23 Then
            Select Case m_enumScaleMode
                Case ScaleMode.ScaleNone, ScaleMode.ScaleAll
                Case ScaleMode.ScaleMale
                    dg_display.TheDataGrid.Columns(1).ReadOnly = True
                Case ScaleMode.ScaleFemale
                    dg_display.TheDataGrid.Columns(2).ReadOnly = True

            End Select

        End If

        ' Shows the counts in columns 1 to 3 as whole numbers.
        dg_display.ColumnFormat(1) = "{0:0}"
        dg_display.ColumnFormat(2) = "{0:0}"
        dg_display.ColumnFormat(3) = "{0:0}"

        Return True

    End Function

    Public Overrides Sub SetRowsAndColsNum()
        ' Four columns are the label, male, female and total. Nine rows are three addition rows (0
        ' to 2), the initial count (3), a blank separator (4), the mortality, culled and moved
        ' totals (5 to 7) and the remaining count (8).
        m_intTableTotalColumns = 4
        m_intTableTotalRows = 9
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim i As Integer
        Dim J As Integer
        Dim K As Integer
        Try
            If Me.m_intGrowthDay <= 0 Then
                K = 1
            Else
                K = m_intGrowthDay
            End If
            ' Both listed controller types take their labels from the pig inventory keys, and
            ' every other type uses the bird keys. Keys 1 to 4 label rows 0 to 3, and keys 7 to 10
            ' label rows 5 to 8.
            If m_enumPlatinumType = ControllerType.ptpprof2cHEN Or m_enumPlatinumType = ControllerType.ptpprofcTom Then
                For i = 0 To 3
                    dg_table.AddData(Language.Item("PP_PIG_INVENTORY" & Trim(Str(i + 1))), i, 0)
                Next
                J = 5
                For i = 7 To 10
                    dg_table.AddData(Language.Item("PP_PIG_INVENTORY" & i), J, 0)
                    J += 1
                Next
            Else
                For i = 0 To 3
                    dg_table.AddData(Language.Item("PP_BIRD_INVENTORY" & Trim(Str(i + 1))), i, 0)
                Next
                J = 5
                For i = 7 To 10
                    dg_table.AddData(Language.Item("PP_BIRD_INVENTORY" & i), J, 0)
                    J += 1
                Next
            End If

            ' Resets the three addition rows to zero in the male, female and total columns and
            ' blanks separator row 4, so each reload starts with no pending additions.
            For i = 1 To 3
                dg_table.D(0, i) = "0"
                dg_table.D(1, i) = "0"
                dg_table.D(2, i) = "0"
                dg_table.D(4, i) = ""

            Next

            With bird_inv

                ' Row 3 gets the initial counts, rows 5 to 7 the stored totals, and row 8 the
                ' remaining birds. For example, initial 1000 minus moved 50, culled 20 and
                ' mortality 30 gives 900.
                If MemoryVersion >= 0 AndAlso MemoryVersion <= 14 Then
                    dg_table(3, 1) = .Initial_Chicks(0)
                    dg_table(3, 2) = .Initial_Chicks(1)
                    dg_table(3, 3) = .Initial_Chicks(2)
                    dg_table(5, 1) = .Total_Mortality(0)
                    dg_table(5, 2) = .Total_Mortality(1)
                    dg_table(5, 3) = .Total_Mortality(2)
                    dg_table(6, 1) = .Total_Culled(0)
                    dg_table(6, 2) = .Total_Culled(1)
                    dg_table(6, 3) = .Total_Culled(2)
                    dg_table(7, 1) = .Total_Moved(0)
                    dg_table(7, 2) = .Total_Moved(1)
                    dg_table(7, 3) = .Total_Moved(2)
                    dg_table(8, 1) = .Initial_Chicks(0) - .Total_Moved(0) - .Total_Culled(0) - .Total_Mortality(0)
                    dg_table(8, 2) = .Initial_Chicks(1) - .Total_Moved(1) - .Total_Culled(1) - .Total_Mortality(1)
                    dg_table(8, 3) = .Initial_Chicks(2) - .Total_Moved(2) - .Total_Culled(2) - .Total_Mortality(2)
                    ' Runs after every cell is filled, so it sees the finished table;
                    ' ValueValidation later uses help_array as each cell's previous value.
                    UpdateHelpArray(dg_table)
                Else

                    dg_table(3, 1) = Bird_Inv_New.Initial_Chicks(0)
                    dg_table(3, 2) = Bird_Inv_New.Initial_Chicks(1)
                    dg_table(3, 3) = Bird_Inv_New.Initial_Chicks(2)
                    dg_table(5, 1) = Bird_Inv_New.Total_Mortality(0)
                    dg_table(5, 2) = Bird_Inv_New.Total_Mortality(1)
                    dg_table(5, 3) = Bird_Inv_New.Total_Mortality(2)
                    dg_table(6, 1) = Bird_Inv_New.Total_Culled(0)
                    dg_table(6, 2) = Bird_Inv_New.Total_Culled(1)
                    dg_table(6, 3) = Bird_Inv_New.Total_Culled(2)
                    dg_table(7, 1) = Bird_Inv_New.Total_Moved(0)
                    dg_table(7, 2) = Bird_Inv_New.Total_Moved(1)
                    dg_table(7, 3) = Bird_Inv_New.Total_Moved(2)
                    dg_table(8, 1) = Bird_Inv_New.Initial_Chicks(0) - Bird_Inv_New.Total_Moved(0) - Bird_Inv_New.Total_Culled(0) - Bird_Inv_New.Total_Mortality(0)
                    dg_table(8, 2) = Bird_Inv_New.Initial_Chicks(1) - Bird_Inv_New.Total_Moved(1) - Bird_Inv_New.Total_Culled(1) - Bird_Inv_New.Total_Mortality(1)
                    dg_table(8, 3) = Bird_Inv_New.Initial_Chicks(2) - Bird_Inv_New.Total_Moved(2) - Bird_Inv_New.Total_Culled(2) - Bird_Inv_New.Total_Mortality(2)
                    UpdateHelpArray(dg_table)


                End If


            End With
        Catch ex As Exception
            MessageBox.Show(ex.Message, "BirdInventory::UpdateDataGridVer1")
        End Try
    End Sub

    ''' <summary>
    ''' For each group, index 2 becomes the stored male and female totals plus both new additions.
    ''' For example, stored mortality 10 and 12 with additions 3 and 4 gives 29. The initial total
    ''' is only the sum of the two entered initial counts.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Try
            Dim i As Integer
            If MemoryVersion >= 0 AndAlso MemoryVersion <= 14 Then

                ' Grid columns 1 and 2 map to struct indexes 0 and 1; column 3 is not copied
                ' because the total is rebuilt below.
                For i = 1 To 2
                    com_bird_inv.Add_Mortality(i - 1) = dg_table(0, i)
                    com_bird_inv.Add_Culled(i - 1) = dg_table(1, i)
                    com_bird_inv.Add_Moved(i - 1) = dg_table(2, i)
                    com_bird_inv.Initial_Chicks(i - 1) = dg_table(3, i)
                Next
                bird_inv.Total_Mortality(2) = com_bird_inv.Add_Mortality(0) + bird_inv.Total_Mortality(0) + com_bird_inv.Add_Mortality(1) + bird_inv.Total_Mortality(1)
                bird_inv.Total_Culled(2) = com_bird_inv.Add_Culled(0) + bird_inv.Total_Culled(0) + com_bird_inv.Add_Culled(1) + bird_inv.Total_Culled(1)
                bird_inv.Total_Moved(2) = com_bird_inv.Add_Moved(0) + bird_inv.Total_Moved(0) + com_bird_inv.Add_Moved(1) + bird_inv.Total_Moved(1)
                bird_inv.Initial_Chicks(2) = com_bird_inv.Initial_Chicks(0) + com_bird_inv.Initial_Chicks(1)
            Else
                For i = 1 To 2
                    Com_Bird_Inv_New.Add_Mortality(i - 1) = dg_table(0, i)
                    Com_Bird_Inv_New.Add_Culled(i - 1) = dg_table(1, i)
                    Com_Bird_Inv_New.Add_Moved(i - 1) = dg_table(2, i)
                    Com_Bird_Inv_New.Initial_Chicks(i - 1) = dg_table(3, i)
                Next


                Bird_Inv_New.Total_Mortality(2) = Com_Bird_Inv_New.Add_Mortality(0) + Bird_Inv_New.Total_Mortality(0) + Com_Bird_Inv_New.Add_Mortality(1) + Bird_Inv_New.Total_Mortality(1)
                Bird_Inv_New.Total_Culled(2) = Com_Bird_Inv_New.Add_Culled(0) + Bird_Inv_New.Total_Culled(0) + Com_Bird_Inv_New.Add_Culled(1) + Bird_Inv_New.Total_Culled(1)
                Bird_Inv_New.Total_Moved(2) = Com_Bird_Inv_New.Add_Moved(0) + Bird_Inv_New.Total_Moved(0) + Com_Bird_Inv_New.Add_Moved(1) + Bird_Inv_New.Total_Moved(1)
                Bird_Inv_New.Initial_Chicks(2) = Com_Bird_Inv_New.Initial_Chicks(0) + Com_Bird_Inv_New.Initial_Chicks(1)

            End If
            ' Clears addition rows 0 to 2 in both the grid and help_array once they are in the
            ' command structure, so the next edit's difference is measured from zero. Row 3 keeps
            ' its initial counts.
            For i = 0 To 2
                dg_table.D(i, 1) = 0
                dg_table.D(i, 2) = 0
                dg_table.D(i, 3) = 0
                help_array(i, 1) = 0
                help_array(i, 2) = 0
                help_array(i, 3) = 0
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "BirdInventory::UpdateStructVer1")
        End Try
    End Sub

    ''' <summary>
    ''' Each rejected edit restores the cell from help_array and leaves at once, so totals change
    ''' only for accepted values. An accepted value is copied into help_array at the end and becomes
    ''' the baseline for the next edit in that cell.
    ''' </summary>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

        Dim max_value As Object = 0 'define the max level
        Dim min_value As Object = 0 'define the min level
        Dim DataToValidate As Object
        Dim LocationName As Object
        Dim Str1 As Object
        Dim Str2 As Object

        DataToValidate = dg_table(row_num, col_num) 'get the data to validate
        Try
            ' An empty cell is taken as cancelling the edit and restores the previous value.
            If dg_table(row_num, col_num).ToString() = "" Then
                'return old value
                dg_table(row_num, col_num) = help_array(row_num, col_num)
                Exit Sub
            End If
            ' Counts must be whole numbers, so any text containing a decimal point is refused.
            ' Values failing CheckMinus or IsNumeric are also restored.
            If InStr(1, DataToValidate, ".") Then
                'return old value - no decimal point is allowed
                dg_table(row_num, col_num) = help_array(row_num, col_num)
                Exit Sub
            Else
                If (CheckMinus(DataToValidate) = False) Or (IsNumeric(DataToValidate) = False) Then
                    'return old level if not numeric or a minus sighn
                    dg_table(row_num, col_num) = help_array(row_num, col_num)
                    Exit Sub
                End If
            End If

            ' Str1 and Str2 are how far the male and female cells in the edited row have moved
            ' from their last accepted values. For example, male added mortality going from 5 to 8
            ' gives Str1 = 3, which is then added to total mortality in row 5.
            Str1 = dg_table(row_num, 1) - help_array(row_num, 1)
            Str2 = dg_table(row_num, 2) - help_array(row_num, 2)
            ' Range checks and total updates apply only to the male and female columns; the other
            ' columns are read-only in the grid.
            Select Case col_num
                Case 1, 2
                    Select Case row_num
                        Case 0
                            ' Additions may be negative down to -999 so earlier entries can be
                            ' corrected, and may rise up to 9999.
                            max_value = 9999
                            min_value = -999
                            LocationName = Language.Item("PB_Message5")

                            If CheckMinMaxValue(DataToValidate, min_value, max_value) Then
                                dg_table(5, 1) += Str1
                                dg_table(5, 2) += Str2
                                dg_table(8, col_num) += Str1
                                dg_table(8, col_num) += Str2
                            Else
                                ShowMinMaxMsg(LocationName, min_value, max_value)
                                dg_table(row_num, col_num) = help_array(row_num, col_num) 'return old level
                                Exit Sub
                            End If
                        Case 1
                            max_value = 9999
                            min_value = -999
                            LocationName = Language.Item("PB_Message5")
                            If CheckMinMaxValue(DataToValidate, min_value, max_value) Then
                                dg_table(6, 1) += Str1
                                dg_table(6, 2) += Str2
                                dg_table(8, col_num) += Str1
                                dg_table(8, 2) += Str2
                            Else
                                ShowMinMaxMsg(LocationName, min_value, max_value)

                                'return old level
                                dg_table(row_num, col_num) = help_array(row_num, col_num)
                                Exit Sub
                            End If
                        Case 2
                            max_value = 9999
                            min_value = -999
                            LocationName = Language.Item("PB_Message5")
                            If CheckMinMaxValue(DataToValidate, min_value, max_value) Then
                                dg_table(7, 1) += Str1
                                dg_table(7, 2) += Str2
                                dg_table(8, 1) += Str1
                                dg_table(8, 2) += Str2
                            Else
                                ShowMinMaxMsg(LocationName, min_value, max_value)

                                'return old level
                                dg_table(row_num, col_num) = help_array(row_num, col_num)
                                Exit Sub
                            End If
                        ' The initial count is limited to 0 to 99999 and feeds only the
                        ' remaining-count formula below, so it adds nothing to rows 5 to 7.
                        Case 3
                            max_value = 99999
                            min_value = 0
                            LocationName = Language.Item("PB_Message5")
                            If CheckMinMaxValue(DataToValidate, min_value, max_value) Then
                            Else
                                ShowMinMaxMsg(LocationName, min_value, max_value)

                                'return old level
                                dg_table(row_num, col_num) = help_array(row_num, col_num)
                                Exit Sub
                            End If

                    End Select
            End Select
            ' Rebuilds the remaining count for the edited column from rows 3, 5, 6 and 7, so that
            ' column ends as initial minus moved, culled and mortality, whatever increments were
            ' applied above.
            dg_table(8, col_num) = CInt(dg_table(3, col_num)) - CInt(dg_table(7, col_num)) - CInt(dg_table(6, col_num)) - CInt(dg_table(5, col_num))
            Dim i As Integer
            For i = 0 To (m_intTableTotalRows - 1)
                ' Skips blank separator row 4, whose empty text would make CInt throw. Every other
                ' row gets its column 3 total rebuilt as male plus female.
                If i = 4 Then GoTo exit_pos_validate
                dg_table(i, 3) = CInt(dg_table(i, 1)) + CInt(dg_table(i, 2))
exit_pos_validate:
            Next
            help_array(row_num, col_num) = dg_table(row_num, col_num)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "BirdInventory::ValueValidationVer1")
        End Try

    End Sub
    ''' <summary>
    ''' Fills only com_bird_inv, the MemoryVersion 0 to 14 command structure: male values go to
    ''' index 0 and female values to index 1, moved is zeroed, and initial counts are copied from
    ''' bird_inv so they are resent unchanged. The parameters take female first.
    ''' </summary>
    Public Sub UpdateMortality(ByVal AddedFemaleMortality As Integer, ByVal AddFemaleCulled As Integer, ByVal AddedMaleMortality As Integer, ByVal AddMaleCulled As Integer)
        Dim col_num As Short
        Dim row_num As Short
        col_num = 0
        row_num = 1

        With Me
            com_bird_inv.Add_Mortality(col_num) = AddedMaleMortality
            com_bird_inv.Add_Culled(col_num) = AddMaleCulled
            com_bird_inv.Add_Moved(col_num) = 0
            com_bird_inv.Initial_Chicks(col_num) = bird_inv.Initial_Chicks(col_num)
            com_bird_inv.Add_Mortality(row_num) = AddedFemaleMortality
            com_bird_inv.Add_Culled(row_num) = AddFemaleCulled
            com_bird_inv.Add_Moved(row_num) = 0
            com_bird_inv.Initial_Chicks(row_num) = bird_inv.Initial_Chicks(row_num)

        End With
    End Sub

    ''' <summary>
    ''' ReDim to 2 gives three entries (male, female, total). Mortality and culled are Short here,
    ''' so they cannot exceed 32767.
    ''' </summary>
    Public Structure BirdInventory_Struct

        Public Total_Mortality() As Short
        Public Total_Culled() As Short
        Public Total_Moved() As Integer
        Public Initial_Chicks() As Integer

        Public Sub Initialize()
            ReDim Total_Mortality(2)
            ReDim Total_Culled(2)
            ReDim Total_Moved(2)
            ReDim Initial_Chicks(2)
        End Sub
    End Structure

    ''' <summary>
    ''' Same three-entry layout as BirdInventory_Struct, but every group is Integer.
    ''' </summary>
    Public Structure BirdInventory_StructNew

        Public Total_Mortality() As Integer
        Public Total_Culled() As Integer
        Public Total_Moved() As Integer
        Public Initial_Chicks() As Integer

        Public Sub Initialize()
            ReDim Total_Mortality(2)
            ReDim Total_Culled(2)
            ReDim Total_Moved(2)
            ReDim Initial_Chicks(2)
        End Sub
    End Structure

    ''' <summary>
    ''' ReDim to 1 gives two entries, male and female, with no total slot; mortality and culled
    ''' additions are Short.
    ''' </summary>
    Public Structure ComBirdInv_Struct

        Public Add_Mortality() As Short
        Public Add_Culled() As Short
        Public Add_Moved() As Integer
        Public Initial_Chicks() As Integer

        Public Sub Initialize()
            ReDim Add_Mortality(1)
            ReDim Add_Culled(1)
            ReDim Add_Moved(1)
            ReDim Initial_Chicks(1)
        End Sub
    End Structure

    ''' <summary>
    ''' Two-entry addition layout like ComBirdInv_Struct, with every group as Integer.
    ''' </summary>
    Public Structure ComBirdInv_StructNew

        Public Add_Mortality() As Integer
        Public Add_Culled() As Integer
        Public Add_Moved() As Integer
        Public Initial_Chicks() As Integer

        Public Sub Initialize()
            ReDim Add_Mortality(1)
            ReDim Add_Culled(1)
            ReDim Add_Moved(1)
            ReDim Initial_Chicks(1)
        End Sub
    End Structure

End Class
