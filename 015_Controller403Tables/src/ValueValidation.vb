Imports DalnoMex
Imports SolnoLio

''' <summary>
''' The value checks (and one grid fold) that the partial tables call.
''' Each follows the rule of the tables beside it (Sys_Foggers, Sys_Humidity): an empty,
''' non-numeric or trailing-minus entry quietly gets the last accepted value (help_array) back, a
''' number outside the row's range shows PP_Message5 with the limits and gets it back too, and an
''' accepted value becomes the new fallback. Times are checked with Check_Time; combo, check box
''' and header cells take what they are given.
''' </summary>
Friend Module TableValueChecks

    Friend Sub CheckNumberCell(ByRef dg_table As datagridTable, ByVal help_array(,) As Object, ByVal Language As LanguageCollection,
                               ByVal row_num As Integer, ByVal col_num As Integer, ByVal min_val As Object, ByVal max_val As Object)
        Dim tmp_val As Object = dg_table(row_num, col_num)

        If tmp_val Is Nothing OrElse IsDBNull(tmp_val) OrElse tmp_val.ToString = "" OrElse Not Utilities.CheckMinus(tmp_val) OrElse Not IsNumeric(tmp_val) Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        If Not Utilities.CheckMinMaxValue(tmp_val, min_val, max_val) Then
            Utilities.ShowMinMaxMsg(CStr(Language("PP_Message5")), min_val, max_val)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            help_array(row_num, col_num) = tmp_val
        End If
    End Sub

    Friend Sub CheckTimeCell(ByRef dg_table As datagridTable, ByVal help_array(,) As Object, ByVal row_num As Integer, ByVal col_num As Integer)
        Dim tmp_val As Object = dg_table(row_num, col_num)
        Dim old_val As Object = help_array(row_num, col_num)

        tmp_val = Utilities.Check_Time(tmp_val, old_val)
        dg_table(row_num, col_num) = tmp_val
        help_array(row_num, col_num) = tmp_val
    End Sub

    Friend Sub AcceptCell(ByRef dg_table As datagridTable, ByVal help_array(,) As Object, ByVal row_num As Integer, ByVal col_num As Integer)
        help_array(row_num, col_num) = dg_table(row_num, col_num)
    End Sub

End Module

''' <summary>
''' Columns: from time, minimum level, maximum level (levels 1 to 30).
''' </summary>
Partial Public Class MinMaxLevelByTime
    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Select Case col_num
            Case 0
                CheckTimeCell(dg_table, help_array, row_num, col_num)
            Case Else
                CheckNumberCell(dg_table, help_array, Language, row_num, col_num, 1, 30)
        End Select
    End Sub
End Class

''' <summary>
''' Rows: temperature hysteresis (difference), humidity hysteresis, flush time, flush duration,
''' minimum level.
''' </summary>
Partial Public Class Sys_CoolPad
    Private Sub ValueValidationVer4(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Select Case row_num
            Case 0
                CheckNumberCell(dg_table, help_array, Language, row_num, col_num, DiffToView(0), DiffToView(10))
            Case 1
                CheckNumberCell(dg_table, help_array, Language, row_num, col_num, 0, 100)
            Case 2
                CheckTimeCell(dg_table, help_array, row_num, col_num)
            Case 4
                CheckNumberCell(dg_table, help_array, Language, row_num, col_num, 0, 30)
            Case Else
                CheckNumberCell(dg_table, help_array, Language, row_num, col_num, 0, 999)
        End Select
    End Sub
End Class

''' <summary>
''' Rows as UpdateStruct reads them: 0 the adjust time, 2, 3, 5 and 7 the byte fields (0 to 255); the
''' rest are labels.
''' </summary>
Partial Public Class Sys_FeedersAndDrinkers
    Private Sub ValueValidationVer7(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Select Case row_num
            Case 0
                CheckTimeCell(dg_table, help_array, row_num, col_num)
            Case 2, 3, 5, 7
                CheckNumberCell(dg_table, help_array, Language, row_num, col_num, 0, Byte.MaxValue)
            Case Else
                AcceptCell(dg_table, help_array, row_num, col_num)
        End Select
    End Sub
End Class

''' <summary>
''' Five programs, each with its header row; see UpdateDataGridVer1 for the row of every field.
''' </summary>
Partial Public Class Sys_StirFanProgram
    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Select Case row_num
            Case 6, 7, 16, 17, 24, 25, 31, 32, 38, 39
                CheckTimeCell(dg_table, help_array, row_num, col_num)
            Case 9, 19
                CheckNumberCell(dg_table, help_array, Language, row_num, col_num, DiffToView(0), DiffToView(25))
            Case 4, 5, 14, 15, 22, 23, 29, 30, 36, 37
                CheckNumberCell(dg_table, help_array, Language, row_num, col_num, 0, 30)
            Case 10, 11
                CheckNumberCell(dg_table, help_array, Language, row_num, col_num, 0, 13)
            Case 2, 3, 12, 13, 20, 21, 27, 28, 34, 35
                CheckNumberCell(dg_table, help_array, Language, row_num, col_num, 0, 999)
            Case Else
                AcceptCell(dg_table, help_array, row_num, col_num)
        End Select
    End Sub
