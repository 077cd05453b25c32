' Edits the egg room alarm set points as a five-row, two-column grid and moves them between that
' grid and a fixed binary record. CopyData packs or unpacks the record buffer in field order.
' ConvertDataFromStructureToDataTable fills the labels and values, then snapshots them with
' UpdateHelpArray. ValueValidation checks each edited cell against that snapshot in help_array and
' keeps the low/high pairs ordered. UpdateStruct writes the grid back into the structure, so every
' method depends on the same row order.
Imports DalnoMex
Public Class Sys_EggRoomSetPoint
    Inherits cPlatinumProTable
#Region "Structures"

    ''' <summary>
    ''' Field order and types define the record's byte layout that CopyData walks, and the record
    ''' size is taken from this structure, so changing a field shifts every later one.
    ''' </summary>
    Private Structure StructEggRoomSetPoint
        Dim LowTemperatureAlarm As Single
        Dim HighTemperatureAlarm As Single
        Dim LowHumidityAlarm As Short
        Dim HighHumidityAlarm As Short
        Dim AlarmDelay As Short
        ''' <summary>
        ''' Dummy is transferred in both directions but never shown or edited, so it keeps whatever
        ''' value was last copied in.
        ''' </summary>
        Dim Dummy As Short
    End Structure

#End Region

#Region "Variables"

    Dim m_objStruct As StructEggRoomSetPoint
#End Region

