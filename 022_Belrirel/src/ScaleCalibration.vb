' Shows and edits the calibration values and offsets for four scales, labelling each row by its
' type from a related ScaleLayout. Only table version 6 is handled; for any other version the
' public overrides do nothing, and PrepareGridForDisplay returns False. CopyData moves the four
' pairs between Scale_Calib and the conversion buffer. The grid is filled from Scale_Calib, and a
' help_array snapshot is taken after filling. ValueValidation checks edited offsets against that
' snapshot, and UpdateStruct writes only the offsets back.
Imports DalnoMex
Imports SolnoLio
Imports System.Windows.Forms



Public Class ScaleCalibration
    Inherits cTable

    Private scale_layout As ScaleLayout
    ''' <summary>
    ''' Holds four entries, indexed 0 to 3, with one per scale row.
    ''' </summary>
    Private Scale_Calib(3) As ScaleCalibration_Struct
    Private m_objSiloConst As SiloConst

    Public Sub New()

        ' Command ID 19 identifies this table to the cTable base.
        m_intTableCommandID = 19
        _ShowColumnsHeader = True

    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object,
                                         Optional ByVal RelatedObjects As List(Of Object) = Nothing)

        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        'look for the objects of the silo constants and the scale layout
        For i = 0 To _RelatedObjects.Count - 1
            Select Case _RelatedObjects(i).GetType().Name
                Case "SiloConst"
                    m_objSiloConst = _RelatedObjects(i)
                Case "ScaleLayout"
                    scale_layout = _RelatedObjects(i)
            End Select
        Next


    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        If Table_Version = 6 Then
            CopyDataVer6(data_direction)
        End If

    End Sub

    Private Sub CopyDataVer6(ByVal data_direction As DataDirection)
        Dim scale_com As Integer
        Dim num_of_obj_elements As Integer

        num_of_obj_elements = 1

        ' For each scale, converts the offset and then the calibration value, in the order scale 0
        ' to 3.
        For scale_com = 0 To 3
            Utilities.ElementConverter(conv_buf, Scale_Calib(scale_com).offset, data_direction, num_of_obj_elements, IsBigEndian)
            Utilities.ElementConverter(conv_buf, Scale_Calib(scale_com).Scale_Calibration, data_direction, num_of_obj_elements, IsBigEndian)
        Next

    End Sub
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        If Table_Version = 6 Then
            Return DisplayDataGridVer6(dg_display)
        End If

    End Function

    Private Function DisplayDataGridVer6(ByRef dg_display As datagridDisplay) As Boolean
        Dim col_count As Integer
        Dim i As Integer

        For col_count = 0 To m_intTableTotalColumns - 1
            dg_display.TheDataGrid.Columns(col_count).HeaderText = Language("PPE_Scale_Calibration" & col_count)
            dg_display.ColumnAlignment(col_count) = DataGridViewContentAlignment.MiddleCenter
        Next

        ' Column 1 holds the text name of the scale type, so it is left-aligned.
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleLeft
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.TheDataGrid.Columns(1).ReadOnly = True
        dg_display.TheDataGrid.Columns(2).ReadOnly = True

        For i = 0 To m_intTableTotalRows - 1
            ' Layout types 3 and 4 show the calibration with three decimals and lock the offset
            ' cell. All other types show whole numbers and allow offset edits.
            If scale_layout(i) = 3 Or scale_layout(i) = 4 Then
                dg_display.CellFormat(i, 2) = "{0:0.000}"
                dg_display.TheDataGrid.Rows(i).Cells(3).ReadOnly = True
            Else
                dg_display.CellFormat(i, 2) = "{0:0}"
                dg_display.TheDataGrid.Rows(i).Cells(3).ReadOnly = False
            End If
        Next

        ' Offsets are shown as whole numbers.
        dg_display.ColumnFormat(3) = "{0:0}"

        Return True

    End Function

    Public Overrides Sub SetRowsAndColsNum()

        If Table_Version = 6 Then
            m_intTableTotalColumns = 4
            m_intTableTotalRows = 4
        End If

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        If Table_Version = 6 Then
            UpdateDataGridVer6(dg_table)
        End If
    End Sub

    Private Sub UpdateDataGridVer6(ByRef dg_table As datagridTable)
        Dim scale_com As Integer

        For scale_com = 0 To m_intTableTotalRows - 1
            dg_table.Item(scale_com, 0) = scale_com + 1
            ' The scale type number is appended to the key, so type 3 looks up "PPE_Scale_Combo3".
            dg_table.Item(scale_com, 1) = Language("PPE_Scale_Combo" & scale_layout(scale_com))
            If scale_layout(scale_com) = 3 Or scale_layout(scale_com) = 4 Then
                If WeightUnit = WeightUnits.KILOGRAM Then
                    dg_table.Item(scale_com, 2) = String.Format("{0:0.000}", Scale_Calib(scale_com).Scale_Calibration)
                Else
                    ' Outside kilograms, the stored value is divided by 2.2026 before formatting.
                    ' For example, 1000 shows as 454 for whole-number scales.
                    dg_table.Item(scale_com, 2) = String.Format("{0:0.000}", Scale_Calib(scale_com).Scale_Calibration / 2.2026)
                End If
            Else
                If WeightUnit = WeightUnits.KILOGRAM Then
                    dg_table.Item(scale_com, 2) = String.Format("{0:0}", Scale_Calib(scale_com).Scale_Calibration)
                Else
                    dg_table.Item(scale_com, 2) = String.Format("{0:0}", Scale_Calib(scale_com).Scale_Calibration / 2.2026)
                End If
            End If
            dg_table.Item(scale_com, 3) = Scale_Calib(scale_com).offset
        Next

        ' Takes a snapshot of the filled grid into help_array, which ValueValidationVer6 uses to
        ' restore rejected edits.
        Me.UpdateHelpArray(dg_table)

    End Sub
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable,
                                      ByRef dg_display As datagridDisplay,
                             Optional ByRef AbortTransmit As Boolean = False)

        If Table_Version = 6 Then
            UpdateStructVer6(dg_table, dg_display)
        End If

    End Sub
    Private Sub UpdateStructVer6(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        Dim scale_com As Integer

        For scale_com = 0 To m_intTableTotalRows - 1
            ' Only column 3 is written back; the calibration column is display-only. CSng and then
            ' CShort rounds to the nearest even value, so "12.5" becomes 12. The ±32000 validation
            ' limit keeps values inside the Short range.
            Scale_Calib(scale_com).offset = CShort(CSng(dg_table.Item(scale_com, 3)))
        Next

    End Sub

    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable)

        If Table_Version = 6 Then
            ValueValidationVer6(row_num, col_num, dg_table)
        End If

    End Sub

    Private Sub ValueValidationVer6(row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable)
        Dim max_val As Object = 0
        Dim min_val As Object = 0
        Dim val_to_check As Object = dg_table.Item(row_num, col_num)

        ' An empty cell is treated as cancelling the edit, so the last accepted value is restored.
        If dg_table.Item(row_num, col_num).ToString = "" Then
            dg_table.Item(row_num, col_num) = help_array(row_num, col_num)
        ElseIf (Not Utilities.CheckMinus(val_to_check)) Or (Not IsNumeric(val_to_check)) Then
            dg_table.Item(row_num, col_num) = help_array(row_num, col_num)
        Else
            ' Offsets are limited to -32000 to 32000. An accepted value also updates help_array,
            ' so it becomes the new value to revert to.
            max_val = 32000
            min_val = -32000
            If Utilities.CheckMinMaxValue(val_to_check, min_val, max_val) Then
                dg_table.Item(row_num, col_num) = val_to_check
                help_array(row_num, col_num) = dg_table.Item(row_num, col_num)
            Else
                Utilities.ShowMinMaxMsg(Language("PPE_Message3"), min_val, max_val)
                dg_table.Item(row_num, col_num) = help_array(row_num, col_num)
            End If
        End If

    End Sub
    Private Function CheckFeedBinVal(ByVal feed_bin_num As Byte) As Boolean
        Dim ret_value As Boolean = False

        Return ret_value

    End Function


End Class
