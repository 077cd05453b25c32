Imports DalnoMex
Imports SolnoLio

''' <summary>
''' The value checks of the tables whose ValueValidation calls a ValueValidationVerN that no file
''' held. Each follows the rule of the tables beside it: an empty, non-numeric or trailing-minus
''' entry quietly gets the last accepted value (help_array) back, a number outside the row's or
''' column's range shows PPE_Message3 with the limits and gets it back too, and an accepted value
''' becomes the new fallback. Times are checked with Check_Time; combo, check box and header cells
''' take what they are given.
''' </summary>
Friend Module TableValueChecks

    Friend Sub CheckNumberCell(ByRef dg_table As datagridTable, ByVal help_array(,) As Object, ByVal Language As LanguageCollection,
                               ByVal row_num As Integer, ByVal col_num As Integer, ByVal min_val As Object, ByVal max_val As Object)
        Dim tmp_val As Object = dg_table(row_num, col_num)

        If tmp_val Is Nothing OrElse tmp_val.ToString = "" OrElse Not CheckMinus(tmp_val) OrElse Not IsNumeric(tmp_val) Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        If Not CheckMinMaxValue(tmp_val, min_val, max_val) Then
            ShowMinMaxMsg(CStr(Language("PPE_Message3")), min_val, max_val)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            help_array(row_num, col_num) = tmp_val
        End If
    End Sub

    Friend Sub CheckTimeCell(ByRef dg_table As datagridTable, ByVal help_array(,) As Object, ByVal row_num As Integer, ByVal col_num As Integer)
        Dim tmp_val As Object = dg_table(row_num, col_num)
        Dim old_val As Object = help_array(row_num, col_num)

        tmp_val = Check_Time(tmp_val, old_val)
        dg_table(row_num, col_num) = tmp_val
        help_array(row_num, col_num) = tmp_val
    End Sub

    Friend Sub AcceptCell(ByRef dg_table As datagridTable, ByVal help_array(,) As Object, ByVal row_num As Integer, ByVal col_num As Integer)
        help_array(row_num, col_num) = dg_table(row_num, col_num)
    End Sub

End Module

''' <summary>
''' Columns: day, start, end, from temperature (difference), to humidity, on and off seconds.
''' </summary>
Partial Public Class CoolPad
    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Select Case col_num
            Case 1, 2
                CheckTimeCell(dg_table, help_array, row_num, col_num)
            Case 3
                CheckNumberCell(dg_table, help_array, Language, row_num, col_num, DiffToView(0), DiffToView(25))
            Case 4
                CheckNumberCell(dg_table, help_array, Language, row_num, col_num, 0, 100)
            Case Else
                CheckNumberCell(dg_table, help_array, Language, row_num, col_num, 0, 999)
        End Select
    End Sub
End Class

''' <summary>
''' Same columns as CoolPad.
''' </summary>
Partial Public Class Foggers
    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Select Case col_num
            Case 1, 2
                CheckTimeCell(dg_table, help_array, row_num, col_num)
            Case 3
                CheckNumberCell(dg_table, help_array, Language, row_num, col_num, DiffToView(0), DiffToView(25))
            Case 4
                CheckNumberCell(dg_table, help_array, Language, row_num, col_num, 0, 100)
            Case Else
                CheckNumberCell(dg_table, help_array, Language, row_num, col_num, 0, 999)
        End Select
    End Sub
End Class

''' <summary>
''' Rows: from and to time, from and to temperature, from and to humidity, on and off seconds; one
''' column per system after the label column.
''' </summary>
Partial Public Class ExtraSystems
    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Select Case row_num
            Case 0, 1
                CheckTimeCell(dg_table, help_array, row_num, col_num)
            Case 2, 3
                CheckNumberCell(dg_table, help_array, Language, row_num, col_num, TempToView(-20.0F, False), TempToView(50.0F, False))
            Case 4, 5
                CheckNumberCell(dg_table, help_array, Language, row_num, col_num, 0, 100)
            Case Else
                CheckNumberCell(dg_table, help_array, Language, row_num, col_num, 0, 999)
        End Select
    End Sub
End Class

