''' <summary>
''' Reads the two scale test values and shows them as a one-row, two-column read-only grid, with
''' headers built from the localized "Scale" text, plus an optional chart. CopyData fills two
''' Shorts. Copying, display setup and grid filling run only when Table_Version is 1. For other
''' versions PrepareGridForDisplay returns False and nothing is copied.
''' </summary>
Public Class TestScales
    Inherits SolnoLio.cAC2000Table

    Private m_structScale As Scale_Temp_Struct

    Public Sub New()
        MyBase.New()
        m_boolRefreshTable = True  ' In AC2000 we always want the latest data
        MyBase.m_intTableCommandID = Tablesi.TestScales 'TEST_SCALE_VALUES

        m_structScale.init()
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        If Table_Version = 1 Then
            CopyDataVer1(data_direction)
        End If
    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)
        Dim size As Integer = 1
        ' Both Shorts are passed to the converter in index order, scale 1 first.
        For i As Integer = 0 To m_structScale.Scale.Length - 1
            DalnoMex.Utilities.ElementConverter(conv_buf, m_structScale.Scale(i), data_direction, size, IsBigEndian)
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
        For i As Integer = 0 To 1
            dg_display.ColumnAlignment(i) = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
            dg_display.ColumnFormat(i) = "{0:0.0}"
        Next
        dg_display.TheDataGrid.Columns(0).HeaderText = Language("Scale") & "-1"
        dg_display.TheDataGrid.Columns(1).HeaderText = Language("Scale") & "-2"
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
        ' With m_intTableTotalRows at 1, the loop covers i = 0 and 1, one pass per scale and grid
        ' column.
        For i As Integer = 0 To m_intTableTotalRows
            ' Zero or negative readings show the localized "Error" text instead of a number, so -5
            ' and 0 both display it.
            If m_structScale.Scale(i) <= 0 Then
                dg_table(0, i, -1) = Language("Error")
            Else
                ' Only positive values reach UnSign_to_Unsign_Int, and its result is what the cell
                ' shows.
                dg_table(0, i, -1) = UnSign_to_Unsign_Int(m_structScale.Scale(i))
            End If
        Next
        MyBase.UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Function LoadChart(ByRef dg_table As DalnoMex.datagridTable, ByVal file_path As String, ByVal form_title As String) As Boolean
        Dim dt As New DataTable
        dt = dg_table.GetDataTable.Copy()
        ' No real-time thread is started for this chart.
        m_objChart = New ZalviNo.Chart(dt, form_title, file_path, Me.TableCaption, 41, 0)
        m_objChart.Language = LangCollection
        m_objChart.AllowUpdateChart = False
        m_objChart.ShowUpToMax = True
        m_objChart.InitializeChart()
        m_objChart.ShowChart()
        Return True
    End Function

    Public Structure Scale_Temp_Struct
        Public Scale() As Short

        Public Sub init()
            ' Bound 1 gives two Shorts, one per scale.
            ReDim Scale(1)
        End Sub
    End Structure
End Class
