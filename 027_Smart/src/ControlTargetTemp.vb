Imports System.Windows.Forms

''' <summary>
''' Target temperature curve: up to four points of growth day and target temperature. The selected
''' curve shows one, two or four of them, as ControlMinVent shows its cycle pairs. Temperatures are
''' held in hundredths of a degree Celsius, as the main screen and the history hold the target.
''' </summary>
Public Class ControlTargetTemp
    Inherits cSmartTable
    Structure TargetTemp_Struct
        ''' <summary>
        ''' Indices 1 to 4 are the points; index 0 is never packed or shown.
        ''' </summary>
        <VBFixedArray(4)> Dim Day() As Int16
        <VBFixedArray(4)> Dim Temp() As Int16
        Sub initialize()
            ReDim Day(4)
            ReDim Temp(4)
        End Sub
    End Structure
    Private m_structTargetTemp As TargetTemp_Struct
    Private m_dgt As DalnoMex.datagridTable

    Sub New()
        Me.m_structTargetTemp.initialize()
        Me.m_intTableCommandID = 18
        Me._ShowColumnsHeader = False
        Me.enable_send_to = True
    End Sub

    ''' <summary>
    ''' Points shown for the curve: 1 for Curve_1, 2 for Curve_2 and 4 for Curve_3.
    ''' </summary>
    Private ReadOnly Property NumberOfPoints As Integer
        Get
            Select Case Me.m_enumSmartCurve
                Case enumSmartCurve.Curve_2
                    Return NOF_POINT_CURVE2
                Case enumSmartCurve.Curve_3
                    Return NOF_POINT_CURVE4
                Case Else
                    Return 1
            End Select
        End Get
    End Property

    Public Overrides Sub CopyData(data_direction As DalnoMex.DataDirection)
        If MyBase.Table_Version = 1 Then
            copy_data_VER1(data_direction)
        End If
    End Sub
    Private Sub copy_data_VER1(data_direction As DalnoMex.DataDirection)
        ' All four days first, then all four temperatures, each as an Int16 from index 1 of
        ' conv_buf, whatever curve is selected.
        Dim dataindex As Integer = 1
        For i As Integer = 1 To 4
            DalnoMex.Utilities.ElementConverter(conv_buf, Me.m_structTargetTemp.Day(i), data_direction, dataindex, MyBase.IsBigEndian)
        Next
        For i As Integer = 1 To 4
            DalnoMex.Utilities.ElementConverter(conv_buf, Me.m_structTargetTemp.Temp(i), data_direction, dataindex, MyBase.IsBigEndian)
        Next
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
        ' Rows alternate: row 2k is Day(k+1) and row 2k+1 is Temp(k+1).
        For i As Integer = 0 To NumberOfPoints - 1
            dg_display(2 * i, 0) = Language("SM_Day").ToString & " " & (i + 1)
            dg_display(2 * i + 1, 0) = Language("SM_Temperature").ToString & " " & (i + 1)
            dg_display.CellFormat(2 * i + 1, 1) = "{0:0.0}"
        Next
        Return True
    End Function
    Public Overrides Sub SetRowsAndColsNum()
        MyBase.m_intTableTotalColumns = 2
        MyBase.m_intTableTotalRows = 2 * NumberOfPoints
    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        If MyBase.Table_Version = 1 Then
            Call Update_Data_Grid_VER1(dg_table)
        End If
    End Sub
    Private Sub Update_Data_Grid_VER1(ByRef dg_table As DalnoMex.datagridTable)
        For i As Integer = 0 To NumberOfPoints - 1
            dg_table.AddData(Me.m_structTargetTemp.Day(i + 1), 2 * i, 1)
            dg_table.AddData(TempToView(CType(Me.m_structTargetTemp.Temp(i + 1) / 100, Single)), 2 * i + 1, 1)
        Next
        MyBase.UpdateHelpArray(dg_table)
    End Sub
    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If MyBase.Table_Version = 1 Then
            Call UpdateStruct_VER1(dg_table, dg_display)
        End If
    End Sub
    Private Sub UpdateStruct_VER1(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As DalnoMex.datagridDisplay)
        ' Only the points the curve shows are written back; hidden points keep their values.
        For i As Integer = 0 To NumberOfPoints - 1
            Me.m_structTargetTemp.Day(i + 1) = CType(dg_table(2 * i, 1), Int16)
            Me.m_structTargetTemp.Temp(i + 1) = CType(Math.Round(TempToTransmit(CSng(dg_table(2 * i + 1, 1))) * 100), Int16)
        Next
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
        If Not DalnoMex.Utilities.CheckMinus(new_val) Or Not IsNumeric(new_val) Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If
        ' Even rows are days (0-999); odd rows are temperatures, 0 to 40 degrees Celsius shown in
        ' the table's unit.
        If row_num Mod 2 = 0 Then
            min_value = 0
            max_value = 999
        Else
            min_value = TempToView(0, True)
            max_value = TempToView(40)
        End If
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

End Class
