' Holds an upper and a lower bird-scale limit as two 16-bit values, shows them in a two-row grid
' and keeps grid and structure in step. ConvertDataFromStructureToDataTable fills the grid and
' snapshots it into help_array. ValueValidation checks each edit against 5 to 50 and restores
' rejected input from that snapshot. UpdateStruct copies the accepted cells back into the
' structure, and CopyData moves the pair to or from conv_buf in the chosen direction.
Imports DalnoMex

Public Class Sys_BirdScaleSetting_Broiler
    Inherits cPlatinumProTable

    Private Structure SysBirdScaleSetting_Bro
        Dim Upper As UInt16
        Dim Lower As UInt16
    End Structure
    Private SysSetting As SysBirdScaleSetting_Bro

    Public Sub New()
        m_intTableCommandID = 142
        enable_send_to = True
        _ShowColumnsHeader = False
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' Upper goes at offset 1 and Lower at offset 3 of conv_buf, two positions apart so each
        ' UInt16 has room, so these offsets fix the buffer layout.
        Call Utilities.ElementConverterA(conv_buf, SysSetting.Upper, data_direction, 1)
        Call Utilities.ElementConverterA(conv_buf, SysSetting.Lower, data_direction, 3)
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        dg_display.CellFormat(0, 1) = "{0:0}"
        dg_display.CellFormat(1, 1) = "{0:0}"
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        Return True

    End Function

    Public Overrides Sub SetRowsAndColsNum()

        m_intTableTotalColumns = 2
        m_intTableTotalRows = 2

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        Call dg_table.AddData(Language("SysSettingBroRow0"), 0, 0)
        Call dg_table.AddData(Language("SysSettingBroRow1"), 1, 0)
        dg_table(0, 1) = SysSetting.Upper
        dg_table(1, 1) = SysSetting.Lower

        UpdateHelpArray(dg_table)

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        ' ValueValidation keeps both rows within 5 to 50, so each cell value fits its UInt16
        ' field.
        SysSetting.Upper = dg_table.Data(0, 1)
        SysSetting.Lower = dg_table.Data(1, 1)
    End Sub

    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable)

        Dim MinValue, MaxValue As Object
        MinValue = 0
        MaxValue = 0
        Dim value As Object = dg_table(row_num, col_num)

        ' A negative or non-numeric entry is undone silently by restoring the last accepted value
        ' from help_array, before any range check.
        If (Not Utilities.CheckMinus(value) Or Not IsNumeric(value)) Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        MinValue = 5
        MaxValue = 50
        
        ' For example, entering 60 fails here, shows the 5 to 50 message and puts back the
        ' previous value; entering 20 passes and becomes the new help_array entry.
        If (Not Utilities.CheckMinMaxValue(value, MinValue, MaxValue)) Then
            Utilities.ShowMinMaxMsg(Language("PP_Message5"), MinValue, MaxValue)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If
        help_array(row_num, col_num) = value
    End Sub

End Class
