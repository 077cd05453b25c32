Imports DalnoMex
Imports SolnoLio

' The checks the RFS6 tables run on a cell the user edited, as SysVar and ManagmentSiloWeight do
' theirs: a rejected entry goes back to the last accepted value in help_array, an accepted one
' becomes the new fallback. Time cells go through Check_Time, which writes "0930" as "09:30".

Partial Public Class ControlFeedTime
    ''' <summary>
    ''' Columns 1 and 2 are the from and to times; from column 3 on, one hopper amount per line
    ''' (a Short in the table's bytes). Column 0 is the row number, never read back.
    ''' </summary>
    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim min_value As Object = 0
        Dim max_value As Object = Short.MaxValue
        Dim new_data As Object = dg_table(row_num, col_num)

        Select Case col_num
            Case 1, 2
                new_data = Check_Time(new_data, help_array(row_num, col_num))
                dg_table(row_num, col_num) = new_data
                help_array(row_num, col_num) = new_data
            Case Is >= 3
                If Not CheckMinus(new_data) Or Not IsNumeric(new_data) Then
                    dg_table(row_num, col_num) = help_array(row_num, col_num)
                ElseIf CheckMinMaxValue(new_data, min_value, max_value) = False Then
                    ShowMinMaxMsg(Language("RFS_Msg0"), min_value, max_value)
                    dg_table(row_num, col_num) = help_array(row_num, col_num)
                Else
                    help_array(row_num, col_num) = new_data
                End If
        End Select
    End Sub
End Class

Partial Public Class ControlFeederTime
    ''' <summary>
    ''' Columns 1 and 2 are the from and to times of each slot.
    ''' </summary>
    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        If col_num = 1 Or col_num = 2 Then
            dg_table(row_num, col_num) = Check_Time(dg_table(row_num, col_num), help_array(row_num, col_num))
            help_array(row_num, col_num) = dg_table(row_num, col_num)
        End If
    End Sub
End Class

Partial Public Class ManagmentAlarmTime
    ''' <summary>
    ''' The one row holds the from time (column 0) and the to time (column 1).
    ''' </summary>
    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        dg_table(row_num, col_num) = Check_Time(dg_table(row_num, col_num), help_array(row_num, col_num))
        help_array(row_num, col_num) = dg_table(row_num, col_num)
    End Sub
End Class

Partial Public Class ManagmentTime
    ''' <summary>
    ''' Row 0 holds the time; the date in row 1 changes only through its calendar.
    ''' </summary>
    Private Sub ValueValidationVer2(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        If row_num = 0 And col_num = 1 Then
            dg_table(row_num, col_num) = Check_Time(dg_table(row_num, col_num), help_array(row_num, col_num))
            help_array(row_num, col_num) = dg_table(row_num, col_num)
        End If
    End Sub
End Class
