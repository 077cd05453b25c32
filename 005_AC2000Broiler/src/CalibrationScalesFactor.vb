' Edits two scale factors together with the two reference values held by a CalibrationScalesRef
' object, which InitializeTable picks out of the related objects. CopyData moves only the factors
' through conv_buf. The reference values are read and written here through the shared Scale_Ref
' array, so edits in column 2 land in the other table's structure. Each row shows the scale
' number, its factor and its reference value divided by 1000. Version 1 keeps factors as fractions
' shown times 10000, while version 2 keeps the shown whole numbers. ValueValidation keeps
' help_array as the last accepted value of each cell.
Imports DalnoMex

Public Class CalibrationScalesFactor

    Inherits SolnoLio.cAC2000Table

    ''' <summary>
    ''' The constructor sizes this to two elements, one per grid row; m_intTableTotalRows must not
    ''' exceed this length or the row loops run past the array.
    ''' </summary>
    Private m_sngScaleFactor() As Single
    Private m_objCalibrationScalesRef As CalibrationScalesRef

    Sub New()
        MyBase.New()
        ReDim m_sngScaleFactor(1)
        m_intTableCommandID = Tablesi.CalibrationScalesFactor
    End Sub

    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        For i As Integer = 0 To _RelatedObjects.Count - 1
            Select Case _RelatedObjects.Item(i).GetType().Name()
                Case "CalibrationScalesRef"
                    m_objCalibrationScalesRef = DirectCast(_RelatedObjects.Item(i), CalibrationScalesRef)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Versions 1 and 2 share one layout, so both use CopyDataVer1; only versions above 2 are
    ''' skipped.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)

        If Table_Version > 2 Then
            Exit Sub
        End If

        'VERSION 1
        CopyDataVer1(data_direction)

    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)

        Dim Offset As Integer = 1

        ' Every factor is passed the same Offset variable, which starts at 1, in array order.
        For i As Integer = 0 To m_sngScaleFactor.Length - 1
            Utilities.ElementConverter(conv_buf, m_sngScaleFactor(i), data_direction, Offset, IsBigEndian)
        Next

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        If Table_Version > 2 Then
            Return False
        End If

        Return DisplayDataGridVer1(dg_display)

    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        dg_display.TheDataGrid.ReadOnly = True

        For i As Integer = 0 To m_intTableTotalColumns - 1
            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
        Next

        dg_display.TheDataGrid.Columns(0).HeaderText = CStr(Language.Item("Scale"))
        dg_display.TheDataGrid.Columns(1).HeaderText = CStr(Language.Item("Ac2_CalibrationScaleFactor_Col1"))
        dg_display.TheDataGrid.Columns(2).HeaderText = CStr(Language.Item("Ac2_CalibrationScaleFactor_Col2"))

        dg_display.ColumnFormat(0) = "{0:0}"
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.ColumnFormat(1) = "{0:0}"
        dg_display.ColumnFormat(2) = "{0:0.000}"

        Return True

    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 3
        m_intTableTotalRows = 2
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)

        If Table_Version = 1 Then
            UpdateDataGridVer1(dg_table)
        ElseIf Table_Version = 2 Then
            UpdateDataGridVer2(dg_table)
        End If

    End Sub

    ''' <summary>
    ''' Version 1 stores a fraction, so a stored 0.5 appears as 5000.
    ''' </summary>
    Private Sub UpdateDataGridVer1(ByRef dg_table As DalnoMex.datagridTable)

        For i As Integer = 0 To m_intTableTotalRows - 1
            dg_table(i, 0) = i + 1
            dg_table(i, 1) = m_sngScaleFactor(i) * 10000
            ' Reference values are whole UShort units shown divided by 1000, so 12345 appears as
            ' 12.345.
            dg_table(i, 2) = m_objCalibrationScalesRef.ScaleRef_Struct.Scale_Ref(i) / 1000
        Next

        UpdateHelpArray(dg_table)

    End Sub

    Private Sub UpdateDataGridVer2(ByRef dg_table As DalnoMex.datagridTable)

        For i As Integer = 0 To m_intTableTotalRows - 1
            dg_table(i, 0) = i + 1
            dg_table(i, 1) = m_sngScaleFactor(i)
            dg_table(i, 2) = m_objCalibrationScalesRef.ScaleRef_Struct.Scale_Ref(i) / 1000
        Next

        UpdateHelpArray(dg_table)

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        If Table_Version = 1 Then
            UpdateStructVer1(dg_table, dg_display)
        ElseIf Table_Version = 2 Then
            UpdateStructVer2(dg_table, dg_display)
        End If

    End Sub

    ''' <summary>
    ''' Reverses the version 1 display scaling, so a cell of 5000 becomes a factor of 0.5. CUShort
    ''' rounds any fraction first, turning 5000.6 into 5001 before the division.
    ''' </summary>
    Private Sub UpdateStructVer1(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As DalnoMex.datagridDisplay)

        For i As Integer = 0 To m_intTableTotalRows - 1
            m_sngScaleFactor(i) = CUShort(dg_table(i, 1)) / 10000
            ' The cell is scaled by 1000 before conversion, so 12.3456 becomes 12346; the column 2
            ' maximum of 32.768 gives 32768, inside UShort range.
            m_objCalibrationScalesRef.ScaleRef_Struct.Scale_Ref(i) = CUShort(dg_table(i, 2) * 1000)
        Next

    End Sub

    Private Sub UpdateStructVer2(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As DalnoMex.datagridDisplay)

        For i As Integer = 0 To m_intTableTotalRows - 1
            ' Version 2 stores the cell value itself, rounded to a whole number by CUShort.
            m_sngScaleFactor(i) = CUShort(dg_table(i, 1))
            m_objCalibrationScalesRef.ScaleRef_Struct.Scale_Ref(i) = CUShort(dg_table(i, 2) * 1000)
        Next

    End Sub

    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)

        Dim min As Object = 0
        Dim max As Object = 0

        Dim entered_value = dg_table(row_num, col_num)

        ' Or evaluates both checks; a rejected entry is replaced with the value last accepted for
        ' that cell.
        If Not (Utilities.CheckMinus(entered_value)) Or Not (IsNumeric(entered_value)) Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        Select Case col_num

            Case 0
                min = 1
                max = 2

            Case 1
                min = 0
                ' The version 1 limit of 30000 allows a factor up to 3.0 after division by 10000,
                ' while version 2 caps the stored value at 10000.
                If (Table_Version = 1) Then
                    max = 30000
                Else
                    max = 10000
                End If

            Case 2
                min = 0
                max = 32.768

        End Select

        If Not Utilities.CheckMinMaxValue(entered_value, min, max) Then
            Utilities.ShowMinMaxMsg(CStr(Language.Item("Ac2_Msg0")), min, max)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        ' Storing the accepted value here makes it the one restored by the next rejected edit.
        help_array(row_num, col_num) = entered_value

    End Sub

    Public Overrides Function LoadChart(ByRef dg_table As DalnoMex.datagridTable, ByVal file_path As String, ByVal form_title As String) As Boolean

        Dim dt As New DataTable
        dt = dg_table.GetDataTable.Copy

        m_objChart = New ZalviNo.Chart(dt, form_title, file_path, TableCaption, 33)
        m_objChart.Language = LangCollection
        m_objChart.AllowUpdateChart = False
        m_objChart.ShowUpToMax = True

        m_objChart.InitializeChart()
        m_objChart.ShowChart()

        Return True

    End Function

End Class
