Imports DalnoMex
Imports DalnoMex.Utilities

''' <summary>
''' Checks one edited cell of the system table by the key in its ParamNameColumn. Combo rows take
''' only their listed choices; the clock is a time; the calibration steps and the curtain run
''' times are numbers in range. A rejected entry puts back the last accepted one from help_array.
''' </summary>
Partial Public Class SystemParameters
    Inherits cSmartTable

    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Dim min_value As Object = 0
        Dim max_value As Object = 0
        Dim new_val As Object = dg_table(row_num, col_num)

        If row_is_combo(row_num, combo_rows) Then Exit Sub
        If new_val Is Nothing OrElse new_val.ToString = "" Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        Select Case CStr(dg_table(row_num, ParamNameColumn))
            Case "System.Time"
                ' UpdateStruct takes the hour from the first two characters and the minute from the
                ' last two.
                If Val(Left(new_val.ToString, 2)) > 23 Or Val(Right(new_val.ToString, 2)) > 59 Then
                    dg_table(row_num, col_num) = help_array(row_num, col_num)
                Else
                    help_array(row_num, col_num) = new_val
                End If
                Exit Sub
            Case "System.Cal.Steps"
                min_value = 0
                max_value = 255
            Case "System.Curt1.Open", "System.Curt1.Close", "System.Curt2.Open", "System.Curt2.Close"
                min_value = 0
                max_value = 999
            Case Else
                Exit Sub
        End Select

        If Not CheckMinus(new_val) Or Not IsNumeric(new_val) Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If
        If CheckMinMaxValue(new_val, min_value, max_value) = False Then
            ShowMinMaxMsg(Language("Smart_Msg0"), min_value, max_value)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            help_array(row_num, col_num) = new_val
        End If
    End Sub

End Class
