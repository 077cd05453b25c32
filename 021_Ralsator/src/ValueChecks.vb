''' <summary>
''' Checks the tables share when a user edits a cell.
''' </summary>
Friend Module ValueChecks

    ''' <summary>
    ''' True for a time of day written as the grids show it, "HH:MM" (00:00 to 23:59), the form
    ''' FromTimeToNum reads back.
    ''' </summary>
    Friend Function IsTimeOfDay(ByVal value As Object) As Boolean
        If value Is Nothing Then Return False
        Dim parts() As String = value.ToString.Trim.Split(":"c)
        If parts.Length <> 2 Then Return False
        If Not IsNumeric(parts(0)) Or Not IsNumeric(parts(1)) Then Return False
        If parts(1).Trim.Length <> 2 Then Return False
        Dim hours As Double = Val(parts(0))
        Dim minutes As Double = Val(parts(1))
        Return hours = Fix(hours) And minutes = Fix(minutes) And hours >= 0 And hours <= 23 And minutes >= 0 And minutes <= 59
    End Function

    ''' <summary>
    ''' The check of a cell whose limits only its field's type gives (a byte 0 to 255, a Short, a
    ''' Single): an empty, non-numeric or trailing-minus entry gets the last accepted value
    ''' (help_array) back, a number outside min..max shows the message with them and gets it back
    ''' too, and an accepted value becomes the new fallback. A time cell (as_time) takes "HH:MM".
    ''' </summary>
    Friend Sub CheckTypedCell(ByRef dg_table As DalnoMex.datagridTable, ByVal help_array(,) As Object, ByVal message As String,
                              ByVal row_num As Integer, ByVal col_num As Integer, ByVal min As Object, ByVal max As Object,
                              Optional ByVal as_time As Boolean = False)
        Dim objData As Object = dg_table(row_num, col_num)

        If objData Is Nothing OrElse IsDBNull(objData) OrElse objData.ToString = "" Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If
        If as_time Then
            If IsTimeOfDay(objData) Then
                help_array(row_num, col_num) = objData
            Else
                dg_table(row_num, col_num) = help_array(row_num, col_num)
            End If
            Exit Sub
        End If
        If DalnoMex.Utilities.CheckMinus(objData) = False Or IsNumeric(objData) = False Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If
        If DalnoMex.Utilities.CheckMinMaxValue(objData, min, max) = False Then
            DalnoMex.Utilities.ShowMinMaxMsg(message, min, max)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            help_array(row_num, col_num) = objData
        End If
    End Sub

End Module
