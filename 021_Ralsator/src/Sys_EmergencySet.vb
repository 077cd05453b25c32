Imports System.Windows.Forms
Imports DalnoMex
Imports SolnoLio

''' <summary>
''' Emergency (backup) set points, sent with command 113: the high and low backup differentials,
''' the minimum vent on/off times of day 1 and day 50, and the fans delay. EmergencySetting shows
''' LowDiff and HighDiff above its grid. Only table version 2 is handled.
''' </summary>
Public Class Sys_EmergencySet
    Inherits cTable

    Dim emerg As Sys_EmergencySet_Struct

    Public Sub New()
        m_intTableCommandID = 113
        _ShowColumnsHeader = False
        m_strTableName = "PB_Menu_S_8_8"
    End Sub

    ''' <summary>
    ''' Both give the differential in the user's unit, as the grid shows it.
    ''' </summary>
    Public ReadOnly Property LowDiff() As Single
        Get
            Return DiffToView(emerg.Backup_Low_Diff)
        End Get
    End Property

    Public ReadOnly Property HighDiff() As Single
        Get
            Return DiffToView(emerg.Back_High_Diff)
        End Get
    End Property

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        Select Case Table_Version
            Case 2
                CopyDataVer2(data_direction)
        End Select
    End Sub

    ''' <summary>
    ''' The call order sets the byte layout in the controller buffer, the order of
    ''' Sys_EmergencySet_Struct; Dummy keeps its slot after Fans_Delay.
    ''' </summary>
    Private Sub CopyDataVer2(ByVal data_direction As DalnoMex.DataDirection)
        Dim converters_count As Integer = 1

        ElementConverterA(conv_buf, emerg.Fans_Delay, data_direction, converters_count)
        ElementConverterA(conv_buf, emerg.Dummy, data_direction, converters_count)
        ElementConverterA(conv_buf, emerg.MV_Day_1_On, data_direction, converters_count)
        ElementConverterA(conv_buf, emerg.MV_Day_1_Off, data_direction, converters_count)
        ElementConverterA(conv_buf, emerg.MV_Day_50_On, data_direction, converters_count)
        ElementConverterA(conv_buf, emerg.MV_Day_50_Off, data_direction, converters_count)
        ElementConverterA(conv_buf, emerg.Backup_Low_Diff, data_direction, converters_count)
        ElementConverterA(conv_buf, emerg.Back_High_Diff, data_direction, converters_count)
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Select Case Table_Version
            Case 2
                Return DisplayDataGridVer2(dg_display)
        End Select
    End Function

    Private Function DisplayDataGridVer2(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        ' Rows 0 and 1 are the differentials, with one decimal; the times and the delay are whole.
        Dim row_num As Integer
        For row_num = 2 To m_intTableTotalRows - 1
            dg_display.CellFormat(row_num, 1) = "{0:0}"
        Next row_num
        dg_display.CellFormat(0, 1) = "{0:0.0}"
        dg_display.CellFormat(1, 1) = "{0:0.0}"

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        Select Case Table_Version
            Case 2
                m_intTableTotalColumns = 2
                m_intTableTotalRows = 7
        End Select
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Select Case Table_Version
            Case 2
                UpdateDataGridVer2(dg_table)
        End Select
    End Sub

    Private Sub UpdateDataGridVer2(ByRef dg_table As datagridTable)
        Dim i As Integer
        For i = 0 To m_intTableTotalRows - 1
            dg_table.AddData(Language("PP_Set_Points" & (i + 72)), i, 0)
        Next

        ' Rows follow high diff, low diff, the four times and the delay, not the buffer order.
        dg_table(0, 1) = DiffToView(emerg.Back_High_Diff)
        dg_table(1, 1) = DiffToView(emerg.Backup_Low_Diff)
        dg_table(2, 1) = emerg.MV_Day_1_On
        dg_table(3, 1) = emerg.MV_Day_1_Off
        dg_table(4, 1) = emerg.MV_Day_50_On
        dg_table(5, 1) = emerg.MV_Day_50_Off
        dg_table(6, 1) = emerg.Fans_Delay

        UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Select Case Table_Version
            Case 2
                UpdateStructVer2(dg_table, dg_display)
        End Select
    End Sub

    Private Sub UpdateStructVer2(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        emerg.Back_High_Diff = DiffToTransmit(dg_table(0, 1))
        emerg.Backup_Low_Diff = DiffToTransmit(dg_table(1, 1))
        emerg.MV_Day_1_On = dg_table(2, 1)
        emerg.MV_Day_1_Off = dg_table(3, 1)
        emerg.MV_Day_50_On = dg_table(4, 1)
        emerg.MV_Day_50_Off = dg_table(5, 1)
        emerg.Fans_Delay = dg_table(6, 1)
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Select Case Table_Version
            Case 2
                ValueValidationVer2(row_num, col_num, dg_table)
        End Select
    End Sub

    Private Sub ValueValidationVer2(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim min As Object = 0
        Dim max As Object = 0
        Dim objData As Object = dg_table(row_num, col_num)

        ' An empty or non-numeric cell brings back the last accepted value from help_array.
        If objData.ToString = "" Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If
        If CheckMinus(objData) = False Or IsNumeric(objData) = False Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        ' The high differential is 0 to 25 and the low one -25 to 0, in the user's unit.
        Select Case row_num
            Case 0
                max = DiffToView(25)
                min = DiffToView(0)
            Case 1
                max = DiffToView(0)
                min = DiffToView(-25)
            Case 2 To 5
                max = 999
                min = 0
            Case 6
                max = 250
                min = 0
        End Select

        If CheckMinMaxValue(objData, min, max) = False Then
            ShowMinMaxMsg(Language("PP_Message5"), min, max)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            help_array(row_num, col_num) = objData
        End If

    End Sub

End Class
