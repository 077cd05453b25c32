' Holds a feed-scale program of 20 rows (day, feed per bird and four percentages) plus one record
' of total birds, target daily feed and four target auger percentages, and moves them between a
' byte buffer, an editable grid and a one-row summary grid. CopyData moves the record and then the
' 20 rows through conv_buf, ConvertDataFromStructureToDataTable fills the grid, and UpdateStruct
' reads edited cells back. ValueValidation checks each edited cell against help_array, which
' supplies the value restored when input is rejected, and keeps column 2 as the remainder so the
' four percentages total 100. When the memory version is 23 or more, the summary grid shows the
' target values under the matching columns.
Imports DalnoMex.DataGridViewEnums
Imports DalnoMex
Imports ControllerConfiguration.WorkingWithGridEvents
Imports ControllerConfiguration.UserControlHostingForm

''' <summary>
''' new in version 1.23
''' </summary>
''' <remarks></remarks>
Public Class FeedScaleProgram_Mem23
    Inherits cPlatinumProTable

#Region " --- Constants --- "
    ''' <summary>
    ''' Number of program rows, which matches the literal 19 and 20 used in the loops and in
    ''' SetRowsAndColsNum.
    ''' </summary>
    Private Const ARRAY_SIZE As Short = 20
    ''' <summary>
    ''' Total shared by the four percent columns; ValueValidation writes whatever is left over into
    ''' column 2.
    ''' </summary>
    Private Const PERCENT As Short = 100
#End Region

#Region " --- Structures definitions --- "
    ''' <summary>
    ''' One program row. The field order here does not set the buffer order: CopyDataVer4 moves Day,
    ''' Percent1 to Percent4 and then FeedPerBird, while the grid shows Day, FeedPerBird and then
    ''' the percentages.
    ''' </summary>
    Structure FeedScaleProgram_Struct
        Dim Day As Integer
        Dim Percent1 As Single
        Dim Percent2 As Single
        Dim Percent3 As Single
        Dim Percent4 As Single
        Dim FeedPerBird As Single
    End Structure

    ''' <summary>
    ''' Moved once, before the 20 rows. TotalBirdNew multiplies each row's feed per bird to give
    ''' column 6, and the target fields feed the summary grid.
    ''' </summary>
    Structure FeedScaleProgram_Struct_MEM23
        Dim TotalBirdNew As Integer
        Dim TargetDailyFeed As Single
        Dim TargetPercentAuger1 As Short
        Dim TargetPercentAuger2 As Short
        Dim TargetPercentAuger3 As Short
        Dim TargetPercentAuger4 As Short
    End Structure
#End Region

#Region " --- Fields --- "
    ''' <summary>
    ''' Fixed at 20 entries, indexed 0 to 19 by grid row.
    ''' </summary>
    Private FeedScaleStruct() As FeedScaleProgram_Struct = New FeedScaleProgram_Struct(ARRAY_SIZE - 1) {}
    Private FeedScaleStruct_MEM23 As FeedScaleProgram_Struct_MEM23
    Public TotalBirds As Integer
#End Region

#Region " --- Constructor --- "
    Public Sub New()
        m_intTableCommandID = 194
        _ShowColumnsHeader = True
        enable_send_to = True
        FeedScaleStruct.Initialize()

        ' Starts empty because InitializeTable adds the seven columns and single row, so
        ' DownGridProperties and UpdateDownGrid's Rows(0) depend on InitializeTable having run
        ' first.
        m_objDtForDownGrid = New DataTable
    End Sub
#End Region

