' Keeps one growth-day number for a controller table and moves it between a conversion buffer, a
' two-column grid and back. CopyData exchanges the value with conv_buf in whichever direction is
' given. ConvertDataFromStructureToDataTable writes the value into row 0, column 1 and snapshots
' the grid into help_array. That snapshot is what ValueValidation falls back to when an edit is
' rejected. UpdateStruct then reads the accepted cell back into the field.
Imports DalnoMex
Imports SolnoLio
Public Class ACGrowthDay : Inherits cTable


    Public Sub New()
        m_intTableCommandID = Tablesi.ManagementGrowthDay
        enable_send_to = True

    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        Utilities.ElementConverter(conv_buf, m_intGrowthDay, data_direction)

    End Sub
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.ColumnAlignment(0) = Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).HeaderText = CStr(Language("Ac2_Config_Col1")).ToString
        dg_display.TheDataGrid.Columns(1).HeaderText = CStr(Language("Ac2_Config_Col2")).ToString
        dg_display.CellFormat(0, 1) = "{0:0}"
        Return True

    End Function

    Public Overrides Sub SetRowsAndColsNum()
        Me.m_intTableTotalColumns = 2
        Me.m_intTableTotalRows = 2

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        dg_table(0, 0) = Language("Ac2m_intGrowthDay_Row0")
        dg_table(0, 1) = m_intGrowthDay

        UpdateHelpArray(dg_table)

    End Sub
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        ' CShort throws on text or values outside the Short range, so this relies on
        ' ValueValidation having kept the cell numeric and within its limits.
        m_intGrowthDay = CShort(dg_table(0, 1))

    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

        Dim Min As Object = 0
        Dim Max As Object = 0
        Dim CellValue As Object = dg_table(row_num, col_num)
        ' Or evaluates both checks. A negative or non-numeric entry is silently replaced by the
        ' last accepted value held in help_array.
        If ((Utilities.CheckMinus(CellValue)) = False) Or (IsNumeric(CellValue) = False) Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Return
        End If

        Select Case row_num
            Case 0
                Min = 0
                ' The upper limit depends on the table version: 500 for version 1, 360 for version
                ' 2 and 299 for any other. For example, under version 3 an entry of 300 fails, the
                ' 0–299 range message is shown, and the cell reverts.
                Select Case Table_Version
                    Case 1
                        Max = 500
                    Case 2
                        Max = 360S
                    Case Else
                        Max = 299S
                End Select
        End Select

        If Utilities.CheckMinMaxValue(CellValue, Min, Max) = False Then
            Utilities.ShowMinMaxMsg(Language("Ac2_Msg0"), Min, Max)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Return
        End If

        ' Only an accepted value becomes the new revert point for later edits.
        help_array(row_num, col_num) = CellValue
        Return


    End Sub
End Class
