''' <summary>
''' The window of a Chart: the chart itself, a scroll bar along the X axis, and a panel with the 3D
''' and zoom switches, the graph type and the properties dialog. It keeps the owner's table
''' properties in step with them and writes the settings file when it closes.
''' </summary>
Friend Class frmChart
    Dim owner_chart As ZalviNo.Chart
    Dim chart_title As String = ""

    Public Sub New(ByVal owner_chart As ZalviNo.Chart)
        Me.owner_chart = owner_chart
        InitializeComponent()
    End Sub

    Public Property ChartTitle() As String
        Get
            Return chart_title
        End Get
        Set(ByVal value As String)
            chart_title = value
        End Set
    End Property

    Public Sub calc_chart_Start_End_point()
        owner_chart.calc_chart_Start_End_point()
    End Sub

    Private Sub frmChart_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim table_property As Table_Properties = owner_chart.TableProperties
        Size = table_property.form_set.form_size
        Location = table_property.form_set.form_location
        WindowState = table_property.form_set.form_state
        chk3D.Checked = table_property.enable_3d_mode
        chk2DZoom.Checked = table_property.enable_2D_zoom
        If table_property.graph_type >= 0 And table_property.graph_type < cmbGraphType.Items.Count Then cmbGraphType.SelectedIndex = table_property.graph_type
    End Sub

    Private Sub chk3D_CheckedChanged(sender As Object, e As EventArgs) Handles chk3D.CheckedChanged
        Dim table_property As Table_Properties = owner_chart.TableProperties
        table_property.enable_3d_mode = chk3D.Checked
        owner_chart.TableProperties = table_property
        For i As Integer = 0 To Chart.ChartAreas.Count - 1
            Chart.ChartAreas(i).Area3DStyle.Enable3D = chk3D.Checked
        Next i
        Chart.Invalidate()
    End Sub

    Private Sub chk2DZoom_CheckedChanged(sender As Object, e As EventArgs) Handles chk2DZoom.CheckedChanged
        Dim table_property As Table_Properties = owner_chart.TableProperties
        table_property.enable_2D_zoom = chk2DZoom.Checked
        owner_chart.TableProperties = table_property
        For i As Integer = 0 To Chart.ChartAreas.Count - 1
            Chart.ChartAreas(i).AxisX.View.Zoomable = chk2DZoom.Checked
            Chart.ChartAreas(i).AxisY.View.Zoomable = chk2DZoom.Checked
        Next i
        Chart.Invalidate()
    End Sub

    ''' <summary>
    ''' The index is the Chart.GraphType value, which LoadChartProperties turns into the series type.
    ''' </summary>
    Private Sub cmbGraphType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbGraphType.SelectedIndexChanged
        Dim table_property As Table_Properties = owner_chart.TableProperties
        table_property.graph_type = cmbGraphType.SelectedIndex
        owner_chart.TableProperties = table_property
        If Chart.Series.Count > 0 Then owner_chart.LoadChartProperties(table_property)
        Chart.Invalidate()
    End Sub

    ''' <summary>
    ''' Point i stands at i + 1 on the X axis, so the view starts half a point before it.
    ''' </summary>
    Private Sub HScrollBar_ValueChanged(sender As Object, e As EventArgs) Handles HScrollBar.ValueChanged
        For i As Integer = 0 To Chart.ChartAreas.Count - 1
            Chart.ChartAreas(i).AxisX.View.Position = HScrollBar.Value + 0.5
        Next i
        Chart.Invalidate()
    End Sub

    Private Sub btnProperties_Click(sender As Object, e As EventArgs) Handles btnProperties.Click
        Dim properties_form As New frmProperties(Me, owner_chart.TableProperties)
        properties_form.ShowDialog(Me)
        owner_chart.TableProperties = properties_form.TableProperty
        Chart.Invalidate()
    End Sub

    ''' <summary>
    ''' Keeps the window's place and the table properties, and writes all settings to the file.
    ''' </summary>
    Private Sub frmChart_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Dim table_property As Table_Properties = owner_chart.TableProperties
        table_property.form_set.form_state = WindowState
        If WindowState = FormWindowState.Normal Then
            table_property.form_set.form_size = Size
            table_property.form_set.form_location = Location
        End If
        owner_chart.TableProperties = table_property
        owner_chart.save_table_properties(table_property)
        SerializeObjectToXMLFile(GetType(Site_Settings), owner_chart.SiteSettings, owner_chart.SettingsFile)
    End Sub
End Class
