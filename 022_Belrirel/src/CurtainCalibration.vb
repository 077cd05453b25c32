' Keeps six open/close calibration pairs and moves them between conv_buf, an editable grid and
' back, for table version 4. CopyData reads or writes conv_buf,
' ConvertDataFromStructureToDataTable puts each pair into a row, ValueValidation checks each edit
' against 0 to 1023, and UpdateStruct writes the grid back into the array. SetRowsAndColsNum must
' run first, because the display, fill and write-back loops take their bounds from the row and
' column counts it sets. For any other version the version-switched methods do nothing.
Imports DalnoMex.Utilities

Public Class CurtainCalibration
    Inherits SolnoLio.cTable

    ''' <summary>
    ''' Upper bound 5 gives six elements, one per grid row, so the row count of 6 in
    ''' SetRowsAndColsNum must stay equal to this length or the row loops run past the array.
    ''' </summary>
    Private curtain_calib(5) As CurtainCalibration_Struct

    Public Sub New()
        m_intTableCommandID = 27
        _ShowColumnsHeader = True
        m_strTableName = "Menu_7_8P"
    End Sub
    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        Select Case Table_Version
            Case 4
                CopyDataVer4(data_direction)
            Case Else
                Exit Select
        End Select
    End Sub
    Private Sub CopyDataVer4(ByVal data_direction As DalnoMex.DataDirection)
        Dim i As Integer
        Dim strID As Integer = 1

        ' Each element is converted open first and then close, with one strID and conv_buf shared
        ' across all calls, so this order fixes the layout exchanged through conv_buf. The grid
        ' shows the two values the other way round.
        For i = 0 To curtain_calib.Length - 1
            ElementConverter(conv_buf, curtain_calib(i).open, data_direction, strID, isBigEndian)
            ElementConverter(conv_buf, curtain_calib(i).close, data_direction, strID, isBigEndian)
        Next
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Return DisplayDataGridVer4(dg_display)
    End Function
    Private Function DisplayDataGridVer4(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Dim i As Integer
        ' Set the column headers.
        For i = 0 To m_intTableTotalColumns - 1
            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
            ' Header keys are the base key with the column index appended, from PPE_Curtain
            ' Calibration0 to PPE_Curtain Calibration2.
            dg_display.TheDataGrid.Columns(i).HeaderText = Language("PPE_Curtain Calibration" & i)
            dg_display.ColumnFormat(i) = "{0:0}"
        Next
        ' Column 0 holds the generated row number, so it is kept read-only.
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        Return True
    End Function
    Public Overrides Sub SetRowsAndColsNum()
        Select Case Table_Version
            Case 4
                m_intTableTotalColumns = 3
                m_intTableTotalRows = 6
            Case Else
                Exit Select
        End Select
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        Select Case Table_Version
            Case 4
                UpdateDataGridVer4(dg_table)
            Case Else
                Exit Select
        End Select
    End Sub
    Private Sub UpdateDataGridVer4(ByRef dg_table As DalnoMex.datagridTable)
        Dim i As Integer

        For i = 0 To m_intTableTotalRows - 1
            ' Row labels are 1-based, so element 0 shows as 1 and element 5 shows as 6.
            dg_table(i, 0) = (i + 1).ToString
            dg_table(i, 1) = curtain_calib(i).close
            dg_table(i, 2) = curtain_calib(i).open
        Next
        UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Select Case Table_Version
            Case 4
                UpdateStructVer4(dg_table, dg_display)
            Case Else
                Exit Select
        End Select
    End Sub
    Private Sub UpdateStructVer4(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As DalnoMex.datagridDisplay)
        Dim i As Integer
        For i = 0 To m_intTableTotalRows - 1
            ' Column 1 maps to close and column 2 maps to open, the same as in UpdateDataGridVer4.
            ' Changing only one side would swap the two values on a round trip.
            curtain_calib(i).close = dg_table(i, 1)
            curtain_calib(i).open = dg_table(i, 2)
        Next
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Select Case Table_Version
            Case 4
                ValueValidationVer4(row_num, col_num, dg_table)
            Case Else
                Exit Select
        End Select
    End Sub
    Private Sub ValueValidationVer4(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Dim Min_val As Object = 0
        Dim Max_val As Object = 0
        Dim strTemp As Object

        strTemp = dg_table(row_num, col_num)

        ' A cell that is emptied, fails CheckMinus or is not numeric goes back to its last
        ' accepted value in help_array, and no message is shown.
        If strTemp.ToString = "" Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        Else
            If Not CheckMinus(strTemp) Or Not IsNumeric(strTemp) Then
                dg_table(row_num, col_num) = help_array(row_num, col_num)
                Exit Sub
            End If

            Max_val = 1023
            Min_val = 0

            ' For example, 1500 is outside 0..1023, so the range message appears and the cell
            ' reverts. The value 700 passes and becomes the new fallback in help_array.
            If Not CheckMinMaxValue(strTemp, Min_val, Max_val) Then
                ShowMinMaxMsg(Language("PPE_Message3"), Min_val, Max_val)
                dg_table(row_num, col_num) = help_array(row_num, col_num)
                Exit Sub
            Else
                help_array(row_num, col_num) = strTemp
            End If
        End If
    End Sub
End Class
