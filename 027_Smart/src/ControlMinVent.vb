' Holds up to four on/off time pairs in the Int16 arrays On_Sec and Off_Sec, and moves them
' between a byte buffer, a two-column grid and user edits. The selected curve, m_enumSmartCurve,
' decides how many pairs the grid shows: one for Curve_1, two for Curve_2 and four for Curve_3,
' with rows alternating on then off. copy_data_VER1 always transfers all four pairs, while the
' grid methods touch only the pairs of the current curve, so pairs not shown keep whatever values
' they last had. Each public override acts only when Table_Version is 1.
Imports System.Windows.Forms

Public Class ControlMinVent
    Inherits cSmartTable
    Structure MinVent_Struct
        ''' <summary>
        ''' VBFixedArray(4) and ReDim(4) both give bounds 0 to 4, which is five elements; this class
        ''' uses indices 1 to 4 and never reads or writes element 0.
        ''' </summary>
        <VBFixedArray(4)> Dim On_Sec() As Int16
        <VBFixedArray(4)> Dim Off_Sec() As Int16
        ''' <summary>
        ''' This must run before any array access, because a structure's array fields start as
        ''' Nothing.
        ''' </summary>
        Sub initialize()
            ReDim On_Sec(4)
            ReDim Off_Sec(4)
        End Sub
    End Structure
    Private m_structCycle As MinVent_Struct
    Private m_dgt As DalnoMex.datagridTable

    Sub New()
        ' Without this call, copy_data_VER1 and the grid methods would index Nothing arrays and
        ' throw a NullReferenceException.
        Me.m_structCycle.initialize()
        Me.m_intTableCommandID = 24
        Me._ShowColumnsHeader = False
        Me.enable_send_to = True
    End Sub

    Public Overrides Sub CopyData(data_direction As DalnoMex.DataDirection)
        If MyBase.Table_Version = 1 Then
            copy_data_VER1(data_direction)
        End If
    End Sub
    ''' <summary>
    ''' All four On_Sec values come before all four Off_Sec values in conv_buf, unlike the grid,
    ''' which alternates on and off. The shared dataindex starting at 1 makes this call order the
    ''' buffer layout.
    ''' </summary>
    Private Sub copy_data_VER1(data_direction As DalnoMex.DataDirection)
        Dim dataindex As Integer = 1
        DalnoMex.Utilities.ElementConverter(conv_buf, Me.m_structCycle.On_Sec(1), data_direction, dataindex, MyBase.IsBigEndian)
        DalnoMex.Utilities.ElementConverter(conv_buf, Me.m_structCycle.On_Sec(2), data_direction, dataindex, MyBase.IsBigEndian)
        DalnoMex.Utilities.ElementConverter(conv_buf, Me.m_structCycle.On_Sec(3), data_direction, dataindex, MyBase.IsBigEndian)
        DalnoMex.Utilities.ElementConverter(conv_buf, Me.m_structCycle.On_Sec(4), data_direction, dataindex, MyBase.IsBigEndian)

        DalnoMex.Utilities.ElementConverter(conv_buf, Me.m_structCycle.Off_Sec(1), data_direction, dataindex, MyBase.IsBigEndian)
        DalnoMex.Utilities.ElementConverter(conv_buf, Me.m_structCycle.Off_Sec(2), data_direction, dataindex, MyBase.IsBigEndian)
        DalnoMex.Utilities.ElementConverter(conv_buf, Me.m_structCycle.Off_Sec(3), data_direction, dataindex, MyBase.IsBigEndian)
        DalnoMex.Utilities.ElementConverter(conv_buf, Me.m_structCycle.Off_Sec(4), data_direction, dataindex, MyBase.IsBigEndian)
    End Sub
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        If MyBase.Table_Version = 1 Then
            Return DisplayDataGrid_VER1(dg_display)
        End If
        Return True
    End Function
    Private Function DisplayDataGrid_VER1(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        ' Each curve labels as many rows as SetRowsAndColsNum gives it (2, 4 or 8); Curve_1 uses
        ' its own label keys rather than the first two Curve_2 keys.
        Select Case Me.m_enumSmartCurve
            Case enumSmartCurve.Curve_1
                dg_display(0, 0) = Language("SM_Cycle_Table4").ToString
                dg_display(1, 0) = Language("SM_Cycle_Table5").ToString
            Case enumSmartCurve.Curve_2
                dg_display(0, 0) = Language("SM_Cycle_Table0").ToString
                dg_display(1, 0) = Language("SM_Cycle_Table1").ToString
                dg_display(2, 0) = Language("SM_Cycle_Table2").ToString
                dg_display(3, 0) = Language("SM_Cycle_Table3").ToString
            Case enumSmartCurve.Curve_3
                dg_display(0, 0) = Language("SM_Cycle_Table14").ToString
                dg_display(1, 0) = Language("SM_Cycle_Table15").ToString
                dg_display(2, 0) = Language("SM_Cycle_Table16").ToString
                dg_display(3, 0) = Language("SM_Cycle_Table17").ToString
                dg_display(4, 0) = Language("SM_Cycle_Table18").ToString
                dg_display(5, 0) = Language("SM_Cycle_Table19").ToString
                dg_display(6, 0) = Language("SM_Cycle_Table20").ToString
                dg_display(7, 0) = Language("SM_Cycle_Table21").ToString
        End Select

        Return True
    End Function
    Public Overrides Sub SetRowsAndColsNum()
        ' A curve value outside these three leaves the row and column counts as they were.
        Select Case Me.m_enumSmartCurve
            Case enumSmartCurve.Curve_1
                MyBase.m_intTableTotalColumns = 2
                MyBase.m_intTableTotalRows = 2
            Case enumSmartCurve.Curve_2
                MyBase.m_intTableTotalColumns = 2
                MyBase.m_intTableTotalRows = 4
            Case enumSmartCurve.Curve_3
                MyBase.m_intTableTotalColumns = 2
                MyBase.m_intTableTotalRows = 8
        End Select
    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        If MyBase.Table_Version = 1 Then
            Call Update_Data_Grid_VER1(dg_table)
        End If
    End Sub
    ''' <summary>
    ''' Row r maps to pair r \ 2 + 1, with On_Sec for even r and Off_Sec for odd r; for example, row
    ''' 5 is Off_Sec(3). Curve_1 and Curve_2 fill the leading rows of the same pattern.
    ''' </summary>
    Private Sub Update_Data_Grid_VER1(ByRef dg_table As DalnoMex.datagridTable)
        Select Case Me.m_enumSmartCurve
            Case enumSmartCurve.Curve_1
                dg_table.AddData(Me.m_structCycle.On_Sec(1), 0, 1)
                dg_table.AddData(Me.m_structCycle.Off_Sec(1), 1, 1)
            Case enumSmartCurve.Curve_2
                dg_table.AddData(Me.m_structCycle.On_Sec(1), 0, 1)
                dg_table.AddData(Me.m_structCycle.Off_Sec(1), 1, 1)
                dg_table.AddData(Me.m_structCycle.On_Sec(2), 2, 1)
                dg_table.AddData(Me.m_structCycle.Off_Sec(2), 3, 1)
            Case enumSmartCurve.Curve_3
                dg_table.AddData(Me.m_structCycle.On_Sec(1), 0, 1)
                dg_table.AddData(Me.m_structCycle.Off_Sec(1), 1, 1)
                dg_table.AddData(Me.m_structCycle.On_Sec(2), 2, 1)
                dg_table.AddData(Me.m_structCycle.Off_Sec(2), 3, 1)
                dg_table.AddData(Me.m_structCycle.On_Sec(3), 4, 1)
                dg_table.AddData(Me.m_structCycle.Off_Sec(3), 5, 1)
                dg_table.AddData(Me.m_structCycle.On_Sec(4), 6, 1)
                dg_table.AddData(Me.m_structCycle.Off_Sec(4), 7, 1)
        End Select
        ' The snapshot is taken after filling, so ValueValidation_VER1 can restore any rejected
        ' edit to the value shown here.
        MyBase.UpdateHelpArray(dg_table)
    End Sub
    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If MyBase.Table_Version = 1 Then
            Call UpdateStruct_VER1(dg_table, dg_display)
        End If
    End Sub
    Private Sub UpdateStruct_VER1(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As DalnoMex.datagridDisplay)
        ' This reads back with the same row-to-pair mapping as Update_Data_Grid_VER1, so only the
        ' pairs visible for the current curve change. The Int16 conversion fits because validation
        ' caps values at 999.
        Select Case Me.m_enumSmartCurve
            Case enumSmartCurve.Curve_1
                Me.m_structCycle.On_Sec(1) = CType(dg_table(0, 1), Int16)
                Me.m_structCycle.Off_Sec(1) = CType(dg_table(1, 1), Int16)
            Case enumSmartCurve.Curve_2
                Me.m_structCycle.On_Sec(1) = CType(dg_table(0, 1), Int16)
                Me.m_structCycle.Off_Sec(1) = CType(dg_table(1, 1), Int16)
                Me.m_structCycle.On_Sec(2) = CType(dg_table(2, 1), Int16)
                Me.m_structCycle.Off_Sec(2) = CType(dg_table(3, 1), Int16)
            Case enumSmartCurve.Curve_3
                Me.m_structCycle.On_Sec(1) = CType(dg_table(0, 1), Int16)
                Me.m_structCycle.Off_Sec(1) = CType(dg_table(1, 1), Int16)
                Me.m_structCycle.On_Sec(2) = CType(dg_table(2, 1), Int16)
                Me.m_structCycle.Off_Sec(2) = CType(dg_table(3, 1), Int16)
                Me.m_structCycle.On_Sec(3) = CType(dg_table(4, 1), Int16)
                Me.m_structCycle.Off_Sec(3) = CType(dg_table(5, 1), Int16)
                Me.m_structCycle.On_Sec(4) = CType(dg_table(6, 1), Int16)
                Me.m_structCycle.Off_Sec(4) = CType(dg_table(7, 1), Int16)
        End Select
    End Sub
    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        If MyBase.Table_Version = 1 Then
            Call ValueValidation_VER1(row_num, col_num, dg_table)
        End If
    End Sub
    Private Sub ValueValidation_VER1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Dim min_value As Object = 0
        Dim max_value As Object = 0
        Dim new_val As Object = dg_table(row_num, col_num)
        ' Non-numeric or CheckMinus-rejected input silently reverts to the last accepted value
        ' held in help_array.
        If Not DalnoMex.Utilities.CheckMinus(new_val) Or Not IsNumeric(new_val) Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If
        ' Every row shares the range 0..999, whatever the curve and whether it is an on or an off
        ' time. For example, 1000 is refused with a message and reverted, while 0 is accepted and
        ' becomes the new fallback in help_array.
        min_value = 0
        max_value = 999
        If DalnoMex.Utilities.CheckMinMaxValue(new_val, min_value, max_value) = False Then
            DalnoMex.Utilities.ShowMinMaxMsg(Language("Smart_Msg0"), min_value, max_value)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            help_array(row_num, col_num) = new_val
        End If
    End Sub

    Public Overrides Function LoadChart(ByRef dg_table As DalnoMex.datagridTable, file_path As String, form_title As String) As Boolean
        Return True
    End Function
    Private Sub ChangeChartValues(sender As Object, e As MouseEventArgs)

    End Sub

End Class
