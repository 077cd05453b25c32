' Edits a table of minimum-vent timer entries, each shown as a day with ON and OFF values.
' CopyData transfers eleven entries (indexes 0 to 10) of five fields each, honouring IsBigEndian.
' The grid shows ten rows mapped to entries 1 to 10, so entry 0 and the curtain fields pass
' through conv_buf without being shown or edited. ValueValidation checks each edited cell and
' restores rejected input from help_array, which UpdateHelpArray fills.
Imports DalnoMex

Public Class MinimumVentTimer

    Inherits cPlatinumProTable
    Const ARRAY_SIZE As Short = 10
    ''' <summary>
    ''' Declared with upper bound ARRAY_SIZE, so it has eleven elements.
    ''' </summary>
    Dim VentTimer(ARRAY_SIZE) As MinimumVentTimer_Struct
    Dim my_dt As datagridTable


    Public Sub New()
        m_intTableCommandID = 243
        _ShowColumnsHeader = True
        enable_send_to = True
        VentTimer.Initialize()
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        Dim i As Integer
        Dim ofs As Integer
        ofs = 0
        Dim elem_num As Integer
        elem_num = 1
        ' Runs through all eleven elements. elem_num carries the position from call to call, so
        ' the field order within each element is the transfer order.
        For i = 0 To ARRAY_SIZE
            Utilities.ElementConverter(conv_buf, VentTimer(i).Day, data_direction, elem_num, IsBigEndian)
            Utilities.ElementConverter(conv_buf, VentTimer(i).Onn, data_direction, elem_num, IsBigEndian)
            Utilities.ElementConverter(conv_buf, VentTimer(i).Off, data_direction, elem_num, IsBigEndian)
            Utilities.ElementConverter(conv_buf, VentTimer(i).curtains_min, data_direction, elem_num, IsBigEndian)
            Utilities.ElementConverter(conv_buf, VentTimer(i).curtains_max, data_direction, elem_num, IsBigEndian)
        Next
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Dim i As Integer
        ' Each column first gets a header key built from its index; column 0's header is then
        ' replaced by the day label.
        For i = 0 To m_intTableTotalColumns - 1
            dg_display.TheDataGrid.Columns(i).HeaderText = Me.language("PP_Min_Vent" & CStr(i))
            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
        Next
        dg_display.TheDataGrid.Columns(0).HeaderText = Me.language("PP_Day")
        Return True
    End Function
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalRows = 10
        m_intTableTotalColumns = 3
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim i As Integer

        For i = 0 To m_intTableTotalRows - 1
            ' Grid row i shows entry i + 1, so entry 0 is skipped.
            dg_table.AddData(VentTimer(i + 1).Day, i, 0)
            dg_table.AddData(VentTimer(i + 1).Onn, i, 1)
            dg_table.AddData(VentTimer(i + 1).Off, i, 2)
        Next
        UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Dim i As Integer
        For i = 0 To m_intTableTotalRows - 1
            ' Only day, ON and OFF are written back, so curtain values received from the device
            ' are kept for the next send.
            VentTimer(i + 1).Day = dg_table(i, 0)
            VentTimer(i + 1).Onn = dg_table(i, 1)
            VentTimer(i + 1).Off = dg_table(i, 2)
        Next
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Dim min_val As Object
        Dim max_val As Object

        Dim val As Object
        min_val = 0
        max_val = 0
        val = dg_table(row_num, col_num)
        ' An emptied cell silently reverts to its last accepted value.
        If val.ToString() = "" Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            If MemoryVersion >= 24 And col_num = 0 Then
                If Not CheckMinus(val) = True Or Not IsNumeric(val) Then
                    dg_table(row_num, col_num) = help_array(row_num, col_num)
                    Exit Sub
                End If
            Else
                If Not CheckMinus(val) = True Or Not IsNumeric(val) Then
                    dg_table(row_num, col_num) = help_array(row_num, col_num)
                    Exit Sub
                End If
            End If

            ' Day accepts 0 to 999, or -7 to 999 when MemoryVersion is 24 or more; ON and OFF
            ' accept 0 to 999.
            Select Case col_num
                Case 0
                    max_val = 999
                    If MemoryVersion >= 24 Then
                        min_val = -7
                    Else
                        min_val = 0
                    End If

                Case 1, 2
                    max_val = 999
                    min_val = 0
                Case 3, 4
                    max_val = 100
                    min_val = 0
            End Select

            ' Out-of-range values show the limits and revert; accepted values become the new
            ' restore point in help_array.
            If Not CheckMinMaxValue(val, min_val, max_val) Then
                ShowMinMaxMsg(Me.language("PB_Message5"), min_val, max_val)
                dg_table(row_num, col_num) = help_array(row_num, col_num)
            Else
                help_array(row_num, col_num) = val
            End If
        End If
    End Sub
    
End Class
