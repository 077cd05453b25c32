' Holds one water calibration factor as a Single, copies it through conv_buf for table version 1,
' and shows it in a read-only grid of one row and two columns. Column 0 carries the row caption
' and column 1 the factor. Other versions copy and show nothing, and PrepareGridForDisplay then
' returns False by reaching its end without Return.
Imports DalnoMex

Public Class CalibrationWaterPulseRatio

    Inherits SolnoLio.cAC2000Table

    Private Water_Factor As Single

    Sub New()
        MyBase.New()
        m_intTableCommandID = Tablesi.CalibrationWaterPulseRatio
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)

        If Table_Version = 1 Then
            CopyDataVer1(data_direction)
        End If
    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)

        Dim Offset As Integer = 1

        ' The factor is the only element, converted starting at offset 1 of conv_buf with the byte
        ' order from IsBigEndian.
        Utilities.ElementConverter(conv_buf, Water_Factor, data_direction, Offset, IsBigEndian)

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        If Table_Version = 1 Then
            Return DisplayDataGridVer1(dg_display)
        End If

    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        For i As Integer = 0 To m_intTableTotalColumns - 1
            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
        Next

        dg_display.TheDataGrid.Columns(1).HeaderText = CStr(Language.Item("Ac2_CalibrationWaterPR_Col0"))

        dg_display.TheDataGrid.Columns(0).HeaderText = " "
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.TheDataGrid.ReadOnly = True

        ' Three decimals, so a factor of 0.4567 appears as 0.457.
        dg_display.ColumnFormat(1) = "{0:0.000}"
        dg_display.Item(0, 0) = CStr(Language.Item("Ac2_CalibrationWaterPR_Row0"))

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

        ' The caption in column 0 is set only on the display side, so the data table row carries
        ' just the factor.
        dg_table(0, 1) = Water_Factor
        UpdateHelpArray(dg_table)

    End Sub

    Public Overrides Function LoadChart(ByRef dg_table As DalnoMex.datagridTable, ByVal file_path As String, ByVal form_title As String) As Boolean

        Dim dt As New DataTable
        ' The chart works on its own copy of the rows rather than on the grid's DataTable.
        dt = dg_table.GetDataTable.Copy

        m_objChart = New ZalviNo.Chart(dt, form_title, file_path, TableCaption, 36)
        m_objChart.Language = LangCollection
        m_objChart.AllowUpdateChart = False
        m_objChart.ShowUpToMax = True

        m_objChart.InitializeChart()
        m_objChart.ShowChart()

        Return True

    End Function

End Class
