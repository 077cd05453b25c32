' Define two single-value grid tables that differ only in their command number, 30 and 31. Each
' keeps one Single, Reference, which CopyData exchanges with conv_buf.
' ConvertDataFromStructureToDataTable divides Reference by 1000, passes it through WeightToView
' and writes it into a grid of one row and two columns, label and value. UpdateStruct takes the
' edited cell back the other way. ValueValidation checks each edit against help_array, which holds
' the last accepted values.
Imports System.Windows.Forms
Imports DalnoMex

'*****************************************************************
'*****************************************************************
'*****************************************************************
'Table 30
Public Class ReferenceBreScale2Auto
    Inherits SolnoLio.cRSC2Table

    ''' <summary>
    ''' Raw value as carried in conv_buf, shown as Reference / 1000, so a stored 2500 reaches
    ''' WeightToView as 2.5.
    ''' </summary>
    Private Reference As Single

    'Constructor
    Public Sub New()
        ' Command number 30 is the only thing that sets this class apart from
        ' ReferenceBreScale2Curve, which uses 31.
        m_intTableCommandID = 30
        _ShowColumnsHeader = False
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' One element is converted between conv_buf and Reference in the given direction, using
        ' the base's byte order setting.
        Utilities.ElementConverter(conv_buf, Reference, data_direction, 1, IsBigEndian)
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        ' Column 0 holds the fixed label and is made read-only; column 1 holds the editable value.
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.ColumnWidth(0) = 150
        dg_display.ColumnWidth(1) = 250

        ' Grams get three decimals, so 2.5 shows as 2.500; any other unit gets two decimals, 2.50.
        If weight_unit = WeightUnits.unitGram Then
            dg_display.ColumnFormat(1) = "{0:0.000}"
        Else
            dg_display.ColumnFormat(1) = "{0:0.00}"
        End If

        Return True
    End Function


    Public Overrides Sub SetRowsAndColsNum()
        ' One row, with the label at column 0 and the value at column 1, matching the cells filled
        ' in ConvertDataFromStructureToDataTable.
        m_intTableTotalColumns = 2
        m_intTableTotalRows = 1
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Try
            dg_table.AddData(Language("RSC2_ReferenceWeight1"), 0, 0)
            dg_table.AddData(WeightToView(Reference / 1000), 0, 1)
            ' Snapshot the just-filled grid into help_array so ValueValidation has accepted values
            ' to fall back to.
            UpdateHelpArray(dg_table)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "refernce Par:UpdateDataGridVer2")
        End Try
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Dim time_sync_date As Date = Nothing

        Try

            ' Cell (0,1) is read back and multiplied by 1000 to undo the division used for
            ' display, so 2.5 becomes 2500, then passed through WeightToTransmit. If the cell
            ' can't be converted, the error is shown and Reference keeps its old value.
            Reference = WeightToTransmit(CSng(dg_table(0, 1) * 1000))
        Catch ex As Exception
            MessageBox.Show(ex.Message, "refernce Par::UpdateStruct")
        End Try

    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim min As Object = 0
        Dim max As Object = 30
        Dim Value As Object = dg_table(row_num, col_num)

        Try
            ' An emptied cell is not treated as an error: it silently takes back the last accepted
            ' value.
            If dg_table(row_num, col_num).ToString = "" Then  'THE VALUE IS NOTHING
                dg_table(row_num, col_num) = help_array(row_num, col_num)
                Exit Sub
            End If
            ' The 0 to 30 limits are converted with WeightToView so they are compared in the unit
            ' the user sees, replacing the raw defaults above.
            max = WeightToView(30)
            min = WeightToView(0)
            If Utilities.CheckMinMaxValue(Value, min, max) Then
                dg_table(row_num, col_num) = Value
                ' Only values inside the range update help_array, so it keeps the last value that
                ' passed.
                help_array(row_num, col_num) = dg_table(row_num, col_num)
            Else
                Utilities.ShowMinMaxMsg(Language("PP_Message5"), min, max)
                ' When the value is out of range, the cell is reset to the last accepted value
                ' after the message.
                dg_table(row_num, col_num) = help_array(row_num, col_num)
                Exit Sub
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "refernce::ValueValidationVer1")
        End Try
    End Sub

End Class

'*****************************************************************
'*****************************************************************
'*****************************************************************
'Table 31
Public Class ReferenceBreScale2Curve
    Inherits SolnoLio.cRSC2Table

    Private Reference As Single

    'Constructor
    Public Sub New()
        ' Same layout and rules as ReferenceBreScale2Auto; only this command number, 31, differs.
        m_intTableCommandID = 31
        _ShowColumnsHeader = False
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Utilities.ElementConverter(conv_buf, Reference, data_direction, 1, IsBigEndian)
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.ColumnWidth(0) = 150
        dg_display.ColumnWidth(1) = 250

        If weight_unit = WeightUnits.unitGram Then
            dg_display.ColumnFormat(1) = "{0:0.000}"
        Else
            dg_display.ColumnFormat(1) = "{0:0.00}"
        End If

        Return True
    End Function


    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2
        m_intTableTotalRows = 1
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Try
            dg_table.AddData(Language("RSC2_ReferenceWeight1"), 0, 0)
            dg_table.AddData(WeightToView(Reference / 1000), 0, 1)
            UpdateHelpArray(dg_table)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "refernce Par:UpdateDataGridVer2")
        End Try
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Dim time_sync_date As Date = Nothing

        Try

            Reference = WeightToTransmit(CSng(dg_table(0, 1) * 1000))
        Catch ex As Exception
            MessageBox.Show(ex.Message, "refernce Par::UpdateStruct")
        End Try

    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim min As Object = 0
        Dim max As Object = 30
        Dim Value As Object = dg_table(row_num, col_num)

        Try
            If dg_table(row_num, col_num).ToString = "" Then  'THE VALUE IS NOTHING
                dg_table(row_num, col_num) = help_array(row_num, col_num)
                Exit Sub
            End If
            max = WeightToView(30)
            min = WeightToView(0)
            If Utilities.CheckMinMaxValue(Value, min, max) Then
                dg_table(row_num, col_num) = Value
                help_array(row_num, col_num) = dg_table(row_num, col_num)
            Else
                Utilities.ShowMinMaxMsg(Language("PP_Message5"), min, max)
                dg_table(row_num, col_num) = help_array(row_num, col_num)
                Exit Sub
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "refernce::ValueValidationVer1")
        End Try
    End Sub

End Class
