''' <summary>
''' Reads one pulse value for the current growth day and shows it in a one-cell read-only grid, with
''' an optional chart. ReadData replaces the base read so that the offset comes from the growth day.
''' CopyData then converts the buffer into a Short. CopyData and the grid steps act only when
''' Table_Version is at least 1, and below that PrepareGridForDisplay returns False.
''' </summary>
Public Class TestPulse
    Inherits SolnoLio.cAC2000Table

    Private Pulse As Short

    Public Sub New()
        MyBase.New()
        m_boolRefreshTable = True  ' In AC2000 we always want the latest data
        MyBase.m_intTableCommandID = Tablesi.TestPulse 'TEST_PULSE
    End Sub

    Public Overrides Function ReadData(ByVal Primary As Byte, ByVal offset As UShort) As Boolean
        ' New Byte(2) makes three bytes, one more than the two bytes read below.
        conv_buf = New Byte(2) {}
        ' The passed offset is ignored and is derived from the growth day at two bytes per day.
        ' Growth day 5 gives offset 8. Day 0 is read like day 1, at offset 0.
        offset = CUShort(Math.Max(m_intGrowthDay - 1, 0) * 2)
        ' Reads two bytes for this table's command ID at the derived offset and passes the base
        ' overload's success flag through unchanged.
        If ReadData(conv_buf, Primary, CByte(m_intTableCommandID), 2, offset, Table_Version) Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        If Table_Version >= 1 Then
            CopyDataVer1(data_direction)
        End If
    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)
        Dim size As Integer = 1
        Try
            ' Any exception from the conversion is caught and dropped here.
            DalnoMex.Utilities.ElementConverter(conv_buf, Pulse, data_direction, size, IsBigEndian)
        Catch ex As Exception
        End Try
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Dim result As Boolean
        If Table_Version >= 1 Then
            result = DisplayDataGridVer1(dg_display)
        End If
        Return result
    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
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
        If Table_Version >= 1 Then
            UpdateDataGridVer1(dg_table)
        End If
    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As DalnoMex.datagridTable)
        ' The Short is written into the grid's only cell, row 0, column 0.
        dg_table(0, 0, -1) = Pulse
        MyBase.UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Function LoadChart(ByRef dg_table As DalnoMex.datagridTable, ByVal file_path As String, ByVal form_title As String) As Boolean
        Dim dt As New DataTable
        dt = dg_table.GetDataTable.Copy()
        ' Unlike TestDigitalInput, this chart starts no real-time thread after ShowChart.
        m_objChart = New ZalviNo.Chart(dt, form_title, file_path, Me.TableCaption, 40, 0)
        m_objChart.Language = LangCollection
        m_objChart.AllowUpdateChart = False
        m_objChart.ShowUpToMax = True
        m_objChart.InitializeChart()
        m_objChart.ShowChart()
        Return True
    End Function
End Class
