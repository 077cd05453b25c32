''' <summary>
''' Reads the controller's two digital test inputs and shows them as a one-row, two-column read-only
''' grid, with an optional chart. Every data and grid step goes through a Ver1 helper only when
''' Table_Version is 1. For any other version nothing is copied or filled, and PrepareGridForDisplay
''' returns False. LoadChart works from a copy of the grid's DataTable, so the chart does not hold
''' the grid's own rows.
''' </summary>
Public Class TestDigitalInput
    Inherits SolnoLio.cAC2000Table

    Private m_structDigIn As DigIn_Temp_Struct

    Public Sub New()
        MyBase.New()
        MyBase.m_intTableCommandID = Tablesi.TestDigitalInput 'TEST_DIGITAL_INPUT_VALUES

        m_structDigIn.init()
        m_boolRefreshTable = True ' In AC2000 we always want the latest data

    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        If Table_Version = 1 Then
            CopyDataVer1(data_direction)
        End If
    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)
        Dim size As Integer = 1
        ' Both bytes are passed to the converter in index order, input 1 first.
        For i As Integer = 0 To m_structDigIn.DigIn.Length - 1
            DalnoMex.Utilities.ElementConverter(conv_buf, m_structDigIn.DigIn(i), data_direction, size, IsBigEndian)
        Next
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Dim result As Boolean
        If Table_Version = 1 Then
            result = DisplayDataGridVer1(dg_display)
        End If
        Return result
    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        dg_display.TheDataGrid.ReadOnly = True
        ' The bounds are fixed at two columns to match SetRowsAndColsNum.
        For i As Integer = 0 To 1
            dg_display.TheDataGrid.Columns(i).HeaderText = "(" & (i + 1).ToString() & ")"
            dg_display.ColumnAlignment(i) = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Next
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
        ' With m_intTableTotalRows at 1, the loop runs for i = 0 and 1, one pass per input byte
        ' and grid column.
        For i As Integer = 0 To m_intTableTotalRows
            ' Each byte is stored as its decimal text, so a value of 1 becomes "1".
            dg_table(0, i, -1) = m_structDigIn.DigIn(i).ToString()
        Next
        MyBase.UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Function LoadChart(ByRef dg_table As DalnoMex.datagridTable, ByVal file_path As String, ByVal form_title As String) As Boolean
        Dim dt As New DataTable
        dt = dg_table.GetDataTable.Copy()
        m_objChart = New ZalviNo.Chart(dt, form_title, file_path, Me.TableCaption, 20, 0)
        m_objChart.Language = LangCollection
        m_objChart.AllowUpdateChart = False
        m_objChart.ShowUpToMax = True
        m_objChart.InitializeChart()
        m_objChart.ShowChart()
        ' Unlike the pulse and scale tables, this chart starts a real-time thread, given the
        ' column count of the copied table.
        m_objChart.StartRealTimeThread(dt.Columns.Count)
        Return True
    End Function

    Public Structure DigIn_Temp_Struct
        Public DigIn() As Byte

        Public Sub init()
            ' Bound 1 gives two bytes, indices 0 and 1.
            ReDim DigIn(1)
        End Sub
    End Structure

End Class
