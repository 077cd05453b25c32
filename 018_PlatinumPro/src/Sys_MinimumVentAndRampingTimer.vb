' Edits and transfers the minimum ventilation and ramping timer record for table command 157 as a
' five-row, two-column grid. ConvertDataFromStructureToDataTable writes the labels and current
' values, then snapshots them with UpdateHelpArray. ValueValidation checks each edited cell
' against its row's range and restores the snapshot value on bad input. UpdateStruct copies the
' grid back into the record, and CopyData moves the record to or from conv_buf. Row 0 is the
' Yes/No ramp enable, rows 1 to 3 are the timers and row 4 is the diff.
Imports SolnoLio
Imports System.Runtime.InteropServices
Imports DalnoMex

Public Class Sys_MinimumVentAndRampingTimer
    Inherits cPlatinumTable

#Region "Structures"
    Private Structure Sys_MinimumVentAndRampingTimer_Struct '19/04/2017
        Dim [Diff] As Single
        Dim [RampingTime] As Short
        Dim [VentilationChange] As Short
        Dim [MinimumOff] As Short
        Dim [RampEnable] As Byte
    End Structure
#End Region

#Region "Definitions"
    ''' <summary>
    ''' Single record shared by the grid methods and CopyData.
    ''' </summary>
    Private m_objStruct As Sys_MinimumVentAndRampingTimer_Struct
#End Region

    Public Sub new()
        m_intTableCommandID = 157
        _ShowColumnsHeader = False
        Me.enable_send_to = True
    End Sub

#Region "InitializeTable"
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
    End Sub
#End Region

#Region "Data Convertion"
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' Cursor into conv_buf, starting at 1. The calls follow the structure's field order and
        ' then the extra alarm byte, so their order fixes the byte layout.
        Dim i As Integer = 1
        
        ElementConverterA(conv_buf, m_objStruct.Diff, data_direction, i)        'n242-n243
        ElementConverterA(conv_buf, m_objStruct.RampingTime, data_direction, i) 'n244-n245
        ElementConverterA(conv_buf, m_objStruct.VentilationChange, data_direction, i) 'n246-n247
        ElementConverterA(conv_buf, m_objStruct.MinimumOff, data_direction, i)         'n248-n249
        ElementConverterA(conv_buf, m_objStruct.RampEnable, data_direction, i)  'n250
        ' Fills the alarm-enable byte so the record stays complete. Its value is not kept in the
        ' structure; this local keeps the last value read from the device across calls.
        Static Alarm_Enable As Byte
        ElementConverterA(conv_buf, Alarm_Enable, data_direction, i) 'n251
    End Sub

#End Region

#Region "Data Prepare"

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        ' The row 0 value cell becomes a combo whose two entries are the PP_Yes_No0 and PP_Yes_No1
        ' texts, in that order. This matches the key that is built from RampEnable when the table
        ' is filled.
        dg_display.CellPresentation(0, 1) = New DataGridViewComboBoxCell
        dg_display.ComboCellList(0, 1) = Language("PP_Yes_No0")
        dg_display.ComboCellList(0, 1) = Language("PP_Yes_No1")
        ' The diff row shows one decimal place.
        dg_display.CellFormat(4, 1) = "{0:0.0}"
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalRows = 5
        m_intTableTotalColumns = 2
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        'Build the table
        dg_table(0, 0, -1) = Language("Sys_MinimumVentAndRampingTimer_Struct.RampingEnable")
        dg_table(1, 0, -1) = Language("Sys_MinimumVentAndRampingTimer_Struct.IncreaseDecrease")
        dg_table(2, 0, -1) = Language("Sys_MinimumVentAndRampingTimer_Struct.VentilationChange")
        dg_table(3, 0, -1) = Language("Sys_MinimumVentAndRampingTimer_Struct.MinimumOff")
        dg_table(4, 0, -1) = Language("Sys_MinimumVentAndRampingTimer_Struct.Diff")

        ' The key is built from the byte, so a RampEnable of 1 looks up PP_Yes_No1.
        dg_table.AddData(Language("PP_Yes_No" & m_objStruct.RampEnable), 0, 1)
        dg_table(1, 1, -1) = m_objStruct.RampingTime
        dg_table(2, 1, -1) = m_objStruct.VentilationChange
        dg_table(3, 1, -1) = m_objStruct.MinimumOff
        ' The diff is shown through DiffToView, and UpdateStruct reverses it with DiffToTransmit.
        dg_table(4, 1, -1) = DiffToView(m_objStruct.Diff)
        UpdateHelpArray(dg_table)
    End Sub
#End Region

#Region "Data Update"
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        ' Ramp enable is read from the display cell rather than the table, because row 0 holds a
        ' combo cell.
        m_objStruct.RampEnable = dg_display.Item(0, 1)
        m_objStruct.RampingTime = dg_table(1, 1, -1)
        m_objStruct.VentilationChange = dg_table(2, 1, -1)
        m_objStruct.MinimumOff = dg_table(3, 1, -1)
        m_objStruct.Diff = DiffToTransmit(dg_table(4, 1, -1))

    End Sub
#End Region

#Region "Value Validation"
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim low As Object = 0
        Dim high As Object = 0
        Dim str_val As Object = dg_table(row_num, col_num, -1)  'Get the string
        ' Row 0 is the combo cell and needs no numeric check.
        If row_num = 0 Then Exit Sub
        ' Non-numeric text, or text that fails CheckMinus, is replaced by the last accepted value
        ' from help_array without any message.
        If (CheckMinus(str_val) = False) Or (Not IsNumeric(str_val)) Then
            dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
            Exit Sub
        End If
        Select Case row_num
            Case 1
                low = 10 : high = 300
            Case 2
                low = 5 : high = 50
            Case 3
                low = 10 : high = 300
            Case 4
                ' The diff limits pass through DiffToView so that they are compared in the same
                ' units the grid shows.
                high = DiffToView(10.0!)  'high
                low = DiffToView(0.56!) 'low
            Case Else
                Exit Sub
        End Select
        ' Example: 60 entered in row 2 is outside 5 to 50, so the message lists those limits and
        ' the cell reverts to its help_array value.
        If CheckMinMaxValue(str_val, low, high) = False Then
            ShowMinMaxMsg(Language("PP_Message5"), low, high)  'Update the user on the limitations
            dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
            Exit Sub
        End If
        ' An accepted value becomes the new fallback for later bad edits to this cell.
        help_array(row_num, col_num) = str_val 'Put the value into help array
    End Sub
#End Region
End Class
