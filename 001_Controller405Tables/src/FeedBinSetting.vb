' Shows and edits the three feed-bin settings of a table-version-6 controller table: minimum fill
' weight, fill-detection weight and resume time. CopyData moves the FeedBinSetting_Struct fields
' to and from the controller buffer. ConvertDataFromStructureToDataTable fills the grid and saves
' a copy of its values in help_array. ValueValidation checks each edited cell against that copy
' and restores it when the input is rejected. UpdateStruct writes the grid back into the struct.
' For any other Table_Version, every Ver6 routine is skipped and the struct, grid size and cells
' are left as they are.
Imports System.Data.SqlClient
Imports Ralsator.modConsts
Imports Ralsator.modConverters
Imports Controller_405_Tables.modConsts

Public Class FeedBinSetting
    Inherits SolnoLio.cTable
    ''' <summary>
    ''' Holds the controller-side values; weights in it are in transmit units and are converted with
    ''' WeightToViewNoFormat and WeightToTransmit.
    ''' </summary>
    Private feed_bin_set As FeedBinSetting_Struct
    Public Sub New()
        m_intTableCommandID = 69
        _ShowColumnsHeader = False
        enable_send_to = True
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        If Table_Version = 6 Then
            CopyDataVer6(data_direction)
        End If
    End Sub

    Private Sub CopyDataVer6(ByVal data_direction As DalnoMex.DataDirection)
        ' The same Index goes to each converter call, starting at 1. The call order Resume_Time,
        ' Dummy, Min_Fill, Fill_Detection sets the buffer layout in both directions, so reordering
        ' these lines would shift every field.
        Dim Index As Integer = (1)
        Utilities.ElementConverterA(conv_buf, feed_bin_set.Resume_Time, data_direction, Index)
        Utilities.ElementConverterA(conv_buf, feed_bin_set.Dummy, data_direction, Index)
        Utilities.ElementConverterA(conv_buf, feed_bin_set.Min_Fill, data_direction, Index)
        Utilities.ElementConverterA(conv_buf, feed_bin_set.Fill_Detection, data_direction, Index)
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        If Table_Version = 6 Then
            Return DisplayDataGridVer6(dg_display)
        End If
        ' Versions other than 6 still report success but leave the grid unstyled.
        Return True
    End Function
    Private Function DisplayDataGridVer6(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.ColumnFormat(1) = "{0:0}"

        Return True
    End Function
    Public Overrides Sub SetRowsAndColsNum()
        If Table_Version = 6 Then
            m_intTableTotalRows = 3
            m_intTableTotalColumns = 2
        End If
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        If Table_Version = 6 Then
            UpdateDataGridVer6(dg_table)
        End If
    End Sub
    Private Sub UpdateDataGridVer6(ByRef dg_table As DalnoMex.datagridTable)
        Dim i As Integer
        ' Row labels come from PP_Silo_Set1 to PP_Silo_Set3, so row i uses key number i+1.
        For i = 0 To m_intTableTotalRows - 1
            dg_table(i, 0) = Language("PP_Silo_Set" & i + 1)
        Next
        dg_table(0, 1) = WeightToViewNoFormat(feed_bin_set.Min_Fill)
        dg_table(1, 1) = WeightToViewNoFormat(feed_bin_set.Fill_Detection)
        dg_table(2, 1) = feed_bin_set.Resume_Time

        ' Saves the values just shown; ValueValidationVer6 restores from this copy when an edit is
        ' rejected.
        UpdateHelpArray(dg_table)
    End Sub
    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If Table_Version = 6 Then
            UpdateStructVer6(dg_table, dg_display)
        End If
    End Sub

    Private Sub UpdateStructVer6(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As DalnoMex.datagridDisplay)
        feed_bin_set.Min_Fill = WeightToTransmit(dg_table(0, 1))
        feed_bin_set.Fill_Detection = WeightToTransmit(dg_table(1, 1))
        feed_bin_set.Resume_Time = dg_table(2, 1)
    End Sub
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        If Table_Version = 6 Then
            ValueValidationVer6(row_num, col_num, dg_table)
        End If

    End Sub
    Private Sub ValueValidationVer6(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Dim min As Object = 0
        Dim max As Object = 0
        Dim input_value As Object = dg_table(row_num, col_num)
        ' An empty cell brings back the last accepted value instead of being checked as zero.
        If dg_table(row_num, col_num).ToString = "" Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        If Not (DalnoMex.Utilities.CheckMinus(input_value)) Or Not IsNumeric(input_value) Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If
        Select Case row_num
            Case 0
                ' Limits are weights 150 to 2000 converted to display units and rounded to whole
                ' numbers, so they compare in the same units the user typed.
                max = String.Format("{0:0}", WeightToViewNoFormat(2000))
                min = String.Format("{0:0}", WeightToViewNoFormat(150))
                If DalnoMex.Utilities.CheckMinMaxValue(input_value, min, max) Then
                    ' Keeps Fill_Detection no higher than Min_Fill. For example, with Min_Fill 500
                    ' and Fill_Detection 800, entering 400 also sets row 1 to 400, and both
                    ' help_array entries are updated.
                    If (Val(dg_table(row_num, col_num)) < Val(dg_table(row_num + 1, col_num))) Then
                        dg_table(row_num + 1, col_num) = dg_table(row_num, col_num)
                        help_array(row_num, col_num) = dg_table(row_num, col_num)
                        help_array(row_num + 1, col_num) = dg_table(row_num + 1, col_num)
                    Else
                        dg_table(row_num, col_num) = input_value
                        help_array(row_num, col_num) = dg_table(row_num, col_num)
                    End If
                Else
                    Utilities.ShowMinMaxMsg(Language("PP_Message5"), min, max)
                    dg_table(row_num, col_num) = help_array(row_num, col_num)
                End If
                Exit Sub
            Case 1
                ' The fill-detection limit is the Min_Fill currently in the grid, so it can never
                ' be set above the minimum fill.
                max = dg_table(row_num - 1, col_num)
                min = String.Format("{0:0}", WeightToViewNoFormat(0))
            Case 2
                ' Resume time is accepted from 0 to 60 without unit conversion.
                min = 0
                max = 60
        End Select
        If DalnoMex.Utilities.CheckMinMaxValue(input_value, min, max) Then
            dg_table(row_num, col_num) = input_value
            help_array(row_num, col_num) = dg_table(row_num, col_num)
        Else
            Utilities.ShowMinMaxMsg(Language("PP_Message5"), min, max)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        End If
    End Sub

End Class
