Imports DalnoMex
Imports SolnoLio

''' <summary>
''' The value checks (and the water-time fold) of the tables whose calls name a method that no file
''' held. Each follows the rule of the tables beside it (BirdCurve): an empty, non-numeric or
''' trailing-minus entry quietly gets the last accepted value (help_array) back, a number outside
''' the row's range shows PP_Message5 with the limits and gets it back too, and an accepted value
''' becomes the new fallback. Times are checked with Check_Time; combo and header cells take what
''' they are given.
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
''' Rows 0 and 1 the start and end time; then, as ConvertDataFromStructureToDataTable fills them,
''' the ranges (percent) and the reference weights (view units). Row 2 and 5 of the mixed layout
''' are headers.
''' </summary>
Partial Public Class BirdScaleSetting
    Private Sub CheckValidationForSexed(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Select Case row_num
            Case 0, 1
                CheckTimeCell(dg_table, help_array, row_num, col_num)
            Case 2, 3
                CheckNumberCell(dg_table, help_array, Language, row_num, col_num, 0, 100)
            Case 4 To 7
                CheckNumberCell(dg_table, help_array, Language, row_num, col_num, 0, 999)
            Case Else
                AcceptCell(dg_table, help_array, row_num, col_num)
        End Select
    End Sub

    Private Sub CheckValidationForMixed(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Select Case row_num
            Case 0, 1
                CheckTimeCell(dg_table, help_array, row_num, col_num)
            Case 3, 4, 6, 7
                CheckNumberCell(dg_table, help_array, Language, row_num, col_num, 0, 100)
            Case Else
                AcceptCell(dg_table, help_array, row_num, col_num)
        End Select
    End Sub

    Private Sub CheckValidationForFM(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Select Case row_num
            Case 0, 1
                CheckTimeCell(dg_table, help_array, row_num, col_num)
            Case 2, 3
                CheckNumberCell(dg_table, help_array, Language, row_num, col_num, 0, 100)
            Case Else
                AcceptCell(dg_table, help_array, row_num, col_num)
        End Select
    End Sub
End Class

''' <summary>
''' Rows as UpdateDataGridVer1/Ver2 fill them: temperature hysteresis and pad difference in view
''' units, humidity hysteresis in percent, flush time, flush duration and levels as the Byte fields
''' they go into (levels 0 to 30).
''' </summary>
Partial Public Class Sys_CoolPad
    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        If m_enumVentMode <> VentMode.eBiLevel Then
            ValueValidationNotBiLevel(row_num, col_num, dg_table)
            Exit Sub
        End If
        Select Case row_num
            Case 0, 4
                CheckNumberCell(dg_table, help_array, Language, row_num, col_num, DiffToView(0), DiffToView(10))
            Case 1
                CheckNumberCell(dg_table, help_array, Language, row_num, col_num, 0, 100)
            Case 2
                CheckTimeCell(dg_table, help_array, row_num, col_num)
            Case 3
                CheckNumberCell(dg_table, help_array, Language, row_num, col_num, 0, 255)
            Case Else
                CheckNumberCell(dg_table, help_array, Language, row_num, col_num, 0, 30)
        End Select
    End Sub

    Private Sub ValueValidationVer2(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        If m_enumVentMode <> VentMode.eBiLevel Then
            ValueValidationNotBiLevel(row_num, col_num, dg_table)
            Exit Sub
        End If
        Select Case row_num
            Case 0, 2
                CheckNumberCell(dg_table, help_array, Language, row_num, col_num, DiffToView(0), DiffToView(10))
            Case 1
                CheckNumberCell(dg_table, help_array, Language, row_num, col_num, 0, 100)
            Case 3 To 6
                CheckNumberCell(dg_table, help_array, Language, row_num, col_num, 0, 30)
            Case 8
                CheckTimeCell(dg_table, help_array, row_num, col_num)
            Case 9
                CheckNumberCell(dg_table, help_array, Language, row_num, col_num, 0, 255)
            Case Else
                AcceptCell(dg_table, help_array, row_num, col_num)
        End Select
    End Sub

    Private Sub ValueValidationNotBiLevel(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Select Case row_num
            Case 0
                CheckNumberCell(dg_table, help_array, Language, row_num, col_num, 0, 100)
            Case 1
                CheckTimeCell(dg_table, help_array, row_num, col_num)
            Case Else
                CheckNumberCell(dg_table, help_array, Language, row_num, col_num, 0, 255)
        End Select
    End Sub
End Class

''' <summary>
''' Columns: start time, on-time in minutes (a Byte), status combo.
''' </summary>
Partial Public Class NippleFlush
    Private Sub ValueValidationVer(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Select Case col_num
            Case 0
                CheckTimeCell(dg_table, help_array, row_num, col_num)
            Case 1
                CheckNumberCell(dg_table, help_array, Language, row_num, col_num, 0, 255)
            Case Else
                AcceptCell(dg_table, help_array, row_num, col_num)
        End Select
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

Partial Public Class Sys_WaterAndFeed_BreederNew
    ''' <summary>
    ''' As Sys_WaterAndFeed.UpdateFeedTime: the water times of the extra grid into the structure.
    ''' </summary>
    Private Sub UpdateFeedTime()
        m_structWaterAndFeed.WaterFrom(0) = Utilities.FromTimeToNum(m_objMoreGridData(0).Data.Rows(1).Item(0))
        m_structWaterAndFeed.WaterTo(0) = Utilities.FromTimeToNum(m_objMoreGridData(0).Data.Rows(1).Item(1))
        m_structWaterAndFeed.WaterFrom(1) = Utilities.FromTimeToNum(m_objMoreGridData(0).Data.Rows(1).Item(2))
        m_structWaterAndFeed.WaterTo(1) = Utilities.FromTimeToNum(m_objMoreGridData(0).Data.Rows(1).Item(3))
    End Sub
End Class

Partial Public Class StirFanLevels
    ''' <summary>
    ''' A click on a fan-mode cell steps that level's mode (None, Cycle, CycleOn, CycleOff, then
    ''' None again) and hands the new image back to the grid through the event's action lists.
    ''' Speed-percent columns and the level column are left alone.
    ''' </summary>
    Private Sub ChangeImages(ByVal GridData As Object)
        Dim objGridData As GridProperties = GridData
        Dim intChangedRow As Integer = objGridData.EditedCellRow
        Dim intChangedColumn As Integer = objGridData.EditedCellColumn
        Dim enumTempFanMode As StirFanWorkingMode

        m_objTableGridEventListObject(0).ActionColumns.Clear()
        m_objTableGridEventListObject(0).ActionRows.Clear()
        m_objTableGridEventListObject(0).ActionData.Clear()

        If intChangedRow < 0 Or intChangedColumn < 1 Then Exit Sub
        If Not m_listStructStirDeviceData.ContainsKey(intChangedColumn) Then Exit Sub
        m_structStirDeviceData = m_listStructStirDeviceData(intChangedColumn)
        If m_structStirDeviceData.IsSpeedPercentDataDevice Then Exit Sub

        enumTempFanMode = m_structStirDeviceData.Data(intChangedRow) + 1
        If enumTempFanMode > StirFanWorkingMode.CycleOff Then enumTempFanMode = StirFanWorkingMode.None
        m_structStirDeviceData.Data(intChangedRow) = enumTempFanMode

        m_objTableGridEventListObject(0).ActionColumns.Add(intChangedColumn)
        m_objTableGridEventListObject(0).ActionRows.Add(intChangedRow)
        m_objTableGridEventListObject(0).ActionData.Add(PutImages(enumTempFanMode))
    End Sub
End Class