End Class

''' <summary>
''' Sexed rows: 0 and 1 header and time, 2 and 3 counts, 4 and 5 reference weights. Mixed rows: 3,
''' 4, 6 and 7 the male and female ranges (percent), 2 and 5 headers.
''' </summary>
Partial Public Class BirdScaleSetting
    Private Sub CheckValidationForSexed(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Select Case row_num
            Case 1
                CheckTimeCell(dg_table, help_array, row_num, col_num)
            Case 2, 3
                CheckNumberCell(dg_table, help_array, Language, row_num, col_num, 0, 999)
            Case 4, 5
                CheckNumberCell(dg_table, help_array, Language, row_num, col_num, 0, 99)
            Case Else
                AcceptCell(dg_table, help_array, row_num, col_num)
        End Select
    End Sub

    Private Sub CheckValidationForMixed(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Select Case row_num
            Case 1
                CheckTimeCell(dg_table, help_array, row_num, col_num)
            Case 3, 4, 6, 7
                CheckNumberCell(dg_table, help_array, Language, row_num, col_num, 0, 100)
            Case Else
                AcceptCell(dg_table, help_array, row_num, col_num)
        End Select
    End Sub
End Class

''' <summary>
''' Both layouts: header and combo rows take what they are given, decimal rows (DiffToView values)
''' and the other value rows must be numbers from 0 to 999 in view units.
''' </summary>
Partial Public Class SystemParameters
    Private Sub ValueValidationPrecision(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        ValueValidationByRow(row_num, col_num, dg_table)
    End Sub

    Private Sub ValueValidationStandard(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        ValueValidationByRow(row_num, col_num, dg_table)
    End Sub

    Private Sub ValueValidationByRow(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        If header_rows_list.Contains(row_num) OrElse Utilities.row_is_combo(row_num, combo_rows) Then
            AcceptCell(dg_table, help_array, row_num, col_num)
        Else
            CheckNumberCell(dg_table, help_array, Language, row_num, col_num, -999, 999)
        End If
    End Sub
End Class

Partial Public Class Sys_WaterAndFeed
    ''' <summary>
    ''' Folds the water times of the extra grid (row 1: From(0), To(0), From(1), To(1)) into the
    ''' structure, as UpdateStruct reads them.
    ''' </summary>
    Private Sub UpdateFeedTime()
        m_structWaterAndFeed.WaterFrom(0) = Utilities.FromTimeToNum(m_objMoreGridData(0).Data.Rows(1).Item(0))
        m_structWaterAndFeed.WaterTo(0) = Utilities.FromTimeToNum(m_objMoreGridData(0).Data.Rows(1).Item(1))
        m_structWaterAndFeed.WaterFrom(1) = Utilities.FromTimeToNum(m_objMoreGridData(0).Data.Rows(1).Item(2))
        m_structWaterAndFeed.WaterTo(1) = Utilities.FromTimeToNum(m_objMoreGridData(0).Data.Rows(1).Item(3))
    End Sub
End Class
