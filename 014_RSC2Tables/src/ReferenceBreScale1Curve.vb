' Holds one reference weight as a Single and moves it between the communication buffer and a
' one-row, two-column grid. CopyData reads or writes it in conv_buf in the direction asked.
' ConvertDataFromStructureToDataTable scales it down by 1000 for display beside a localized label,
' and UpdateStruct scales the edited cell back up by 1000. ValueValidation checks each edit
' against a 0 to 30 range in the display unit. It restores help_array's last accepted value when
' an edit is empty or out of range.
Imports SolnoLio.cRSC2Table
Imports DalnoMex
Imports System.Windows

Public Class ReferenceBreScale1Curve
Inherits SolnoLio.cRSC2Table
    ''' <summary>
    ''' Raw value as carried in conv_buf, kept 1000 times larger than the figure handed to
    ''' WeightToView; for example, a stored 2500 is shown from 2.5.
    ''' </summary>
    Private Reference As Single

#Region "Constructor"
    Public Sub New()
        MyBase.New()
        ' Command ID 18 distinguishes this table from the sibling reference tables (29, 28, 21);
        ' headers are hidden because column 0 of the row carries its own label.
        m_intTableCommandID = 18
        Me._ShowColumnsHeader = False
    End Sub

#End Region

    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        Dim array_start_pos As Integer = 1
        ' Starts at position 1 of conv_buf, leaving item 0 untouched; the same call serves both
        ' directions, so loading and sending stay symmetric.
        Utilities.ElementConverter(conv_buf, Reference, data_direction, array_start_pos, IsBigEndian)
    End Sub


    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        dg_display.ColumnAlignment(0) = Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = Windows.Forms.DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.ColumnWidth(0) = 150
        dg_display.ColumnWidth(1) = 250

        ' Kilograms get three decimals, any other unit two.
        If weight_unit = DalnoMex.WeightUnits.KG Then
            dg_display.ColumnFormat(1) = "{0:0.000}"
        Else
            dg_display.ColumnFormat(1) = "{0:0.00}"
        End If

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2
        ' Cell (0,0) holds the label and cell (0,1) the value, the fixed addresses the conversion,
        ' update and validation code use.
        m_intTableTotalRows = 1
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        Try

            dg_table.AddData(CType(Language("RSC2_ReferenceWeight1"), Object), 0, 0)
            ' Divide before unit conversion: a stored 2500 reaches WeightToView as 2.5.
            dg_table.AddData(WeightToView(Reference / 1000, False), 0, 1)

            'Update the help array (to which the values are to be returned in case of error)
            UpdateHelpArray(dg_table)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "refernce Par:UpdateDataGridVer2")
        End Try
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Dim ch_start_time As Date = New Date
        Try

            ' Reverses the display step: an entered 2.5 becomes 2500 before WeightToTransmit. If
            ' the cell can't be multiplied, the catch shows the message and Reference keeps its
            ' previous value.
            Reference = WeightToTransmit(dg_table(0, 1, -1) * 1000)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "refernce Par::UpdateStruct")
        End Try
    End Sub
    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Dim min_value As Object = 0
        Dim max_value As Object = 30
        Dim item_to_check As Object = dg_table(row_num, col_num, -1)
        Try

            'if the item is null set it to default and print error message
            If dg_table(row_num, col_num, -1).ToString = "" Then
                ' An emptied cell silently gets back the last accepted value.
                dg_table(row_num, col_num, -1) = CType(help_array(row_num, col_num), Object)
                Exit Sub
            End If

            ' Limits 0 and 30 go through WeightToView so the range is compared in the unit the
            ' user sees; they replace the initial values above.
            max_value = WeightToView(30, False)
            min_value = WeightToView(0, False)

            If Utilities.CheckMinMaxValue(item_to_check, min_value, max_value) = True Then
                dg_table(row_num, col_num, -1) = item_to_check
                ' Record the accepted value so a later bad edit has something to roll back to.
                help_array(row_num, col_num) = dg_table(row_num, col_num, -1)

            Else
                Utilities.ShowMinMaxMsg(CStr(Language("PP_Message5")), min_value, max_value)
                ' Out of range: the limits are shown, then the cell reverts to the last accepted
                ' value.
                dg_table(row_num, col_num, -1) = CType(help_array(row_num, col_num), Object)
                Exit Sub

            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "refernce::ValueValidationVer1")

        End Try
    End Sub

End Class
