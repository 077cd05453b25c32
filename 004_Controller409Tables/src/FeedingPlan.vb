Imports DalnoMex
Imports SolnoLio

''' <summary>
''' The feeding plan of the feed scale (Device menu "Feeding Plan"; its set point table is
''' Sys_FeedPlan, 171). Written from its callers: no 4.09 file names its layout, so it holds per
''' growth day the feed per bird and the share of each of the scale's three augers (as
''' HK_FeedScale and Sys_FeedPlan count them), on the free 4.09 command 173.
''' </summary>
Public Class FeedingPlan
    Inherits cPlatinumTable

    Protected Structure FeedingPlan_Struct
        Dim Day As Short
        Dim FeedPerBird As Single
        Dim Auger1 As Byte
        Dim Auger2 As Byte
        Dim Auger3 As Byte
    End Structure

    Protected Const ARRAY_SIZE As Short = 20
    Protected m_structFeedingPlan(ARRAY_SIZE - 1) As FeedingPlan_Struct

    Public Sub New()
        m_intTableCommandID = 173
        _ShowColumnsHeader = True
        enable_send_to = True
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Dim i As Integer = 1
        For j As Integer = 0 To ARRAY_SIZE - 1
            Utilities.ElementConverterA(conv_buf, m_structFeedingPlan(j).Day, data_direction, i)
            Utilities.ElementConverterA(conv_buf, m_structFeedingPlan(j).FeedPerBird, data_direction, i)
            Utilities.ElementConverterA(conv_buf, m_structFeedingPlan(j).Auger1, data_direction, i)
            Utilities.ElementConverterA(conv_buf, m_structFeedingPlan(j).Auger2, data_direction, i)
            Utilities.ElementConverterA(conv_buf, m_structFeedingPlan(j).Auger3, data_direction, i)
        Next
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.TheDataGrid.Columns(0).HeaderText = CStr(Language.Item("PP_Day"))
        dg_display.TheDataGrid.Columns(1).HeaderText = CStr(Language.Item("PP_FeedPerBird"))
        dg_display.TheDataGrid.Columns(2).HeaderText = CStr(Language.Item("m_structHK_FeedScale.Auger1"))
        dg_display.TheDataGrid.Columns(3).HeaderText = CStr(Language.Item("m_structHK_FeedScale.Auger2"))
        dg_display.TheDataGrid.Columns(4).HeaderText = CStr(Language.Item("m_structHK_FeedScale.Auger3"))
        ' A column's format is applied to its cells' values, so the feed column gets only its own.
        For i As Integer = 0 To m_intTableTotalColumns - 1
            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
            dg_display.ColumnFormat(i) = If(i = 1, "{0:0.000}", "{0:0}")
        Next
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalRows = ARRAY_SIZE
        m_intTableTotalColumns = 5
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        For row As Integer = 0 To ARRAY_SIZE - 1
            dg_table.AddData(m_structFeedingPlan(row).Day, row, 0)
            dg_table.AddData(WeightToView(m_structFeedingPlan(row).FeedPerBird, False), row, 1)
            dg_table.AddData(m_structFeedingPlan(row).Auger1, row, 2)
            dg_table.AddData(m_structFeedingPlan(row).Auger2, row, 3)
            dg_table.AddData(m_structFeedingPlan(row).Auger3, row, 4)
        Next
        UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        For row As Integer = 0 To ARRAY_SIZE - 1
            m_structFeedingPlan(row).Day = dg_table(row, 0)
            m_structFeedingPlan(row).FeedPerBird = WeightToTransmit(dg_table(row, 1))
            m_structFeedingPlan(row).Auger1 = dg_table(row, 2)
            m_structFeedingPlan(row).Auger2 = dg_table(row, 3)
            m_structFeedingPlan(row).Auger3 = dg_table(row, 4)
        Next
    End Sub

    ''' <summary>
    ''' Day 0 to 999, feed per bird 0 to 9.999 (in the weight unit shown), each auger's share 0 to
    ''' 100 percent. A rejected entry puts back the last accepted value.
    ''' </summary>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim min_val As Object = 0
        Dim max_val As Object = 0
        Dim value As Object = dg_table(row_num, col_num)

        If Not Utilities.CheckMinus(value) Or Not IsNumeric(value) Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        Select Case col_num
            Case 0
                max_val = 999
            Case 1
                min_val = WeightToView(0, False)
                max_val = WeightToView(9.999, False)
            Case Else
                max_val = 100
        End Select

        If Not Utilities.CheckMinMaxValue(value, min_val, max_val) Then
            Utilities.ShowMinMaxMsg(CStr(Language.Item("PP_Message5")), min_val, max_val)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            help_array(row_num, col_num) = value
        End If
    End Sub

End Class
