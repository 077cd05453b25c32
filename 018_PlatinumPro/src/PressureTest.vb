' Reads one pressure value from the controller and shows it both as a labelled single-row grid and
' as a real-time chart. CopyData moves the value through conv_buf.
' ConvertDataFromStructureToDataTable puts the label in column 0 and the value in column 1.
' LoadChart and RefreshChart turn those two cells into a one-column table, with the label as the
' header and the value as its only cell.
Imports ZalviNo
Imports DalnoMex
Public Class PressureTest
    Inherits cPlatinumProTable

    Private press As Int16

    Public Sub New()
        m_intTableCommandID = 124
        _ShowColumnsHeader = False
        m_boolRefreshTable = True     ' Need to represnt table post table read
    End Sub

#Region "Properties"
    ''' <summary>
    ''' Holds the last value moved by CopyData; it is zero until the first copy.
    ''' </summary>
    Public ReadOnly Property Pressure() As Int16
        Get
            Return press
        End Get
    End Property
#End Region

    Public Overrides Sub CopyData(data_direction As DataDirection)
        ElementConverter(conv_buf, press, data_direction, 0)
    End Sub


    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.ReadOnly = True
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2
        m_intTableTotalRows = 1
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        dg_table.AddData(Language("PP_Test_Pressure"), 0, 0)
        dg_table.AddData(press, 0, 1)
    End Sub

    Public Overrides Function LoadChart(ByRef dg_table As datagridTable, ByVal file_path As String, ByVal form_title As String) As Boolean
        'Read data + Isolate the data
        Dim dt As New DataTable
        ' The column 0 cell becomes the series name, so the grid must already hold the row written
        ' by ConvertDataFromStructureToDataTable.
        dt.Columns.Add(dg_table(0, 0, -1).ToString)

        Dim dr As DataRow = dt.NewRow()
        dt.Rows.Add(dr)
        dt.Rows(0).Item(0) = dg_table(0, 1, -1)

        'Create chart
        m_objChart = New Chart(form_title, file_path, Me.TableCaption, table_index.PressureTest, 0)

        'Load data + color
        m_objChart.Language = MyBase.LangCollection
        m_objChart.RealTimeData = True
        m_objChart.DataTable = dt
        m_objChart.AxisYInterval = 10
        m_objChart.ShowChart()
        ' Starts one real-time series per column, which here is one.
        m_objChart.StartRealTimeThread(dt.Columns.Count)
        Return True
    End Function

    Protected Overrides Sub RefreshChart(dg_table As datagridTable)
        'Read data + Isolate the data
        Dim dt As New DataTable
        ' Rebuilds the table the same way as LoadChart and swaps it into the existing chart, so
        ' LoadChart must run first.
        dt.Columns.Add(dg_table(0, 0, -1).ToString)

        Dim dr As DataRow = dt.NewRow()
        dt.Rows.Add(dr)
        dt.Rows(0).Item(0) = dg_table(0, 1, -1)

        m_objChart.DataTable = dt
    End Sub
#Region "Functions"

#End Region

End Class