''' <summary>
''' Columns: day, start time, one check box per installed light relay, then one intensity (0 to 100
''' percent) per installed dimmer.
''' </summary>
Partial Public Class Light
    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Select Case col_num
            Case 0
                CheckNumberCell(dg_table, help_array, Language, row_num, col_num, 0, 999)
            Case 1
                CheckTimeCell(dg_table, help_array, row_num, col_num)
            Case Is >= 2 + Light_Relay(0) + Light_Relay(1)
                CheckNumberCell(dg_table, help_array, Language, row_num, col_num, 0, 100)
            Case Else
                AcceptCell(dg_table, help_array, row_num, col_num)
        End Select
    End Sub
End Class

''' <summary>
''' Columns: day, time, then one check box per installed water, feed and auger relay.
''' </summary>
Partial Public Class WaterAndFeed
    Private Sub ValueValidationVer6(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Select Case col_num
            Case 0
                CheckNumberCell(dg_table, help_array, Language, row_num, col_num, 0, 999)
            Case 1
                CheckTimeCell(dg_table, help_array, row_num, col_num)
            Case Else
                AcceptCell(dg_table, help_array, row_num, col_num)
        End Select
    End Sub
End Class

''' <summary>
''' Columns: from time, minimum and maximum level (1 to 30). As in MinMaxLevelDay, a minimum above
''' the maximum pulls the maximum up, and the maximum may not go below the minimum.
''' </summary>
Partial Public Class MinMaxLevelByTime
    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Select Case col_num
            Case 0
                CheckTimeCell(dg_table, help_array, row_num, col_num)
            Case 1
                CheckNumberCell(dg_table, help_array, Language, row_num, col_num, 1, 30)
                If Val(dg_table(row_num, 1)) > Val(dg_table(row_num, 2)) Then
                    dg_table(row_num, 2) = dg_table(row_num, 1)
                    help_array(row_num, 2) = dg_table(row_num, 1)
                End If
            Case 2
                CheckNumberCell(dg_table, help_array, Language, row_num, col_num, dg_table(row_num, 1), 30)
        End Select
    End Sub
End Class

''' <summary>
''' Rows: two days, two times, two temperature differences, two outside temperatures, the
''' temperature band, two wind speeds and the rain combo.
''' </summary>
Partial Public Class NaturalConditions
    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Select Case row_num
            Case 0, 1
                CheckNumberCell(dg_table, help_array, Language, row_num, col_num, 0, 999)
            Case 2, 3
                CheckTimeCell(dg_table, help_array, row_num, col_num)
            Case 4, 5, 8
                CheckNumberCell(dg_table, help_array, Language, row_num, col_num, DiffToView(0), DiffToView(25))
            Case 6, 7
                CheckNumberCell(dg_table, help_array, Language, row_num, col_num, DiffToView(-20.0F), DiffToView(50.0F))
            Case 9, 10
                CheckNumberCell(dg_table, help_array, Language, row_num, col_num, 0, 100)
            Case Else
                AcceptCell(dg_table, help_array, row_num, col_num)
        End Select
    End Sub
End Class

''' <summary>
''' Rows: time, date (picked from the calendar) and week day combo.
''' </summary>
Partial Public Class Time
    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        If row_num = 0 Then
            CheckTimeCell(dg_table, help_array, row_num, col_num)
        Else
            AcceptCell(dg_table, help_array, row_num, col_num)
        End If
    End Sub
End Class

''' <summary>
''' Columns: from time, on time and the status combo.
''' </summary>
Partial Public Class NippleFlush
    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Select Case col_num
            Case 0
                CheckTimeCell(dg_table, help_array, row_num, col_num)
            Case 1
                CheckNumberCell(dg_table, help_array, Language, row_num, col_num, 0, 999)
            Case Else
                AcceptCell(dg_table, help_array, row_num, col_num)
        End Select
    End Sub
End Class

''' <summary>
''' Rows: temperature and humidity hysteresis, flush time, flush duration and minimum level.
''' </summary>
Partial Public Class Sys_CoolPad
    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Select Case row_num
            Case 0
                CheckNumberCell(dg_table, help_array, Language, row_num, col_num, DiffToView(0.2), DiffToView(10))
            Case 1
                CheckNumberCell(dg_table, help_array, Language, row_num, col_num, 1, 10)
            Case 2
                CheckTimeCell(dg_table, help_array, row_num, col_num)
            Case 3
                CheckNumberCell(dg_table, help_array, Language, row_num, col_num, 0, 999)
            Case Else
                CheckNumberCell(dg_table, help_array, Language, row_num, col_num, 0, 30)
        End Select
    End Sub
End Class

''' <summary>
''' Five programs, each with its header row; see UpdateDataGridVer1 for the row of every field.
''' </summary>
Partial Public Class Sys_StirFanProgram
    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Select Case row_num
            Case 6, 7, 16, 17, 24, 25, 31, 32, 42, 43
                CheckTimeCell(dg_table, help_array, row_num, col_num)
            Case 9, 19, 33, 34, 44, 45
                CheckNumberCell(dg_table, help_array, Language, row_num, col_num, DiffToView(0), DiffToView(25))
            Case 4, 5, 14, 15, 22, 23, 29, 30, 40, 41
                CheckNumberCell(dg_table, help_array, Language, row_num, col_num, 0, 30)
            Case 35, 36, 46, 47
                CheckNumberCell(dg_table, help_array, Language, row_num, col_num, 0, 100)
            Case 10, 11
                CheckNumberCell(dg_table, help_array, Language, row_num, col_num, 0, 13)
            Case 2, 3, 12, 13, 20, 21, 27, 28, 38, 39
                CheckNumberCell(dg_table, help_array, Language, row_num, col_num, 0, 999)
            Case Else
                AcceptCell(dg_table, help_array, row_num, col_num)
        End Select
    End Sub
End Class

''' <summary>
''' Rows as UpdateDataGridVer6 writes them; rows 14 and on only with the advanced alarm setting.
''' </summary>
Partial Public Class AlarmSetting
    Private Sub ValueValidationVer6(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Select Case row_num
            Case 8, 15, 16, 29, 30, 35, 36
                CheckTimeCell(dg_table, help_array, row_num, col_num)
            Case 3, 4, 44
                CheckNumberCell(dg_table, help_array, Language, row_num, col_num, TempToView(-20.0F, False), TempToView(50.0F, False))
            Case 5, 6
                CheckNumberCell(dg_table, help_array, Language, row_num, col_num, DiffToView(0), DiffToView(25))
            Case 38, 39, 40, 41
                CheckNumberCell(dg_table, help_array, Language, row_num, col_num, 0, 40)
            Case 0, 1, 10, 12, 17, 18, 21, 22, 23, 24, 25, 26, 27, 32, 33, 42
                CheckNumberCell(dg_table, help_array, Language, row_num, col_num, 0, 999)
            Case Else
                AcceptCell(dg_table, help_array, row_num, col_num)
        End Select
    End Sub
End Class

''' <summary>
''' Rows: begin and end time, the two weighing ranges (percent) and the two reference weights.
''' </summary>
Partial Public Class BirdScaleSetting_SEXED
    Private Sub ValueValidationVer6(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Select Case row_num
            Case 0, 1
                CheckTimeCell(dg_table, help_array, row_num, col_num)
            Case 2, 3
                CheckNumberCell(dg_table, help_array, Language, row_num, col_num, 0, 99)
            Case Else
                CheckNumberCell(dg_table, help_array, Language, row_num, col_num, 0, 999)
        End Select
    End Sub
End Class

''' <summary>
''' Rows: begin and end time, then the female and male weighing ranges (percent).
''' </summary>
Partial Public Class BirdScaleSetting_MIXED
    Private Sub ValueValidationVer6(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Select Case row_num
            Case 0, 1
                CheckTimeCell(dg_table, help_array, row_num, col_num)
            Case Else
                CheckNumberCell(dg_table, help_array, Language, row_num, col_num, 0, 99)
        End Select
    End Sub
End Class

''' <summary>
''' Rows are found by the key in column 2. Header and combo rows take what they are given; the
''' one-decimal rows are temperature differences, the rest whole numbers.
''' </summary>
Partial Public Class SystemParameters
    Private Sub ValueValidationVer6(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        If header_rows_list.Contains(row_num) Then
            AcceptCell(dg_table, help_array, row_num, col_num)
            Exit Sub
        End If
        For Each combo_row As combo_def In combo_rows
            If combo_row.grid_row = row_num Then
                AcceptCell(dg_table, help_array, row_num, col_num)
                Exit Sub
            End If
        Next
        If Decimal_rows.Contains(row_num) Then
            CheckNumberCell(dg_table, help_array, Language, row_num, col_num, DiffToView(0), DiffToView(25))
        Else
            CheckNumberCell(dg_table, help_array, Language, row_num, col_num, 0, 999)
        End If
    End Sub
End Class
