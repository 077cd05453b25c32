' Checks one edited cell of the feed plan grid against its row's rule, then either keeps the value
' or restores the one help_array holds. help_array holds each cell's last accepted value, so every
' exit leaves grid and help_array agreeing or reverts the cell. Row 0 is a time and row 7 is never
' checked. Rows 1 to 6, 8 and 9 must pass CheckMinus, be numeric and lie within the row's range.
Imports DalnoMex

Partial Public Class Sys_FeedPlan

    ''' <summary>
    ''' Rows of the layout with the start time (memory version 3): 0 StartTime, 1 MaxPortion, 2
    ''' MaxAugerTime, 3 NotEmptyTime, 4 to 6 StopDiff, 7 Optimize, 8 ValveCloseTime, 9 Feed_Tare.
    ''' The limits are those of ValueValidationVer1, one row down.
    ''' </summary>
    Private Sub ValueValidationVer2(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

        Dim min_val As Object = 0
        Dim max_val As Object = 0
        Dim value As Object = dg_table(row_num, col_num, -1)

        If row_num = 0 Then 'StartTime
            dg_table(row_num, col_num, -1) = Utilities.Check_Time(value, help_array(row_num, col_num))
            ' Check_Time returns either the new time or the old value, so help_array takes
            ' whichever the cell now shows.
            help_array(row_num, col_num) = dg_table(row_num, col_num, -1)
            Exit Sub
        End If
        If row_num = 7 Then 'Optimize
            Exit Sub
        End If

        ' A failed sign or numeric check reverts the cell silently, without the range message
        ' shown further down.
        If Not (Utilities.CheckMinus(value) = True) Or Not (IsNumeric(value) = True) Then
            dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
            Exit Sub
        End If

        Select Case row_num
            Case 1
                ' Weight limits go through WeightToView, so 0 to 9999 are compared in the units
                ' the grid shows.
                min_val = WeightToView(0, False)
                max_val = WeightToView(9999, False)
            Case 2
                min_val = 0
                max_val = 255
            Case 3
                min_val = 0
                max_val = 999
            Case 4, 5, 6
                min_val = WeightToView(0, False)
                max_val = WeightToView(8, False)
            Case 8
                min_val = 0
                max_val = 99
            Case 9
                min_val = 0
                max_val = 65535
            ' Rows outside the listed cases leave the cell as typed and do not update help_array.
            Case Else
                Exit Sub
        End Select
        ' Out of range shows the limits, for example 0 and 255 on row 2, then restores the old
        ' value.
        If (Utilities.CheckMinMaxValue(value, min_val, max_val) = False) Then
            Utilities.ShowMinMaxMsg(CType(Language("PP_Message5"), String), min_val, max_val)
            dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
        Else
            help_array(row_num, col_num) = value
        End If
    End Sub

End Class
