' Overrides the Ralsator FeedInventory table's cell validation and its lower-grid refresh. An edit
' that is empty, fractional, fails CheckMinus, is non-numeric or is out of range is put back to
' its help_array value. An accepted amount also stamps a blank date with the current date.
' Accepted and out-of-range edits then sync the lower grid's single row from
' m_snlArrayFeedInventory.
Imports Ralsator
Imports DalnoMex

Public Class FeedInventory
    Inherits Ralsator.FeedInventory
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Dim Min As Object = 0
        Dim Max As Object = 0
        Dim temp As Object = dg_table(row_num, col_num)
        Try
            If dg_table(row_num, col_num).ToString() = "" Then 'Exit If if the user inserts an empty value.
                dg_table(row_num, col_num) = help_array(row_num, col_num)
                Exit Sub
            End If
            ' InStr returns the dot's position, so any nonzero result, as for "12.5", counts as
            ' True.
            If (InStr(1, temp, ".")) Then 'Exit If if the input is frictional.
                dg_table(row_num, col_num) = help_array(row_num, col_num)
                Exit Sub
            End If
            If col_num = 1 Then
                Exit Sub 'First colunm is date editing.
            End If
            If (CheckMinus(temp) = False) Or (IsNumeric(temp) = False) Then
                dg_table(row_num, col_num) = help_array(row_num, col_num)
                Exit Sub
            End If
            'Set the right min/max values according to column number.
            Select Case col_num
                ' Columns 2 to 5 accept 0 to 99999; any other column keeps Min and Max at 0, so
                ' only 0 passes there.
                Case 2 To 5
                    Max = 99999
                    Min = 0
            End Select
            If CheckMinMaxValue(temp, Min, Max) Then 'Check if the input is in the right range (Min<=temp<=Max).
                ' The date cell still shows the placeholder and no current date exists, so the
                ' amount cannot be dated and is rejected.
                If dg_table(row_num, 1) = "-   -" AndAlso curr_date = Nothing Then
                    dg_table(row_num, col_num) = help_array(row_num, col_num)
                    Exit Sub
                End If
                dg_table(row_num, col_num) = temp
                help_array(row_num, col_num) = temp
                If dg_table(row_num, 1) = "-   -" Then
                    dg_table(row_num, 1) = String.Format(date_format, curr_date)
                End If
            Else
                ShowMinMaxMsg(Language("PB_Message5"), Min, Max)
                dg_table(row_num, col_num) = help_array(row_num, col_num)
            End If
            UpdateDownGrid()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "FeedInventory::ValueValidationVer1")
        End Try
    End Sub
    ''' <summary>
    ''' Compares row 0, columns 1 onward, with the array shifted by one, so column 1 is checked
    ''' against element 0. Passing False still syncs the table but skips the callback.
    ''' </summary>
    Public Overrides Sub UpdateDownGrid(Optional UpdateGrid As Boolean = True)
        Dim SomethingChanged As Boolean = False
        Dim Data As New DalnoMex.GridProperties
        For ColIndex As Integer = 1 To m_objDtForDownGrid.Columns.Count - 1
            If m_objDtForDownGrid.Rows(0)(ColIndex) <> m_snlArrayFeedInventory(ColIndex - 1) Then
                m_objDtForDownGrid.Rows(0)(ColIndex) = m_snlArrayFeedInventory(ColIndex - 1)
                SomethingChanged = True
            End If
        Next
        Data.Data = m_objDtForDownGrid
        If (UpdateGrid) Then
            If (SomethingChanged) Then
                ' set lower grid
                m_objUpdateLowerGridMethod(Data)
            End If
        End If
    End Sub
End Class
