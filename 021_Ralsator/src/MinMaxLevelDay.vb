Imports DalnoMex
Imports SolnoLio

''' <summary>
''' Minimum and maximum ventilation levels by growth day, sent with command 31: records of day,
''' soft (cold) minimum, minimum and maximum level, as MinMaxLevelDay_Struct lays them out. Record
''' 0 is not shown: grid row 0 is record 1. The soft minimum column is shown only when the control
''' mode is CM_SoftMin. Only table version 1 is handled.
''' </summary>
Public Class MinMaxLevelDay
    Inherits cTable

    Const ARRAY_SIZE As Short = 11
    Private min_max_level(ARRAY_SIZE - 1) As MinMaxLevelDay_Struct

    ''' <summary>
    ''' Set by MinMaxLevel from the control mode.
    ''' </summary>
    Property LevelControl As modConsts.LevelControl

    Sub New()
        m_intTableCommandID = 31
        _ShowColumnsHeader = True
        enable_send_to = True
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Select Case Table_Version
            Case 1
                CopyDataVer1(data_direction)
        End Select
    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)
        Dim converters_count As Integer = 1
        Dim j As Integer = 0

        Do While converters_count + Len(min_max_level(0)) - 1 <= m_intTotalTableDataSize And j < ARRAY_SIZE
            ElementConverterA(conv_buf, min_max_level(j).Day, data_direction, converters_count)
            ElementConverterA(conv_buf, min_max_level(j).cold_min, data_direction, converters_count)
            ElementConverterA(conv_buf, min_max_level(j).min, data_direction, converters_count)
            ElementConverterA(conv_buf, min_max_level(j).max, data_direction, converters_count)
            ElementConverterA(conv_buf, min_max_level(j).dummy, data_direction, converters_count)
            j += 1
        Loop
    End Sub

    ''' <summary>
    ''' The grid column of each level: the soft minimum comes first when it is shown.
    ''' </summary>
    Private ReadOnly Property FirstLevelColumn() As Integer
        Get
            If _LevelControl = modConsts.LevelControl.CM_SoftMin Then Return 2 Else Return 1
        End Get
    End Property

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Select Case Table_Version
            Case 1
                Dim i As Integer
                dg_display.TheDataGrid.Columns(0).HeaderText = Language("PP_Day")
                If FirstLevelColumn = 2 Then dg_display.TheDataGrid.Columns(1).HeaderText = Language("MinSoft")
                dg_display.TheDataGrid.Columns(FirstLevelColumn).HeaderText = Language("MinLevel")
                dg_display.TheDataGrid.Columns(FirstLevelColumn + 1).HeaderText = Language("MaxLevel")
                For i = 0 To m_intTableTotalColumns - 1
                    dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
                    dg_display.ColumnFormat(i) = "{0:0}"
                Next
                Return True
        End Select
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        Select Case Table_Version
            Case 1
                m_intTableTotalColumns = FirstLevelColumn + 2
                m_intTableTotalRows = ARRAY_SIZE - 1
        End Select
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Select Case Table_Version
            Case 1
                Dim i As Integer
                For i = 1 To m_intTableTotalRows
                    dg_table.AddData(min_max_level(i).Day, i - 1, 0)
                    If FirstLevelColumn = 2 Then dg_table.AddData(min_max_level(i).cold_min, i - 1, 1)
                    dg_table.AddData(min_max_level(i).min, i - 1, FirstLevelColumn)
                    dg_table.AddData(min_max_level(i).max, i - 1, FirstLevelColumn + 1)
                Next
                UpdateHelpArray(dg_table)
        End Select
    End Sub

    ''' <summary>
    ''' Without the soft minimum column the soft minimum follows the minimum down.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Select Case Table_Version
            Case 1
                Dim i As Integer
                For i = 1 To m_intTableTotalRows
                    min_max_level(i).Day = dg_table(i - 1, 0)
                    If FirstLevelColumn = 2 Then min_max_level(i).cold_min = dg_table(i - 1, 1)
                    min_max_level(i).min = dg_table(i - 1, FirstLevelColumn)
                    min_max_level(i).max = dg_table(i - 1, FirstLevelColumn + 1)
                    If min_max_level(i).min < min_max_level(i).cold_min Then
                        min_max_level(i).cold_min = min_max_level(i).min
                    End If
                    min_max_level(i).dummy = 0
                Next
        End Select
    End Sub

    ''' <summary>
    ''' Day is 0 to 999 and each level 1 to 30; the levels keep their order (soft minimum, minimum,
    ''' maximum): a lower one raised above a higher one lifts it along.
    ''' </summary>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        If Table_Version <> 1 Then Exit Sub
        Dim min As Object = 1
        Dim max As Object = 30
        Dim objData As Object = dg_table(row_num, col_num)
        Dim i As Integer

        If objData.ToString = "" Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If
        If CheckMinus(objData) = False Or IsNumeric(objData) = False Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        If col_num = 0 Then
            min = 0
            max = 999
        ElseIf col_num > 1 Then
            min = dg_table(row_num, col_num - 1)
        End If

        If CheckMinMaxValue(objData, min, max) = False Then
            ShowMinMaxMsg(Language("PB_Message5"), min, max)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If
        help_array(row_num, col_num) = objData
        If col_num > 0 Then
            For i = col_num + 1 To m_intTableTotalColumns - 1
                If Val(dg_table(row_num, i)) < Val(objData) Then
                    dg_table(row_num, i) = objData
                    help_array(row_num, i) = objData
                End If
            Next
        End If
    End Sub

End Class
