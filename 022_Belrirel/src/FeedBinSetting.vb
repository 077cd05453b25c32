' Table 71 holds three weights (minimum empty, minimum fill, fill detection) and a resume time.
' CopyData serializes five structure fields in a fixed order, including Dummy, which is never
' shown. ConvertDataFromStructureToDataTable shows the weights through WeightToViewNoFormat, and
' UpdateStruct converts them back through WeightToTransmit. ValueValidation checks each edited
' cell against per-row bounds and restores rejected input from help_array. It also links rows 1
' and 2, so the fill detection value cannot exceed the minimum fill value.
Imports DalnoMex

Public Class FeedBinSetting
    Inherits SolnoLio.cTable

    ''' <summary>
    ''' The layout of this structure is fixed by the order of the converter calls in CopyDataVer6.
    ''' </summary>
    Dim feed_bin_set As FeedBinSetting_Struct

    Public Sub New()
        m_intTableCommandID = 71
        _ShowColumnsHeader = False
        enable_send_to = True
    End Sub

    '-----------------------------------------------------------------------------
    ' Procedure  : CopyData
    ' DateTime   : 01/02/2015 08:58
    '-----------------------------------------------------------------------------
    Public Overrides Sub CopyData(data_direction As DalnoMex.DataDirection)

        ' Any other version leaves the buffer and structure unchanged.
        If Table_Version = 6 Then
            CopyDataVer6(data_direction)
        End If

    End Sub

    Private Sub CopyDataVer6(ByVal data_direction As DalnoMex.DataDirection)
        Dim num_of_elements As Integer
        ' Each call converts one element of its field.
        num_of_elements = 1

        ' The buffer order is Resume_Time, Dummy, Min_Empty, Min_Fill, Fill_Detection. Dummy is
        ' still converted so it keeps its slot between Resume_Time and Min_Empty. Nothing is
        ' caught, so errors reach the caller.
        Utilities.ElementConverter(conv_buf, feed_bin_set.Resume_Time, data_direction, num_of_elements, IsBigEndian)
        Utilities.ElementConverter(conv_buf, feed_bin_set.Dummy, data_direction, num_of_elements, IsBigEndian)
        Utilities.ElementConverter(conv_buf, feed_bin_set.Min_Empty, data_direction, num_of_elements, IsBigEndian)
        Utilities.ElementConverter(conv_buf, feed_bin_set.Min_Fill, data_direction, num_of_elements, IsBigEndian)
        Utilities.ElementConverter(conv_buf, feed_bin_set.Fill_Detection, data_direction, num_of_elements, IsBigEndian)

    End Sub


    '-----------------------------------------------------------------------------
    ' End function CopyData
    '-----------------------------------------------------------------------------


    '-----------------------------------------------------------------------------
    ' Procedure  : PrepareGridForDisplay
    ' DateTime   : 01/02/2015 08:58
    '-----------------------------------------------------------------------------
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        If Table_Version = 6 Then
            Return DisplayDataGridVer6(dg_display)
        Else

        End If

    End Function

    Private Function DisplayDataGridVer6(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        ' Every value row is shown as a whole number.
        dg_display.ColumnFormat(1) = "{0:0}"


        Return True

    End Function


    '-----------------------------------------------------------------------------
    ' End function PrepareGridForDisplay
    '-----------------------------------------------------------------------------

    '-----------------------------------------------------------------------------
    ' Procedure  : SetRowsAndColsNum
    ' DateTime   : 01/02/2015 08:59
    '-----------------------------------------------------------------------------
    Public Overrides Sub SetRowsAndColsNum()

        If Table_Version = 6 Then
            ' Rows are Min_Empty, Min_Fill, Fill_Detection and Resume_Time; other versions keep
            ' the previous counts.
            m_intTableTotalRows = 4
            m_intTableTotalColumns = 2
        End If

    End Sub

    '-----------------------------------------------------------------------------
    ' End function SetRowsAndColsNum
    '-----------------------------------------------------------------------------

    '-----------------------------------------------------------------------------
    ' Procedure  : ConvertDataFromStructureToDataTable
    ' DateTime   : 01/02/2015 08:59
    '-----------------------------------------------------------------------------
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        If Table_Version = 6 Then
            UpdateDataGridVer6(dg_table)
        Else

        End If

    End Sub

    Private Sub UpdateDataGridVer6(ByRef dg_table As DalnoMex.datagridTable)
        For index As Integer = 0 To m_intTableTotalRows - 1
            ' Labels come from the keys PPE_Silo_Set0 to PPE_Silo_Set3.
            dg_table(index, 0) = Language("PPE_Silo_Set" & index)
        Next
        ' Weights are converted to view units for display, while Resume_Time is shown as stored.
        dg_table(0, 1) = WeightToViewNoFormat(feed_bin_set.Min_Empty)
        dg_table(1, 1) = WeightToViewNoFormat(feed_bin_set.Min_Fill)
        dg_table(2, 1) = WeightToViewNoFormat(feed_bin_set.Fill_Detection)
        dg_table(3, 1) = feed_bin_set.Resume_Time
        ' The validation code falls back to help_array, so it must reflect the freshly filled
        ' grid.
        UpdateHelpArray(dg_table)

    End Sub
    '-----------------------------------------------------------------------------
    ' End function ConvertDataFromStructureToDataTable
    '-----------------------------------------------------------------------------

    '-----------------------------------------------------------------------------
    ' Procedure  : UpdateStruct
    ' DateTime   : 01/02/2015 08:59
    '-----------------------------------------------------------------------------
    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If Table_Version = 6 Then
            UpdateStructVer6(dg_table, dg_display)
        Else
        End If
    End Sub

    Private Sub UpdateStructVer6(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As DalnoMex.datagridDisplay)

        ' CSng throws on a non-numeric cell and nothing is caught here; validation normally
        ' rejects such input first.
        feed_bin_set.Min_Empty = WeightToTransmit(CSng(dg_table(0, 1)))
        feed_bin_set.Min_Fill = WeightToTransmit(CSng(dg_table(1, 1)))
        feed_bin_set.Fill_Detection = WeightToTransmit(CSng(dg_table(2, 1)))
        ' Resume_Time takes the cell value through implicit conversion, with no unit change.
        feed_bin_set.Resume_Time = dg_table(3, 1)

    End Sub
    '-----------------------------------------------------------------------------
    ' End function UpdateStruct
    '-----------------------------------------------------------------------------

    '-----------------------------------------------------------------------------
    ' Procedure  : ValueValidation
    ' DateTime   : 01/02/2015 08:59
    '-----------------------------------------------------------------------------
    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        If Table_Version = 6 Then
            ValueValidationVer6(row_num, col_num, dg_table)
        Else

        End If
    End Sub

    ''' <summary>
    ''' Bounds are held as Object because some are numbers and some are formatted strings in view
    ''' units.
    ''' </summary>
    Private Sub ValueValidationVer6(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Dim max_empty As Object
        Dim min_empty As Object
        Dim value_to_check As Object


        min_empty = 0
        max_empty = 0
        value_to_check = dg_table(row_num, col_num)

        ' An emptied cell gets its previous value back from help_array.
        If dg_table(row_num, col_num).ToString = "" Then
            dg_table(row_num, col_num) = DirectCast(help_array, Object(,))(row_num, col_num)
            Exit Sub
        End If

        ' Input that fails Utilities.CheckMinus or is not numeric is rejected the same way.
        If Not Utilities.CheckMinus(value_to_check) Or Not IsNumeric(value_to_check) Then
            dg_table(row_num, col_num) = DirectCast(help_array, Object(,))(row_num, col_num)
            Exit Sub
        End If

        ' Any row outside 0 to 3 keeps both bounds at 0.
        Select Case row_num
            Case 0
                max_empty = 99
                min_empty = 0
            Case 1
                ' Bounds are whole-number strings in view units, derived from weights 150 and
                ' 2000.
                max_empty = String.Format("{0:0}", WeightToViewNoFormat(2000))
                min_empty = String.Format("{0:0}", WeightToViewNoFormat(150))

                ' Val compares numerically: with row 1 = "900" and row 2 = "1000", 900 < 1000
                ' pulls row 2 down to 900 (a string comparison would not), and both help_array
                ' cells store the new values.
                If Utilities.CheckMinMaxValue(value_to_check, min_empty, max_empty) Then
                    If Val(dg_table(row_num, col_num)) < Val(dg_table(row_num + 1, col_num)) Then
                        dg_table(row_num + 1, col_num) = dg_table(row_num, col_num)
                        DirectCast(help_array, Object(,))(row_num, col_num) = dg_table(row_num, col_num)
                        DirectCast(help_array, Object(,))(row_num + 1, col_num) = dg_table(row_num + 1, col_num)
                    Else
                        ' When row 1 is not below row 2, only row 1 is accepted and stored as the
                        ' new fallback.
                        dg_table(row_num, col_num) = value_to_check
                        DirectCast(help_array, Object(,))(row_num, col_num) = dg_table(row_num, col_num)
                    End If
                Else
                    Utilities.ShowMinMaxMsg(Language("PPE_Message3"), min_empty, max_empty)
                    dg_table(row_num, col_num) = DirectCast(help_array, Object(,))(row_num, col_num)
                End If
                ' Row 1 is fully handled above, so it skips the shared check below.
                Exit Sub
            Case 2
                ' The upper bound is the current Min_Fill cell, so Fill_Detection can never be set
                ' above it.
                max_empty = dg_table(row_num - 1, col_num)
                min_empty = String.Format("{0:0}", WeightToViewNoFormat(0))
            Case 3
                min_empty = 0
                max_empty = 60
        End Select

        ' Shared check for rows 0, 2 and 3: an accepted value becomes the new help_array fallback,
        ' while a rejected one shows the bounds and restores the previous value.
        If Utilities.CheckMinMaxValue(value_to_check, min_empty, max_empty) Then

            dg_table(row_num, col_num) = value_to_check
            DirectCast(help_array, Object(,))(row_num, col_num) = dg_table(row_num, col_num)
        Else
            Utilities.ShowMinMaxMsg(Language("PPE_Message3"), min_empty, max_empty)
            dg_table(row_num, col_num) = DirectCast(help_array, Object(,))(row_num, col_num)
        End If

    End Sub


End Class
