' The hysteresis and the below-heat flag move between conv_buf and the humidity field in that
' order. The grid shows the flag as one of the two PP_Yes_No texts in a combo cell, and
' UpdateStruct takes it back from dg_display rather than from the grid table. Only the hysteresis
' is range-checked; for any table version but 2, every method leaves the data unchanged.
Imports DalnoMex
Imports SolnoLio

''' <summary>
''' Humidity set points, sent with command 108: the humidity hysteresis and whether humidity
''' treatment works below heat, as Sys_Humidity_struct lays them out. Only table version 2 is
''' handled.
''' </summary>
Public Class Sys_Humidity
    Inherits cTable

    Dim humidity As Sys_Humidity_struct

    Public Sub New()
        m_intTableCommandID = 108
        _ShowColumnsHeader = False
        m_strTableName = ""
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        Select Case Table_Version
            Case 2
                ' Buffer order: hysteresis first, then the below-heat flag.
                Dim converters_count As Integer = 1
                ElementConverterA(conv_buf, humidity.Humidity_Hyst, data_direction, converters_count)
                ElementConverterA(conv_buf, humidity.Humidity_Below_heat, data_direction, converters_count)
        End Select
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Select Case Table_Version
            Case 2
                dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
                dg_display.TheDataGrid.Columns(0).ReadOnly = True
                ' Below heat is a no/yes choice; its position is the stored value.
                dg_display.CellPresentation(1, 1) = New DataGridViewComboBoxCell
                ' The list order, key 0 then key 1, must match the number appended to the key when
                ' the grid is filled.
                dg_display.ComboCellList(1, 1) = Language("PP_Yes_No0")
                dg_display.ComboCellList(1, 1) = Language("PP_Yes_No1")
                ' For any other version no Return is reached and the function gives False.
                Return True
        End Select
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        Select Case Table_Version
            Case 2
                m_intTableTotalColumns = 2
                m_intTableTotalRows = 2
        End Select
    End Sub

    ''' <summary>
    ''' Labels PP_Set_Points14 and 15.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Select Case Table_Version
            Case 2
                Dim i As Integer
                For i = 0 To m_intTableTotalRows - 1
                    dg_table.AddData(Language("PP_Set_Points" & (i + 14)), i, 0)
                Next
                dg_table(0, 1) = humidity.Humidity_Hyst
                ' The stored flag picks the text by number: 1 gives PP_Yes_No1, the second entry
                ' of the combo list.
                dg_table(1, 1) = Language("PP_Yes_No" & humidity.Humidity_Below_heat)
                ' Snapshot used by ValueValidation to restore a refused hysteresis.
                UpdateHelpArray(dg_table)
        End Select
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Select Case Table_Version
            Case 2
                humidity.Humidity_Hyst = dg_table(0, 1)
                ' The grid table holds the label text for this row, so the flag is read from
                ' dg_display instead.
                humidity.Humidity_Below_heat = dg_display(1, 1)
        End Select
    End Sub

    ''' <summary>
    ''' The hysteresis is 1 to 10; below heat is a choice and needs no check.
    ''' </summary>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        ' Row 1 is the combo row and returns before any check, so its help_array entry is not
        ' updated here.
        If Table_Version <> 2 Or row_num = 1 Then Exit Sub
        Dim objData As Object = dg_table(row_num, col_num)

        If objData.ToString = "" Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If
        If CheckMinus(objData) = False Or IsNumeric(objData) = False Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        ' The same literal limits, 1 and 10, go to the check and to the message, so both must
        ' change together.
        If CheckMinMaxValue(objData, 1, 10) = False Then
            ShowMinMaxMsg(Language("PP_Message5"), 1, 10)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            help_array(row_num, col_num) = objData
        End If
    End Sub

End Class
