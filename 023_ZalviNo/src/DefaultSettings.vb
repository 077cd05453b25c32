' Applies one fixed set of chart and window defaults to table settings. One overload walks every
' entry of a Tables_Settings array; the other fills a single Table_Properties for a given table
' type and also sets its axis view sizes and axis start and end points. Both pick legend docking
' and header visibility from the position or type, store colors as ARGB integers, size the form to
' the primary screen's working area at the origin, and give series colors from a repeating
' five-color list. The arrays they walk must already be allocated, for example by the structures'
' initialize methods.
Imports Dundas.Charting.WinControl
Class DefaultSettings 


    ''' <summary>
    ''' The table index doubles as the layout key, so the layout a table gets depends on where it
    ''' sits in the array. Every series in every table is enabled and recolored, replacing any
    ''' earlier values.
    ''' </summary>
    Friend Shared Sub DefaultAllTablesSettings(ByRef tables_settings As Tables_Settings)
        For index = 0 To tables_settings.table.Length - 1
            Select Case index
                ' Positions 0, 20, 40 and 60 get a bottom legend and no header. Every other
                ' position gets a right-hand legend and a header.
                Case 0, 20, 40, 60
                    tables_settings.table(index).legend_position = LegendDocking.Bottom
                    tables_settings.table(index).show_header = False
                Case Else
                    tables_settings.table(index).legend_position = LegendDocking.Right
                    tables_settings.table(index).show_header = True
            End Select
            tables_settings.table(index).enable_3d_mode = False
            tables_settings.table(index).enable_2D_zoom = True
            tables_settings.table(index).chart_back_color = System.Drawing.Color.FromArgb(255, 0, 128, 192).ToArgb
            tables_settings.table(index).chart_color = System.Drawing.Color.FromArgb(255, 0, 255, 255).ToArgb
            tables_settings.table(index).show_legend = True
            tables_settings.table(index).wall_width = 5
            tables_settings.table(index).graph_type = 0
            tables_settings.table(index).rotate_x = 30
            tables_settings.table(index).rotate_y = 30
            tables_settings.table(index).show_point_labels = True
            tables_settings.table(index).series_width = 30
            tables_settings.table(index).marker_style = MarkerStyle.Circle
            ' The size is read from the primary screen when the defaults are applied, so saved
            ' settings keep the working area of the machine that created them.
            tables_settings.table(index).form_set.form_size.Height = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height
            tables_settings.table(index).form_set.form_size.Width = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width
            tables_settings.table(index).form_set.form_location.X = 0
            tables_settings.table(index).form_set.form_location.Y = 0
            tables_settings.table(index).form_set.form_state = System.Windows.Forms.FormWindowState.Normal

            Dim serie_colors() As System.Drawing.Color = New System.Drawing.Color() {System.Drawing.Color.Red,
                                          System.Drawing.Color.Green,
                                          System.Drawing.Color.Blue,
                                          System.Drawing.Color.Black,
                                          System.Drawing.Color.Pink}
            Dim index_serie_color As Integer = 0
            For index_series = 0 To tables_settings.table(index).series_set.Length - 1
                tables_settings.table(index).series_set(index_series).enable_series = True
                tables_settings.table(index).series_set(index_series).series_color = serie_colors(index_serie_color).ToArgb

                ' The single-line Else covers the increment, so the counter goes 0→1→2→3→4 and
                ' then resets at 4 (4 Mod 4 = 0 and 4 > 0). Series 0 to 6 therefore get Red,
                ' Green, Blue, Black, Pink, Red, Green, and the array index never passes 4.
                If (index_serie_color Mod 4 = 0) And (index_serie_color > 0) Then index_serie_color = 0 Else : index_serie_color += 1
            Next

        Next

    End Sub

    ''' <summary>
    ''' Same defaults for a single table, chosen by table_type instead of array position. It differs
    ''' from the array overload in turning point labels off, using no markers, and also setting the
    ''' axis fields. controller_id is not read.
    ''' </summary>
    Friend Shared Sub DefaultAllTablesSettings(ByRef table_properties As Table_Properties, controller_id As Integer, table_type As DalnoMex.table_index)
        ' The type is stored first, so the properties record which type they were defaulted for.
        ' It also drives the Select Case below, whose integer cases are compared against the enum
        ' value.
        table_properties.table_type = table_type

        Select Case table_type
            Case 0, 20, 40, 60
                table_properties.legend_position = LegendDocking.Bottom
                table_properties.show_header = False
            Case Else
                table_properties.legend_position = LegendDocking.Right
                table_properties.show_header = True
        End Select
        table_properties.enable_3d_mode = False
        table_properties.enable_2D_zoom = True
        table_properties.chart_back_color = System.Drawing.Color.FromArgb(255, 0, 128, 192).ToArgb
        table_properties.chart_color = System.Drawing.Color.FromArgb(255, 0, 255, 255).ToArgb
        table_properties.show_legend = True
        table_properties.wall_width = 5
        table_properties.graph_type = 0
        table_properties.rotate_x = 30
        table_properties.rotate_y = 30
        table_properties.show_point_labels = False
        table_properties.series_width = 30
        table_properties.marker_style = MarkerStyle.None
        table_properties.form_set.form_size.Height = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height
        table_properties.form_set.form_size.Width = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width
        table_properties.form_set.form_location.X = 0
        table_properties.form_set.form_location.Y = 0
        table_properties.form_set.form_state = System.Windows.Forms.FormWindowState.Normal

        table_properties.axis_X_view_size = 24
        table_properties.axis_Y_view_size = 7


        table_properties.axis_X_start_point = -1
        table_properties.axis_Y_start_point = -1
        table_properties.axis_X_end_point = -1
        table_properties.axis_Y_end_point = -1

        Dim serie_colors() As System.Drawing.Color = New System.Drawing.Color() {System.Drawing.Color.Red,
                                                                                 System.Drawing.Color.Green,
                                                                                 System.Drawing.Color.Blue,
                                                                                 System.Drawing.Color.Black,
                                                                                 System.Drawing.Color.Pink}
        Dim index_serie_color As Integer = 0
        For index_series = 0 To table_properties.series_set.Length - 1
            table_properties.series_set(index_series).enable_series = True
            table_properties.series_set(index_series).series_color = serie_colors(index_serie_color).ToArgb

            If (index_serie_color Mod 4 = 0) And (index_serie_color > 0) Then index_serie_color = 0 Else : index_serie_color += 1
        Next

    End Sub
End Class
