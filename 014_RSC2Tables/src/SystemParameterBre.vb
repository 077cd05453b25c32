' Keeps four Short range limits, an upper and a lower for each of two scales, and moves them to
' and from conv_buf in CopyData. A three-column grid shows the row labels in column 0, scale 1 in
' column 1 and scale 2 in column 2. UpdateDataGridVer1 fills the grid from the structure.
' ValueValidation checks each edited cell against the bounds 0 and 100, using help_array as the
' fallback. UpdateStruct copies all four cells back into the structure.
Imports DalnoMex
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Public Class SystemParameterBre
    Inherits SolnoLio.cRSC2Table

    ''' <summary>
    ''' The buffer order follows this structure scale by scale: upper then lower of scale 1, then
    ''' upper then lower of scale 2. The grid instead shows the two scales side by side, so CopyData
    ''' and the grid methods each keep their own mapping.
    ''' </summary>
    Public Structure SysPar_Struct
        Dim UpperRangeScale1 As Short
        Dim LowerRangeScale1 As Short
        Dim UpperRangeScale2 As Short
        Dim LowerRangeScale2 As Short
    End Structure

    Dim m_objSysPar As SysPar_Struct

    Sub New()
        MyBase.New()
        ' The constructor leaves _ShowColumnsHeader as the base class sets it. The scale names are
        ' supplied as column headers in PrepareGridForDisplay.
        m_intTableCommandID = 32

    End Sub

    Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
    End Sub

    Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)

        ' Four calls share one cursor starting at 1. Their order must match the structure so that
        ' reading and writing agree.
        Dim index As Int32 = 1
        Utilities.ElementConverter(conv_buf, m_objSysPar.UpperRangeScale1, data_direction, index, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_objSysPar.LowerRangeScale1, data_direction, index, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_objSysPar.UpperRangeScale2, data_direction, index, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_objSysPar.LowerRangeScale2, data_direction, index, IsBigEndian)
    End Sub

    Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(2) = DataGridViewContentAlignment.MiddleCenter
        ' Column 0 holds the row labels and gets an empty header. Columns 1 and 2 take the
        ' localized scale names.
        dg_display.TheDataGrid.Columns(0).HeaderText = ""
        dg_display.TheDataGrid.Columns(1).HeaderText = Language.Item("RSC2_Scale1").ToString
        dg_display.TheDataGrid.Columns(2).HeaderText = Language.Item("RSC2_Scale2").ToString
        dg_display.ColumnFormat(1) = "{0:0}"
        dg_display.ColumnFormat(2) = "{0:0}"
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.ColumnWidth(0) = 150
        dg_display.ColumnWidth(1) = 250
        dg_display.ColumnWidth(2) = 250

        Return True
    End Function

    Overrides Sub SetRowsAndColsNum()
        ' Three columns hold the labels, scale 1 and scale 2, and the two rows hold the upper and
        ' lower limits.
        m_intTableTotalColumns = 3
        m_intTableTotalRows = 2
    End Sub

    Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)

        UpdateDataGridVer1(dg_table)
    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)
        Try

            dg_table.AddData(Language.Item("RSC2_UpperRange"), 0, 0)
            dg_table.AddData(Language.Item("RSC2_LowerRange"), 1, 0)

            ' Each value lands at (row, column): row 0 is upper and row 1 is lower, with scale 1
            ' in column 1 and scale 2 in column 2. UpdateStruct reads back these exact positions.
            dg_table.AddData(m_objSysPar.UpperRangeScale1, 0, 1)
            dg_table.AddData(m_objSysPar.LowerRangeScale1, 1, 1)
            dg_table.AddData(m_objSysPar.UpperRangeScale2, 0, 2)
            dg_table.AddData(m_objSysPar.LowerRangeScale2, 1, 2)
            UpdateHelpArray(dg_table)


        Catch ex As Exception
            MessageBox.Show(ex.Message, "Sys Par:UpdateDataGridVer2")
        End Try
    End Sub

    Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        Dim thedate As New Date
        Try
            ' Each cell Object is converted implicitly to Short. A failure part way through leaves
            ' the fields assigned before it updated and the rest unchanged.
            m_objSysPar.UpperRangeScale1 = dg_table(0, 1)
            m_objSysPar.LowerRangeScale1 = dg_table(1, 1)
            m_objSysPar.UpperRangeScale2 = dg_table(0, 2)
            m_objSysPar.LowerRangeScale2 = dg_table(1, 2)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Sys Par::UpdateStruct")
        End Try

    End Sub

    Overrides Sub ValueValidation(ByVal row_num As Int32, ByVal col_num As Int32, ByRef dg_table As DalnoMex.datagridTable)

        Dim minValue As Object = 0
        Dim maxValue As Object = 100

        Dim value As Object = dg_table(row_num, col_num)
        Try

            ' An emptied cell in either scale column is restored from help_array without a
            ' message.
            If dg_table(row_num, col_num).ToString = "" Then
                dg_table(row_num, col_num) = help_array(row_num, col_num)
                Exit Sub
            End If

            maxValue = 100
            minValue = 0
            ' The same bounds apply to both scales and to both rows. Example: 120 typed in column
            ' 2 is rejected with the bounds shown and replaced by the previous value. An accepted
            ' value is written back and becomes the new fallback in help_array.
            If Utilities.CheckMinMaxValue(value, minValue, maxValue) Then
                dg_table(row_num, col_num) = value

                help_array(row_num, col_num) = dg_table(row_num, col_num)
            Else
                Utilities.ShowMinMaxMsg(CStr(Language.Item("PP_Message5")), minValue, maxValue)
                dg_table(row_num, col_num) = help_array(row_num, col_num)
                Exit Sub
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Sys PAr::ValueValidationVer1")
        End Try
    End Sub


End Class
