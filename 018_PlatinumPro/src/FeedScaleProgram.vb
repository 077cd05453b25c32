''' <summary>
''' Edits a 20-row feed schedule plus a bird count as a seven-column grid and moves them to and from
''' the controller buffer conv_buf. CopyData walks conv_buf in a fixed field order in whichever
''' direction the caller gives. ConvertDataFromStructureToDataTable fills the grid from the rows and
''' adds two derived values. UpdateStruct writes the editable columns back. ValueValidation checks
''' each edited cell against help_array, which holds the last accepted values: it restores the old
''' value when a check fails and keeps a row's four percentages summing to 100.
''' </summary>
Public Class FeedScaleProgram
    Inherits cPlatinumProTable

#Region "FeedScaleStruct"
    ''' <summary>
    ''' One schedule row. Field order here is the conv_buf order, not the grid order, where
    ''' FeedPerBird comes second.
    ''' </summary>
    Structure FeedScaleProgram_Struct
        Dim Day As Integer
        Dim Percent1 As Single
        Dim Percent2 As Single
        Dim Percent3 As Single
        Dim Percent4 As Single
        Dim FeedPerBird As Single
    End Structure
#End Region

    ''' <summary>
    ''' Row count, used for the struct array, the grid row total and every row loop.
    ''' </summary>
    Const ARRAY_SIZE As Int16 = 20

    ''' <summary>
    ''' Total that the four percentage columns of a row must add up to.
    ''' </summary>
    Const PERCENT As Int16 = 100

    ''' <summary>
    ''' Where CopyDataVer1 starts in conv_buf: index 1, as FeedScaleProgram_Mem23 starts.
    ''' </summary>
    Const INT_SIZE As Integer = 1
    Dim FeedScaleStruct(ARRAY_SIZE - 1) As FeedScaleProgram_Struct

    ''' <summary>
    ''' Bird count. It multiplies FeedPerBird for column 6, travels in conv_buf ahead of the rows
    ''' and is never read back from the grid.
    ''' </summary>
    Public TotalBirds As Integer

    Public Sub New()
        MyBase.new()

        Me.m_intTableCommandID = 194 ' for Command that sent to the MCU 
        _ShowColumnsHeader = True
        enable_send_to = True
        FeedScaleStruct.Initialize()
    End Sub

    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
    End Sub

    Public Overrides Sub CopyData(data_direction As DalnoMex.DataDirection)
        CopyDataVer1(data_direction)
    End Sub

    ''' <summary>
    ''' The same call sequence serves both directions, so reordering or inserting a call shifts
    ''' every later field in conv_buf and breaks reading what was written. Every call is handed the
    ''' same num_bytes_to_copy, starting at INT_SIZE.
    ''' </summary>
    Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)
        Dim zero As Integer = 0
        Dim num_bytes_to_copy As Integer = INT_SIZE

        DalnoMex.Utilities.ElementConverterA(conv_buf, TotalBirds, data_direction, num_bytes_to_copy)

        For i = 0 To ARRAY_SIZE - 1
            DalnoMex.Utilities.ElementConverterA(conv_buf, FeedScaleStruct(i).Day, data_direction, num_bytes_to_copy)
            DalnoMex.Utilities.ElementConverterA(conv_buf, FeedScaleStruct(i).Percent1, data_direction, num_bytes_to_copy)
            DalnoMex.Utilities.ElementConverterA(conv_buf, FeedScaleStruct(i).Percent2, data_direction, num_bytes_to_copy)
            DalnoMex.Utilities.ElementConverterA(conv_buf, FeedScaleStruct(i).Percent3, data_direction, num_bytes_to_copy)
            DalnoMex.Utilities.ElementConverterA(conv_buf, FeedScaleStruct(i).Percent4, data_direction, num_bytes_to_copy)
            DalnoMex.Utilities.ElementConverterA(conv_buf, FeedScaleStruct(i).FeedPerBird, data_direction, num_bytes_to_copy)
        Next
    End Sub

    ''' <summary>
    ''' Columns map as 0 day, 1 feed per bird, 2 to 5 the four percentages, 6 total feed. The
    ''' alignment loop depends on m_intTableTotalColumns, which SetRowsAndColsNum sets.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        dg_display.TheDataGrid.Columns(0).HeaderText = Language("PP_FeedScaleProgram0")
        dg_display.TheDataGrid.Columns(1).HeaderText = Language("PP_FeedScaleProgram1")
        dg_display.TheDataGrid.Columns(2).HeaderText = Language("PP_FeedScaleProgram2")
        dg_display.TheDataGrid.Columns(3).HeaderText = Language("PP_FeedScaleProgram3")
        dg_display.TheDataGrid.Columns(4).HeaderText = Language("PP_FeedScaleProgram4")
        dg_display.TheDataGrid.Columns(5).HeaderText = Language("PP_FeedScaleProgram5")
        dg_display.TheDataGrid.Columns(6).HeaderText = Language("PP_FeedScaleProgram6")

        For i = 0 To m_intTableTotalColumns - 1
            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
        Next

        ' These two columns are computed rather than typed. Column 2 is the remainder to 100 set
        ' in ValueValidation, and column 6 is TotalBirds times feed per bird.
        dg_display.TheDataGrid.Columns(2).ReadOnly = True
        dg_display.TheDataGrid.Columns(6).ReadOnly = True


        dg_display.ColumnFormat(0) = "{0:0}"
        ' Three decimals match the 0 to 9.999 range that ValueValidation allows for feed per bird.
        dg_display.ColumnFormat(1) = "{0:0.000}"
        dg_display.ColumnFormat(2) = "{0:0}"
        dg_display.ColumnFormat(3) = "{0:0}"
        dg_display.ColumnFormat(4) = "{0:0}"
        dg_display.ColumnFormat(5) = "{0:0}"
        dg_display.ColumnFormat(6) = "{0:0}"

        Return True
    End Function

    ''' <summary>
    ''' These counts must match the column indices used in PrepareGridForDisplay, the conversion
    ''' methods and ValueValidation.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        Me.m_intTableTotalRows = ARRAY_SIZE
        Me.m_intTableTotalColumns = 7
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        ConvertDataFromStructureToDataTableVer1(dg_table)
    End Sub

    Sub ConvertDataFromStructureToDataTableVer1(ByRef dg_table As DalnoMex.datagridTable)
        For i = 0 To ARRAY_SIZE - 1
            dg_table.AddData(FeedScaleStruct(i).Day, i, 0)
            ' Feed per bird is shown through WeightToView, and UpdateStructVer1 reverses it with
            ' WeightToTransmit.
            dg_table.AddData(WeightToView(FeedScaleStruct(i).FeedPerBird, False), i, 1)
            dg_table.AddData(FeedScaleStruct(i).Percent1, i, 2)
            dg_table.AddData(FeedScaleStruct(i).Percent2, i, 3)
            dg_table.AddData(FeedScaleStruct(i).Percent3, i, 4)
            dg_table.AddData(FeedScaleStruct(i).Percent4, i, 5)
            ' Derived on every fill, for example 1000 birds times 0.150 gives 150 before the
            ' WeightToView conversion.
            dg_table.AddData(WeightToView(TotalBirds * FeedScaleStruct(i).FeedPerBird, False), i, 6)
        Next

        ' Runs after the fill so that help_array, which ValueValidation restores rejected entries
        ' from, reflects the values just loaded.
        UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        UpdateStructVer1(dg_table, dg_display)
    End Sub

    ''' <summary>
    ''' Reads columns 0 to 5 back by position into the matching fields. Column 6 is dropped because
    ''' it is derived, and AbortTransmit is never set here.
    ''' </summary>
    Sub UpdateStructVer1(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        For i = 0 To ARRAY_SIZE - 1
            FeedScaleStruct(i).Day = dg_table.Data(i, 0)
            FeedScaleStruct(i).FeedPerBird = WeightToTransmit(dg_table.Data(i, 1))
            FeedScaleStruct(i).Percent1 = dg_table.Data(i, 2)
            FeedScaleStruct(i).Percent2 = dg_table.Data(i, 3)
            FeedScaleStruct(i).Percent3 = dg_table.Data(i, 4)
            FeedScaleStruct(i).Percent4 = dg_table.Data(i, 5)
        Next
    End Sub


    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Dim min As Object = 0, max As Object = 0, Value As Object
        Dim Res As Integer = 0, SumResult As Integer = 0

        Value = dg_table.Data(row_num, col_num)

        ' An emptied cell gets its last accepted value back instead of being validated.
        If Value.ToString = "" Then
            dg_table.Data(row_num, col_num) = help_array(row_num, col_num)

            Exit Sub
        End If

        Select Case Table_Version
            Case 1 ' Old 
                If Not DalnoMex.Utilities.CheckMinus(Value) Or Not IsNumeric(Value) Then
                    dg_table.Data(row_num, col_num) = help_array(row_num, col_num)
                    Exit Sub
                End If

            ' Newer table versions skip this check for a numeric day, because their day range
            ' allows negative values.
            Case Else
                ' In versions other than 1, a numeric value in the day column skips CheckMinus, so
                ' negative days reach the version-specific range check below. Any other column, or
                ' a non-numeric day, must pass both tests.
                If col_num <> 0 Or Not IsNumeric(Value) Then
                    If Not DalnoMex.Utilities.CheckMinus(Value) Or Not IsNumeric(Value) Then
                        dg_table.Data(row_num, col_num) = help_array(row_num, col_num)
                        Exit Sub
                    End If
                End If

        End Select

        Select Case col_num
            ' The lowest allowed day depends on Table_Version, while the highest is 999 in every
            ' version.
            Case 0
                Select Case Table_Version
                    Case 1 ' Old 
                        min = 0
                    Case 65 ' 4.00
                        min = -2
                    Case Else ' 4.06 and higher
                        min = -7
                End Select
                max = 999
                ' A previous day of 0 marks an unused row. A valid first day seeds it as 100/0/0/0
                ' so its percentages already total PERCENT, and help_array is updated to match.
                If help_array(row_num, col_num) = 0 Then

                    If Not DalnoMex.Utilities.CheckMinMaxValue(Value, min, max) Then
                        DalnoMex.Utilities.ShowMinMaxMsg(Language("PB_Message5"), min, max)
                        dg_table.Data(row_num, col_num) = Val(help_array(row_num, col_num))
                        Exit Sub
                    Else
                        dg_table.Data(row_num, col_num + 2) = PERCENT
                        help_array(row_num, col_num + 2) = Val(dg_table.Data(row_num, col_num + 2))

                        For i = 3 To 5 Step 1
                            dg_table.Data(row_num, col_num + i) = 0
                            help_array(row_num, col_num + i) = Val(dg_table.Data(row_num, col_num + i))
                        Next
                    End If
                Else
                    ' Setting an existing row's day to 0 clears all four percentages. The new day
                    ' itself is range-checked only by the final check at the end.
                    If Value = 0 Then
                        For i = 2 To 5 Step 1
                            dg_table.Data(row_num, col_num + i) = 0
                            help_array(row_num, col_num + i) = Val(dg_table.Data(row_num, col_num + i))
                        Next
                    End If
                End If

            Case 1

                min = 0
                max = 9.999
                If Not DalnoMex.Utilities.CheckMinMaxValue(Value, min, max) Then
                    DalnoMex.Utilities.ShowMinMaxMsg(Language("PB_Message5"), min, max)
                    dg_table.Data(row_num, col_num) = Val(help_array(row_num, col_num))
                    Exit Sub
                Else
                    ' Value becomes a three-decimal string, so column 6 and help_array get the
                    ' rounded figure. For example, 0.1234 becomes "0.123", and with 500 birds
                    ' column 6 becomes 61.5.
                    Value = String.Format("{0:0.000}", Val(Value))
                    dg_table.Data(row_num, 6) = Value * TotalBirds
                    help_array(row_num, 6) = Val(dg_table.Data(row_num, 6))
                End If


            Case 3
                ' Column 3 may use only what columns 4 and 5 leave, and column 2 absorbs the rest.
                ' For example, with 20 and 10 in those columns, max is 70, and entering 30 sets
                ' column 2 to 100 - 30 - 30 = 40.
                Res = 100 - Val(dg_table.Data(row_num, 4)) - Val(dg_table.Data(row_num, 5))
                SumResult = Val(dg_table.Data(row_num, 4)) + Val(dg_table.Data(row_num, 5))
                min = 0
                max = Res
                If Not DalnoMex.Utilities.CheckMinMaxValue(Value, min, max) Then
                    DalnoMex.Utilities.ShowMinMaxMsg(Language("PB_Message5"), min, max)
                    dg_table.Data(row_num, col_num) = Val(help_array(row_num, col_num))
                    Exit Sub
                Else
                    dg_table.Data(row_num, 2) = PERCENT - Value - SumResult
                    help_array(row_num, 2) = Val(dg_table.Data(row_num, 2))
                End If

            Case 4
                ' Same rule for column 4, bounded by columns 3 and 5.
                Res = 100 - Val(dg_table.Data(row_num, 3)) - Val(dg_table.Data(row_num, 5))
                SumResult = Val(dg_table.Data(row_num, 3)) + Val(dg_table.Data(row_num, 5))
                min = 0
                max = Res
                If Not DalnoMex.Utilities.CheckMinMaxValue(Value, min, max) Then
                    DalnoMex.Utilities.ShowMinMaxMsg(Language("PB_Message5"), min, max)
                    dg_table.Data(row_num, col_num) = Val(help_array(row_num, col_num))
                    Exit Sub
                Else
                    dg_table.Data(row_num, 2) = PERCENT - Value - SumResult
                    help_array(row_num, 2) = Val(dg_table.Data(row_num, 2))
                End If

            Case 5
                ' Same rule for column 5, bounded by columns 3 and 4.
                Res = 100 - Val(dg_table.Data(row_num, 3)) - Val(dg_table.Data(row_num, 4))
                SumResult = Val(dg_table.Data(row_num, 3)) + Val(dg_table.Data(row_num, 4))
                min = 0
                max = Res
                If Not DalnoMex.Utilities.CheckMinMaxValue(Value, min, max) Then
                    DalnoMex.Utilities.ShowMinMaxMsg(Language("PB_Message5"), min, max)
                    dg_table.Data(row_num, col_num) = Val(help_array(row_num, col_num))
                    Exit Sub
                Else
                    dg_table.Data(row_num, 2) = PERCENT - Value - SumResult
                    help_array(row_num, 2) = Val(dg_table.Data(row_num, 2))
                End If

        End Select

        ' Common final check. Passing stores Value in help_array as the new last accepted value,
        ' and failing restores the old one.
        If Not DalnoMex.Utilities.CheckMinMaxValue(Value, min, max) Then
            DalnoMex.Utilities.ShowMinMaxMsg(Language("PB_Message5"), min, max)
            dg_table.Data(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        Else
            help_array(row_num, col_num) = Value
        End If


    End Sub

End Class
