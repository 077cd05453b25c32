Imports DalnoMex

''' <summary>
''' Ranges of the natural, timer and light rows, which ValueValidation hands on by the struct name
''' in the row's key.
''' </summary>
Partial Public Class Settings
    Inherits cSmartTable

    Private Sub ValidateNaturalSetting(ByVal structName As String, ByVal ParameterName As String, ByVal RowIndex As Integer, ByVal columnIndex As Integer, ByRef dg_table As datagridTable)
        Select Case ParameterName
            Case "FromDay"
                ' FromDay is capped by ToDay, and ToDay is floored by FromDay.
                m_intMinValue = 0
                m_intMaxValue = CInt(Utilities.GetValueFromGridByName(dg_table, structName & ".ToDay", 0, 0, Nothing))
            Case "ToDay"
                m_intMinValue = CInt(Utilities.GetValueFromGridByName(dg_table, structName & ".FromDay", 0, 0, Nothing))
                m_intMaxValue = 999
            Case "FromTime", "ToTime"
                ValidateTime(RowIndex, columnIndex, dg_table)
            Case "LoTemperatureDiff", "HiTemperatureDiff", "LoOutTemperatureDiff", "HiOutTemperatureDiff"
                m_intMinValue = DiffToView(-20)
                m_intMaxValue = DiffToView(20)
            Case "TemperatureBand"
                m_intMinValue = 0
                m_intMaxValue = 20
            Case "MaxWindSpeedEnter", "ExitWindSpeed"
                m_intMinValue = 0
                m_intMaxValue = 99
        End Select
    End Sub

    Private Sub ValidateTimerSetting(ByVal structName As String, ByVal ParameterName As String, ByVal RowIndex As Integer, ByVal columnIndex As Integer, ByRef dg_table As datagridTable)
        Select Case ParameterName
            Case "FromTime", "ToTime"
                ValidateTime(RowIndex, columnIndex, dg_table)
            Case "TimeOn", "TimeOff"
                m_intMinValue = 0
                m_intMaxValue = 999
        End Select
    End Sub

    Private Sub ValidateLightSetting(ByVal structName As String, ByVal ParameterName As String, ByVal RowIndex As Integer, ByVal columnIndex As Integer, ByRef dg_table As datagridTable)
        Select Case ParameterName
            Case "FromTime", "ToTime"
                ValidateTime(RowIndex, columnIndex, dg_table)
        End Select
    End Sub

    ''' <summary>
    ''' Time rows are left out of the range check in ValueValidation, so they are checked here the
    ''' way FromTimeToNum reads them: the first two characters are the hour (0 to 23) and the last
    ''' two the minute (0 to 59). A bad time puts back the last accepted one.
    ''' </summary>
    Private Sub ValidateTime(ByVal RowIndex As Integer, ByVal columnIndex As Integer, ByRef dg_table As datagridTable)
        Dim strTime As String = m_intValue.ToString
        If Val(Left(strTime, 2)) > 23 Or Val(Right(strTime, 2)) > 59 Then
            dg_table(RowIndex, columnIndex) = help_array(RowIndex, columnIndex)
        Else
            help_array(RowIndex, columnIndex) = m_intValue
        End If
    End Sub

End Class
