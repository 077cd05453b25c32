Imports System.Windows.Forms
Imports SolnoLio
Imports DalnoMex.Utilities

''' <summary>
''' A one-row table holding a single byte, init_curve, which is edited as a Yes/No combo.
''' </summary>
Public Class Sys_BirdCurve
    Inherits cTable
    Public init_curve As Byte

    ''' <summary>
    ''' C'tor
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        m_intTableCommandID = 118
        _ShowColumnsHeader = False
        m_strTableName = ""
    End Sub

    ''' <summary>
    ''' Convert the data from byte format to the table's structure
    ''' </summary>
    ''' <param name="data_direction">ConvertFrom or ConvertTo</param>
    ''' <remarks></remarks>
    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        ' The single field sits at offset 1 of conv_buf, not at offset 0.
        Dim ptr As Integer = 1

        If Table_Version = 1 Then
            ' The same call reads or writes init_curve, depending on data_direction.
            ElementConverterA(conv_buf, init_curve, data_direction, ptr)
        End If
    End Sub
    ''' <summary>
    ''' Display the table's data on the grid
    ''' </summary>
    ''' <param name="dg_display">Holds the data that is currently been displayed</param>
    ''' <returns>True\False</returns>
    ''' <remarks></remarks>
    Public Overloads Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        If Table_Version = 1 Then
            Return DisplayDataGridVer1(dg_display)
        Else
        End If
    End Function

    ''' <summary>
    ''' Display the table's data
    ''' </summary>
    ''' <param name="dg_display">Holds the data that is currently been displayed</param>
    ''' <returns>True\False</returns>
    ''' <remarks></remarks>
    Private Function DisplayDataGridVer1(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        ' Row 0's value cell is a combo with the PP_Yes_No0 entry first and the PP_Yes_No1 entry
        ' second.
        dg_display.CellPresentation(0, 1) = New DataGridViewComboBoxCell
        dg_display.ComboCellList(0, 1) = Language("PP_Yes_No0")
        dg_display.ComboCellList(0, 1) = Language("PP_Yes_No1")

        Return True
    End Function

    ''' <summary>
    ''' Set The Rows And Columns
    ''' </summary>
    ''' <remarks></remarks>
    Public Overloads Overrides Sub SetRowsAndColsNum()
        If Table_Version = 1 Then
            m_intTableTotalColumns = 2
            ' One row: the label in column 0 and the flag in column 1.
            m_intTableTotalRows = 1
        End If
    End Sub

    ''' <summary>
    ''' Convert the data from Structure to Datatable
    ''' </summary>
    ''' <param name="dg_table">Holds the data to be displayed in a datatable format</param>
    ''' <remarks></remarks>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        If Table_Version = 1 Then
            dg_table(0, 0) = Language("PP_S_Set_Points66")
            dg_table(0, 1) = Language("PP_Yes_No" & init_curve.ToString())
        End If
    End Sub

    ''' <summary>
    ''' Places the data in the table
    ''' </summary>
    ''' <param name="dg_table">Holds the data to be displayed in a datatable format</param>
    ''' <remarks></remarks>
    Public Overloads Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If Table_Version = 1 Then
            ' The flag is read from the display grid's combo cell, because dg_table holds only its
            ' text.
            init_curve = dg_display(0, 1)
        End If
    End Sub

    ''' <summary>
    ''' Validates the value inserted
    ''' </summary>
    ''' <param name="row_num">The selected cell's row</param>
    ''' <param name="col_num">The selected cell's column</param>
    ''' <remarks></remarks>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        If Table_Version = 1 Then
            ' No range check is done here. The only editable cell is the two-entry combo.
            Exit Sub
        End If
    End Sub

End Class
