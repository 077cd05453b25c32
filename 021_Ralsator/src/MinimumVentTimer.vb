' Moves minimum-ventilation schedule records between the byte buffer conv_buf and the min_vent
' array, and between that array and an editable grid, for the table whose command ID is 33.
' CopyData copies the buffer in either direction. SetRowsAndColsNum sizes the grid,
' ConvertDataFromStructureToDataTable fills it and seeds help_array, ValueValidation checks each
' edited cell against help_array, and UpdateStruct writes the grid back into min_vent. Every
' public override acts only when Table_Version is 1. The number of columns depends on whether
' natural ventilation is enabled.
Imports DalnoMex
Imports DalnoMex.Utilities

Public Class MinimumVentTimer
    Inherits SolnoLio.cPlatinumTable

    Private Const ARRAY_SIZE As Short = 11
    ''' <summary>
    ''' Eleven records. Grid row r maps to element r + 1, so element 0 is carried by CopyData but is
    ''' never shown or edited in the grid.
    ''' </summary>
    Private min_vent(ARRAY_SIZE - 1) As MinimumVentTimer_Struct

    Public Sub New()
        MyBase.New()
        m_intTableCommandID = 33
        _ShowColumnsHeader = True
        enable_send_to = True
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        ' For any other version the buffer and the array are left as they are.
        If Table_Version = 1 Then
            CopyDataVer1(data_direction)
        End If
    End Sub
    Private Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)
        Dim i As Integer
        Dim j As Integer
        Dim index As Integer
        Dim length As Integer

        index = 0

        length = m_intTotalTableDataSize

        ' Len of the structure gives the byte length of one record, which is the loop stride.
        ' Record n, counting from 0, starts at 1 + n * i; if i were 9, the third record would
        ' start at byte 19.
        i = Len(min_vent(0))

        ' Copies one record per pass until j passes m_intTotalTableDataSize, so a size holding
        ' more than 11 records would index past min_vent. Within a record, Day, _On and Off sit
        ' two bytes apart, then Curtain_Min and Curtain_Max one byte apart.
        For j = 1 To length Step i
            Utilities.ElementConverter(conv_buf, min_vent(index).Day, data_direction, j)
            Utilities.ElementConverter(conv_buf, min_vent(index)._On, data_direction, j + 2)
            Utilities.ElementConverter(conv_buf, min_vent(index).Off, data_direction, j + 4)
            Utilities.ElementConverter(conv_buf, min_vent(index).Curtain_Min, data_direction, j + 6)
            Utilities.ElementConverter(conv_buf, min_vent(index).Curtain_Max, data_direction, j + 7)
            index += 1
        Next j
    End Sub
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        ' No branch returns for other versions, so the function yields the Boolean default, False.
        If Table_Version = 1 Then
            Return DisplayDataGridVer1(dg_display)
        Else

        End If
    End Function
    Private Function DisplayDataGridVer1(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Dim k As Integer
        ' Each column first gets the key PP_Min_Vent plus its index, so three columns get
        ' PP_Min_Vent0 to PP_Min_Vent2. Column 0 is then relabelled as the day.
        For k = 0 To m_intTableTotalColumns - 1
            dg_display.TheDataGrid.Columns(k).HeaderText = Language("PP_Min_Vent" & k)
            dg_display.ColumnAlignment(k) = DataGridViewContentAlignment.MiddleCenter
        Next k
        dg_display.TheDataGrid.Columns(0).HeaderText = Language("PP_Day")
        ' With natural ventilation off and minimum ventilation on, the On and Off columns take the
        ' PP_Min_Vent5 and PP_Min_Vent6 labels instead.
        If (m_enumNaturalVentilation = YES_NO.NO) And (m_enumMinimumVentilation = YES_NO.YES) Then
            dg_display.TheDataGrid.Columns(1).HeaderText = Language("PP_Min_Vent5")
            dg_display.TheDataGrid.Columns(2).HeaderText = Language("PP_Min_Vent6")
        End If
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        If Table_Version = 1 Then
            SetRowsAndColsNumVer1()
        End If
    End Sub
    Private Sub SetRowsAndColsNumVer1()
        ' Ten rows cover min_vent elements 1 to 10. The two curtain columns appear only when
        ' natural ventilation is enabled.
        m_intTableTotalRows = 10
        If m_enumNaturalVentilation = YES_NO.NO Then
            m_intTableTotalColumns = 3
        Else
            m_intTableTotalColumns = 5
        End If
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        If Table_Version = 1 Then
            UpdateDataGridVer1(dg_table)
        End If
    End Sub
    Private Sub UpdateDataGridVer1(ByRef dg_table As DalnoMex.datagridTable)
        Dim index As Integer
        ' Uses the same natural-ventilation test as SetRowsAndColsNumVer1, so the cells written
        ' match the column count set there.
        If m_enumNaturalVentilation = YES_NO.NO Then
            For index = 0 To m_intTableTotalRows - 1
                dg_table.AddData(min_vent(index + 1).Day, index, 0)
                dg_table.AddData(min_vent(index + 1)._On, index, 1)
                dg_table.AddData(min_vent(index + 1).Off, index, 2)
            Next index
        Else
            For index = 0 To m_intTableTotalRows - 1
                dg_table.AddData(min_vent(index + 1).Day, index, 0)
                dg_table.AddData(min_vent(index + 1)._On, index, 1)
                dg_table.AddData(min_vent(index + 1).Off, index, 2)
                dg_table.AddData(min_vent(index + 1).Curtain_Min, index, 3)
                dg_table.AddData(min_vent(index + 1).Curtain_Max, index, 4)
            Next index
        End If
        ' Copies the loaded values into help_array, so validation can restore a cell to its last
        ' accepted value.
        Me.UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If Table_Version = 1 Then
            UpdateStructVer1(dg_table, dg_display)
        End If
    End Sub
    Private Sub UpdateStructVer1(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As DalnoMex.datagridDisplay)
        Dim index As Integer
        ' Without natural ventilation the curtain fields are not written, so they keep whatever
        ' CopyData last loaded.
        If m_enumNaturalVentilation = YES_NO.NO Then
            For index = 0 To m_intTableTotalRows - 1
                min_vent(index + 1).Day = dg_table(index, 0)
                min_vent(index + 1)._On = dg_table(index, 1)
                min_vent(index + 1).Off = dg_table(index, 2)
            Next index
        Else
            For index = 0 To m_intTableTotalRows - 1
                min_vent(index + 1).Day = dg_table(index, 0)
                min_vent(index + 1)._On = dg_table(index, 1)
                min_vent(index + 1).Off = dg_table(index, 2)
                min_vent(index + 1).Curtain_Min = dg_table(index, 3)
                min_vent(index + 1).Curtain_Max = dg_table(index, 4)
            Next index
        End If
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        If Table_Version = 1 Then
            ValueValidationVer1(row_num, col_num, dg_table)
        End If
    End Sub
    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Dim min, max, val As Object
        min = 0 : max = 0
        val = dg_table(row_num, col_num)
        ' Empty input is replaced silently by the last accepted value in help_array, and so is
        ' negative or non-numeric input below.
        If val.ToString = "" Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Return
        End If

        If CheckMinus(val) = False Or IsNumeric(val) = False Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Return
        End If
        ' Day, On and Off are checked against 0 to 999 and the curtain columns against 0 to 100.
        ' For example, 150 typed into column 3 is checked against 0 to 100.
        Select Case col_num
            Case 0, 1, 2
                max = 999 : min = 0
            Case 3, 4
                max = 100 : min = 0
        End Select
        If CheckMinMaxValue(val, min, max) = False Then
            ShowMinMaxMsg(Language("PB_Message5"), min, max)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Return
        End If
        ' Only a value that passes every check becomes the new fallback for this cell.
        help_array(row_num, col_num) = val
    End Sub

End Class