#Region " --- Properties --- "
    ''' <summary>
    ''' Builds new properties on each read, sized from the current table (7 columns by 1 row after
    ''' InitializeTable), and marks the summary as read-only.
    ''' </summary>
    Public Overrides ReadOnly Property DownGridProperties As DalnoMex.GridProperties
        Get
            Dim gridProps As New GridProperties
            gridProps.TotalColumns = m_objDtForDownGrid.Columns.Count
            gridProps.TotalRows = m_objDtForDownGrid.Rows.Count
            gridProps.Data = m_objDtForDownGrid
            gridProps.IsReadOnly = True
            gridProps.Data = m_objDtForDownGrid

            Return gridProps
        End Get
    End Property

#End Region

#Region " --- Sub InitializeTable --- "
    ''' <summary>
    ''' The base class initializes first, then the summary grid is switched on and given seven
    ''' columns to line up with the main grid's seven.
    ''' </summary>
    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        m_boolShowDownGrid = True

        For i = 0 To 6
            m_objDtForDownGrid.Columns.Add()
        Next
        ' A single row, which is the only row UpdateDownGrid writes.
        m_objDtForDownGrid.Rows.Add()

    End Sub


    ''' <summary>
    ''' Registers for Grid OnPaint Event
    ''' </summary>
    ''' <param name="TableGridEventListObject"></param>
    ''' <remarks></remarks>
    Public Overrides Sub RegisterForGridEvents(ByRef TableGridEventListObject As System.Collections.Generic.List(Of DalnoMex.TableGridEventsHandlerDefinition))
        ' Adds an OnPaint definition only from memory version 23 onward, the same threshold that
        ' PrepareGridForDisplay uses for filling the summary grid.
        If m_intMemoryVersion >= 23 Then
            Dim NewEventHandlerDef As New TableGridEventsHandlerDefinition
            With NewEventHandlerDef
                .GridEvent = DataGridViewEvents.OnPaint
                .EventHandler = Nothing
                .PerformActionInUpperLevel = False
                .ActionToPerform = Nothing
            End With

            TableGridEventListObject.Add(NewEventHandlerDef)
        End If

    End Sub
#End Region

#Region " --- CopyData --- "
    ''' <summary>
    ''' Every direction and every version goes through the same Ver4 layout.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        CopyDataVer4(data_direction)
    End Sub

    Sub CopyDataVer4(ByVal data_direction As DataDirection)
        Dim index As Integer
        Dim len As Integer = 0

        ' len starts at 1 and is passed to every converter call. Reading and writing make the same
        ' calls in the same order, so both directions share one layout: six record fields followed
        ' by 20 rows of six fields.
        len = 1
        Utilities.ElementConverterA(Me.conv_buf, FeedScaleStruct_MEM23.TotalBirdNew, data_direction, len)
        Utilities.ElementConverterA(Me.conv_buf, FeedScaleStruct_MEM23.TargetDailyFeed, data_direction, len)
        Utilities.ElementConverterA(Me.conv_buf, FeedScaleStruct_MEM23.TargetPercentAuger1, data_direction, len)
        Utilities.ElementConverterA(Me.conv_buf, FeedScaleStruct_MEM23.TargetPercentAuger2, data_direction, len)
        Utilities.ElementConverterA(Me.conv_buf, FeedScaleStruct_MEM23.TargetPercentAuger3, data_direction, len)
        Utilities.ElementConverterA(Me.conv_buf, FeedScaleStruct_MEM23.TargetPercentAuger4, data_direction, len)

        ' Each row contributes Day, four percentages and FeedPerBird, and any change to this order
        ' changes the layout for both directions.
        For index = 0 To 19
            Utilities.ElementConverterA(Me.conv_buf, FeedScaleStruct(index).Day, data_direction, len)
            Utilities.ElementConverterA(Me.conv_buf, FeedScaleStruct(index).Percent1, data_direction, len)
            Utilities.ElementConverterA(Me.conv_buf, FeedScaleStruct(index).Percent2, data_direction, len)
            Utilities.ElementConverterA(Me.conv_buf, FeedScaleStruct(index).Percent3, data_direction, len)
            Utilities.ElementConverterA(Me.conv_buf, FeedScaleStruct(index).Percent4, data_direction, len)
            Utilities.ElementConverterA(Me.conv_buf, FeedScaleStruct(index).FeedPerBird, data_direction, len)
        Next
    End Sub
#End Region

#Region " --- Prepare Grid (DisplayData())--- "
    ''' <summary>
    ''' Implements a way to DisplayData
    ''' </summary>
    ''' <param name="dg_display"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        ' Header text comes from language keys. Per ConvertDataFromStructureToDataTableVer4 the
        ' columns hold day, feed per bird, percentages 1 to 4, and total feed.
        dg_display.TheDataGrid.Columns(0).HeaderText = Language.Item("PP_FeedScaleProgram0")
        dg_display.TheDataGrid.Columns(1).HeaderText = Language.Item("PP_FeedScaleProgram1")
        dg_display.TheDataGrid.Columns(2).HeaderText = Language.Item("PP_FeedScaleProgram2")
        dg_display.TheDataGrid.Columns(3).HeaderText = Language.Item("PP_FeedScaleProgram3")
        dg_display.TheDataGrid.Columns(4).HeaderText = Language.Item("PP_FeedScaleProgram4")
        dg_display.TheDataGrid.Columns(5).HeaderText = Language.Item("PP_FeedScaleProgram5")
        dg_display.TheDataGrid.Columns(6).HeaderText = Language.Item("PP_FeedScaleProgram6")

        ' m_intTableTotalColumns is 7, set by SetRowsAndColsNum.
        For index = 0 To m_intTableTotalColumns - 1
            dg_display.ColumnAlignment(index) = DataGridViewContentAlignment.MiddleCenter
        Next

        ' Column 2 is derived by ValueValidation as the percentage remainder and column 6 is feed
        ' per bird times total birds, so neither is typed into directly.
        dg_display.TheDataGrid.Columns(2).ReadOnly = True
        dg_display.TheDataGrid.Columns(6).ReadOnly = True
        dg_display.ColumnFormat(0) = "{0:0}"
        ' Feed per bird shows three decimals, which matches the 9.999 upper limit and the rounding
        ' in ValueValidation; all other columns show whole numbers.
        dg_display.ColumnFormat(1) = "{0:0.000}"
        dg_display.ColumnFormat(2) = "{0:0}"
        dg_display.ColumnFormat(3) = "{0:0}"
        dg_display.ColumnFormat(4) = "{0:0}"
        dg_display.ColumnFormat(5) = "{0:0}"
        dg_display.ColumnFormat(6) = "{0:0}"

        ' Refreshes the summary row from the record, passing False.
        If m_intMemoryVersion >= 23 Then
            UpdateDownGrid(False)
        End If

        Return True
    End Function 'PrepareGridForDisplay 
#End Region

#Region " --- SetRowsAndColsNum --- "
    ''' <summary>
    ''' Implements a way to set the size of the table
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub SetRowsAndColsNum()
        ' 20 program rows by 7 columns, which matches the loops and the seven headers.
        m_intTableTotalRows = 20
        m_intTableTotalColumns = 7
    End Sub 'SetRowsAndColsNum 
#End Region

#Region " --- ConvertDataFromStructureToDataTable --- "
    ''' <summary>
    ''' Implements a way to convert the table from structure to datatable
    ''' </summary>
    ''' <param name="dg_table"></param>
    ''' <remarks></remarks>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        ConvertDataFromStructureToDataTableVer4(dg_table)
    End Sub

    Sub ConvertDataFromStructureToDataTableVer4(ByRef dg_table As DalnoMex.datagridTable)

        ' Fills every cell from the structures. Column 6 is TotalBirdNew times FeedPerBird before
        ' WeightToView, so 1000 birds at 0.125 passes 125.
        For i = 0 To 19
            dg_table.AddData(FeedScaleStruct(i).Day, i, 0)
            dg_table.AddData(WeightToView(FeedScaleStruct(i).FeedPerBird), i, 1)
            dg_table.AddData(FeedScaleStruct(i).Percent1, i, 2)
            dg_table.AddData(FeedScaleStruct(i).Percent2, i, 3)
            dg_table.AddData(FeedScaleStruct(i).Percent3, i, 4)
            dg_table.AddData(FeedScaleStruct(i).Percent4, i, 5)
            dg_table.AddData(WeightToView(FeedScaleStruct_MEM23.TotalBirdNew * FeedScaleStruct(i).FeedPerBird), i, 6)
        Next
        ' Runs after every cell is filled; ValueValidation then uses help_array as the value to
        ' restore for each cell.
        UpdateHelpArray(dg_table)
    End Sub
#End Region

#Region " --- UpdateStruct --- "
    ''' <summary>
    ''' Implements a way to update the structure
    ''' </summary>
    ''' <param name="dg_table"></param>
    ''' <remarks></remarks>
    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        UpdateStructVer4(dg_table, dg_display)
    End Sub

    ''' <summary>
    ''' Only columns 0 to 5 are read back. Column 6 and the record fields are not taken from the
    ''' grid, so they change only through CopyData.
    ''' </summary>
    Sub UpdateStructVer4(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        For i = 0 To 19
            FeedScaleStruct(i).Day = dg_table(i, 0, -1)
            ' The grid value goes through WeightToTransmit, the counterpart of the WeightToView
            ' call used when column 1 is filled.
            FeedScaleStruct(i).FeedPerBird = WeightToTransmit(dg_table(i, 1, -1))
            FeedScaleStruct(i).Percent1 = dg_table(i, 2, -1)
            FeedScaleStruct(i).Percent2 = dg_table(i, 3, -1)
            FeedScaleStruct(i).Percent3 = dg_table(i, 4, -1)
            FeedScaleStruct(i).Percent4 = dg_table(i, 5, -1)
        Next
    End Sub
#End Region

#Region " --- MyValueValidation --- "
    ''' <summary>
    ''' Implements a way to validate each cell in the table
    ''' </summary>
    ''' <param name="col_num"></param>
    ''' <param name="row_num"></param>
    ''' <param name="dg_table"></param>
    ''' <remarks></remarks>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)

        ' Both bounds start at 0. Columns with no case below (2 and 6) therefore reach the final
        ' range check with 0 to 0, so only 0 passes there.
        Dim min_value As Object = 0
        Dim max_value As Object = 0
        Dim cell_value As Object
        Dim after_calc As Integer = 0
        Dim before_calc As Integer = 0

        cell_value = dg_table(row_num, col_num, -1)

        '/ If the string is empty, then restore old Value do-not validate
        If cell_value.ToString = "" Then
            dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
            Exit Sub
        End If

        '/ In older version - 1 no plus sign is received in the cells
        '/ So, we should treat it.
        Select Case Table_Version
            ' Under table version 1, every column must pass Utilities.CheckMinus and be numeric,
            ' and a failure restores the value from help_array.
            Case 1
                '/ Check for minus value via ascii code
                If Utilities.CheckMinus(cell_value) = False Or Not (IsNumeric(cell_value)) Then
                    dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
                    Exit Sub
                End If

            Case Else
                ' Column 0 skips CheckMinus and needs only to be numeric, which lets the day
                ' column take values down to -7.
                If col_num <> 0 Then
                    '/ Check for minus value via ascii code
                    If Utilities.CheckMinus(cell_value) = False Or Not (IsNumeric(cell_value)) Then
                        dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
                        Exit Sub
                    End If
                ElseIf Not (IsNumeric(cell_value)) Then
                    dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
                    Exit Sub
                End If
        End Select

        Select Case col_num
            Case 0 ' Column days number
                min_value = -7
                max_value = 999
                ' A previous day of 0 marks an unused row, so a valid new day seeds it. Entering
                ' 14 sets columns 2 to 5 to 100, 0, 0, 0 and records them in help_array.
                If help_array(row_num, col_num) = 0 Then

                    If Utilities.CheckMinMaxValue(cell_value, min_value, max_value) Then
                        dg_table(row_num, col_num + 2, -1) = PERCENT
                        help_array(row_num, col_num + 2) = Val(dg_table(row_num, col_num + 2, -1))
                        For i = 3 To 5
                            dg_table(row_num, col_num + i, -1) = 0
                            help_array(row_num, col_num + i) = Val(dg_table(row_num, col_num + i, -1))
                        Next
                    Else
                        Utilities.ShowMinMaxMsg(Language.Item("PB_Message5"), min_value, max_value)
                        dg_table(row_num, col_num, -1) = Val(help_array(row_num, col_num))
                        Exit Sub
                    End If
                Else
                    ' Setting an existing row's day to 0 clears all four percentages. This branch
                    ' has no range check of its own, so the final check below is the only one.
                    If cell_value = 0 Then
                        For i = 2 To 5
                            dg_table(row_num, col_num + i, -1) = 0
                            help_array(row_num, col_num + i) = Val(dg_table(row_num, col_num + i, -1))

                        Next
                    End If
                End If

            ' Feed per bird must be within 0 to 9.999. Column 6 is then recomputed from the
            ' rounded text, so 0.1234 becomes "0.123", and with 500 birds column 6 gets 61.5.
            Case 1 ' Column feed/Bird
                min_value = 0
                max_value = 9.999
                If Utilities.CheckMinMaxValue(cell_value, min_value, max_value) Then
                    ' The rounded text is also what the final check stores in help_array for this
                    ' cell.
                    cell_value = String.Format("{0:0.000}", Val(cell_value))
                    dg_table(row_num, 6, -1) = cell_value * FeedScaleStruct_MEM23.TotalBirdNew
                    help_array(row_num, 6) = Val(dg_table(row_num, 6, -1))
                Else
                    Utilities.ShowMinMaxMsg(Language.Item("PB_Message5"), min_value, max_value)
                    dg_table(row_num, col_num, -1) = Val(help_array(row_num, col_num))
                    Exit Sub
                End If
            ' Columns 3 to 5 follow one pattern: the upper limit is 100 minus the other two of
            ' those columns, and column 2 takes the rest. With 20 in column 4, 10 in column 5 and
            ' 30 entered here, the limit is 70 and column 2 becomes 40.
            Case 3
                after_calc = PERCENT - Val(dg_table(row_num, 4, -1)) - Val(dg_table(row_num, 5, -1))
                before_calc = Val(dg_table(row_num, 4, -1)) + Val(dg_table(row_num, 5, -1))
                min_value = 0
                max_value = after_calc
                If Utilities.CheckMinMaxValue(cell_value, min_value, max_value) Then
                    dg_table(row_num, 2, -1) = PERCENT - cell_value - before_calc
                    help_array(row_num, 2) = Val(dg_table(row_num, 2, -1))
                Else
                    Utilities.ShowMinMaxMsg(Language.Item("PB_Message5"), min_value, max_value)
                    dg_table(row_num, col_num, -1) = Val(help_array(row_num, col_num))
                    Exit Sub
                End If
            ' Same rule with columns 3 and 5 as the other two; column 2 again becomes 100 minus
            ' all three.
            Case 4
                after_calc = PERCENT - Val(dg_table(row_num, 3, -1)) - Val(dg_table(row_num, 5, -1))
                before_calc = Val(dg_table(row_num, 3, -1)) + Val(dg_table(row_num, 5, -1))
                min_value = 0
                max_value = after_calc
                If Utilities.CheckMinMaxValue(cell_value, min_value, max_value) Then
                    dg_table(row_num, 2, -1) = PERCENT - cell_value - before_calc
                    help_array(row_num, 2) = Val(dg_table(row_num, 2, -1))
                Else
                    Utilities.ShowMinMaxMsg(Language.Item("PB_Message5"), min_value, max_value)
                    dg_table(row_num, col_num, -1) = Val(help_array(row_num, col_num))
                    Exit Sub
                End If
            ' Same rule with columns 3 and 4 as the other two.
            Case 5
                after_calc = PERCENT - Val(dg_table(row_num, 3, -1)) - Val(dg_table(row_num, 4, -1))
                before_calc = Val(dg_table(row_num, 3, -1)) + Val(dg_table(row_num, 4, -1))
                min_value = 0
                max_value = after_calc
                If Utilities.CheckMinMaxValue(cell_value, min_value, max_value) Then
                    dg_table(row_num, 2, -1) = PERCENT - cell_value - before_calc
                    help_array(row_num, 2) = Val(dg_table(row_num, 2, -1))
                Else
                    Utilities.ShowMinMaxMsg(Language.Item("PB_Message5"), min_value, max_value)
                    dg_table(row_num, col_num, -1) = Val(help_array(row_num, col_num))
                    Exit Sub
                End If
        End Select

        ' Every path that did not exit early ends here, repeating the range of its column. An
        ' accepted value becomes the new entry in help_array, and a rejected one shows the limits
        ' and puts back the previous value.
        If Utilities.CheckMinMaxValue(cell_value, min_value, max_value) Then
            help_array(row_num, col_num) = cell_value
        Else
            Utilities.ShowMinMaxMsg(Language.Item("PB_Message5"), min_value, max_value)
            dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
        End If

    End Sub
