''' <summary>
''' Shows the pulse test value as a single ULong in a one-cell read-only grid, using the same
''' command ID as TestPulse but for table versions 4 and above. It does not override ReadData, so
''' TestPulse's growth-day offset does not apply here. CopyData, PrepareGridForDisplay and
''' ConvertDataFromStructureToDataTable act only when Table_Version is at least 4. Below that
''' version PrepareGridForDisplay returns False and nothing is copied.
''' </summary>
Public Class TestPulseNew
    Inherits SolnoLio.cAC2000Table

    ''' <summary>
    ''' A ULong holds the value for version 4 tables, where TestPulse uses a Short.
    ''' </summary>
    Private Pulse As ULong

    Public Sub New()
        MyBase.New()
        m_boolRefreshTable = True  ' In AC2000 we always want the latest data
        MyBase.m_intTableCommandID = Tablesi.TestPulse 'TEST_PULSE
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        If Table_Version >= 4 Then
            CopyDataVer4(data_direction)
        End If
    End Sub

    Private Sub CopyDataVer4(ByVal data_direction As DalnoMex.DataDirection)
        Dim size As Integer = 1
        Try
            ' Any exception from the conversion is caught and dropped here.
            DalnoMex.Utilities.ElementConverter(conv_buf, Pulse, data_direction, size, IsBigEndian)
        Catch ex As Exception
        End Try
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Dim result As Boolean
        If Table_Version >= 4 Then
            result = DisplayDataGridVer4(dg_display)
        End If
        Return result
    End Function

    Private Function DisplayDataGridVer4(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        dg_display.TheDataGrid.ReadOnly = True
        dg_display.TheDataGrid.Columns(0).HeaderText = Language("Pulse_Test_Col_Header")
        dg_display.ColumnAlignment(0) = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 1
        m_intTableTotalRows = 1
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        If Table_Version >= 4 Then
            UpdateDataGridVer4(dg_table)
        End If
    End Sub

    Private Sub UpdateDataGridVer4(ByRef dg_table As DalnoMex.datagridTable)
        ' The ULong goes into the grid's only cell, row 0, column 0.
        dg_table(0, 0, -1) = Pulse
        MyBase.UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Function LoadChart(ByRef dg_table As DalnoMex.datagridTable, ByVal file_path As String, ByVal form_title As String) As Boolean
        Dim dt As New DataTable
        dt = dg_table.GetDataTable.Copy()
        ' The chart settings match TestPulse, and no real-time thread is started.
        m_objChart = New ZalviNo.Chart(dt, form_title, file_path, Me.TableCaption, 40, 0)
        m_objChart.Language = LangCollection
        m_objChart.AllowUpdateChart = False
        m_objChart.ShowUpToMax = True
        m_objChart.InitializeChart()
        m_objChart.ShowChart()
        Return True
    End Function

End Class
