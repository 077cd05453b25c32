' Holds a 10-entry standard CO2 control table and moves it between conv_buf, a 4-column grid and
' back. Each row has a day, a start value, a stop value and a vent change value. CopyData converts
' entries in either direction, and ConvertDataFromStructureToDataTable loads the grid and
' snapshots it with UpdateHelpArray. ValueValidation checks edits against that snapshot, and
' UpdateStruct copies the grid back. Editing a start value can also lower the row's stop value so
' that the two stay at least 100 apart.
Imports DalnoMex
Public Class CO2TreatmentSTD
    Inherits cPlatinumProTable

    Private Const ARRAY_SIZE As Byte = 10

    Private m_objStruct(ARRAY_SIZE - 1) As Co2ControlSTD
    Private Structure Co2ControlSTD
        Dim Day As Short
        Dim StartVal As Short
        Dim StopVal As Short
        Dim ventChange As Short
    End Structure

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Dim i As Integer
        ' The count argument for ElementConverterA starts at 1, and no endianness flag is passed
        ' here.
        Dim num_of_bytes As Integer = 1

        ' Fields are converted in the same order for both directions, so reads and writes line up
        ' field by field.
        For i = 0 To 9
            Utilities.ElementConverterA(conv_buf, m_objStruct(i).Day, data_direction, num_of_bytes)
            Utilities.ElementConverterA(conv_buf, m_objStruct(i).StartVal, data_direction, num_of_bytes)
            Utilities.ElementConverterA(conv_buf, m_objStruct(i).StopVal, data_direction, num_of_bytes)
            Utilities.ElementConverterA(conv_buf, m_objStruct(i).ventChange, data_direction, num_of_bytes)
        Next i
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Dim intCounter As Integer
        For intCounter = 0 To m_intTableTotalColumns - 1
            dg_display.ColumnAlignment(intCounter) = DataGridViewContentAlignment.MiddleCenter    'define columns formats
            dg_display.ColumnFormat(intCounter) = "{0:0}"                       'set columns format
            ' Headers come from keys numbered by column; for example, column 2 uses
            ' "AmmoniaTableStandart2".
            dg_display.TheDataGrid.Columns(intCounter).HeaderText = Language("AmmoniaTableStandart" & intCounter)
        Next intCounter

        Return True

    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 4
        m_intTableTotalRows = ARRAY_SIZE
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim Counter As Integer
        ' The row count comes from SetRowsAndColsNum, which must run first and sets ARRAY_SIZE
        ' rows to match the array.
        For Counter = 0 To m_intTableTotalRows - 1

            dg_table(Counter, 0) = m_objStruct(Counter).Day
            dg_table(Counter, 1) = m_objStruct(Counter).StartVal
            dg_table(Counter, 2) = m_objStruct(Counter).StopVal
            dg_table(Counter, 3) = m_objStruct(Counter).ventChange

        Next Counter
        ' Snapshot of the loaded grid that ValueValidation restores from when an edit is rejected.
        UpdateHelpArray(dg_table)
    End Sub


    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Dim intCounter As Integer
        For intCounter = 0 To m_intTableTotalRows - 1
            m_objStruct(intCounter).Day = dg_table(intCounter, 0)
            m_objStruct(intCounter).StartVal = dg_table(intCounter, 1)
            m_objStruct(intCounter).StopVal = dg_table(intCounter, 2)
            m_objStruct(intCounter).ventChange = dg_table(intCounter, 3)
        Next intCounter

    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim min_value As Object = 0
        Dim max_value As Object = 0
        ' Minimum gap kept between a row's start and stop values.
        Dim signle_value As Object = 100
        Dim NewVal = dg_table(row_num, col_num)

        ' Text that is non-numeric (an empty cell included) or that fails CheckMinus reverts to
        ' the last accepted value without a message.
        If (MemoryVersion >= 24) And (col_num = 0) Then
            If Not Utilities.CheckMinus(NewVal) Or Not IsNumeric(NewVal) Then
                dg_table(row_num, col_num) = help_array(row_num, col_num)
                Exit Sub
            End If
        Else
            If Not Utilities.CheckMinus(NewVal) Or Not IsNumeric(NewVal) Then
                dg_table(row_num, col_num) = help_array(row_num, col_num)
                Exit Sub
            End If
        End If

        Select Case col_num
            Case 0
                ' Memory version 24 and up allows days down to -7; older versions start at 0.
                If MemoryVersion >= 24 Then
                    min_value = -7
                Else
                    min_value = 0
                End If
                max_value = 999
            Case 1
                max_value = 5000
                min_value = 100
                ' A valid start that would come within 100 of the stop value pulls the stop down
                ' to start minus 100 and records that as accepted; for example, a stop of 900 with
                ' a new start of 950 makes the stop 850. The method then exits, skipping the
                ' common check below.
                If Utilities.CheckMinMaxValue(NewVal, min_value, max_value) Then

                    If Val(NewVal) < Val(dg_table(row_num, 2) + signle_value) Then
                        dg_table(row_num, 2) = NewVal - signle_value
                        help_array(row_num, 2) = dg_table(row_num, 2)
                    End If
                    help_array(row_num, col_num) = NewVal
                    Exit Sub
                Else
                    Utilities.ShowMinMaxMsg(Language("PB_Message5"), min_value, max_value)
                    dg_table(row_num, col_num) = help_array(row_num, col_num)
                    Exit Sub
                End If

            Case 2
                ' Stop may not exceed this row's start minus 100.
                max_value = dg_table(row_num, 1) - signle_value
                min_value = 0

            Case 3
                max_value = 100
                min_value = 0
        End Select

        ' An out-of-range value shows the allowed bounds and is reverted; an accepted value
        ' becomes the new fallback.
        If Not Utilities.CheckMinMaxValue(NewVal, min_value, max_value) Then
            Utilities.ShowMinMaxMsg(Language("PB_Message5"), min_value, max_value)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            help_array(row_num, col_num) = newVal
        End If

    End Sub
End Class
