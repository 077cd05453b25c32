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

End Module
