' Shows and edits calibration for four scale channels. Each channel's factor and offset are held
' in a structure that CopyData moves to or from the shared conversion buffer. InitializeTable must
' find the ScaleLayout object, whose per-channel value picks the type text and the factor's
' precision. Only table version 3 is handled; for other versions the grid methods leave the table
' as it is. Edited offsets pass ValueValidation against a saved copy of the grid, and UpdateStruct
' then writes only the offsets back to the structure.
Imports DalnoMex

''' <summary>
''' Fixed arrays with bounds 0 to 3 hold four channels. The arrays stay Nothing until Initialize
''' runs, which the class constructor does.
''' </summary>
Structure ScaleCalibration_Struct
    <VBFixedArray(3)> Public Scale_Offset() As Short
    <VBFixedArray(3)> Public Scale_Factor() As Single

    Public Sub Initialize()
        ReDim Scale_Offset(3)
        ReDim Scale_Factor(3)

    End Sub
End Structure


Public Class ScaleCalibration
    Inherits SolnoLio.cPlatinumTable

    Private m_objScaleLayout As ScaleLayout
    Private scale_calibration As ScaleCalibration_Struct

    Public Sub New()
        m_intTableCommandID = 17
        _ShowColumnsHeader = True
        ' The arrays must exist before CopyData or the grid methods index them.
        scale_calibration.Initialize()


    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        'finding the needed objects out of the related objects
        For i As Integer = 0 To _RelatedObjects.Count - 1
            Select Case _RelatedObjects(i).GetType.Name
                Case "ScaleLayout"
                    m_objScaleLayout = _RelatedObjects(i)
            End Select
        Next

    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        If Table_Version = 3 Then
            CopyDataVer3(data_direction)
        End If
    End Sub

    Private Sub CopyDataVer3(ByVal data_direction As DataDirection)
        Dim i As Integer
        ' Fields go as offset then factor for each channel 0 to 3, starting at position 1 of
        ' conv_buf. idx is not advanced here, so the positions rely on ElementConverterA moving
        ' it, and reordering these calls changes the buffer layout.
        Dim idx As Integer = 1
        For i = 0 To 3
            ElementConverterA(conv_buf, scale_calibration.Scale_Offset(i), data_direction, idx)
            ElementConverterA(conv_buf, scale_calibration.Scale_Factor(i), data_direction, idx)
        Next
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        ' For other versions the function returns False, the default Boolean value.
        If Table_Version = 3 Then
            Return DisplayDataGridVer3(dg_display)
        Else

        End If
    End Function

    Private Function DisplayDataGridVer3(ByRef dg_display As datagridDisplay) As Boolean
        Dim i As Integer

        dg_display.TheDataGrid.ReadOnly = False
        dg_display.TheDataGrid.Columns(0).HeaderText = Language("PP_Channel")
        dg_display.TheDataGrid.Columns(1).HeaderText = Language("PP_Type")
        dg_display.TheDataGrid.Columns(2).HeaderText = Language("PP_Factor")
        dg_display.TheDataGrid.Columns(3).HeaderText = Language("PP_Offset")

        For i = 0 To m_intTableTotalColumns - 1
            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
        Next

        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.TheDataGrid.Columns(1).ReadOnly = True
        ' With this flag set, factor and offset are shown but locked. Otherwise only the channel
        ' and type columns are locked.
        If m_boolPlatinumVersion301AndUp Then
            dg_display.TheDataGrid.Columns(2).ReadOnly = True
            dg_display.TheDataGrid.Columns(3).ReadOnly = True
        End If

        dg_display.ColumnFormat(3) = "{0:0}"
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        If Table_Version = 3 Then
            m_intTableTotalColumns = 4
            m_intTableTotalRows = 4
        Else

        End If
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        If Table_Version = 3 Then
            UpdateDataGridVer3(dg_table)
        Else

        End If
    End Sub

    Private Sub UpdateDataGridVer3(ByRef dg_table As datagridTable)
        Dim i As Integer
        Dim conv_value As Object
        Dim conv_format As String = "{0:0}"
        For i = 0 To m_intTableTotalRows - 1
            dg_table(i, 0, -1) = i + 1
            ' Row i shows channel i + 1 and the type text keyed by that channel's ScaleLayout
            ' value.
            dg_table(i, 1, -1) = Language("PP_ScaleLayoutCombo_" & m_objScaleLayout(i).ToString)
            ' Layout values above 2 show the factor with three decimals; others round it to a
            ' whole number. The format is set again on every row, so none carries over.
            If CInt(m_objScaleLayout(i)) > 2 Then
                conv_format = "{0:0.000}"
            Else
                conv_format = "{0:0}"
            End If

            conv_value = scale_calibration.Scale_Factor(i)
            ' Example: a factor of 4.4052 in decagram mode becomes 2.0, shown as 2.000 for a
            ' layout value of 3.
            If WeightUnit = WeightUnits.decagram Then
                conv_value = conv_value / 2.2026
            End If
            ' The factor goes into the grid as already formatted text.
            dg_table(i, 2, -1) = String.Format(conv_format, conv_value)

            dg_table(i, 3, -1) = scale_calibration.Scale_Offset(i)
        Next

        'make help array out of dg_table
        UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If Table_Version = 3 Then
            UpdateStructVer3(dg_table, dg_display)
        Else

        End If
    End Sub

    Private Sub UpdateStructVer3(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        Dim i As Integer
        'update data structure if accepted

        For i = 0 To m_intTableTotalRows - 1
            ' Only the offset column is written back; factor edits never reach the structure. The
            ' cell value converts to Short, and the ±32000 validation range keeps it within that
            ' type.
            scale_calibration.Scale_Offset(i) = dg_table(i, 3, -1)
        Next
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        If Table_Version = 3 Then
            ValueValidationVer3(row_num, col_num, dg_table)
        Else

        End If
    End Sub

    Private Sub ValueValidationVer3(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim max As Object = 0
        Dim min As Object = 0
        Dim val As Object

        val = dg_table(row_num, col_num, -1)
        ' An emptied cell reverts to the saved value.
        If dg_table(row_num, col_num, -1).ToString = "" Then
            dg_table(row_num, col_num, -1) = help_array(row_num, col_num)

            Exit Sub
        End If

        ' Text that fails CheckMinus or is not numeric also reverts; both checks are always
        ' evaluated, since Or does not short-circuit.
        If Not CheckMinus(val) Or Not IsNumeric(val) Then
            dg_table(row_num, col_num, -1) = help_array(row_num, col_num)

            Exit Sub
        End If

        ' This range applies to whichever column is edited.
        min = -32000
        max = 32000

        If CheckMinMaxValue(val, min, max) Then

            dg_table(row_num, col_num, -1) = val
            ' An accepted value becomes the new saved value, so a later rejected edit reverts to
            ' it.
            help_array(row_num, col_num) = dg_table(row_num, col_num, -1)

        Else
            'not true value - return to prev value
            ShowMinMaxMsg(Language("PP_Message5"), min, max)
            dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
        End If

    End Sub
End Class
