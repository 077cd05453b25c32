''' <summary>
''' Edits a single growth-day number: one grid row with a read-only label in column 0 and the value
''' in column 1. CopyData moves the integer at byte 1 of conv_buf. UpdateDataGridVer1 puts it in the
''' grid and snapshots the grid into help_array. ValueValidation checks each edit and falls back to
''' that snapshot, and UpdateStruct copies the accepted cell back into the field. Each public entry
''' point does its work only when Table_Version is 1.
''' </summary>
Public Class ControlGrowthDay : Inherits cSmartTable

    Private Growth_Day As Integer
    Private m_dgt As DalnoMex.datagridTable

    Public Sub New()
        m_intTableCommandID = DalnoMex.Command.SmartContolGrowthDay
        Me._ShowColumnsHeader = False

        Me.enable_send_to = True
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        If Table_Version = 1 Then
            CopyDataVer1(data_direction)
        End If
    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)
        Dim off As Integer = 1
        DalnoMex.Utilities.ElementConverter(conv_buf, Growth_Day, data_direction, off, IsBigEndian)
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        If Table_Version = 1 Then
            Return DisplayDataGridVer1(dg_display)
        Else
            Return True
        End If
    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        ' Only the label column is locked, which leaves column 1 editable.
        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        dg_display(0, 0) = Language("SM_GrowthDay").ToString

        Return True

    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2
        m_intTableTotalRows = 1
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        If Table_Version = 1 Then
            UpdateDataGridVer1(dg_table)
        End If
    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As DalnoMex.datagridTable)
        dg_table.AddData(Growth_Day, 0, 1)

        ' help_array is the fallback that ValueValidationVer1 restores after a rejected edit, so
        ' it has to be refilled whenever the grid is reloaded.
        UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If Table_Version = 1 Then
            UpdateStructVer1(dg_table, dg_display)
        End If
    End Sub

    Private Sub UpdateStructVer1(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As DalnoMex.datagridDisplay)
        ' The cell object is converted implicitly to Integer.
        Growth_Day = dg_table.Item(0, 1)
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        If Table_Version = 1 Then
            ValueValidationVer1(row_num, col_num, dg_table)
        End If
    End Sub


    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)

        Dim min_value, max_value As Object
        min_value = 0
        max_value = 0

        Dim newvalue As Object = dg_table.Item(row_num, col_num)

        ' A value that fails CheckMinus or is not numeric is silently replaced with the last
        ' accepted value; Or evaluates both checks.
        If DalnoMex.Utilities.CheckMinus(newvalue) = False Or IsNumeric(newvalue) = False Then
            dg_table.Item(row_num, col_num) = help_array(row_num, col_num)
        Else
            ' The accepted range is 0 to 999. Entering 1200 shows the range message, restores the
            ' previous value and stops.
            max_value = 999
            min_value = 0
            If DalnoMex.Utilities.CheckMinMaxValue(newvalue, min_value, max_value) = False Then
                DalnoMex.Utilities.ShowMinMaxMsg(CStr(Language("Smart_Msg0")), min_value, max_value)
                dg_table.Item(row_num, col_num) = help_array(row_num, col_num)
                Exit Sub
            End If

            ' Zero is accepted only after the user answers Yes to the SM_New_Group question; No
            ' puts the previous value back.
            If newvalue = 0 Then
                Dim rez As Integer
                Dim meserr As String = CStr(Language("SM_New_Group"))
                rez = MessageBox.Show(meserr, My.Application.Info.ProductName, MessageBoxButtons.YesNo)
                If rez = DialogResult.Yes Then
                    help_array(row_num, col_num) = newvalue
                Else
                    newvalue = help_array(row_num, col_num)
                    dg_table.Item(row_num, col_num) = help_array(row_num, col_num)
                End If
            Else
                ' An accepted value becomes the fallback for the next edit.
                help_array(row_num, col_num) = newvalue
            End If
        End If

    End Sub

    ''' <summary>
    ''' Does nothing and reports success.
    ''' </summary>
    Public Overrides Function LoadChart(ByRef dg_table As DalnoMex.datagridTable, ByVal file_path As String, ByVal form_title As String) As Boolean

        Return True
    End Function

    Private Sub ChangeChartValues(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

    End Sub

End Class
