' Holds a 21-entry table of day, start, stop, delay and duration Shorts. CopyData moves it between
' conv_buf and the struct array. The conversion methods move it between the struct array and a
' 20-row, 5-column grid, where grid row r maps to element r + 1, so element 0 is transferred but
' never shown. ValueValidation checks each edited cell against help_array, which holds the last
' accepted values, and then either accepts the entry or puts the old value back.
Option Strict Off
Imports DalnoMex

Public Class AmmoniaTreatmentPre
    Inherits cPlatinumProTable

    Private Structure AmmoniaControlPre
        Public Day As Short
        Public StartVal As Short
        Public StopVal As Short
        Public Delay As Short
        Public Duration As Short
    End Structure

    ''' <summary>
    ''' 21 records go through the buffer, one more than the 20 grid rows set in SetRowsAndColsNum.
    ''' </summary>
    Const ARRAY_SIZE As Byte = 21
    Private m_objStruct(ARRAY_SIZE - 1) As AmmoniaControlPre

    Public Sub New()
        m_intTableCommandID = 225

        enable_send_to = True
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)

        Dim i As Integer = 1
        Dim index As Integer = 0

        ' i starts at 1 and is passed to every call as the buffer position, five Shorts per
        ' record; one order serves both directions, so reordering these calls changes the field
        ' order in conv_buf.
        Do
            Utilities.ElementConverterA(conv_buf, m_objStruct(index).Day, data_direction, i)
            Utilities.ElementConverterA(conv_buf, m_objStruct(index).StartVal, data_direction, i)
            Utilities.ElementConverterA(conv_buf, m_objStruct(index).StopVal, data_direction, i)
            Utilities.ElementConverterA(conv_buf, m_objStruct(index).Delay, data_direction, i)
            Utilities.ElementConverterA(conv_buf, m_objStruct(index).Duration, data_direction, i)
            index = index + 1
        Loop Until index > (ARRAY_SIZE - 1)

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Dim i As Integer
        For i = 0 To m_intTableTotalColumns - 1

            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
            dg_display.ColumnFormat(i) = "{0:0}"
            ' Headers come from language keys AmmoniaTablePrecision0 to AmmoniaTablePrecision4.
            dg_display.TheDataGrid.Columns(i).HeaderText = CType(Language("AmmoniaTablePrecision" & i), String)

        Next

        Return True

    End Function

    Public Overrides Sub SetRowsAndColsNum()

        m_intTableTotalColumns = 5
        m_intTableTotalRows = 20

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        Dim i As Integer

        For i = 0 To m_intTableTotalRows - 1

            ' Row i shows element i + 1; UpdateStruct uses the same offset, so edits land on the
            ' element they came from.
            dg_table(i, 0) = m_objStruct(i + 1).Day
            dg_table(i, 1) = m_objStruct(i + 1).StartVal
            dg_table(i, 2) = m_objStruct(i + 1).StopVal
            dg_table(i, 3) = m_objStruct(i + 1).Delay
            dg_table(i, 4) = m_objStruct(i + 1).Duration

        Next

        ' Snapshots the grid into help_array, the values ValueValidation restores on rejection.
        UpdateHelpArray(dg_table)

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        Dim i As Integer
        For i = 0 To m_intTableTotalRows - 1

            m_objStruct(i + 1).Day = dg_table(i, 0)
            m_objStruct(i + 1).StartVal = dg_table(i, 1)
            m_objStruct(i + 1).StopVal = dg_table(i, 2)
            m_objStruct(i + 1).Delay = dg_table(i, 3)
            m_objStruct(i + 1).Duration = dg_table(i, 4)

        Next
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Dim min_val As Object = 0
        Dim max_val As Object = 0
        Dim diff As Object = 2

        Dim ival As Object = dg_table(row_num, col_num)

        If MemoryVersion >= 24 And col_num = 0 Then
            ' A value failing CheckMinus or IsNumeric is silently replaced by the last accepted
            ' one.
            If (Not Utilities.CheckMinus(ival) Or Not IsNumeric(ival)) Then
                dg_table(row_num, col_num) = help_array(row_num, col_num)
                Exit Sub
            End If

        Else
            If (Not Utilities.CheckMinus(ival) Or Not IsNumeric(ival)) Then
                dg_table(row_num, col_num) = help_array(row_num, col_num)
                Exit Sub
            End If
        End If

        Select Case col_num

            ' Day allows 0 to 999, or -7 to 999 when MemoryVersion is 24 or higher.
            Case 0
                max_val = 999
                If MemoryVersion >= 24 Then
                    min_val = -7
                Else
                    min_val = 0
                End If
            ' Start exits early because it may also move stop, which must stay at least diff (2)
            ' below start: entering start 30 with stop 29 gives 30 < 31, so stop becomes 28 in
            ' grid and help_array.
            Case 1
                max_val = 100
                min_val = 0
                If Utilities.CheckMinMaxValue(ival, min_val, max_val) = True Then
                    If (Val(ival) < (Val(dg_table(row_num, 2) + diff))) Then
                        dg_table(row_num, 2) = ival - diff
                        help_array(row_num, 2) = dg_table(row_num, 2)
                    End If
                    help_array(row_num, col_num) = ival
                Else
                    Utilities.ShowMinMaxMsg(CType(Language("PB_Message5"), String), min_val, max_val)
                    dg_table(row_num, col_num) = help_array(row_num, col_num)
                End If
                Exit Sub

            Case 2
                ' Stop's upper limit is the row's current start minus 2, e.g. start 40 allows stop
                ' 0 to 38.
                max_val = dg_table(row_num, 1) - diff
                min_val = 0

            Case 3, 4
                max_val = 9999
                min_val = 0

        End Select

        ' Shared check for the other columns: out of range shows PB_Message5 with the limits and
        ' restores the old value.
        If Utilities.CheckMinMaxValue(ival, min_val, max_val) = False Then
            Utilities.ShowMinMaxMsg(CType(Language("PB_Message5"), String), min_val, max_val)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            help_array(row_num, col_num) = ival
        End If

    End Sub

End Class
