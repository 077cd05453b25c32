Imports DalnoMex

''' <summary>
''' The check SystemBro.ValueValidation hands on: row 2 is the time (HH:MM, 00:00 to 23:59), which
''' Check_Time writes back as "09:30" for "930" and puts back to the last accepted value when the
''' entry can't be a time. Row 0 (the unit) is a choice and row 1 (the date) comes from the calendar.
''' </summary>
Partial Public Class SystemBro

    Private Sub ValueValidationVer1(ByVal row_num As Int32, ByVal col_num As Int32, ByRef dg_table As DalnoMex.datagridTable)
        If row_num = 2 And col_num = 1 Then
            Dim value As Object = dg_table(row_num, col_num)
            value = Utilities.Check_Time(value, help_array(row_num, col_num))
            dg_table(row_num, col_num) = value
            help_array(row_num, col_num) = value
        End If
    End Sub

End Class
