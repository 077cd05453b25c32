' Holds a lighting schedule (sunrise, sunset and the increase settings) and maps it to a
' two-column, six-row grid and back, for table version 4 only. CopyData moves the fields through
' conv_buf. ConvertDataFromStructureToDataTable fills the grid and snapshots it with
' UpdateHelpArray. ValueValidation checks each edit and reverts to the snapshot on rejection.
' UpdateStruct copies the grid back into the structure. For any other version every method does
' nothing, and PrepareGridForDisplay returns False.
Imports System.Windows.Forms
Imports DalnoMex
Imports SolnoLio

Public Class Sys_Light
    Inherits cTable

    ''' <summary>
    ''' Working copy of the schedule shared by conversion, grid fill and grid read-back; Dummy is
    ''' converted but never shown or edited.
    ''' </summary>
    Dim light As Sys_Light_Struct


    Public Sub New()
        m_intTableCommandID = 111
        _ShowColumnsHeader = False
        m_strTableName = ""
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        Select Case Table_Version
            Case 4
                CopyDataVer4(data_direction)
        End Select
    End Sub

    Private Sub CopyDataVer4(ByVal data_direction As DalnoMex.DataDirection)
        ' These calls follow buffer order, not grid row order: Increase_Addition is third here but
        ' row 5 on the grid, so editing one list never means reordering the other.
        Dim converters_count As Integer = 1

        ElementConverterA(conv_buf, light.Sunrise, data_direction, converters_count)
        ElementConverterA(conv_buf, light.Sunset, data_direction, converters_count)
        ElementConverterA(conv_buf, light.Increase_Addition, data_direction, converters_count)
        ElementConverterA(conv_buf, light.Dummy, data_direction, converters_count)

        ElementConverterA(conv_buf, light.Increase_Day, data_direction, converters_count)
        ElementConverterA(conv_buf, light.Increase_Cycle, data_direction, converters_count)
        ElementConverterA(conv_buf, light.Increase_Time, data_direction, converters_count)
    End Sub


    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Select Case Table_Version
            Case 4
                Return DisplayDataGridVer4(dg_display)
            ' Falling through a Function without Return yields False in VB.
            Case Else

        End Select
    End Function

    Private Function DisplayDataGridVer4(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        Dim row_num As Integer
        ' SetRowsAndColsNum sets six rows for version 4, so rows 0 to 5 of the value column show
        ' whole numbers.
        For row_num = 0 To m_intTableTotalRows - 1
            dg_display.CellFormat(row_num, 1) = "{0:0}"
        Next row_num

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        Select Case Table_Version
            Case 4
                m_intTableTotalColumns = 2
                m_intTableTotalRows = 6
        End Select
    End Sub


    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Select Case Table_Version
            Case 4
                UpdateDataGridVer4(dg_table)
        End Select
    End Sub

    Private Sub UpdateDataGridVer4(ByRef dg_table As datagridTable)
        Dim i As Integer
        For i = 0 To m_intTableTotalRows - 1
            ' Row labels use keys PP_S_Set_Points46 to PP_S_Set_Points51 for rows 0 to 5.
            dg_table.AddData(Language("PP_S_Set_Points" & (i + 46)), i, 0)
        Next

        ' Row mapping is fixed here and must match UpdateStructVer4 and the ranges in
        ' ValueValidationVer4.
        dg_table(0, 1) = light.Sunrise
        dg_table(1, 1) = light.Sunset
        dg_table(2, 1) = light.Increase_Day
        dg_table(3, 1) = light.Increase_Cycle
        dg_table(4, 1) = light.Increase_Time
        dg_table(5, 1) = light.Increase_Addition

        UpdateHelpArray(dg_table)
    End Sub


    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Select Case Table_Version
            Case 4
                UpdateStructVer4(dg_table, dg_display)
        End Select
    End Sub

    Private Sub UpdateStructVer4(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        ' Reads back from dg_table with the same row mapping used when filling it.
        light.Sunrise = dg_table(0, 1)
        light.Sunset = dg_table(1, 1)
        light.Increase_Day = dg_table(2, 1)
        light.Increase_Cycle = dg_table(3, 1)
        light.Increase_Time = dg_table(4, 1)
        light.Increase_Addition = dg_table(5, 1)
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Select Case Table_Version
            Case 4
                ValueValidationVer4(row_num, col_num, dg_table)
        End Select
    End Sub


    Private Sub ValueValidationVer4(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim min As Object = 0
        Dim max As Object = 0
        Dim objData As Object = dg_table(row_num, col_num)

        ' Empty or non-numeric input is not reported; the cell silently reverts to the last
        ' accepted value held in help_array.
        If objData.ToString = "" Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If
        If CheckMinus(objData) = False Or IsNumeric(objData) = False Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        ' Rows 3 and 4 bound each other. If the Increase_Time cell holds 30, Increase_Cycle must
        ' be 30 to 999. If Increase_Cycle holds 60, Increase_Time must be 0 to 60.
        Select Case row_num
            Case 0, 1
                max = 99
                min = 0
            Case 2
                max = 999
                min = 0
            Case 3
                max = 999
                min = dg_table(row_num + 1, col_num)
            Case 4
                min = 0
                max = dg_table(row_num - 1, col_num)
            Case 5
                max = 100
                min = 0
        End Select

        If CheckMinMaxValue(objData, min, max) = False Then
            ShowMinMaxMsg(Language("PP_Message5"), min, max)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        Else
            ' Recording the accepted value makes it the fallback for the next rejected edit of
            ' this cell.
            help_array(row_num, col_num) = objData
        End If

    End Sub

End Class