#Region "NewMethods"
    Public Sub New()
        MyBase.New()
        Me.m_intTableCommandID = 76
        Me.m_intRecordSize = Len(m_objStruct)
        Me.enable_send_to = True
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' One index is threaded through every call, so fields are read or written one after
        ' another in declaration order; the same sequence serves both directions, and a call left
        ' out or moved would misalign all later fields.
        Dim index As Integer = 1
        ElementConverterA(conv_buf, m_objStruct.LowTemperatureAlarm, data_direction, index)
        ElementConverterA(conv_buf, m_objStruct.HighTemperatureAlarm, data_direction, index)
        ElementConverterA(conv_buf, m_objStruct.LowHumidityAlarm, data_direction, index)
        ElementConverterA(conv_buf, m_objStruct.HighHumidityAlarm, data_direction, index)
        ElementConverterA(conv_buf, m_objStruct.AlarmDelay, data_direction, index)
        ElementConverterA(conv_buf, m_objStruct.Dummy, data_direction, index)
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.CellFormat(0, 1) = "{0:0.0}"
        dg_display.CellFormat(1, 1) = "{0:0.0}"
        dg_display.TheDataGrid.Columns(0).HeaderText = Language.Item("PP_Alarm")
        dg_display.TheDataGrid.Columns(1).HeaderText = ""
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2
        m_intTableTotalRows = 5
    End Sub

    ''' <summary>
    ''' Rows 0 and 1 hold the low/high temperature pair and rows 2 and 3 the low/high humidity pair;
    ''' ValueValidation relies on each high row sitting directly below its low row.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        dg_table.Item(0, 0) = Language.Item("PP_LowTemperature")
        dg_table.Item(1, 0) = Language.Item("PP_HighTemperature")
        dg_table.Item(2, 0) = Language.Item("PP_LowHumidity")
        dg_table.Item(3, 0) = Language.Item("PP_HighHumidity")
        dg_table.Item(4, 0) = Language.Item("PP_Delay") & "(" & Language.Item("PP_Minute") & ")"
        dg_table.Item(0, 1) = TempToView(m_objStruct.LowTemperatureAlarm, False)
        dg_table.Item(1, 1) = TempToView(m_objStruct.HighTemperatureAlarm, False)
        dg_table.Item(2, 1) = m_objStruct.LowHumidityAlarm
        dg_table.Item(3, 1) = m_objStruct.HighHumidityAlarm
        dg_table.Item(4, 1) = m_objStruct.AlarmDelay
        ' This snapshot is what ValueValidation restores a cell from when an entry is rejected.
        UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        ' Temperatures go back through TempToTransmit, the counterpart of the TempToView used for
        ' display; humidity and delay cells are converted implicitly to Short.
        m_objStruct.LowTemperatureAlarm = TempToTransmit(dg_table.Item(0, 1))
        m_objStruct.HighTemperatureAlarm = TempToTransmit(dg_table.Item(1, 1))
        m_objStruct.LowHumidityAlarm = dg_table.Item(2, 1)
        m_objStruct.HighHumidityAlarm = dg_table.Item(3, 1)
        m_objStruct.AlarmDelay = dg_table.Item(4, 1)
    End Sub

    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable)
        Dim minvalue As Object = 0
        Dim maxvalue As Object = 0
        Dim cellValue As Object = dg_table.Item(row_num, col_num)
        ' A non-numeric entry, or one rejected by CheckMinus, is replaced with the last accepted
        ' value before any range check.
        If CheckMinus(cellValue) = False Or Not IsNumeric(cellValue) Then
            dg_table.Item(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If
        Select Case row_num
            Case 0
                ' The limits pass through TempToView too, so they are in the same display unit as
                ' the cell being checked.
                minvalue = TempToView(0.2, False)
                maxvalue = TempToView(50, False)
                If CheckMinMaxValue(cellValue, minvalue, maxvalue) Then
                    ' Raising the low alarm above the high one drags the high alarm up to match;
                    ' for example, low 30 against high 25 sets the high cell to 30.0 and records
                    ' it as accepted.
                    If Val(dg_table.Item(row_num, col_num)) > Val(dg_table.Item(row_num + 1, col_num)) Then
                        dg_table.Item(row_num + 1, col_num) = String.Format("{0:0.0}", Val(dg_table.Item(row_num, col_num)))
                        help_array(row_num + 1, col_num) = cellValue
                    End If
                End If
            Case 1
                minvalue = TempToView(0.2, False)
                maxvalue = TempToView(50, False)
                If CheckMinMaxValue(cellValue, minvalue, maxvalue) Then
                    ' Mirror case: lowering the high alarm below the low one pulls the low alarm
                    ' down to the same value.
                    If Val(dg_table.Item(row_num, col_num)) < Val(dg_table.Item(row_num - 1, col_num)) Then
                        dg_table.Item(row_num - 1, col_num) = String.Format("{0:0.0}", Val(dg_table.Item(row_num, col_num)))
                        help_array(row_num - 1, col_num) = cellValue
                    End If
                End If
            Case 2
                minvalue = 0
                maxvalue = 100
                If CheckMinMaxValue(cellValue, minvalue, maxvalue) Then
                    If Val(dg_table.Item(row_num, col_num)) > Val(dg_table.Item(row_num + 1, col_num)) Then
                        dg_table.Item(row_num + 1, col_num) = String.Format("{0:0}", Val(dg_table.Item(row_num, col_num)))
                        help_array(row_num + 1, col_num) = cellValue
                    End If
                End If
            Case 3
                minvalue = 0
                maxvalue = 100
                If CheckMinMaxValue(cellValue, minvalue, maxvalue) Then
                    If Val(dg_table.Item(row_num, col_num)) < Val(dg_table.Item(row_num - 1, col_num)) Then
                        dg_table.Item(row_num - 1, col_num) = String.Format("{0:0}", Val(dg_table.Item(row_num, col_num)))
                        help_array(row_num - 1, col_num) = cellValue
                    End If
                End If
            Case 4
                minvalue = 0
                maxvalue = 999
        End Select
        ' This check covers every row; rows 0 to 3 repeat the check above, and row 4 (0 to 999) is
        ' checked only here. A failure shows the limits and restores the previous value, while a
        ' pass makes the entry the new value to restore from.
        If Not CheckMinMaxValue(cellValue, minvalue, maxvalue) Then
            ShowMinMaxMsg(Language.Item("PP_Message5"), minvalue, maxvalue)
            dg_table.Item(row_num, col_num) = help_array(row_num, col_num)
        Else
            help_array(row_num, col_num) = cellValue
        End If
    End Sub

#End Region

End Class
