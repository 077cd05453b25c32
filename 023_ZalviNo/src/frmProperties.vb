' A properties dialog for one table's chart: each control change is written into a table
' properties object and applied at once to the live chart of the owning chart form. Both
' constructors store the chart form and the properties object, and the Load handler fills the
' controls from that object. The series list is built from the chart's series, so list item i
' stands for series i; the check, rename and colour handlers rely on this. Closing the dialog
' resets the tab and asks the chart form to recompute its start and end points.
Imports DalnoMex
Imports Dundas.Charting.WinControl


Friend Class frmProperties
    Dim table_settings As Tables_Settings
    Dim table_property As Table_Properties
    Dim chart_form As frmChart
    Dim table_index As Integer
    ''' <summary>
    ''' Item under the last right click, set by the MouseClick handler and read by both context-menu
    ''' handlers; Nothing when the click hit empty space.
    ''' </summary>
    Dim list_item As ListViewItem
    Dim msg_string As String 'string properties to enter outside msg

    ''' <summary>
    ''' True only while InitializeComponent runs, so the numeric ValueChanged handlers ignore values
    ''' set by the designer; Load runs after it is false again, so values set there do reach those
    ''' handlers.
    ''' </summary>
    Dim first_load As Boolean 'true  = first load

    Public ReadOnly Property TablesSettings() As Tables_Settings
        Get
            Return table_settings
        End Get
    End Property

    Public ReadOnly Property TableProperty() As Table_Properties
        Get
            Return table_property
        End Get
    End Property

    Public Property MsgString() As String
        Get
            Return msg_string
        End Get
        Set(value As String)
            msg_string = value
        End Set
    End Property

    ''' <summary>
    ''' Picks the entry at tbl_index from the settings; the settings object itself is kept only for
    ''' the TablesSettings property.
    ''' </summary>
    Public Sub New(chart_form As frmChart, t_settings As Tables_Settings, tbl_index As Integer)
        Me.chart_form = chart_form
        table_settings = t_settings
        table_index = tbl_index
        table_property = t_settings.table(tbl_index)
        first_load = True
        InitializeComponent()
        first_load = False
    End Sub

    ''' <summary>
    ''' This path leaves table_settings and table_index unset, so TablesSettings returns Nothing for
    ''' dialogs built this way.
    ''' </summary>
    Public Sub New(chart_form As frmChart, ByRef t_properties As Table_Properties)
        Me.chart_form = chart_form
        table_property = t_properties
        first_load = True
        InitializeComponent()
        first_load = False
    End Sub

    Private Sub frmProperties_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        TabControl1.SelectedIndex = 0
        ' Recomputes the chart form's start and end points once editing ends.
        chart_form.calc_chart_Start_End_point()
    End Sub
    '
    'load
    '
    Private Sub frmProperties_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Setting Checked here fires the CheckedChanged handlers when the value changes, which
        ' also apply the loaded value to the chart.
        CheckBoxLegends.Checked = table_property.show_legend
        ComboBoxLegend.Enabled = CheckBoxLegends.Checked
        CheckBoxHeader.Checked = table_property.show_header
        ' Colours are stored as ARGB integers; FromArgb turns them back into Color values for the
        ' buttons.
        btnBackColor.BackColor = Color.FromArgb(table_property.chart_back_color)
        btnColor.BackColor = Color.FromArgb(table_property.chart_color)
        NumericUpDownWall.Value = table_property.wall_width
        NumericUpDownSeriesWidth.Value = table_property.series_width

        ComboBoxLegend.SelectedIndex = table_property.legend_position

        AddSeriesToListView()
    End Sub

    Private Sub btnBackColor_Click(sender As Object, e As EventArgs) Handles btnBackColor.Click
        Dim colorDwindow As New ColorDialog
        colorDwindow.Color = Color.FromArgb(table_property.chart_back_color)
        Dim dialog_res As DialogResult = colorDwindow.ShowDialog()
        If dialog_res = DialogResult.OK Then
            btnBackColor.BackColor = colorDwindow.Color
            table_property.chart_back_color = btnBackColor.BackColor.ToArgb
            ' The chosen back colour goes to the chart's gradient end colour, not to its
            ' BackColor.
            chart_form.Chart.BackGradientEndColor = Color.FromArgb(table_property.chart_back_color)
            chart_form.Refresh()
        End If
    End Sub

    Private Sub CheckBoxHeader_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxHeader.CheckedChanged
        table_property.show_header = CheckBoxHeader.Checked
        If table_property.show_header Then
            ' Adds a title only when none exists, so switching the header on again does not stack
            ' duplicate titles.
            If chart_form.Chart.Titles.Count = 0 Then
                chart_form.Chart.Titles.Add(chart_form.ChartTitle)
                chart_form.Chart.Titles(0).Font = New Font("Times New Roman", 22, FontStyle.Regular)
                chart_form.Chart.Titles(0).Alignment = ContentAlignment.MiddleCenter
                chart_form.Chart.Titles(0).ShadowColor = Color.LightGray
                chart_form.Chart.Titles(0).ShadowOffset = 2
            End If
        Else
            If chart_form.Chart.Titles.Count > 0 Then
                chart_form.Chart.Titles.Clear()
            End If
        End If
    End Sub

    Private Sub CheckBoxLegends_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxLegends.CheckedChanged
        table_property.show_legend = CheckBoxLegends.Checked
        ' Legend i is paired with chart area i by position, so there must be at least as many
        ' areas as legends; legends of hidden areas keep their old state.
        For i As Integer = 0 To chart_form.Chart.Legends.Count - 1
            If chart_form.Chart.ChartAreas(i).Visible Then chart_form.Chart.Legends(i).Enabled = CheckBoxLegends.Checked
        Next i
        ComboBoxLegend.Enabled = CheckBoxLegends.Checked
    End Sub

    Private Sub NumericUpDownWall_ValueChanged(sender As Object, e As EventArgs) Handles NumericUpDownWall.ValueChanged
        If Not first_load Then
            table_property.wall_width = NumericUpDownWall.Value
            For i As Integer = 0 To chart_form.Chart.ChartAreas.Count - 1
                ' Every chart area is cast to ChartArea3D, so a plain area here throws
                ' InvalidCastException.
                CType(chart_form.Chart.ChartAreas(i), ChartArea3D).Area3DStyle.WallWidth = table_property.wall_width
            Next i
        End If
    End Sub

    Private Sub ComboBoxLegend_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxLegend.SelectedIndexChanged
        table_property.legend_position = ComboBoxLegend.SelectedIndex
        For i As Integer = 0 To chart_form.Chart.Legends.Count - 1
            ' The combo index is assigned straight to Docking, so the combo's item order must
            ' follow the docking enum's numeric values.
            If chart_form.Chart.ChartAreas(i).Visible Then chart_form.Chart.Legends(i).Docking = ComboBoxLegend.SelectedIndex
        Next i
    End Sub

    Private Sub btnColor_Click(sender As Object, e As EventArgs) Handles btnColor.Click
        Dim colorDwindow As New ColorDialog
        colorDwindow.Color = Color.FromArgb(table_property.chart_color)
        Dim dialog_res As DialogResult = colorDwindow.ShowDialog()
        If dialog_res = DialogResult.OK Then
            btnColor.BackColor = colorDwindow.Color
            table_property.chart_color = colorDwindow.Color.ToArgb
            For i As Integer = 0 To chart_form.Chart.ChartAreas.Count - 1
                chart_form.Chart.ChartAreas(i).BackColor = Color.FromArgb(table_property.chart_color)
            Next i
            chart_form.Refresh()
        End If
    End Sub

    Private Sub AddSeriesToListView()
        ListViewSeries.View = View.List
        ListViewSeries.CheckBoxes = True

        ListViewSeries.Items.Clear()
        ' Index i in the list matches series i, the mapping the other series handlers depend on.
        For i As Integer = 0 To chart_form.Chart.Series.Count - 1
            ListViewSeries.Items.Add(chart_form.Chart.Series(i).Name)
            ListViewSeries.Items(i).Checked = chart_form.Chart.Series(i).Enabled
            ListViewSeries.Items(i).ForeColor = chart_form.Chart.Series(i).Color
        Next i
    End Sub

    Private Sub NumericUpDownSeriesWidth_ValueChanged(sender As Object, e As EventArgs) Handles NumericUpDownSeriesWidth.ValueChanged
        If Not first_load Then
            table_property.series_width = NumericUpDownSeriesWidth.Value
            For i As Integer = 0 To chart_form.Chart.Series.Count - 1
                ' The width is passed as the PixelPointWidth custom attribute in string form, so a
                ' width of 12 becomes "12".
                chart_form.Chart.Series(i)("PixelPointWidth") = table_property.series_width.ToString
            Next i
        End If
    End Sub

    Private Sub ListViewSeries_AfterLabelEdit(sender As Object, e As LabelEditEventArgs) Handles ListViewSeries.AfterLabelEdit
        ' Label is Nothing when the edit is cancelled or leaves the text unchanged, and then
        ' nothing is renamed.
        If e.Label IsNot Nothing Then
            Dim name_exist As Boolean = False
            For i As Integer = 0 To chart_form.Chart.Series.Count - 1
                ' The comparison ignores case and skips the edited item's own index, so renaming
                ' "Sales" to "sales" on the same item passes, but on another item it is rejected.
                If String.Compare(chart_form.Chart.Series(i).Name, e.Label, True) = 0 And (i <> e.Item) Then name_exist = True
            Next i
            If Not name_exist Then
                chart_form.Chart.Series(e.Item).Name = e.Label
            Else
                ' Shows the text the caller placed in MsgString, and CancelEdit puts the old label
                ' back.
                MessageBox.Show(MsgString)
                e.CancelEdit = True
            End If
        End If
    End Sub

    Private Sub ListViewSeries_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles ListViewSeries.ItemCheck
        ' ItemCheck fires before the check state changes, so NewValue carries the requested state.
        ' The Enabled guard means checks that already match the series, such as those set by
        ' AddSeriesToListView, write nothing.
        Select Case e.NewValue
            Case CheckState.Checked
                If Not chart_form.Chart.Series(e.Index).Enabled Then
                    chart_form.Chart.Series(e.Index).Enabled = True
                    table_property.series_set(e.Index).enable_series = True
                End If
            Case CheckState.Unchecked
                If chart_form.Chart.Series(e.Index).Enabled Then
                    chart_form.Chart.Series(e.Index).Enabled = False
                    table_property.series_set(e.Index).enable_series = False
                End If
        End Select
    End Sub

    Private Sub ListViewSeries_MouseClick(sender As Object, e As MouseEventArgs) Handles ListViewSeries.MouseClick
        If e.Button = MouseButtons.Right Then
            ' HitTest gives a Nothing item on blank space, which the menu handlers check before
            ' use.
            Dim hit_test_info As ListViewHitTestInfo = ListViewSeries.HitTest(e.X, e.Y)
            list_item = hit_test_info.Item

            ContextMenuStrip1.Show(ListViewSeries, e.X, e.Y)
        End If
    End Sub

    Private Sub ChangeColorToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ChangeColorToolStripMenuItem.Click
        If list_item IsNot Nothing Then
            Dim colorDwindow As New ColorDialog
            colorDwindow.Color = list_item.ForeColor
            colorDwindow.AllowFullOpen = True
            colorDwindow.FullOpen = True
            Dim dialog_res As DialogResult = colorDwindow.ShowDialog()
            If dialog_res = DialogResult.OK Then
                list_item.ForeColor = colorDwindow.Color
                chart_form.Chart.Series(list_item.Index).Color = colorDwindow.Color
                ' The series entry at the same index as the list item receives the colour as an
                ' ARGB integer, keeping the saved settings in step with the chart.
                With table_property.series_set(list_item.Index)
                    .series_color = colorDwindow.Color.ToArgb
                End With
            End If
        End If
    End Sub

    Private Sub RenameToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RenameToolStripMenuItem.Click
        ' Starts in-place editing; the new name reaches AfterLabelEdit, which checks it against
        ' the other series names.
        If list_item IsNot Nothing Then list_item.BeginEdit()
    End Sub

End Class
