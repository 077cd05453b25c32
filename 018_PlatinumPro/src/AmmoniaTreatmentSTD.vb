' Holds a 10-entry table of day, start, stop and ventChange Shorts. CopyData copies it to and from
' conv_buf. The conversion methods show it one-to-one as a 10-row, 4-column grid. Edited cells are
' checked in ValueValidation against help_array, the last accepted values, which is refreshed each
' time the grid is rebuilt from the struct.
Option Strict Off
Imports DalnoMex

Public Class AmmoniaTreatmentSTD
    Inherits cPlatinumProTable

    Private Structure AmmoniaControlSTD
        Public Day As Short
        Public StartVal As Short
        Public StopVal As Short
        Public ventChange As Short
    End Structure

    Const ARRAY_SIZE As Byte = 10
    Private m_objStruct(ARRAY_SIZE - 1) As AmmoniaControlSTD

    Public Sub New()
        m_intTableCommandID = 226

        enable_send_to = True
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)

        Dim i As Integer = 1
        Dim index As Integer = 0

        ' i starts at 1 and is passed to every call as the buffer position, four Shorts per
        ' record, all 10 records; the same order serves both directions, so reordering these calls
        ' changes the field order in conv_buf.
        Do
            Utilities.ElementConverterA(conv_buf, m_objStruct(index).Day, data_direction, i)
            Utilities.ElementConverterA(conv_buf, m_objStruct(index).StartVal, data_direction, i)
            Utilities.ElementConverterA(conv_buf, m_objStruct(index).StopVal, data_direction, i)
            Utilities.ElementConverterA(conv_buf, m_objStruct(index).ventChange, data_direction, i)
            index = index + 1
        Loop Until index > (ARRAY_SIZE - 1)

    End Sub


    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Dim i As Integer
        For i = 0 To m_intTableTotalColumns - 1

            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
            dg_display.ColumnFormat(i) = "{0:0}"
            ' Headers come from language keys AmmoniaTableStandart0 to AmmoniaTableStandart3.
            dg_display.TheDataGrid.Columns(i).HeaderText = CType(Language("AmmoniaTableStandart" & i), String)

        Next

        Return True

    End Function

    Public Overrides Sub SetRowsAndColsNum()

        m_intTableTotalColumns = 4
        m_intTableTotalRows = 10

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        Dim i As Integer

        For i = 0 To m_intTableTotalRows - 1

            ' Row i maps straight to element i, unlike the precision table, so every record is
            ' shown and edited.
            dg_table(i, 0) = m_objStruct(i).Day
            dg_table(i, 1) = m_objStruct(i).StartVal
            dg_table(i, 2) = m_objStruct(i).StopVal
            dg_table(i, 3) = m_objStruct(i).ventChange

        Next

        ' Snapshots the grid into help_array so rejected entries can be restored.
        UpdateHelpArray(dg_table)

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        Dim i As Integer
        For i = 0 To m_intTableTotalRows - 1

            m_objStruct(i).Day = dg_table(i, 0)
            m_objStruct(i).StartVal = dg_table(i, 1)
            m_objStruct(i).StopVal = dg_table(i, 2)
            m_objStruct(i).ventChange = dg_table(i, 3)

        Next
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Dim min_val As Object = 0
        Dim max_val As Object = 0
        Dim diff As Object = 2

        Dim ival As Object = dg_table(row_num, col_num)

        If MemoryVersion >= 24 And col_num = 0 Then
            If (Not Utilities.CheckMinus(ival) Or Not IsNumeric(ival)) Then
                dg_table(row_num, col_num) = help_array(row_num, col_num)
                Exit Sub
            End If

        Else
            ' Non-numeric input or input failing CheckMinus is replaced by the last accepted value
            ' without a message.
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
            ' Start (0 to 100) exits early because it can push stop down to keep a gap of diff
            ' (2): start 50 with stop 49 gives 50 < 51, so stop becomes 48 in both grid and
            ' help_array.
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
                ' Stop may not exceed the row's start minus 2, e.g. start 20 allows stop 0 to 18.
                max_val = dg_table(row_num, 1) - diff
                min_val = 0

            Case 3
                ' ventChange allows 0 to 100.
                max_val = 100
                min_val = 0

        End Select

        ' Failing the range shows PB_Message5 with the limits and restores the old value; passing
        ' records it as accepted.
        If Utilities.CheckMinMaxValue(ival, min_val, max_val) = False Then
            Utilities.ShowMinMaxMsg(CType(Language("PB_Message5"), String), min_val, max_val)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            help_array(row_num, col_num) = ival
        End If

    End Sub

End Class
