Imports DalnoMex

''' <summary>
''' The checks the RSW2 tables run on a cell the user edited. A rejected entry is put back to the
''' last accepted value in help_array; an accepted one becomes the new fallback.
''' </summary>
Friend Module modValueValidation

    ''' <summary>
    ''' A time cell (HH:MM, 00:00 to 23:59). Check_Time writes "930" as "09:30" and shows its
    ''' message when the entry can't be a time.
    ''' </summary>
    Friend Sub ValidateTime(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable, ByVal help_array(,) As Object)
        Dim value As Object = dg_table(row_num, col_num)

        value = Utilities.Check_Time(value, help_array(row_num, col_num))
        dg_table(row_num, col_num) = value
        help_array(row_num, col_num) = value
    End Sub

    ''' <summary>
    ''' A number cell; the limits are inclusive.
    ''' </summary>
    Friend Sub ValidateNumber(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable, ByVal help_array(,) As Object,
                              ByVal min_value As Object, ByVal max_value As Object, ByVal message As String)
        Dim value As Object = dg_table(row_num, col_num)

        'check if its a minus value (or a non numeric value, for that matter...)
        If Not (Utilities.CheckMinus(value)) Or Not (IsNumeric(value)) Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        If Not Utilities.CheckMinMaxValue(value, min_value, max_value) Then
            Utilities.ShowMinMaxMsg(message, min_value, max_value)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        help_array(row_num, col_num) = value
    End Sub

    ''' <summary>
    ''' A filling line: column 1 the start time, 2 the feeder (UShort), 3 the status (a choice),
    ''' 4 to 11 the eight hopper amounts.
    ''' </summary>
    Friend Sub ValidateFillingCell(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable, ByVal help_array(,) As Object, ByVal message As String)
        Select Case col_num
            Case 1
                ValidateTime(row_num, col_num, dg_table, help_array)
            Case 2
                ValidateNumber(row_num, col_num, dg_table, help_array, 0, UShort.MaxValue, message)
            Case 4 To 11
                ValidateNumber(row_num, col_num, dg_table, help_array, 0, 65000, message)
        End Select
    End Sub

End Module

Partial Public Class ControlFeedTime
    ' Columns 1 and 2 are the from and to times; 3 and 4 the on and off times, one byte each.
    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Select Case col_num
            Case 1, 2
                ValidateTime(row_num, col_num, dg_table, help_array)
            Case 3, 4
                ValidateNumber(row_num, col_num, dg_table, help_array, 0, Byte.MaxValue, Language("RSW2_Msg0"))
        End Select
    End Sub
End Class

Partial Public Class ControlLight
    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        If col_num = 1 Or col_num = 2 Then ValidateTime(row_num, col_num, dg_table, help_array)
    End Sub
End Class

Partial Public Class ControlMaleFeeding
    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        If col_num = 1 Or col_num = 2 Then ValidateTime(row_num, col_num, dg_table, help_array)
    End Sub
End Class

Partial Public Class ControlFemaleFeeding
    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        If col_num = 1 Or col_num = 2 Then ValidateTime(row_num, col_num, dg_table, help_array)
    End Sub
End Class

Partial Public Class MaleFilling
    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        ValidateFillingCell(row_num, col_num, dg_table, help_array, Language("RSW2_Msg0"))
    End Sub
End Class

Partial Public Class FemaleFilling
    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        ValidateFillingCell(row_num, col_num, dg_table, help_array, Language("RSW2_Msg0"))
    End Sub
End Class

Partial Public Class ManagmentTime
    ' Row 0 is the time; the date in row 1 is picked from the calendar.
    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        If row_num = 0 And col_num = 1 Then ValidateTime(row_num, col_num, dg_table, help_array)
    End Sub
End Class

Partial Public Class ManagmentAlarmTime
    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        If col_num = 1 Or col_num = 2 Then ValidateTime(row_num, col_num, dg_table, help_array)
    End Sub
End Class

Partial Public Class ManagmentAlarmTimeBreeder
    Private Sub ValueValidationVer2(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        If col_num = 1 Or col_num = 2 Then ValidateTime(row_num, col_num, dg_table, help_array)
    End Sub
End Class
