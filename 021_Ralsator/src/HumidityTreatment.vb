' Keeps up to 21 humidity treatment records in hum_treat and moves them between the controller
' buffer and the grid. CopyData fills or empties the records from conv_buf.
' ConvertDataFromStructureToDataTable shows records 1 to 20 and keeps the shown values in
' help_array, and ValueValidation checks each edit against them. UpdateStruct writes the grid back
' into the records. Every public member dispatches on Table_Version, so any other version changes
' neither the records, the grid nor the sizes.
Imports DalnoMex
Imports SolnoLio

''' <summary>
''' Humidity treatment curve, sent with command 34: records of day, target humidity, duration and
''' on time, as HumidityTreatment_Struct lays them out. Record 0 is not shown: grid row 0 is
''' record 1. Only table version 1 is handled.
''' </summary>
Public Class HumidityTreatment
    Inherits cTable

    Private Const ARRAY_SIZE As Int16 = 20
    ''' <summary>
    ''' Indexes 0 to ARRAY_SIZE give 21 records, but the grid shows only 1 to 20, so record 0 moves
    ''' to and from the buffer and is never edited.
    ''' </summary>
    Private hum_treat(ARRAY_SIZE) As HumidityTreatment_Struct

    Public Sub New()
        m_intTableCommandID = 34
        _ShowColumnsHeader = True
        enable_send_to = True
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        Select Case Table_Version
            Case 1
                CopyDataVer1(data_direction)
        End Select
    End Sub

    ''' <summary>
    ''' One record after the other, Day, Target, Duration, _On each; as many records as the table's
    ''' size holds, up to ARRAY_SIZE + 1.
    ''' </summary>
    Private Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)
        Dim converters_count As Integer = 1
        Dim j As Integer = 0

        ' converters_count is the 1-based buffer position handed to each field's converter. The
        ' test lets a record through only while all Len(hum_treat(0)) of its bytes end within
        ' m_intTotalTableDataSize, and j stops after record ARRAY_SIZE. Were a record 8 bytes, a
        ' 168-byte table would fill all 21 records, and a 40-byte one only records 0 to 4, leaving
        ' the rest as they were.
        Do While converters_count + Len(hum_treat(0)) - 1 <= m_intTotalTableDataSize And j <= ARRAY_SIZE
            ElementConverterA(conv_buf, hum_treat(j).Day, data_direction, converters_count)
            ElementConverterA(conv_buf, hum_treat(j).Target, data_direction, converters_count)
            ElementConverterA(conv_buf, hum_treat(j).Duration, data_direction, converters_count)
            ElementConverterA(conv_buf, hum_treat(j)._On, data_direction, converters_count)
            j += 1
        Loop
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        ' For a version other than 1 no case matches, so the function returns False, the Boolean
        ' default.
        Select Case Table_Version
            Case 1
                Return DisplayDataGridVer1(dg_display)
        End Select
    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As datagridDisplay) As Boolean
        Dim i As Integer
        For i = 0 To m_intTableTotalColumns - 1
            ' Headers come from the keys PP_Humidity_Treat0 to PP_Humidity_Treat3, one per column,
            ' and the format shows whole numbers.
            dg_display.TheDataGrid.Columns(i).HeaderText = Language("PP_Humidity_Treat" & i)
            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
            dg_display.ColumnFormat(i) = "{0:0}"
        Next

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        Select Case Table_Version
            Case 1
                m_intTableTotalColumns = 4
                m_intTableTotalRows = ARRAY_SIZE
        End Select
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Select Case Table_Version
            Case 1
                UpdateDataGridVer1(dg_table)
        End Select
    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)
        Dim i As Integer
        ' Record i goes to grid row i - 1, so rows 0 to 19 hold records 1 to 20. UpdateHelpArray
        ' then keeps these values for ValueValidation to restore.
        For i = 1 To m_intTableTotalRows
            dg_table.AddData(hum_treat(i).Day, i - 1, 0)
            dg_table.AddData(hum_treat(i).Target, i - 1, 1)
            dg_table.AddData(hum_treat(i).Duration, i - 1, 2)
            dg_table.AddData(hum_treat(i)._On, i - 1, 3)
        Next

        UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Select Case Table_Version
            Case 1
                UpdateStructVer1(dg_table)
        End Select
    End Sub

    Private Sub UpdateStructVer1(ByVal dg_table As datagridTable)
        Dim i As Integer
        For i = 1 To m_intTableTotalRows
            hum_treat(i).Day = dg_table(i - 1, 0)
            hum_treat(i).Target = dg_table(i - 1, 1)
            hum_treat(i).Duration = dg_table(i - 1, 2)
            hum_treat(i)._On = dg_table(i - 1, 3)
        Next
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Select Case Table_Version
            Case 1
                ValueValidationVer1(row_num, col_num, dg_table)
        End Select
    End Sub

    ''' <summary>
    ''' The target humidity is a percentage, 0 to 100; day, duration and on time are 0 to 999.
    ''' </summary>
    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim min As Object = 0
        Dim max As Object = 999
        Dim objData As Object = dg_table(row_num, col_num)

        ' A cell that is empty, fails CheckMinus or is not numeric quietly gets back its last
        ' accepted value from help_array. Only a number out of range shows a message.
        If objData.ToString = "" Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If
        If CheckMinus(objData) = False Or IsNumeric(objData) = False Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        ' Column 1 is the target humidity. Entering 120 there shows the 0 to 100 message and
        ' restores the cell, while 120 in column 2 passes and becomes the new accepted value.
        If col_num = 1 Then max = 100

        If CheckMinMaxValue(objData, min, max) = False Then
            ShowMinMaxMsg(Language("PP_Message5"), min, max)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            help_array(row_num, col_num) = objData
        End If

    End Sub

End Class
