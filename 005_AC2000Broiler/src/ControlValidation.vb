Imports DalnoMex

''' <summary>
''' The per-cell checks of the control tables whose ValueValidation calls ValueValidationVer1. A
''' time cell is put in HH:MM form (or back to its old value) by Check_Time; a number that is
''' negative where it may not be, not numeric or out of its column's range is put back from
''' help_array with the range message, as the other AC2000 tables do. An accepted value becomes
''' the cell's new old value.
''' </summary>
Friend Module ControlValidation

    Friend Sub CheckTimeCell(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable, ByRef help_array(,) As Object)
        Dim value As Object = dg_table(row_num, col_num)
        dg_table(row_num, col_num) = Utilities.Check_Time(value, help_array(row_num, col_num))
        help_array(row_num, col_num) = dg_table(row_num, col_num)
    End Sub

    Friend Sub CheckRangeCell(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable, ByRef help_array(,) As Object,
                              ByVal min_val As Object, ByVal max_val As Object, ByVal Language As LanguageCollection)
        Dim value As Object = dg_table(row_num, col_num)
        If Not IsNumeric(value) OrElse (min_val >= 0 And Not Utilities.CheckMinus(value)) Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        ElseIf Not Utilities.CheckMinMaxValue(value, min_val, max_val) Then
            Utilities.ShowMinMaxMsg(Language("Ac2_Msg0"), min_val, max_val)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            help_array(row_num, col_num) = value
        End If
    End Sub

End Module

Partial Public Class ControlCooling
    ''' <summary>
    ''' Columns: 1-2 from/till time, 3 from temperature (version 2: a difference of 0 to 10
    ''' degrees), 4 till humidity 0-100 %, 5-6 on/off seconds 0-999.9.
    ''' </summary>
    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Select Case col_num
            Case 1, 2
                CheckTimeCell(row_num, col_num, dg_table, help_array)
            Case 3
                If Table_Version = 2 Then
                    CheckRangeCell(row_num, col_num, dg_table, help_array, DiffToView(0), DiffToView(10), Language)
                Else
                    CheckRangeCell(row_num, col_num, dg_table, help_array, ACTempToView(0, True), ACTempToView(50, True), Language)
                End If
            Case 4
                CheckRangeCell(row_num, col_num, dg_table, help_array, 0, 100, Language)
            Case 5, 6
                CheckRangeCell(row_num, col_num, dg_table, help_array, 0, 999.9, Language)
        End Select
    End Sub
End Class

Partial Public Class ControlFoggers
    ''' <summary>
    ''' Same columns as the cooling table.
    ''' </summary>
    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Select Case col_num
            Case 1, 2
                CheckTimeCell(row_num, col_num, dg_table, help_array)
            Case 3
                If Table_Version = 2 Then
                    CheckRangeCell(row_num, col_num, dg_table, help_array, DiffToView(0), DiffToView(10), Language)
                Else
                    CheckRangeCell(row_num, col_num, dg_table, help_array, ACTempToView(0, True), ACTempToView(50, True), Language)
                End If
            Case 4
                CheckRangeCell(row_num, col_num, dg_table, help_array, 0, 100, Language)
            Case 5, 6
                CheckRangeCell(row_num, col_num, dg_table, help_array, 0, 999.9, Language)
        End Select
    End Sub
End Class

Partial Public Class ControlExtraSystems
    ''' <summary>
    ''' Columns: 1-2 from/till time, 3-4 from/until temperature, 5-6 on/off 0-999, 7 sensor 0-6.
    ''' </summary>
    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Select Case col_num
            Case 1, 2
                CheckTimeCell(row_num, col_num, dg_table, help_array)
            Case 3, 4
                CheckRangeCell(row_num, col_num, dg_table, help_array, ACTempToView(-10, True), ACTempToView(50, True), Language)
            Case 5, 6
                CheckRangeCell(row_num, col_num, dg_table, help_array, 0, 999, Language)
            Case 7
                CheckRangeCell(row_num, col_num, dg_table, help_array, 0, 6, Language)
        End Select
    End Sub
End Class

Partial Public Class ControlFeeding
    ''' <summary>
    ''' Columns: 1-2 from/till time, 3 quantity 0-9999.
    ''' </summary>
    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Select Case col_num
            Case 1, 2
                CheckTimeCell(row_num, col_num, dg_table, help_array)
            Case 3
                CheckRangeCell(row_num, col_num, dg_table, help_array, 0, 9999, Language)
        End Select
    End Sub
End Class

Partial Public Class ControlLighting
    ''' <summary>
    ''' Columns: 1 growth day 0-MAX_DAY, 2-3 from/till time, 4 intensity 0-100 %.
    ''' </summary>
    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Select Case col_num
            Case 1
                CheckRangeCell(row_num, col_num, dg_table, help_array, 0, MAX_DAY, Language)
            Case 2, 3
                CheckTimeCell(row_num, col_num, dg_table, help_array)
            Case 4
                CheckRangeCell(row_num, col_num, dg_table, help_array, 0, 100, Language)
        End Select
    End Sub
End Class

Partial Public Class ControlMin_MAX
    ''' <summary>
    ''' By day (MinMaxMode 1): 1 growth day 0-MAX_DAY; by time: 1 from time. Then 2-3 minimum and
    ''' maximum level 0-100 %.
    ''' </summary>
    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Select Case col_num
            Case 1
                If MinMaxMode = MinMaxDefinition.BY_DAY Then
                    CheckRangeCell(row_num, col_num, dg_table, help_array, 0, MAX_DAY, Language)
                Else
                    CheckTimeCell(row_num, col_num, dg_table, help_array)
                End If
            Case 2, 3
                CheckRangeCell(row_num, col_num, dg_table, help_array, 0, 100, Language)
        End Select
    End Sub
End Class

Partial Public Class ManagementAlarmTest
    ''' <summary>
    ''' Row 0 is the test time, row 1 the duration in minutes 0-999.
    ''' </summary>
    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        If row_num = 0 Then
            CheckTimeCell(row_num, col_num, dg_table, help_array)
        Else
            CheckRangeCell(row_num, col_num, dg_table, help_array, 0, 999, Language)
        End If
    End Sub
End Class
