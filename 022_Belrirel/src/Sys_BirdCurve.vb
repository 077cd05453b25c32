' Presents a single byte, init_curve, as a one-row yes/no table. CopyData moves that byte through
' conv_buf, the grid shows a label and a combo cell, and UpdateStruct stores the combo's value
' back into init_curve. Each override acts only when Table_Version is 1.
Imports System.Windows.Forms
Imports SolnoLio
Imports DalnoMex
Imports DalnoMex.Utilities

Public Class Sys_BirdCurve
    Inherits cTable
    ''' <summary>
    ''' The single byte this table exchanges through conv_buf and edits in row 0.
    ''' </summary>
    Private init_curve As Byte

    Public Sub New()
        MyBase.New()
        m_intTableCommandID = 119
        _ShowColumnsHeader = False
        m_strTableName = ""

    End Sub

    Public Overrides Sub CopyData(data_direction As DataDirection)
        Dim Length As Integer


        Length = 1

        Select Case Table_Version
            Case 1
                ElementConverter(conv_buf, Me.init_curve, data_direction, Length, IsBigEndian)

        End Select

    End Sub


    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Select Case Table_Version
            Case 1
                Return DisplayDataGridVer1(dg_display)
        End Select
    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.set_ColumnAlignment(1, DataGridViewContentAlignment.MiddleCenter)

        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        dg_display.CellPresentation(0, 1) = New DataGridViewComboBoxCell

        dg_display.ComboCellList(0, 1) = Language("PPE_Combo_Yes_No0")
        dg_display.ComboCellList(0, 1) = Language("PPE_Combo_Yes_No1")
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        Select Case Table_Version
            Case 1
                m_intTableTotalColumns = 2
                m_intTableTotalRows = 1

        End Select
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Select Case Table_Version
            Case 1
                dg_table(0, 0) = Language("PPE_Set_Curve")
                ' The value cell is always filled with the PPE_Combo_Yes_No0 text rather than a
                ' label derived from init_curve, and UpdateHelpArray is not called here.
                dg_table(0, 1) = Language("PPE_Combo_Yes_No0")
        End Select
    End Sub

    Public Overloads Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Select Case Table_Version
            Case 1
                ' Whatever dg_display returns for the combo cell is assigned straight to the Byte
                ' field.
                init_curve = dg_display(0, 1)
        End Select
    End Sub

    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable)
        Select Case Table_Version
            Case 1

        End Select
    End Sub

End Class
