' Edits one block of egg-room ON/OFF set points for a heater, two fans, cooling and a humidifier.
' CopyData moves the block between the structure and conv_buf in a fixed field order.
' ConvertDataFromStructureToDataTable fills a five-row, three-column grid from the structure, and
' UpdateStruct writes the grid back. Temperatures pass through TempToView on the way to the grid
' and TempToTransmit on the way back, while the humidifier pair is copied unchanged.
' ValueValidation keeps each row's ON/OFF pair a minimum gap apart and restores rejected input
' from help_array, which UpdateHelpArray fills with the last accepted values.
Imports DalnoMex

Public Class EggRoom

    Inherits cPlatinumProTable

    ''' <summary>
    ''' Holds the values exchanged with the device; its size, measured in the constructor, becomes
    ''' the record size.
    ''' </summary>
    Private m_objStruct As EggRoomControlStructure

    ''' <summary>
    ''' Grid column indexes; column 0 holds the row labels and is never validated.
    ''' </summary>
    Private Const ON_COL As Byte = 1
    Private Const OFF_COL As Byte = 2

    ''' <summary>
    ''' Grid row indexes; HUMIDIFIER_ROW must stay the last row, because the display formatting and
    ''' the limits treat every row before it as a temperature.
    ''' </summary>
    Private Const HEATER_ROW As Byte = 0
    Private Const FAN1_ROW As Byte = 1
    Private Const FAN2_ROW As Byte = 2
    Private Const COOLING_ROW As Byte = 3
    Private Const HUMIDIFIER_ROW As Byte = 4

    ''' <summary>
    ''' Eight Single temperatures followed by two Short humidifier values; CopyData walks the fields
    ''' in this same order.
    ''' </summary>
    Private Structure EggRoomControlStructure
        Dim HeaterOn As Single
        Dim HeaterOff As Single

        Dim Fan1On As Single
        Dim Fan1Off As Single

        Dim Fan2On As Single
        Dim Fan2Off As Single

        Dim CoolingOn As Single
        Dim CoolingOff As Single

        Dim HumidifierOn As Short
        Dim HumidifierOff As Short
    End Structure

    Public Sub New()
        m_intTableCommandID = 144
        ' With eight four-byte Singles and two two-byte Shorts, this comes to 36.
        m_intRecordSize = Len(m_objStruct)
        enable_send_to = True
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        Dim elem_num As Integer
        ' elem_num is handed to every call as the running element position, so the call order
        ' below is the transfer order and must follow the structure.
        elem_num = 1
        Utilities.ElementConverterA(conv_buf, m_objStruct.HeaterOn, data_direction, elem_num)
        Utilities.ElementConverterA(conv_buf, m_objStruct.HeaterOff, data_direction, elem_num)

        Utilities.ElementConverterA(conv_buf, m_objStruct.Fan1On, data_direction, elem_num)
        Utilities.ElementConverterA(conv_buf, m_objStruct.Fan1Off, data_direction, elem_num)

        Utilities.ElementConverterA(conv_buf, m_objStruct.Fan2On, data_direction, elem_num)
        Utilities.ElementConverterA(conv_buf, m_objStruct.Fan2Off, data_direction, elem_num)

        Utilities.ElementConverterA(conv_buf, m_objStruct.CoolingOn, data_direction, elem_num)
        Utilities.ElementConverterA(conv_buf, m_objStruct.CoolingOff, data_direction, elem_num)

        Utilities.ElementConverterA(conv_buf, m_objStruct.HumidifierOn, data_direction, elem_num)
        Utilities.ElementConverterA(conv_buf, m_objStruct.HumidifierOff, data_direction, elem_num)
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Dim i As Integer

        ' All rows but the last show one decimal. When the loop ends, i equals m_intTableTotalRows
        ' - 1, so with five rows the two lines after it give the humidifier row (4) whole-number
        ' format.
        For i = 0 To m_intTableTotalRows - 2
            dg_display.CellFormat(i, ON_COL) = "{0:0.0}"
            dg_display.CellFormat(i, OFF_COL) = "{0:0.0}"
        Next
        dg_display.CellFormat(i, ON_COL) = "{0:0}"
        dg_display.CellFormat(i, OFF_COL) = "{0:0}"

        dg_display.ColumnAlignment(ON_COL) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(OFF_COL) = DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.TheDataGrid.Columns(0).HeaderText = Me.language("PP_Function")
        dg_display.TheDataGrid.Columns(ON_COL).HeaderText = Me.language("PP_ONN")
        dg_display.TheDataGrid.Columns(OFF_COL).HeaderText = Me.language("PP_OFF")

        dg_display.SpecialColumnsText(ON_COL) = "xxx.xx"
        dg_display.SpecialColumnsText(OFF_COL) = "xxx.xx"
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 3
        m_intTableTotalRows = 5
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        dg_table(HEATER_ROW, 0) = Me.language("EggRoomHeaterTemp")
        ' Both fans share one text, with '#' replaced by the fan number.
        dg_table(FAN1_ROW, 0) = CStr(Me.language("EggRoomFanTemp").ToString().Replace("#", "1"))
        dg_table(FAN2_ROW, 0) = CStr(Me.language("EggRoomFanTemp").ToString().Replace("#", "2"))
        dg_table(COOLING_ROW, 0) = Me.language("PP_Cooling") & " " & Me.language("PP_Temperature")
        dg_table(HUMIDIFIER_ROW, 0) = Me.language("EggRoomHumidifier")

        ' Temperatures are converted for display; the humidifier cells receive the stored value
        ' with no conversion.
        dg_table(HEATER_ROW, ON_COL) = TempToView(m_objStruct.HeaterOn, False)
        dg_table(FAN1_ROW, ON_COL) = TempToView(m_objStruct.Fan1On, False)
        dg_table(FAN2_ROW, ON_COL) = TempToView(m_objStruct.Fan2On, False)
        dg_table(COOLING_ROW, ON_COL) = TempToView(m_objStruct.CoolingOn, False)
        dg_table(HUMIDIFIER_ROW, ON_COL) = m_objStruct.HumidifierOn

        dg_table(HEATER_ROW, OFF_COL) = TempToView(m_objStruct.HeaterOff, False)
        dg_table(FAN1_ROW, OFF_COL) = TempToView(m_objStruct.Fan1Off, False)
        dg_table(FAN2_ROW, OFF_COL) = TempToView(m_objStruct.Fan2Off, False)
        dg_table(COOLING_ROW, OFF_COL) = TempToView(m_objStruct.CoolingOff, False)
        dg_table(HUMIDIFIER_ROW, OFF_COL) = m_objStruct.HumidifierOff

        ' Snapshots the grid into help_array so ValueValidation can restore a cell to its last
        ' accepted value.
        UpdateHelpArray(dg_table)

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        ' Reverses ConvertDataFromStructureToDataTable: temperature cells go back through
        ' TempToTransmit, and humidifier cells are assigned as they are into the Short fields.
        m_objStruct.HeaterOn = TempToTransmit(dg_table(HEATER_ROW, ON_COL))
        m_objStruct.Fan1On = TempToTransmit(dg_table(FAN1_ROW, ON_COL))
        m_objStruct.Fan2On = TempToTransmit(dg_table(FAN2_ROW, ON_COL))
        m_objStruct.CoolingOn = TempToTransmit(dg_table(COOLING_ROW, ON_COL))
        m_objStruct.HumidifierOn = dg_table(HUMIDIFIER_ROW, ON_COL)

        m_objStruct.HeaterOff = TempToTransmit(dg_table(HEATER_ROW, OFF_COL))
        m_objStruct.Fan1Off = TempToTransmit(dg_table(FAN1_ROW, OFF_COL))
        m_objStruct.Fan2Off = TempToTransmit(dg_table(FAN2_ROW, OFF_COL))
        m_objStruct.CoolingOff = TempToTransmit(dg_table(COOLING_ROW, OFF_COL))
        m_objStruct.HumidifierOff = dg_table(HUMIDIFIER_ROW, OFF_COL)
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Dim min As Object = 0
        Dim max As Object = 0
        Dim diff As Object = 0
        Dim cell_value As Object = dg_table(row_num, col_num)
        Dim ON_value As Object
        Dim OFF_value As Object

        If col_num = 0 Then
            'It is label cell
            Exit Sub
        End If


        ' Text that is not numeric, or that CheckMinus rejects, is replaced by the last accepted
        ' value with no message.
        If Not CheckMinus(cell_value) Or Not IsNumeric(cell_value) Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        ' Pairs the edited value with the current value in the other column of the same row, so
        ' the rule below can push that partner.
        If col_num = ON_COL Then
            ON_value = cell_value
            OFF_value = dg_table(row_num, OFF_COL)
        Else
            OFF_value = cell_value
            ON_value = dg_table(row_num, ON_COL)
        End If

        ' Temperature limits are 0.2 to 50 as stored, converted to the display unit. Humidifier ON
        ' is capped at 98 so that OFF pushed to ON + 2 stays within 100, and humidifier OFF is
        ' floored at 2 so that ON pushed to OFF - 2 stays within 0.
        If (row_num < HUMIDIFIER_ROW) Then
            min = TempToView(0.2, False)
            max = TempToView(50, False)
        Else
            min = 0
            max = 100
            If col_num = ON_COL Then
                max = 98
            Else
                min = 2
            End If

        End If

        ' diff is the minimum temperature gap of 0.2 expressed in the display unit.
        diff = Val(DiffToView(0.2))
        ' Narrow the edited cell's range by diff on the side where the paired value is pushed.
        If (row_num < HUMIDIFIER_ROW) Then
            ' The comparison is true for heater ON and for fan or cooling OFF, the cells whose
            ' partner is pushed upward, so only their maximum drops; the other temperature cells
            ' get their minimum raised instead.
            If (row_num = HEATER_ROW) = (col_num = ON_COL) Then
                max = Val(max) - diff
            Else
                min = Val(min) + diff
            End If
        End If

        ' The heater needs OFF at least diff above ON, fans and cooling need ON at least diff
        ' above OFF, and the humidifier needs OFF at least 2 above ON. With diff 0.2, heater ON
        ' edited to 30 while OFF is 29.9 moves OFF to 30.2, and fan OFF edited to 25 while ON is
        ' 25.1 moves ON to 25.2.
        Select Case row_num
            Case HEATER_ROW
                If col_num = ON_COL Then
                    If ((ON_value + diff) > OFF_value) Then
                        OFF_value = Val(ON_value) + diff
                    End If
                Else
                    If ((OFF_value - diff) < ON_value) Then
                        ON_value = Val(OFF_value) - diff
                    End If
                End If
            Case FAN1_ROW, FAN2_ROW, COOLING_ROW

                If col_num = ON_COL Then
                    If ((ON_value - diff) < OFF_value) Then
                        OFF_value = Val(ON_value) - diff
                    End If
                Else
                    If ((OFF_value + diff) > ON_value) Then
                        ON_value = Val(OFF_value) + diff
                    End If
                End If
            ' Example: humidifier ON edited to 50 while OFF is 51 sets OFF to 52.
            Case HUMIDIFIER_ROW
                If col_num = ON_COL Then
                    If ((ON_value + 2) > OFF_value) Then
                        OFF_value = Val(ON_value) + 2
                    End If
                Else
                    If ((OFF_value - 2) < ON_value) Then
                        ON_value = Val(OFF_value) - 2
                    End If
                End If
        End Select


        ' Only the edited cell is range-checked; its limit was already narrowed by the gap, so the
        ' pushed partner stays inside the same bounds. On failure the pushed value is dropped and
        ' only the edited cell reverts. On success, both cells and their help_array copies are
        ' updated together.
        If Not CheckMinMaxValue(cell_value, min, max) Then
            ShowMinMaxMsg(Me.language("PP_Message5"), min, max)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            help_array(row_num, ON_COL) = ON_value
            help_array(row_num, OFF_COL) = OFF_value

            dg_table(row_num, ON_COL) = ON_value
            dg_table(row_num, OFF_COL) = OFF_value

        End If

    End Sub
End Class
