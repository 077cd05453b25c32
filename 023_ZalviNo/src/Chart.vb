' Wraps a Dundas chart shown on a frmChart window: it turns the columns of a DataTable into chart
' series, styles them from display settings kept per controller and per table in an XML settings
' file, and can also stream live values into a rolling five-minute window. Each full constructor
' calls InitializeObject, which builds the form, loads or creates the settings, and picks the
' Table_Properties for this controller and table. Callers then set options through the properties,
' call InitializeChart to load the data, and call ShowChart to style and show the form. Real-time
' mode instead uses StartRealTimeThread, whose background thread pushes AddData onto the chart's
' UI thread once a second until StopRealTimeThread stops it. site_settings is the in-memory copy
' of the settings file; save_table_properties changes that copy but does not write the file.
Imports System.Threading
Imports DalnoMex.cXml
Imports System.IO
Imports System.Data
Imports DalnoMex
Imports System.Windows.Forms
Imports DalnoMex.cLogFile


Public Class Chart

    ''' <summary>
    ''' Signature used to marshal AddData onto the chart control's thread with Control.Invoke.
    ''' </summary>
    Private Delegate Sub AddDataDelegate()
    ''' <summary>
    ''' Chooses how LoadDataFromDataTable reads each cell: Double plots numbers, and Time converts
    ''' the cell to a Date.
    ''' </summary>
    Dim y_value_type As Dundas.Charting.WinControl.ChartValueTypes
    Dim chart_form As frmChart
    Dim data_table As DataTable
    ''' <summary>
    ''' Number of data rows plotted, read from row 0 upward, so it must not exceed the table's row
    ''' count. It also sizes the horizontal scrollbar.
    ''' </summary>
    Dim max_rows As Integer
    Dim chart_title As String = ""
    Dim settings_file As String 'Settings file name 
    Dim allow_update_chart As Boolean
    ''' <summary>
    ''' Number of leading columns that together form each X label. Every column after them becomes a
    ''' series.
    ''' </summary>
    Dim cols_for_axis_x As Integer
    Dim active_chart As Dundas.Charting.WinControl.Chart
    Friend tables_settings As Tables_Settings
    Public table_index As table_index
    ''' <summary>
    ''' When True, LoadChartProperties fits the Y axis to the data through
    ''' calc_chart_Start_End_point. When False, the fixed max_y_axis and min_y_axis limits are used
    ''' instead.
    ''' </summary>
    Dim show_up_to_max As Boolean
    Dim max_y_axis As Double
    Dim min_y_axis As Double
    ''' <summary>
    ''' One label format per series, in series order. LoadDataFromDataTable fills it with "0", and
    ''' LoadChartProperties uses it only when allow_update_chart is True.
    ''' </summary>
    Dim series_format() As String
    Dim axis_x_interval As Integer
    Dim axis_y_interval As Double
    Dim axis_x_title As String
    Dim axis_y_title As String
    ''' <summary>
    ''' Set by callers through RealTimeData. LoadChartProperties skips the X-axis title, interval,
    ''' point labels and markers when it is True, and StopRealTimeThread acts only while it is True.
    ''' </summary>
    Dim real_time_data As Boolean
    Dim addDataRunner As Thread
    ''' <summary>
    ''' Per-series count of live points since the last labelled or marked point. AddNewPoint uses it
    ''' to decorate every 20th point.
    ''' </summary>
    Dim point_number() As Integer
    Private _temp_dt As DataTable
    Private _form_title As String
    Private _file_path As String
    Private _p4 As String
    Private addDataDel As AddDataDelegate
    Private language_collection As MyCol
    Friend site_settings As Site_Settings
    Private controller_id As Integer
    Private table_properties As Table_Properties
    ''' <summary>
    ''' Only stores the four values. It builds no form and loads no settings, so members that use
    ''' chart_form or the settings need one of the other constructors.
    ''' </summary>
    Sub New(ByVal temp_dt As DataTable, ByVal form_title As String, ByVal file_path As String, _
            ByVal p4 As String)
        _temp_dt = temp_dt
        _form_title = form_title
        _file_path = file_path
        _p4 = p4
    End Sub

    ''' <summary>
    ''' Plots the first max_rows rows of data_table and sizes the X view and scrollbar from that
    ''' count.
    ''' </summary>
    Sub New(ByVal data_table As DataTable, ByVal form_text As String, ByVal max_rows As Integer, _
           ByVal files_path As String, ByVal chart_title As String, ByVal tbl_index As Integer, Optional ByVal controller_id As Integer = 0)
        Me.max_rows = max_rows
        ' Unless a nonzero controller_id is passed, the controller id is the text after the
        ' first ":" in form_text, converted to Integer. "Controller:12" gives 12. Text that is
        ' not numeric there throws.
        If controller_id <> 0 Then
            Me.controller_id = controller_id
        Else
            Me.controller_id = form_text.Substring(form_text.IndexOf(":") + 1, form_text.Length - (form_text.IndexOf(":") + 1))
        End If
        InitializeObject(data_table, form_text, Me.max_rows, files_path, chart_title, tbl_index, True)
    End Sub

    ''' <summary>
    ''' Same as the constructor above, except that every row of data_table is plotted.
    ''' </summary>
    Sub New(ByVal data_table As DataTable, ByVal form_text As String, ByVal files_path As String, ByVal chart_title As String, ByVal tbl_index As Integer, _
            Optional ByVal controller_id As Integer = 0)
        max_rows = data_table.Rows.Count
        If controller_id <> 0 Then
            Me.controller_id = controller_id
        Else
            Me.controller_id = form_text.Substring(form_text.IndexOf(":") + 1, form_text.Length - (form_text.IndexOf(":") + 1))
        End If
        InitializeObject(data_table, form_text, max_rows, files_path, chart_title, tbl_index, True)
    End Sub

    ''' <summary>
    ''' Builds the form and settings without data. The data_table field is still unassigned here,
    ''' and axis sizing is skipped because the last argument is False.
    ''' </summary>
    Sub New(ByVal form_text As String, ByVal files_path As String, ByVal chart_title As String, ByVal tbl_index As Integer, _
            Optional ByVal controller_id As Integer = 0)
        If controller_id <> 0 Then
            Me.controller_id = controller_id
        Else
            Me.controller_id = form_text.Substring(form_text.IndexOf(":") + 1, form_text.Length - (form_text.IndexOf(":") + 1))
        End If
        InitializeObject(data_table, form_text, max_rows, files_path, chart_title, tbl_index, False)
    End Sub


    ''' <summary>
    ''' Shared setup for the full constructors. It creates the form, resets the display defaults,
    ''' loads the settings for this controller and table, then sizes the axes and the panel.
    ''' controller_id must already be set, because the settings lookup depends on it.
    ''' </summary>
    Private Sub InitializeObject(ByVal data_table As DataTable, ByVal form_text As String, ByVal max_rows As Integer, _
                                 ByVal files_path As String, ByVal chart_title As String, ByVal tbl_index As Integer, _
                                 ByVal set_max_axis_x As Boolean)
        Me.data_table = data_table
        ' The form receives this object so that its own controls can call back into it.
        chart_form = New frmChart(Me)
        active_chart = chart_form.Chart
        chart_form.Text = form_text
        Me.chart_title = chart_title
        Me.table_index = tbl_index
        Me.show_up_to_max = True
        real_time_data = False
        max_y_axis = 0
        min_y_axis = 0
        axis_x_interval = 1
        axis_y_interval = 5
        axis_x_title = "Day"
        axis_y_title = ""
        site_settings.initialize()
        tables_settings.initialize()
        ' One settings file, in SettingFolder, holds the settings for every controller and table.
        settings_file = SettingFolder & "ConfigChart.xml"
        If File.Exists(settings_file) Then
            ' The file's last write time is cut to a whole date and compared with a fixed cutoff.
            ' Older files are deleted and their contents ignored. In that case site_settings keeps
            ' its initialized defaults, and the defaults added below are not written back in this
            ' branch.
            Dim last_change As Date = My.Computer.FileSystem.GetFileInfo(settings_file).LastWriteTime      'Get file last change date
            Dim afd_date As Date = last_change.ToShortDateString
            If afd_date < New Date(2009, 2, 17) Then 'If version changed since 17/02/2009 then need to reset all the files
                My.Computer.FileSystem.DeleteFile(settings_file)
            Else
                DeserializeXMLFileToObject(GetType(Site_Settings), site_settings, settings_file) 'Read settings file (if exist)
            End If
            ' Makes sure an entry exists for this controller before the table lookup.
            ' get_table_property then returns the stored table settings, or appends defaults for
            ' this table.
            If Not control_setting_exist() Then
                add_controller_set()
            End If
            table_properties = get_table_property(table_index)
        Else
            ' With no settings file, the first table slot of the first controller receives
            ' defaults for this controller and table. That slot becomes table_properties, and the
            ' result is saved so the next chart finds a file.
            DefaultSettings.DefaultAllTablesSettings(site_settings.Controllers(0).Controller_tables_settings(0), controller_id, table_index)
            If Not control_setting_exist() Then
                add_controller_set()
            End If
            table_properties = site_settings.Controllers(0).Controller_tables_settings(0)
            SerializeObjectToXMLFile(GetType(Site_Settings), site_settings, settings_file) 'Save the default values to the setting file
        End If
        ' With more than 10 rows, the scrollbar can move through the extra rows. For example, 25
        ' rows give a scrollbar maximum of 15. In both branches the view sizes finally come from
        ' the stored table settings.
        If set_max_axis_x Then
            If max_rows > 10 Then
                chart_form.HScrollBar.Maximum = max_rows - 10
                For i = 0 To chart_form.Chart.ChartAreas.Count - 1
                    chart_form.Chart.ChartAreas(i).AxisX.View.Size = 9
                    chart_form.Chart.ChartAreas(i).AxisX.View.Size = table_properties.axis_X_view_size
                    chart_form.Chart.ChartAreas(i).AxisY.View.Size = table_properties.axis_Y_view_size
                Next
            Else
                For i = 0 To chart_form.Chart.ChartAreas.Count - 1
                    chart_form.Chart.ChartAreas(i).AxisX.View.Size = max_rows - 1
                    chart_form.Chart.ChartAreas(i).AxisX.View.Size = table_properties.axis_X_view_size
                    chart_form.Chart.ChartAreas(i).AxisY.View.Size = table_properties.axis_Y_view_size
                Next
            End If
        End If

        ' The setup tables listed here hide Panel1. Every other table shows it.
        Select Case tbl_index
            Case DalnoMex.table_index.ms_setup_table, DalnoMex.table_index.RS4000_Setup_Source, DalnoMex.table_index.RS5000_Setup_Source, DalnoMex.table_index.RS5000_Setup_destination
                chart_form.Panel1.Visible = False
            Case Else
                chart_form.Panel1.Visible = True
        End Select


        ' These defaults come last. They hold until a caller changes Y_ValueType or ColsForAxisX
        ' before InitializeChart.
        y_value_type = Dundas.Charting.WinControl.ChartValueTypes.Double
        cols_for_axis_x = 1
    End Sub

    Public Property MaxRows() As Integer
        Get
            Return max_rows
        End Get
        Set(ByVal value As Integer)
            max_rows = value
        End Set
    End Property


    Public Property SiteSettings() As Site_Settings
        Get
            Return site_settings
        End Get
        Set(ByVal value As Site_Settings)
            site_settings = value
        End Set
    End Property

    Public Property TableProperties() As Table_Properties
        Get
            Return table_properties
        End Get
        Set(ByVal value As Table_Properties)
            table_properties = value
        End Set
    End Property

    Public Property DataTable() As DataTable
        Get
            Return data_table
        End Get
        Set(ByVal value As DataTable)
            data_table = value
        End Set
    End Property
    Public Property AxisXTitle() As String
        Get
            Return axis_x_title
        End Get
        Set(ByVal value As String)
            axis_x_title = value
        End Set
    End Property

    Public Property AxisYTitle() As String
        Get
            Return axis_y_title
        End Get
        Set(ByVal value As String)
            axis_y_title = value
        End Set
    End Property

    Public Property AxisXInterval() As Integer
        Get
            Return axis_x_interval
        End Get
        Set(ByVal value As Integer)
            axis_x_interval = value
        End Set
    End Property

    Public Property AxisYInterval() As Double
        Get
            Return axis_y_interval
        End Get
        Set(ByVal value As Double)
            axis_y_interval = value
        End Set
    End Property

    Public Property RealTimeData() As Boolean
        Get
            Return real_time_data
        End Get
        Set(ByVal value As Boolean)
            real_time_data = value
        End Set
    End Property

    Public ReadOnly Property ActiveChart() As Dundas.Charting.WinControl.Chart
        Get
            Return active_chart
        End Get
    End Property
    Public Property ChartTitle() As String
        Get
            Return chart_title
        End Get
        Set(ByVal value As String)
            chart_title = value
        End Set
    End Property

    Public ReadOnly Property SettingsFile() As String
        Get
            Return settings_file
        End Get
    End Property

    ''' <summary>
    ''' Returns the same field as MaxRows.
    ''' </summary>
    Public ReadOnly Property MaxXAxisValue() As Integer
        Get
            Return max_rows
        End Get
    End Property

    Public Property Y_ValueType() As Dundas.Charting.WinControl.ChartValueTypes
        Get
            Return y_value_type
        End Get
        Set(ByVal value As Dundas.Charting.WinControl.ChartValueTypes)
            y_value_type = value
        End Set
    End Property


    Public Property AllowUpdateChart() As Boolean
        Get
            Return allow_update_chart
        End Get
        Set(ByVal value As Boolean)
            allow_update_chart = value
        End Set
    End Property

    Public Property ColsForAxisX() As Integer
        Get
            Return cols_for_axis_x
        End Get
        Set(ByVal value As Integer)
            cols_for_axis_x = value
        End Set
    End Property

    ''' <summary>
    ''' Default indexed property: colour of a series, looked up by its position. The overload below
    ''' looks a series up by its name.
    ''' </summary>
    Default Public Property SeriesColor(ByVal index As Integer) As Color
        Get
            Return chart_form.Chart.Series(index).Color
        End Get
        Set(ByVal value As Color)
            chart_form.Chart.Series(index).Color = value
        End Set
    End Property
    Default Public Property SeriesColor(ByVal name As String) As Color
        Get
            Return chart_form.Chart.Series(name).Color
        End Get
        Set(ByVal value As Color)
            chart_form.Chart.Series(name).Color = value
        End Set
    End Property


    Public ReadOnly Property SeriesName(ByVal index As Integer) As String
        Get
            Return chart_form.Chart.Series(index).Name
        End Get
    End Property

    Public ReadOnly Property NumberOfSeries() As Integer
        Get
            Return chart_form.Chart.Series.Count
        End Get
    End Property

    Public Property TableIndex() As table_index
        Get
            Return table_index
        End Get
        Set(ByVal value As table_index)
            table_index = value
        End Set
    End Property

    Public Property ShowUpToMax() As Boolean
        Get
            Return show_up_to_max
        End Get
        Set(ByVal value As Boolean)
            show_up_to_max = value
        End Set
    End Property

    Public Property MaxYAxis() As Double
        Get
            Return max_y_axis
        End Get
        Set(ByVal value As Double)
            max_y_axis = value
        End Set
    End Property

    Public Property MinYAxis() As Double
        Get
            Return min_y_axis
        End Get
        Set(ByVal value As Double)
            min_y_axis = value
        End Set
    End Property
    ''' <summary>
    ''' Valid indexes run from 0 to the number of series loaded by LoadDataFromDataTable, minus 1.
    ''' </summary>
    Public Property SeriesFormat(ByVal index As Integer) As String
        Get
            Return series_format(index)
        End Get
        Set(ByVal value As String)
            series_format(index) = value
        End Set
    End Property
    Public Property Language() As MyCol
        Get
            Return language_collection
        End Get
        Set(ByVal value As MyCol)
            language_collection = value
        End Set
    End Property

    Public Property Enable3D() As Boolean
        Get
            Return chart_form.chk3D.Enabled
        End Get
        Set(ByVal value As Boolean)
            chart_form.chk3D.Enabled = value
        End Set
    End Property
    Public Property Enable2DZooming() As Boolean
        Get
            Return chart_form.chk2DZoom.Enabled
        End Get
        Set(ByVal value As Boolean)
            chart_form.chk2DZoom.Enabled = value
        End Set
    End Property

    Public Property Active3DMode() As Boolean
        Get
            Return chart_form.chk3D.Checked
        End Get
        Set(ByVal value As Boolean)
            chart_form.chk3D.Checked = value
        End Set
    End Property

    Public Property Active2DZooming() As Boolean
        Get
            Return chart_form.chk2DZoom.Checked
        End Get
        Set(ByVal value As Boolean)
            chart_form.chk2DZoom.Checked = value
        End Set
    End Property

    ''' <summary>
    ''' The numeric values match the graph_type cases in LoadChartProperties and the item order of
    ''' cmbGraphType.
    ''' </summary>
    Public Enum GraphType
        GraphType_Line = 0
        GraphType_Area = 1
        GraphType_Bar = 2
        GraphType_Column = 3
        GraphType_Point = 4
        GraphType_Bubble = 5
        GraphType_StepLine = 6
        GraphType_Spline = 7
    End Enum

    ''' <summary>
    ''' Maps the selected item of the form's graph-type combo box directly to and from GraphType.
    ''' </summary>
    Public Property Chart_type() As GraphType
        Get
            Return chart_form.cmbGraphType.SelectedIndex
        End Get
        Set(ByVal value As GraphType)
            chart_form.cmbGraphType.SelectedIndex = value
        End Set
    End Property

    ''' <summary>
    ''' Removes all series and rebuilds them from data_table. Any failure, including one rethrown
    ''' from LoadDataFromDataTable, ends in an error message box instead of an exception.
    ''' </summary>
    Public Sub InitializeChart()
        Try
            chart_form.Chart.Series.Clear()
            LoadDataFromDataTable()
        Catch ex As Exception
            MessageBox.Show("Error loading graph", "Graph", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Applies the current table settings to the series already loaded, then shows the form without
    ''' blocking. Errors are reported in a message box.
    ''' </summary>
    Public Sub ShowChart()
        Try
            LoadChartProperties(table_properties)
            chart_form.Show()
        Catch ex As Exception
            MessageBox.Show("Error loading graph", "Graph", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Styles every chart area and series from table_property and from this object's axis fields.
    ''' Then it fixes the Y range, the title and the legends. table_property.series_set needs an
    ''' entry for each series. When allow_update_chart is True, series_format needs one as well.
    ''' </summary>
    Sub LoadChartProperties(ByVal table_property As Table_Properties)
        Try
            For i = 0 To chart_form.Chart.ChartAreas.Count - 1
                If Not real_time_data Then
                    ' Only the last chart area gets the X-axis title, so stacked areas show it
                    ' once.
                    If i = chart_form.Chart.ChartAreas.Count - 1 Then
                        chart_form.Chart.ChartAreas(i).AxisX.Title = axis_x_title
                    End If
                    chart_form.Chart.ChartAreas(i).AxisX.TitleFont = New Font("Times New Roman", 12, FontStyle.Regular)
                    chart_form.Chart.ChartAreas(i).AxisX.TitleColor = Color.Black
                    chart_form.Chart.ChartAreas(i).AxisX.Interval = axis_x_interval
                End If
                chart_form.Chart.ChartAreas(i).AxisY.Interval = axis_y_interval
                chart_form.Chart.ChartAreas(i).Area3DStyle.RightAngleAxes = True
                chart_form.Chart.ChartAreas(i).BackGradientType = Dundas.Charting.WinControl.GradientType.DiagonalRight
                chart_form.Chart.ChartAreas(i).Area3DStyle.Enable3D = table_property.enable_3d_mode
                chart_form.Chart.ChartAreas(i).Area3DStyle.YAngle = table_property.rotate_y
                chart_form.Chart.ChartAreas(i).Area3DStyle.XAngle = table_property.rotate_x
                chart_form.Chart.ChartAreas(i).Area3DStyle.WallWidth = table_property.wall_width
                ' Colours are stored as ARGB integers in the settings and rebuilt with
                ' Color.FromArgb.
                chart_form.Chart.ChartAreas(i).BackColor = Color.FromArgb(table_property.chart_color)
                chart_form.Chart.ChartAreas(i).AxisX.ScrollBar.Enabled = True
                chart_form.Chart.ChartAreas(i).AxisX.Margin = False
            Next
            For i = 0 To chart_form.Chart.Series.Count - 1
                chart_form.Chart.Series(i)("PixelPointWidth") = table_property.series_width.ToString
                chart_form.Chart.Series(i)("DrawingStyle") = "Emboss"
                If Not real_time_data Then
                    chart_form.Chart.Series(i).ShowLabelAsValue = table_property.show_point_labels
                End If
                chart_form.Chart.Series(i)("LabelStyle") = "Top"
                If allow_update_chart Then chart_form.Chart.Series(i).LabelFormat = series_format(i)
                If Not real_time_data Then chart_form.Chart.Series(i).MarkerStyle = table_property.marker_style
                chart_form.Chart.Series(i).MarkerSize = 7
                chart_form.Chart.Series(i).Color = Color.FromArgb(table_property.series_set(i).series_color)
                chart_form.Chart.Series(i).Enabled = table_property.series_set(i).enable_series
                ' graph_type values 0 to 7 follow the GraphType order. Any other value leaves the
                ' series type unchanged.
                Select Case table_property.graph_type
                    Case 0
                        chart_form.Chart.Series(i).Type = Dundas.Charting.WinControl.SeriesChartType.Line
                    Case 1
                        chart_form.Chart.Series(i).Type = Dundas.Charting.WinControl.SeriesChartType.Area
                    Case 2
                        chart_form.Chart.Series(i).Type = Dundas.Charting.WinControl.SeriesChartType.Bar
                    Case 3
                        chart_form.Chart.Series(i).Type = Dundas.Charting.WinControl.SeriesChartType.Column
                    Case 4
                        chart_form.Chart.Series(i).Type = Dundas.Charting.WinControl.SeriesChartType.Point
                    Case 5
                        chart_form.Chart.Series(i).Type = Dundas.Charting.WinControl.SeriesChartType.Bubble
                    Case 6
                        chart_form.Chart.Series(i).Type = Dundas.Charting.WinControl.SeriesChartType.StepLine
                    Case 7
                        chart_form.Chart.Series(i).Type = Dundas.Charting.WinControl.SeriesChartType.Spline

                End Select
            Next
            If show_up_to_max Then calc_chart_Start_End_point()
            chart_form.ChartTitle = chart_title
            ' A title is added only when none exists, so repeated calls, such as the one per
            ' series in StartRealTimeThread, do not stack titles.
            If table_property.show_header And chart_form.Chart.Titles.Count = 0 Then
                chart_form.Chart.Titles.Add(chart_title)
                chart_form.Chart.Titles(0).Font = New Font("Times New Roman", 22, FontStyle.Regular)
                chart_form.Chart.Titles(0).Alignment = ContentAlignment.MiddleCenter
                chart_form.Chart.Titles(0).ShadowColor = Color.LightGray
                chart_form.Chart.Titles(0).ShadowOffset = 2
            End If
            For i = 0 To chart_form.Chart.Legends.Count - 1
                chart_form.Chart.Legends(i).Enabled = table_property.show_legend
                chart_form.Chart.Legends(i).Docking = table_property.legend_position
            Next
            chart_form.Chart.BackGradientEndColor = Color.FromArgb(table_property.chart_back_color)

            ' Fixed Y limits apply only when auto-fitting is off and a positive maximum is set. A
            ' minimum of 0 is left to the chart.
            If Not show_up_to_max And max_y_axis > 0 Then
                For i = 0 To chart_form.Chart.ChartAreas.Count - 1
                    chart_form.Chart.ChartAreas(i).AxisY.Maximum = max_y_axis
                    If Not min_y_axis = 0 Then
                        chart_form.Chart.ChartAreas(i).AxisY.Minimum = min_y_axis
                    End If
                Next
            End If
        Catch ex As Exception
            ' Rethrows so that ShowChart or the caller handles the error.
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Fits the Y axis of the first chart area to the enabled series on the primary Y axis, then
    ''' pads the range by 10 on each side and zooms the view to it. For example, series 0 spanning 5
    ''' to 40 and series 1 spanning -3 to 25 give an axis of -13 to 50.
    ''' </summary>
    Public Sub calc_chart_Start_End_point()
        ' These local arrays hide the max_y_axis and min_y_axis fields, which are left unchanged.
        Dim max_y_axis() As Double
        Dim min_y_axis() As Double
        For i = 0 To chart_form.Chart.Series.Count - 1
            If chart_form.Chart.Series(i).YAxisType = Dundas.Charting.WinControl.AxisType.Primary And chart_form.Chart.Series(i).Enabled Then
                ReDim Preserve max_y_axis(i)
                ReDim Preserve min_y_axis(i)
                Dim max_point As Dundas.Charting.WinControl.DataPoint = chart_form.Chart.Series(i).Points.FindMaxValue()
                Dim min_point As Dundas.Charting.WinControl.DataPoint = chart_form.Chart.Series(i).Points.FindMinValue()
                If Not min_point Is Nothing Then
                    max_y_axis(i) = max_point.YValues(0)
                    min_y_axis(i) = min_point.YValues(0)
                    ' A series whose maximum and minimum are both 0 does not affect the range.
                    If max_y_axis(i) = 0 And min_y_axis(i) = 0 Then
                        'DO nothing

                    ElseIf i = 0 Then
                        chart_form.Chart.ChartAreas(0).AxisY.Maximum = max_y_axis(i)
                        chart_form.Chart.ChartAreas(0).AxisY.Minimum = min_y_axis(i)
                    Else
                        chart_form.Chart.ChartAreas(0).AxisY.Maximum = Math.Max(max_y_axis(i), chart_form.Chart.ChartAreas(0).AxisY.Maximum)
                        chart_form.Chart.ChartAreas(0).AxisY.Minimum = Math.Min(min_y_axis(i), chart_form.Chart.ChartAreas(0).AxisY.Minimum)
                    End If
                End If
            End If
        Next
        chart_form.Chart.ChartAreas(0).AxisY.Maximum += 10
        chart_form.Chart.ChartAreas(0).AxisY.Minimum -= 10
        chart_form.Chart.ChartAreas(0).AxisY.View.Zoom(chart_form.Chart.ChartAreas(0).AxisY.Minimum, chart_form.Chart.ChartAreas(0).AxisY.Maximum)
    End Sub
    ''' <summary>
    ''' Adds one line series for each column after the X-label columns. The series is named by the
    ''' column caption and gets one point per row for rows 0 to max_rows-1. For example, with
    ''' cols_for_axis_x = 2, the row ("Mon", "08:00", 12.5) gives the label "Mon" + newline +
    ''' "08:00" and the Y value 12.5.
    ''' </summary>
    Private Sub LoadDataFromDataTable()
        Dim col_value As Integer = cols_for_axis_x  'Start from column value after all axis x values
        Dim x_axis As String = ""
        Dim point_counter As Integer = 0
        Dim x_date As Date
        Dim y As Double
        Try
            For i = col_value To data_table.Columns.Count - 1
                Dim series_name As String = data_table.Columns(i).Caption
                chart_form.Chart.Series.Add(series_name)
                ' Grows series_format in step with the series count, so series i has format "0"
                ' until a caller changes it.
                ReDim Preserve series_format(point_counter)
                series_format(point_counter) = "0"
                point_counter += 1
                chart_form.Chart.Series(series_name).Type = Dundas.Charting.WinControl.SeriesChartType.Line
                chart_form.Chart.Series(series_name).BorderWidth = 3
                chart_form.Chart.Series(series_name).ShowLabelAsValue = False
                chart_form.Chart.Series(series_name).YValueType = y_value_type
                For y1 = 0 To max_rows - 1
                    Select Case y_value_type
                        Case Dundas.Charting.WinControl.ChartValueTypes.Double
                            y = 0
                            ' In Double mode, a cell that is not numeric, such as DBNull, is
                            ' plotted as 0 instead of throwing.
                            If IsNumeric(data_table.Rows(y1)(i)) Then y = data_table.Rows(y1)(i)
                            x_axis = data_table.Rows(y1)(0)
                            For x1 = 1 To cols_for_axis_x - 1
                                x_axis = x_axis & vbNewLine & data_table.Rows(y1)(x1)
                            Next
                            chart_form.Chart.Series(series_name).Points.AddXY(x_axis, y)
                            x_axis = ""
                        Case Dundas.Charting.WinControl.ChartValueTypes.Time
                            ' In Time mode, the cell is converted straight to Date, so a cell that
                            ' cannot be converted throws. The error reaches the catch in
                            ' InitializeChart.
                            x_date = data_table.Rows(y1)(i)
                            x_axis = data_table.Rows(y1)(0)
                            For x1 = 1 To cols_for_axis_x - 1
                                x_axis = x_axis & vbNewLine & data_table.Rows(y1)(x1)
                            Next
                            chart_form.Chart.Series(series_name).Points.AddXY(x_axis, x_date)
                            x_axis = ""
                    End Select
                Next
            Next
        Catch ex As Exception
            Throw
        End Try

    End Sub
    ''' <summary>
    ''' Replaces the series with number_of_series live series, named after the first columns of
    ''' data_table. The X axis starts as a 300-second window from now, in OLE Automation date units.
    ''' Then it starts the background thread that adds a point to every series once a second.
    ''' </summary>
    Public Sub StartRealTimeThread(ByVal number_of_series As Integer)
        chart_form.Chart.Series.Clear()
        Dim start_date As Date = DateTime.Now
        Dim end_date As Date = start_date.AddSeconds(300)
        chart_form.Chart.ChartAreas(0).AxisX.Minimum = start_date.ToOADate
        chart_form.Chart.ChartAreas(0).AxisX.Maximum = end_date.ToOADate
        chart_form.Chart.ChartAreas(0).AxisY.Interval = 5
        For i = 0 To number_of_series - 1
            Dim new_series As New Dundas.Charting.WinControl.Series(data_table.Columns(i).ColumnName)
            new_series.BorderWidth = 3
            new_series.XValueType = Dundas.Charting.WinControl.ChartValueTypes.Time
            chart_form.Chart.Series.Add(new_series)
            ' This runs once per added series, so each pass restyles all series added so far.
            ' series_set therefore needs at least number_of_series entries.
            LoadChartProperties(table_properties)
        Next
        ' The delegate is created before the thread starts, because the thread's first act is to
        ' invoke it.
        addDataRunner = New Thread(AddressOf AddDataThreadLoop)
        addDataDel = New AddDataDelegate(AddressOf AddData)
        addDataRunner.Start()
    End Sub
    ''' <summary>
    ''' Stops the feed only while real_time_data is True, which the caller sets through
    ''' RealTimeData. It clears the flag, aborts the thread, and waits at most 100 ms for it to end.
    ''' </summary>
    Public Sub StopRealTimeThread()
        If addDataRunner IsNot Nothing And real_time_data Then
            real_time_data = False
            addDataRunner.Abort()
            addDataRunner.Join(100)
        End If
    End Sub
    ''' <summary>
    ''' Runs until aborted. Each pass runs AddData on the chart's UI thread through Invoke, then
    ''' waits one second, so at most one point per series is added each second.
    ''' </summary>
    Private Sub AddDataThreadLoop()
        While (True)
            chart_form.Chart.Invoke(addDataDel)
            Thread.Sleep(1000) ' Sleep for one second.
        End While
    End Sub
    ''' <summary>
    ''' Every series gets the same time stamp, so their points line up on the X axis.
    ''' </summary>
    Private Sub AddData()
        Dim time_stamp As Date = DateTime.Now
        For i = 0 To chart_form.Chart.Series.Count - 1
            AddNewPoint(time_stamp, i)
        Next
    End Sub

    ''' <summary>
    ''' Appends the current value of one live series and trims points more than 298 seconds old. It
    ''' then sets the X axis to a five-minute span starting at the oldest kept point. The value
    ''' comes from row 0, column series_index, so column i of the first row must hold the live value
    ''' of series i.
    ''' </summary>
    Private Sub AddNewPoint(ByVal timeStamp As DateTime, ByVal series_index As Integer)
        Dim value As Double = 0
        ' An empty series restarts its counter at 1. The ReDim grows the array up to this index,
        ' which works because AddData visits the series in order.
        If chart_form.Chart.Series(series_index).Points.Count = 0 Then
            ReDim Preserve point_number(series_index)
            point_number(series_index) = 1
        End If
        value = data_table.Rows(0)(series_index)
        chart_form.Chart.Series(series_index).Points.AddXY(timeStamp.ToOADate, value)
        chart_form.Chart.ChartAreas(0).AxisX.Interval = 0.01
        Dim min As Double
        min = timeStamp.AddSeconds(-298).ToOADate
        While chart_form.Chart.Series(series_index).Points(0).XValue < min
            chart_form.Chart.Series(series_index).Points.RemoveAt(0)
        End While
        chart_form.Chart.ChartAreas(0).AxisX.Minimum = chart_form.Chart.Series(series_index).Points(0).XValue
        chart_form.Chart.ChartAreas(0).AxisX.Maximum = Date.FromOADate(chart_form.Chart.Series(series_index).Points(0).XValue).AddMinutes(5).ToOADate
        ' When labels or markers are enabled, the counter reaches 20 on the 20th point, then the
        ' 40th, and so on. Each such point is decorated and the counter restarts. With both
        ' options off, the counter stays at 1.
        If point_number(series_index) = 20 Then
            If table_properties.show_point_labels Then
                chart_form.Chart.Series(series_index).Points(chart_form.Chart.Series(series_index).Points.Count - 1).ShowLabelAsValue = True
            End If
            If table_properties.marker_style <> Dundas.Charting.WinControl.MarkerStyle.None Then
                chart_form.Chart.Series(series_index).Points(chart_form.Chart.Series(series_index).Points.Count - 1).MarkerStyle = table_properties.marker_style
            End If
            point_number(series_index) = 1
        Else
            If table_properties.show_point_labels Or table_properties.marker_style <> Dundas.Charting.WinControl.MarkerStyle.None Then
                point_number(series_index) += 1
            Else
                point_number(series_index) = 1
            End If
        End If
        ' Forces a redraw, because points are added from a timer-driven call outside normal
        ' painting.
        chart_form.Chart.Invalidate()

    End Sub
    ''' <summary>
    ''' Moves the series at the given positions to the primary or secondary Y axis. An index out of
    ''' range throws.
    ''' </summary>
    Public Sub SetYAxisType(ByVal axis_type As Dundas.Charting.WinControl.AxisType, ByVal ParamArray series_number() As Integer)
        For i = 0 To series_number.Length - 1
            chart_form.Chart.Series(series_number(i)).YAxisType = axis_type
        Next
    End Sub

    ''' <summary>
    ''' Name-based overload. Names that match no series are skipped.
    ''' </summary>
    Public Sub SetYAxisType(ByVal axis_type As Dundas.Charting.WinControl.AxisType, ByVal series_names() As String)
        For i = 0 To series_names.Length - 1
            Dim index As Integer = chart_form.Chart.Series.GetIndex(series_names(i))
            If index > -1 Then
                chart_form.Chart.Series(index).YAxisType = axis_type
            End If
        Next
    End Sub
    ''' <summary>
    ''' Removes each named series that exists. Unknown names are ignored.
    ''' </summary>
    Public Sub RemoveSeriesFromChart(ByVal series_names_to_remove() As String)
        For i = 0 To series_names_to_remove.Length - 1
            Dim index As Integer = chart_form.Chart.Series.GetIndex(series_names_to_remove(i))
            If index > -1 Then
                chart_form.Chart.Series.RemoveAt(index)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Gives the listed series their own Y scale through two transparent areas laid over area 0.
    ''' The first area takes over the series with its grid and labels hidden. The second area holds
    ''' invisible copies of the series, so that its shifted Y axis shows their scale beside the main
    ''' plot. series_number must hold at least one index.
    ''' </summary>
    Public Sub CreateNewYAxis(ByVal ParamArray series_number() As Integer)
        Dim area1 As Dundas.Charting.WinControl.ChartArea
        area1 = chart_form.Chart.ChartAreas.Add("ChartArea_" & chart_form.Chart.Series(series_number(0)).Name)
        area1.BackColor = Color.Transparent
        area1.BorderColor = Color.Transparent
        ' The first area copies the position and 3D settings of area 0, so its plot lines up with
        ' the main chart.
        area1.Position.FromRectangleF(chart_form.Chart.ChartAreas(0).Position.ToRectangleF())
        area1.InnerPlotPosition.FromRectangleF(chart_form.Chart.ChartAreas(0).InnerPlotPosition.ToRectangleF())

        area1.AxisX.MajorGrid.Enabled = False
        area1.AxisX.MajorTickMark.Enabled = False
        area1.AxisX.LabelStyle.Enabled = False
        area1.AxisY.MajorGrid.Enabled = False
        area1.AxisY.MajorTickMark.Enabled = False
        area1.AxisY.LabelStyle.Enabled = False

        area1.Area3DStyle.Enable3D = chart_form.Chart.ChartAreas(0).Area3DStyle.Enable3D
        area1.AxisX.View.Size = chart_form.Chart.ChartAreas(0).AxisX.View.Size
        area1.AxisX.Interval = chart_form.Chart.ChartAreas(0).AxisX.Interval
        area1.AxisY.StartFromZero = chart_form.Chart.ChartAreas(0).AxisY.StartFromZero
        area1.Area3DStyle.YAngle = chart_form.Chart.ChartAreas(0).Area3DStyle.YAngle
        area1.Area3DStyle.XAngle = chart_form.Chart.ChartAreas(0).Area3DStyle.XAngle

        area1.AxisX.Margin = chart_form.Chart.ChartAreas(0).AxisX.Margin
        area1.AxisX.LineColor = Color.Transparent
        area1.AxisY.LineColor = Color.Transparent

        For i = 0 To series_number.Length - 1
            chart_form.Chart.Series(series_number(i)).ChartArea = area1.Name
        Next
        Dim area2 As Dundas.Charting.WinControl.ChartArea
        ' Because the series were just moved, ChartArea here is the first area's name, so this
        ' area is named "AxisY_ChartArea_" followed by the series name.
        area2 = chart_form.Chart.ChartAreas.Add("AxisY_" & chart_form.Chart.Series(series_number(0)).ChartArea)
        area2.BackColor = Color.Transparent
        area2.BorderColor = Color.Transparent
        area2.Position.FromRectangleF(chart_form.Chart.ChartAreas(chart_form.Chart.Series(series_number(0)).ChartArea).Position.ToRectangleF())
        area2.InnerPlotPosition.FromRectangleF(chart_form.Chart.ChartAreas(chart_form.Chart.Series(series_number(0)).ChartArea).InnerPlotPosition.ToRectangleF())
        Dim new_series(series_number.Length - 1) As Dundas.Charting.WinControl.Series
        For i = 0 To series_number.Length - 1
            ' The copies are added with "_Copy" names, kept out of the legend and drawn
            ' transparent. Only their values are needed to scale this area's Y axis.
            new_series(i) = chart_form.Chart.Series.Add(chart_form.Chart.Series(series_number(i)).Name & "_Copy")
            new_series(i).Type = chart_form.Chart.Series(series_number(i)).Type
            For Each p As Dundas.Charting.WinControl.DataPoint In chart_form.Chart.Series(series_number(i)).Points
                new_series(i).Points.AddXY(p.XValue, p.YValues(0))
            Next
            new_series(i).ShowInLegend = False
            new_series(i).Color = Color.Transparent
            new_series(i).BorderColor = Color.Transparent
            new_series(i).ChartArea = area2.Name
            new_series(i)("PixelPointWidth") = chart_form.Chart.Series(series_number(i))("PixelPointWidth")
            new_series(i)("DrawingStyle") = chart_form.Chart.Series(series_number(i))("DrawingStyle")
        Next
        area2.AxisX.LineWidth = 0
        area2.AxisX.MajorGrid.Enabled = False
        area2.AxisX.MajorTickMark.Enabled = False
        area2.AxisX.LabelStyle.Enabled = False
        area2.AxisY.MajorGrid.Enabled = False
        area2.Area3DStyle.YAngle = chart_form.Chart.ChartAreas(0).Area3DStyle.YAngle
        area2.Area3DStyle.XAngle = chart_form.Chart.ChartAreas(0).Area3DStyle.XAngle
        area2.AxisY.StartFromZero = chart_form.Chart.ChartAreas(0).AxisY.StartFromZero
        area2.Area3DStyle.Enable3D = chart_form.Chart.ChartAreas(0).Area3DStyle.Enable3D
        area2.AxisX.LineColor = Color.Transparent
        ' Moves this area 10 units left and its plot 5 units right, so its Y axis appears to the
        ' left of the main plot.
        area2.Position.X -= 10
        area2.InnerPlotPosition.X += 5
    End Sub

    Public Sub CloseChart()
        chart_form.Close()
    End Sub

    Public Sub AddAreasToChart(ByVal number_of_areas As Integer)
    End Sub
    ''' <summary>
    ''' Stacks total_areas chart areas top to bottom with a 5-unit gap, starting at Y = 10. For
    ''' example, 3 areas give res = 20 and a height of (100-20)\3 = 26, so the areas sit at Y = 10,
    ''' 41 and 72. Legends 1 to total_areas-1 must exist, because each one is docked to its own
    ''' area.
    ''' </summary>
    Friend Sub ArrangAreasPosition(ByVal total_areas As Integer)
        Dim res As Integer = (total_areas * 5) + 5
        Dim ares_height As Integer = (100 - res) \ total_areas
        chart_form.Chart.ChartAreas(0).Position.Y = 10
        chart_form.Chart.ChartAreas(0).Position.X = 0
        chart_form.Chart.ChartAreas(0).Position.Width = 80
        chart_form.Chart.ChartAreas(0).Position.Height = ares_height
        For i = 1 To total_areas - 1
            chart_form.Chart.ChartAreas(i).Position.Y = chart_form.Chart.ChartAreas(i - 1).Position.Y + ares_height + 5
            chart_form.Chart.ChartAreas(i).Position.X = chart_form.Chart.ChartAreas(i - 1).Position.X
            chart_form.Chart.ChartAreas(i).Position.Height = ares_height
            chart_form.Chart.ChartAreas(i).Position.Width = chart_form.Chart.ChartAreas(i - 1).Position.Width
            chart_form.Chart.Legends(i).DockInsideChartArea = False
            chart_form.Chart.Legends(i).DockToChartArea = chart_form.Chart.ChartAreas(i).Name
        Next
    End Sub

    ''' <summary>
    ''' A negative area_number shows an error and area 0 does nothing. Any positive value shrinks
    ''' area 0 to fixed positions and gives the listed series a separate Y axis through
    ''' CreateNewYAxis.
    ''' </summary>
    Public Sub AddSeriesToArea(ByVal area_number As Integer, ByVal ParamArray series_numbers() As Integer)
        If area_number < 0 Then
            MessageBox.Show("No such area " & area_number, "Chart", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        If area_number = 0 Then Exit Sub
        chart_form.Chart.ChartAreas(0).Position = New Dundas.Charting.WinControl.ElementPosition(10, 10, 65, 85)
        chart_form.Chart.ChartAreas(0).InnerPlotPosition = New Dundas.Charting.WinControl.ElementPosition(10, 0, 90, 90)
        CreateNewYAxis(series_numbers)
    End Sub
    ''' <summary>
    ''' True when site_settings already has an entry whose ID equals controller_id.
    ''' </summary>
    Private Function control_setting_exist() As Boolean
        For Each control In site_settings.Controllers
            If control.Controller_ID = controller_id Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' If the only entry still has ID -1, that entry is taken for this controller. Otherwise a new
    ''' initialized entry is appended. For example, with 2 entries the array grows to 3 and index 2
    ''' gets the ID.
    ''' </summary>
    Private Sub add_controller_set()
        Dim ub As Integer = site_settings.Controllers.Length
        If ub = 1 And site_settings.Controllers(0).Controller_ID = -1 Then
            site_settings.Controllers(0).Controller_ID = controller_id
        Else
            ReDim Preserve site_settings.Controllers(ub)
            site_settings.Controllers(ub).initialize()
            site_settings.Controllers(ub).Controller_ID = controller_id
        End If
    End Sub
    ''' <summary>
    ''' Returns the stored settings for table_type under this controller, appending defaults when
    ''' that table has none. If no controller entry matches, it returns a new, unfilled
    ''' Table_Properties.
    ''' </summary>
    Private Function get_table_property(ByVal table_type As table_index) As Table_Properties
        Dim table_property As New Table_Properties
        For i = 0 To site_settings.Controllers.Length - 1
            If site_settings.Controllers(i).Controller_ID = controller_id Then
                table_property = table_property_exist(site_settings.Controllers(i), table_type)
                ' A table_type of 50 is the not-found marker set by table_property_exist.
                If table_property.table_type <> 50 Then
                    Return table_property
                End If
                table_property = add_table(table_type, site_settings.Controllers(i))
            End If
        Next
        Return table_property
    End Function

    ''' <summary>
    ''' Returns the first entry whose table_type matches. If none matches, it returns a value with
    ''' table_type set to 50 to signal that the table was not found.
    ''' </summary>
    Private Function table_property_exist(ByVal controller_set As Controller_Settings, ByVal table_type As table_index) As Table_Properties
        Dim table_property As Table_Properties
        For Each table_property In controller_set.Controller_tables_settings
            If table_property.table_type = table_type Then Return table_property
        Next
        table_property.table_type = 50
        Return table_property
    End Function
    ''' <summary>
    ''' Appends a slot to the controller's table list, initializes it, fills it with defaults for
    ''' this controller and table, and returns it. The ByRef parameter makes the grown array replace
    ''' the caller's.
    ''' </summary>
    Private Function add_table(ByVal table_type As table_index, ByRef controller_set As Controller_Settings) As Table_Properties
        ReDim Preserve controller_set.Controller_tables_settings(controller_set.Controller_tables_settings.Length)
        controller_set.Controller_tables_settings(controller_set.Controller_tables_settings.Length - 1).initialize()
        DefaultSettings.DefaultAllTablesSettings(controller_set.Controller_tables_settings(controller_set.Controller_tables_settings.Length - 1), controller_id, table_type)
        Return controller_set.Controller_tables_settings(controller_set.Controller_tables_settings.Length - 1)
    End Function
    ''' <summary>
    ''' Copies the editable fields of table_property into the stored entry with the same controller
    ''' and table_type. Nothing is written to disk, so the caller must serialize site_settings to
    ''' keep the changes. The stored series_set needs at least as many entries as the one passed in.
    ''' </summary>
    Public Sub save_table_properties(ByVal table_property As Table_Properties)
        For i = 0 To site_settings.Controllers.Length - 1
            If site_settings.Controllers(i).Controller_ID = controller_id Then
                For j = 0 To site_settings.Controllers(i).Controller_tables_settings.Length - 1
                    If site_settings.Controllers(i).Controller_tables_settings(j).table_type = table_property.table_type Then
                        site_settings.Controllers(i).Controller_tables_settings(j).axis_X_view_size = table_property.axis_X_view_size
                        site_settings.Controllers(i).Controller_tables_settings(j).axis_Y_view_size = table_property.axis_Y_view_size
                        site_settings.Controllers(i).Controller_tables_settings(j).axis_X_start_point = table_property.axis_X_start_point
                        site_settings.Controllers(i).Controller_tables_settings(j).axis_Y_start_point = table_property.axis_Y_start_point
                        site_settings.Controllers(i).Controller_tables_settings(j).axis_X_end_point = table_property.axis_X_end_point
                        site_settings.Controllers(i).Controller_tables_settings(j).axis_Y_end_point = table_property.axis_Y_end_point
                        site_settings.Controllers(i).Controller_tables_settings(j).chart_back_color = table_property.chart_back_color
                        site_settings.Controllers(i).Controller_tables_settings(j).chart_color = table_property.chart_color
                        site_settings.Controllers(i).Controller_tables_settings(j).enable_2D_zoom = table_property.enable_2D_zoom
                        site_settings.Controllers(i).Controller_tables_settings(j).enable_3d_mode = table_property.enable_3d_mode
                        site_settings.Controllers(i).Controller_tables_settings(j).form_set = table_property.form_set
                        site_settings.Controllers(i).Controller_tables_settings(j).graph_type = table_property.graph_type
                        site_settings.Controllers(i).Controller_tables_settings(j).legend_position = table_property.legend_position
                        site_settings.Controllers(i).Controller_tables_settings(j).marker_style = table_property.marker_style
                        site_settings.Controllers(i).Controller_tables_settings(j).rotate_x = table_property.rotate_x
                        site_settings.Controllers(i).Controller_tables_settings(j).rotate_y = table_property.rotate_y
                        For c = 0 To table_property.series_set.Length - 1
                            site_settings.Controllers(i).Controller_tables_settings(j).series_set(c).enable_series = table_property.series_set(c).enable_series
                            site_settings.Controllers(i).Controller_tables_settings(j).series_set(c).series_color = table_property.series_set(c).series_color
                        Next
                        site_settings.Controllers(i).Controller_tables_settings(j).series_width = table_property.series_width
                        site_settings.Controllers(i).Controller_tables_settings(j).show_header = table_property.show_header
                        site_settings.Controllers(i).Controller_tables_settings(j).show_legend = table_property.show_legend
                        site_settings.Controllers(i).Controller_tables_settings(j).show_point_labels = table_property.show_point_labels
                        site_settings.Controllers(i).Controller_tables_settings(j).table_type = table_property.table_type
                        site_settings.Controllers(i).Controller_tables_settings(j).wall_width = table_property.wall_width
                    End If

                Next
            End If
        Next


    End Sub
End Class
