' Moves one feed bin settings record between the device buffer and a two-column grid of labels and
' values. Each public override dispatches on Table_Version and acts only for version 6. For any
' other version they do nothing, and PrepareGridForDisplay falls through to False. CopyData fills
' or reads the struct, and ConvertDataFromStructureToDataTable shows it and snapshots help_array.
' ValueValidation checks each edit against that snapshot and against the neighbouring row, and
' UpdateStruct writes the grid back.
Imports DalnoMex
Imports SolnoLio

''' <summary>
''' Feed bin settings, sent with command 69 (the number the 4.05 feed bin table keeps): minimum
''' empty, minimum fill and fill detection weights and the resume time, as FeedBinSetting_Struct
''' lays them out. Only table version 6 is handled.
''' </summary>
Public Class FeedBinSetting
    Inherits cTable

    Dim feed_bin_set As FeedBinSetting_Struct

    Public Sub New()
        m_intTableCommandID = 69
        _ShowColumnsHeader = False
        enable_send_to = True
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        Select Case Table_Version
            Case 6
                CopyDataVer6(data_direction)
        End Select
    End Sub

    ''' <summary>
    ''' The buffer order is the struct's: Resume_Time, Dummy, then the three weights.
    ''' </summary>
    Private Sub CopyDataVer6(ByVal data_direction As DalnoMex.DataDirection)
        Dim converters_count As Integer = 1

        ElementConverterA(conv_buf, feed_bin_set.Resume_Time, data_direction, converters_count)
        ' Dummy is never shown or edited, but it is converted in its place so that the weights
        ' after it stay at their buffer positions.
        ElementConverterA(conv_buf, feed_bin_set.Dummy, data_direction, converters_count)
        ElementConverterA(conv_buf, feed_bin_set.Min_Empty, data_direction, converters_count)
        ElementConverterA(conv_buf, feed_bin_set.Min_Fill, data_direction, converters_count)
        ElementConverterA(conv_buf, feed_bin_set.Fill_Detection, data_direction, converters_count)
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Select Case Table_Version
            Case 6
                Return DisplayDataGridVer6(dg_display)
        End Select
    End Function

    Private Function DisplayDataGridVer6(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        ' Only column 1 is edited; the label column is locked.
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.ColumnFormat(1) = "{0:0}"

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        Select Case Table_Version
            Case 6
                m_intTableTotalColumns = 2
                m_intTableTotalRows = 4
        End Select
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Select Case Table_Version
            Case 6
                UpdateDataGridVer6(dg_table)
        End Select
    End Sub

    ''' <summary>
    ''' Rows are min empty, min fill, fill detection (in the user's weight unit) and resume time.
    ''' </summary>
    Private Sub UpdateDataGridVer6(ByRef dg_table As datagridTable)
        Dim i As Integer
        For i = 0 To m_intTableTotalRows - 1
            ' The label keys run PP_Silo_Set0 to PP_Silo_Set3, one per row.
            dg_table.AddData(Language("PP_Silo_Set" & i), i, 0)
        Next

        ' The three weights pass through WeightToViewNoFormat here, and UpdateStructVer6 reverses
        ' this with WeightToTransmit. The resume time is copied unconverted in both directions.
        dg_table(0, 1) = WeightToViewNoFormat(feed_bin_set.Min_Empty)
        dg_table(1, 1) = WeightToViewNoFormat(feed_bin_set.Min_Fill)
        dg_table(2, 1) = WeightToViewNoFormat(feed_bin_set.Fill_Detection)
        dg_table(3, 1) = feed_bin_set.Resume_Time

        UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Select Case Table_Version
            Case 6
                UpdateStructVer6(dg_table, dg_display)
        End Select
    End Sub

    Private Sub UpdateStructVer6(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        feed_bin_set.Min_Empty = WeightToTransmit(dg_table(0, 1))
        feed_bin_set.Min_Fill = WeightToTransmit(dg_table(1, 1))
        feed_bin_set.Fill_Detection = WeightToTransmit(dg_table(2, 1))
        feed_bin_set.Resume_Time = dg_table(3, 1)
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Select Case Table_Version
            Case 6
                ValueValidationVer6(row_num, col_num, dg_table)
        End Select
    End Sub

    Private Sub ValueValidationVer6(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim min As Object = 0
        Dim max As Object = 0
        Dim objData As Object = dg_table(row_num, col_num)

        ' Empty input, and input failing CheckMinus or IsNumeric, reverts to help_array with no
        ' message.
        If objData.ToString = "" Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If
        If CheckMinus(objData) = False Or IsNumeric(objData) = False Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        Select Case row_num
            Case 0
                ' Row 0 is checked against these limits as typed, with no weight conversion.
                min = 0
                max = 99
            Case 1
                ' Min fill is 150 to 2000; a fill detection above it comes down to it.
                min = String.Format("{0:0}", WeightToViewNoFormat(150))
                ' Both limits are converted to the view unit and formatted with no decimals, so
                ' they are compared as whole numbers in the unit the grid shows.
                max = String.Format("{0:0}", WeightToViewNoFormat(2000))
                ' The lowering of fill detection happens only when the new min fill is itself in
                ' range. It is written to help_array too, so a later revert of row 2 cannot bring
                ' back the higher value. Example: with fill detection at 500, typing 300 sets row
                ' 2 to 300.
                If CheckMinMaxValue(objData, min, max) And Val(objData) < Val(dg_table(row_num + 1, col_num)) Then
                    dg_table(row_num + 1, col_num) = objData
                    help_array(row_num + 1, col_num) = objData
                End If
            Case 2
                ' Fill detection goes up to the min fill.
                min = String.Format("{0:0}", WeightToViewNoFormat(0))
                ' max is the cell's current content, so row 2 is checked against the min fill
                ' exactly as the grid shows it.
                max = dg_table(row_num - 1, col_num)
            Case 3
                min = 0
                max = 60
        End Select

        ' Row 1 is checked again here with the same limits. Only this second check shows the
        ' message and records row 1 in help_array.
        If CheckMinMaxValue(objData, min, max) = False Then
            ShowMinMaxMsg(Language("PP_Message5"), min, max)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            help_array(row_num, col_num) = objData
        End If

    End Sub

End Class
