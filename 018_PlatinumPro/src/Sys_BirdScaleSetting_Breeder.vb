' Holds a breeder scale setting of upper and lower values for females and for males, and moves
' them between a device buffer and a six-row editing grid. CopyData fills or reads the four values
' through conv_buf in a fixed field order. ConvertDataFromStructureToDataTable shows them in
' column 1 under the female and male header rows and seeds help_array through UpdateHelpArray.
' ValueValidation checks each edit against 5 to 50 and restores the last accepted value on
' failure, and UpdateStruct copies the grid back into the fields.
Imports DalnoMex
Public Class Sys_BirdScaleSetting_Breeder
    Inherits cPlatinumProTable

    ''' <summary>
    ''' One sex's pair of 16-bit limits; one instance is kept for females and one for males.
    ''' </summary>
    Private Structure SysBirdScaleSetting_Bre

        Dim Upper As UInt16
        Dim Lower As UInt16
    End Structure

    Private SysSettingFemale As SysBirdScaleSetting_Bre
    Private SysSettingMale As SysBirdScaleSetting_Bre

    Public Sub New()
        m_intTableCommandID = &H76
        enable_send_to = True
        _ShowColumnsHeader = False
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        ' Buffer conversion starts at index 1, not 0; the four calls run female upper, female
        ' lower, male upper, male lower, so changing their order changes the buffer layout.
        Dim start_index As Integer = 1
        Utilities.ElementConverterA(conv_buf, SysSettingFemale.Upper, data_direction, start_index)
        Utilities.ElementConverterA(conv_buf, SysSettingFemale.Lower, data_direction, start_index)
        Utilities.ElementConverterA(conv_buf, SysSettingMale.Upper, data_direction, start_index)
        Utilities.ElementConverterA(conv_buf, SysSettingMale.Lower, data_direction, start_index)

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        ' Rows 0 and 3 are section headers for female and male, and their value cells are left
        ' empty.
        dg_display.SetRowAsHeader(0)
        dg_display.CellFormat(1, 1) = "{0:0}"
        dg_display.CellFormat(2, 1) = "{0:0}"

        dg_display.SetRowAsHeader(3)
        dg_display.CellFormat(4, 1) = "{0:0}"
        dg_display.CellFormat(5, 1) = "{0:0}"

        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        dg_display.ColumnAlignment(0) = Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = Windows.Forms.DataGridViewContentAlignment.MiddleCenter

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        ' Two columns (caption, value) by six rows: header, upper and lower for each sex.
        m_intTableTotalColumns = 2
        m_intTableTotalRows = 6

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        dg_table(0, 0) = Language.Item("PP_Sexed_Mixed2")
        dg_table(1, 0) = Language.Item("SysSettingBroRow0")
        dg_table(2, 0) = Language.Item("SysSettingBroRow1")
        dg_table(3, 0) = Language.Item("PP_Sexed_Mixed3")
        dg_table(4, 0) = Language.Item("SysSettingBroRow0")
        dg_table(5, 0) = Language.Item("SysSettingBroRow1")

        dg_table(0, 1) = ""
        dg_table(1, 1) = SysSettingFemale.Upper
        dg_table(2, 1) = SysSettingFemale.Lower

        dg_table(3, 1) = ""
        dg_table(4, 1) = SysSettingMale.Upper
        dg_table(5, 1) = SysSettingMale.Lower

        ' Stores the values just shown as the fallback that ValueValidation restores when an edit
        ' is rejected.
        UpdateHelpArray(dg_table)

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        ' Rows 1-2 hold the female values and rows 4-5 the male values, matching the layout
        ' written in ConvertDataFromStructureToDataTable.
        SysSettingFemale.Upper = dg_table(1, 1)
        SysSettingFemale.Lower = dg_table(2, 1)

        SysSettingMale.Upper = dg_table(4, 1)
        SysSettingMale.Lower = dg_table(5, 1)
    End Sub
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

        Dim Min As Object = 0
        Dim Max As Object = 0
        Dim ValueToCheck As Object = dg_table(row_num, col_num)

        'Check Empty values And minus value
        If Not Utilities.CheckMinus(ValueToCheck) Or Not IsNumeric(ValueToCheck) Then
            ' A rejected entry is replaced by the last accepted value from help_array, with no
            ' message.
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        Min = 5
        Max = 50
        ' Out-of-range input such as 60 shows the range message and reverts, while an accepted
        ' value such as 20 becomes the new fallback in help_array.
        If Not Utilities.CheckMinMaxValue(ValueToCheck, Min, Max) Then
            Utilities.ShowMinMaxMsg(Language.Item("PP_Message5"), Min, Max)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            help_array(row_num, col_num) = ValueToCheck
        End If

    End Sub

End Class
