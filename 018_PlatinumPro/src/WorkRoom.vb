' Holds eight Single on/off setpoints, a pair each for two heaters and two fans, shown as a 4-row
' grid whose first column is a read-only label. Values pass through TempToView into the grid and
' through TempToTransmit back into the struct, and CopyData moves the struct to and from conv_buf.
' ValueValidation keeps each row's on and off points apart by diff, with heaters on below off and
' fans on above off. It moves the partner cell when needed and rejects the edit if either value
' leaves the range.
Option Strict Off
Imports DalnoMex

Public Class WorkRoom
    Inherits cPlatinumProTable

    Private Structure WorkRoomControlStructure
        Public Heater1_On As Single
        Public Heater1_Off As Single
        Public Heater2_On As Single
        Public Heater2_Off As Single
        Public Fan1_On As Single
        Public Fan1_Off As Single
        Public Fan2_On As Single
        Public Fan2_Off As Single
    End Structure

    Private m_objStruct As WorkRoomControlStructure

    ''' <summary>
    ''' The row constants also decide which struct fields the two conversion methods read and write.
    ''' </summary>
    Const ON_COL As Byte = 1
    Const OFF_COL As Byte = 2
    Const HEATER1_ROW As Byte = 0
    Const HEATER2_ROW As Byte = 1
    Const FAN1_ROW As Byte = 2
    Const FAN2_ROW As Byte = 3

    Public Sub New()
        m_intTableCommandID = 143

        ' Len of a structure of eight Singles gives 32 bytes.
        m_intRecordSize = Len(m_objStruct)

        enable_send_to = True

    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)

        Dim i As Integer = 1

        ' i starts at 1 and each call handles one Single; this order fixes the field order in
        ' conv_buf for both directions.
        Utilities.ElementConverterA(conv_buf, m_objStruct.Heater1_On, data_direction, i)
        Utilities.ElementConverterA(conv_buf, m_objStruct.Heater1_Off, data_direction, i)
        Utilities.ElementConverterA(conv_buf, m_objStruct.Heater2_On, data_direction, i)
        Utilities.ElementConverterA(conv_buf, m_objStruct.Heater2_Off, data_direction, i)
        Utilities.ElementConverterA(conv_buf, m_objStruct.Fan1_On, data_direction, i)
        Utilities.ElementConverterA(conv_buf, m_objStruct.Fan1_Off, data_direction, i)
        Utilities.ElementConverterA(conv_buf, m_objStruct.Fan2_On, data_direction, i)
        Utilities.ElementConverterA(conv_buf, m_objStruct.Fan2_Off, data_direction, i)

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        Dim i As Integer

        For i = 0 To m_intTableTotalRows - 1

            dg_display.CellFormat(i, ON_COL) = "{0:0.0}"
            dg_display.CellFormat(i, OFF_COL) = "{0:0.0}"

        Next

        dg_display.ColumnAlignment(ON_COL) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(OFF_COL) = DataGridViewContentAlignment.MiddleCenter

        ' Column 0 holds only labels, so it is read-only and ValueValidation skips it.
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.TheDataGrid.Columns(0).HeaderText = CStr(Language("PP_Function"))
        dg_display.TheDataGrid.Columns(1).HeaderText = CStr(Language("PP_ONN"))
        dg_display.TheDataGrid.Columns(2).HeaderText = CStr(Language("PP_OFF"))

        dg_display.SpecialColumnsText(1) = "xxx.xx"
        dg_display.SpecialColumnsText(2) = "xxx.xx"

        Return True

    End Function

    Public Overrides Sub SetRowsAndColsNum()

        m_intTableTotalColumns = 3
        m_intTableTotalRows = 4

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)

        Dim i As Integer
        For i = 0 To m_intTableTotalRows - 1
            ' Labels come from keys WorkRoom0 to WorkRoom3, in row order heater 1, heater 2, fan
            ' 1, fan 2.
            dg_table(i, 0) = Language("WorkRoom" & i).ToString()
        Next

        dg_table(HEATER1_ROW, ON_COL) = TempToView(m_objStruct.Heater1_On)
        dg_table(HEATER2_ROW, ON_COL) = TempToView(m_objStruct.Heater2_On)
        dg_table(FAN1_ROW, ON_COL) = TempToView(m_objStruct.Fan1_On)
        dg_table(FAN2_ROW, ON_COL) = TempToView(m_objStruct.Fan2_On)

        dg_table(HEATER1_ROW, OFF_COL) = TempToView(m_objStruct.Heater1_Off)
        dg_table(HEATER2_ROW, OFF_COL) = TempToView(m_objStruct.Heater2_Off)
        dg_table(FAN1_ROW, OFF_COL) = TempToView(m_objStruct.Fan1_Off)
        dg_table(FAN2_ROW, OFF_COL) = TempToView(m_objStruct.Fan2_Off)

        ' Snapshots the grid into help_array, the values restored when an edit is rejected.
        UpdateHelpArray(dg_table)

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        m_objStruct.Heater1_On = TempToTransmit(dg_table(HEATER1_ROW, ON_COL))
        m_objStruct.Heater2_On = TempToTransmit(dg_table(HEATER2_ROW, ON_COL))
        m_objStruct.Fan1_On = TempToTransmit(dg_table(FAN1_ROW, ON_COL))
        m_objStruct.Fan2_On = TempToTransmit(dg_table(FAN2_ROW, ON_COL))

        m_objStruct.Heater1_Off = TempToTransmit(dg_table(HEATER1_ROW, OFF_COL))
        m_objStruct.Heater2_Off = TempToTransmit(dg_table(HEATER2_ROW, OFF_COL))
        m_objStruct.Fan1_Off = TempToTransmit(dg_table(FAN1_ROW, OFF_COL))
        m_objStruct.Fan2_Off = TempToTransmit(dg_table(FAN2_ROW, OFF_COL))

    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Dim min_val As Object = 0
        Dim max_val As Object = 0
        Dim diff As Object = 0

        Dim ival As Object = dg_table(row_num, col_num)

        If col_num = 0 Then
            Exit Sub
        End If


        ' Non-numeric input or input failing CheckMinus is restored silently.
        If (Not Utilities.CheckMinus(ival)) Or (Not IsNumeric(ival)) Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        Dim new_on, new_off As Object

        ' new_on and new_off hold the row's pair with the edited value in place; the rules below
        ' may move the other one.
        If col_num = ON_COL Then
            new_on = ival
            new_off = dg_table(row_num, OFF_COL)
        Else
            new_off = ival
            new_on = dg_table(row_num, ON_COL)
        End If

        ' Limits are the view form of 0.2 and 50, and diff the view form of 0.2, so all three
        ' follow whatever TempToView and DiffToView return.
        min_val = TempToView(0.2, False)
        max_val = TempToView(50, False)
        diff = Val(DiffToView(0.2))

        Select Case row_num
            ' Heaters keep on at least diff below off: with diff 0.2, entering on 20 where off is
            ' 20.1 gives 20.2 > 20.1, so off moves to 20.2; editing off pushes on down the same
            ' way.
            Case HEATER1_ROW, HEATER2_ROW 'Heater
                If col_num = ON_COL Then
                    If (new_on + diff) > new_off Then
                        new_off = Val(new_on) + diff
                    End If
                Else
                    If (new_off - diff) < new_on Then
                        new_on = Val(new_off) - diff
                    End If
                End If
            ' Fans are the mirror case: on stays at least diff above off, so with diff 0.2,
            ' entering on 25 where off is 24.9 moves off to 24.8.
            Case FAN1_ROW, FAN2_ROW 'Fans
                If col_num = ON_COL Then
                    If (new_on - diff) < new_off Then
                        new_off = Val(new_on) - diff
                    End If
                Else
                    If (new_off + diff) > new_on Then
                        new_on = Val(new_off) + diff
                    End If
                End If
        End Select

        ' The entered value and a moved partner are range-checked. If either fails, the adjustment
        ' above is not written, so both cells keep their old values.
        If Utilities.CheckMinMaxValue(ival, min_val, max_val) = False _
            OrElse (new_on <> dg_table(row_num, ON_COL) AndAlso Utilities.CheckMinMaxValue(new_on, min_val, max_val) = False) _
            OrElse (new_off <> dg_table(row_num, OFF_COL) AndAlso Utilities.CheckMinMaxValue(new_off, min_val, max_val) = False) Then
            ' PP_Message5 shows the limits, and help_array supplies the last accepted value for
            ' the edited cell.
            Utilities.ShowMinMaxMsg(CType(Language("PP_Message5"), String), min_val, max_val)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If


        ' Both cells are stored as accepted, so a moved partner is also what a later rejection
        ' restores.
        help_array(row_num, ON_COL) = new_on
        help_array(row_num, OFF_COL) = new_off

        dg_table(row_num, ON_COL) = new_on
        dg_table(row_num, OFF_COL) = new_off

    End Sub

End Class
