''' <summary>
''' Holds one chart's display, axis and window settings as plain fields, with colors kept as ARGB
''' integers. initialize only allocates the series array and sets the table type. Everything else
''' stays at its default value until DefaultSettings.DefaultAllTablesSettings fills it.
''' </summary>
Public Structure Table_Properties
    Dim series_set() As Series_Properties
    Dim show_point_labels As Boolean
    Dim series_width As Integer
    Dim marker_style As Dundas.Charting.WinControl.MarkerStyle
    Dim chart_back_color As Integer
    Dim chart_color As Integer
    Dim show_legend As Boolean
    Dim legend_position As Dundas.Charting.WinControl.LegendDocking
    Dim show_header As Boolean
    Dim wall_width As Integer
    Dim enable_3d_mode As Boolean
    Dim enable_2D_zoom As Boolean
    Dim graph_type As Integer
    Dim rotate_x As Integer
    Dim rotate_y As Integer
    Dim form_set As form_settings
    Dim table_type As DalnoMex.table_index
    Dim axis_X_view_size As Integer
    Dim axis_X_start_point As Double
    Dim axis_Y_start_point As Double
    Dim axis_X_end_point As Double
    Dim axis_Y_end_point As Double
    Dim axis_Y_view_size As Integer

    Public Sub initialize()
        ' ReDim with upper bound 60 makes 61 series slots (0–60), which the defaults loop then
        ' walks in full.
        ReDim series_set(60)
        table_type = CType(50, DalnoMex.table_index)
    End Sub
End Structure
