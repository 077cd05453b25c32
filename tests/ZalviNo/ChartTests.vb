' Tests ZalviNo.Chart on a 12-day mortality table: its series and axis fitting, red pixels for the
' first series, saving and reloading its settings, and the properties form opened from
' Tables_Settings. Each test first points the shared DalnoMex.modConsts.SettingFolder at a new
' temporary folder, so ConfigChart.xml is written and read there. Every chart is closed in a
' Finally block.
Imports System.IO
Imports System.Reflection
Imports Xunit

Public Class ChartTests
    Private Shared Function NewSettingFolder() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "zalvino_" & Guid.NewGuid().ToString("N")) & Path.DirectorySeparatorChar
        Directory.CreateDirectory(folder)
        ' This setting is shared, so each test resets it before building a chart.
        DalnoMex.modConsts.SettingFolder = folder
        Return folder
    End Function

    Private Shared Function MortalityTable() As DataTable
        Dim table As New DataTable()
        table.Columns.Add("Day")
        table.Columns.Add("Dead").Caption = "Dead"
        table.Columns.Add("Culled").Caption = "Culled"
        For day As Integer = 1 To 12
            ' Dead is 2 × day (2 to 24) and Culled is 30 − day (29 to 18); the test expects two
            ' series, one for each of these columns.
            table.Rows.Add(day.ToString(), day * 2, 30 - day)
        Next
        Return table
    End Function

    <Fact>
    Public Sub DrawsEachColumnOfTheTableAsASeries()
        NewSettingFolder()
        Dim chart As New ZalviNo.Chart(MortalityTable(), "Controller:7", "", "Mortality", DalnoMex.table_index.HistoryMortality)
        chart.InitializeChart()
        chart.ShowChart()
        Try
            Dim drawn As Dundas.Charting.WinControl.Chart = chart.ActiveChart
            Assert.Equal(2, chart.NumberOfSeries)
            Assert.Equal("Culled", chart.SeriesName(1))
            Assert.Equal(12, drawn.Series(0).Points.Count)
            Assert.Equal(24.0, drawn.Series(0).Points(11).YValues(0))
            ' The Y axis is fitted to the data (2 to 29) and padded by 10.
            Assert.Equal(39.0, drawn.ChartAreas(0).AxisY.Maximum)
            Assert.Equal(-8.0, drawn.ChartAreas(0).AxisY.Minimum)

            ' The stand-in draws on the control it holds (Mono's DrawToBitmap leaves children out).
            Dim surface As Control = drawn.Controls(0)
            Dim image As New Bitmap(surface.Width, surface.Height)
            surface.DrawToBitmap(image, New Rectangle(0, 0, surface.Width, surface.Height))
            Dim red As Integer = 0
            ' Samples every second pixel in each direction; more than 20 red samples counts as the
            ' first series being drawn.
            For x As Integer = 0 To image.Width - 1 Step 2
                For y As Integer = 0 To image.Height - 1 Step 2
                    If image.GetPixel(x, y).ToArgb() = Color.Red.ToArgb() Then red += 1
                Next
            Next
            Assert.True(red > 20, "the first series is drawn in red, found " & red & " pixels")
        Finally
            chart.CloseChart()
        End Try
    End Sub

    <Fact>
    Public Sub SavesItsPropertiesWhenClosedAndReadsThemBack()
        Dim folder As String = NewSettingFolder()
        Dim chart As New ZalviNo.Chart(MortalityTable(), "Controller:7", "", "Mortality", DalnoMex.table_index.HistoryMortality)
        chart.InitializeChart()
        chart.ShowChart()
        ' CloseChart saves these changes, and the second chart built on the same folder reads them
        ' back.
        chart.Active3DMode = True
        chart.Chart_type = ZalviNo.Chart.GraphType.GraphType_Column
        chart.CloseChart()
        Assert.True(File.Exists(folder & "ConfigChart.xml"))

        Dim again As New ZalviNo.Chart(MortalityTable(), "Controller:7", "", "Mortality", DalnoMex.table_index.HistoryMortality)
        again.InitializeChart()
        again.ShowChart()
        Try
            Assert.True(again.TableProperties.enable_3d_mode)
            ' The column chart type comes back stored as 3.
            Assert.Equal(3, again.TableProperties.graph_type)
            Assert.True(again.ActiveChart.ChartAreas(0).Area3DStyle.Enable3D)
            Assert.Equal(Dundas.Charting.WinControl.SeriesChartType.Column, again.ActiveChart.Series(1).Type)
            Assert.True(again.Active3DMode)
        Finally
            again.CloseChart()
        End Try
    End Sub

    <Fact>
    Public Sub PropertiesOpenedFromTablesSettingsShowTheIndexedTable()
        NewSettingFolder()
        Dim chart As New ZalviNo.Chart(MortalityTable(), "Controller:7", "", "Mortality", DalnoMex.table_index.HistoryMortality)
        chart.InitializeChart()
        chart.ShowChart()
        Dim settings As New ZalviNo.Tables_Settings
        ' ReDim gives entries 0 and 1; the form opens on index 1, so that entry's values must
        ' appear.
        ReDim settings.table(1)
        settings.table(1).wall_width = 12
        settings.table(1).series_width = 20
        settings.table(1).show_legend = True
        ' Reflection reads the private chart_form field and creates the non-public frmProperties
        ' with it, the settings and index 1.
        Dim chart_form As Object = GetType(ZalviNo.Chart).GetField("chart_form", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(chart)
        Dim properties As Form = Activator.CreateInstance(GetType(ZalviNo.Chart).Assembly.GetType("ZalviNo.frmProperties"), chart_form, settings, 1)
        Try
            properties.Show()
            Assert.Equal(12D, CType(properties.Controls.Find("NumericUpDownWall", True)(0), NumericUpDown).Value)
            Assert.Equal(20D, CType(properties.Controls.Find("NumericUpDownSeriesWidth", True)(0), NumericUpDown).Value)
            Assert.True(CType(properties.Controls.Find("CheckBoxLegends", True)(0), CheckBox).Checked)
        Finally
            ' The form is disposed before the chart is closed.
            properties.Dispose()
            chart.CloseChart()
        End Try
    End Sub
End Class