#End Region

#Region " --- UpdateDownGrid --- "
    ''' <summary>
    ''' Writes the record into the single summary row: columns 0 and 1 are blank, and the four
    ''' target auger percentages sit under percentage columns 2 to 5.
    ''' </summary>
    Overridable Sub UpdateDownGrid(Optional ByVal UpdateGrid As Boolean = True)
        m_objDtForDownGrid.Rows(0).Item(0) = ""
        m_objDtForDownGrid.Rows(0).Item(1) = ""
        m_objDtForDownGrid.Rows(0).Item(2) = FeedScaleStruct_MEM23.TargetPercentAuger1
        m_objDtForDownGrid.Rows(0).Item(3) = FeedScaleStruct_MEM23.TargetPercentAuger2
        m_objDtForDownGrid.Rows(0).Item(4) = FeedScaleStruct_MEM23.TargetPercentAuger3
        m_objDtForDownGrid.Rows(0).Item(5) = FeedScaleStruct_MEM23.TargetPercentAuger4
        ' Fix truncates toward zero after the weight conversion, so 123.9 is shown as 123.
        m_objDtForDownGrid.Rows(0).Item(6) = Fix(WeightToViewNoFormat(FeedScaleStruct_MEM23.TargetDailyFeed))

        Try
        Catch ex As Exception

        End Try
    End Sub
#End Region

End Class
