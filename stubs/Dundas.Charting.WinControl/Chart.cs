// Stand-in for the Dundas chart control (Dundas.Charting.WinControl), which no registry serves.
// The Chart control keeps the model of Elements.cs and hands the drawing on to ZedGraph: before each
// paint it lays its areas, axes, series, legend and title onto a ZedGraphControl that fills it.
// One plot shows all areas (the project only overlays areas to get a second Y axis, which here is
// ZedGraph's Y2 axis); 3D settings are kept but drawn flat. Points can be dragged up and down with
// the right mouse button (the project's curve tables read the new values on MouseUp); where an
// axis' View is Zoomable, dragging with the left button zooms it.

using System;
using System.Drawing;
using System.Windows.Forms;
using ZedGraph;

namespace Dundas.Charting.WinControl
{
    public class Chart : Control
    {
        private static readonly Color[] palette =
            { Color.SteelBlue, Color.OrangeRed, Color.SeaGreen, Color.Goldenrod, Color.MediumPurple, Color.Sienna };

        private readonly Surface surface;

        public Chart()
        {
            ChartAreas.Add("Default");
            Legends.Add("Default");
            surface = new Surface(this) { Dock = DockStyle.Fill };
            // ZedGraphControl hides the Control mouse events with its own, which it never raises.
            ((Control)surface).MouseUp += (sender, e) => OnMouseUp(e);
            ((Control)surface).MouseDown += (sender, e) => OnMouseDown(e);
            Controls.Add(surface);
        }

        public SeriesCollection Series { get; } = new SeriesCollection();
        public ChartAreaCollection ChartAreas { get; } = new ChartAreaCollection();
        public LegendCollection Legends { get; } = new LegendCollection();
        public TitleCollection Titles { get; } = new TitleCollection();
        public Color BackGradientEndColor { get; set; } = Color.Empty;

        protected override void OnInvalidated(InvalidateEventArgs e)
        {
            base.OnInvalidated(e);
            surface.Invalidate();
        }

        /// <summary>Lays the model onto ZedGraph's pane.</summary>
        private void Lay(GraphPane pane)
        {
            pane.CurveList.Clear();
            pane.GraphObjList.Clear();
            ChartArea area = ChartAreas[0];

            var title = Titles[0];
            pane.Title.IsVisible = title != null;
            if (title != null)
            {
                pane.Title.Text = title.Text;
                if (title.Font != null) pane.Title.FontSpec.Size = title.Font.Size;
            }

            pane.Fill = BackGradientEndColor.IsEmpty ? new Fill(Color.White) : new Fill(Color.White, BackGradientEndColor, 45F);
            pane.Chart.Fill = area.BackGradientType == GradientType.DiagonalRight
                ? new Fill(Color.White, area.BackColor, 45F) : new Fill(area.BackColor);

            var legend = Legends.Count > 0 ? Legends[0] : null;
            pane.Legend.IsVisible = legend == null || legend.Enabled;
            if (legend != null)
                pane.Legend.Position = legend.Docking == LegendDocking.Top ? LegendPos.Top
                    : legend.Docking == LegendDocking.Bottom ? LegendPos.Bottom
                    : legend.Docking == LegendDocking.Left ? LegendPos.Left : LegendPos.Right;

            // The X title may stand on any area (the project puts it on the last one).
            string xTitle = "";
            foreach (var a in ChartAreas) if (!string.IsNullOrEmpty(a.AxisX.Title)) xTitle = a.AxisX.Title;
            pane.XAxis.Title.Text = xTitle;
            pane.YAxis.Title.Text = area.AxisY.Title;

            // Text X values make a text axis, the points standing at 1, 2, 3 ...
            string[] labels = null;
            bool xTime = false, yTime = false, secondary = false;
            foreach (var s in Series)
            {
                xTime |= s.XValueType == ChartValueTypes.Time;
                yTime |= s.YValueType == ChartValueTypes.Time;
                secondary |= s.YAxisType == AxisType.Secondary && s.Enabled;
                for (int i = 0; i < s.Points.Count; i++)
                {
                    if (string.IsNullOrEmpty(s.Points[i].AxisLabel)) continue;
                    if (labels == null || labels.Length < s.Points.Count) Array.Resize(ref labels, s.Points.Count);
                    if (labels[i] == null) labels[i] = s.Points[i].AxisLabel;
                }
            }
            bool text = labels != null;
            pane.XAxis.Type = text ? ZedGraph.AxisType.Text : xTime ? ZedGraph.AxisType.Date : ZedGraph.AxisType.Linear;
            if (text) pane.XAxis.Scale.TextLabels = Array.ConvertAll(labels, l => l ?? "");
            pane.YAxis.Type = yTime ? ZedGraph.AxisType.Date : ZedGraph.AxisType.Linear;
            pane.Y2Axis.IsVisible = secondary;

            SetScale(pane.XAxis.Scale, area.AxisX, text, xTime && !text);
            SetScale(pane.YAxis.Scale, area.AxisY, false, yTime);
            pane.XAxis.Scale.IsVisible = area.AxisX.LabelStyle.Enabled;
            pane.YAxis.Scale.IsVisible = area.AxisY.LabelStyle.Enabled;
            pane.XAxis.MajorGrid.IsVisible = area.AxisX.MajorGrid.Enabled;
            pane.YAxis.MajorGrid.IsVisible = area.AxisY.MajorGrid.Enabled;

            for (int k = 0; k < Series.Count; k++)
            {
                var s = Series[k];
                Color color = s.Color.IsEmpty ? palette[k % palette.Length] : s.Color;
                var points = new PointsOf(s, text);
                CurveItem curve;
                if (s.Type == SeriesChartType.Column || s.Type == SeriesChartType.Bar)
                {
                    curve = pane.AddBar(s.Name, points, color);
                }
                else
                {
                    var line = pane.AddCurve(s.Name, points, color, s.MarkerStyle == MarkerStyle.Circle ? SymbolType.Circle : SymbolType.None);
                    line.Line.Width = s.BorderWidth;
                    line.Symbol.Size = s.MarkerSize;
                    line.Symbol.Fill = new Fill(color);
                    if (s.Type == SeriesChartType.Area) line.Line.Fill = new Fill(color);
                    if (s.Type == SeriesChartType.Spline) line.Line.IsSmooth = true;
                    if (s.Type == SeriesChartType.StepLine) line.Line.StepType = StepType.ForwardStep;
                    if (s.Type == SeriesChartType.Point || s.Type == SeriesChartType.Bubble)
                    {
                        line.Line.IsVisible = false;
                        line.Symbol.Type = SymbolType.Circle;
                    }
                    curve = line;
                }
                curve.IsVisible = s.Enabled;
                curve.Label.IsVisible = s.Enabled && s.ShowInLegend;
                curve.IsY2Axis = s.YAxisType == AxisType.Secondary;
                if (!s.Enabled) continue;
                for (int i = 0; i < s.Points.Count; i++)
                {
                    var p = s.Points[i];
                    if (!s.ShowLabelAsValue && !p.ShowLabelAsValue) continue;
                    var value = new TextObj(p.YValues[0].ToString(s.LabelFormat), points[i].X, points[i].Y,
                        curve.IsY2Axis ? CoordType.AxisXY2Scale : CoordType.AxisXYScale, AlignH.Center, AlignV.Bottom);
                    value.FontSpec.Border.IsVisible = false;
                    value.FontSpec.Fill.IsVisible = false;
                    pane.GraphObjList.Add(value);
                }
            }
        }

        /// <summary>
        /// A set View wins over a set Minimum/Maximum; on a text axis a View of Size alone starts at the
        /// first point. Text and time axes choose their own steps.
        /// </summary>
        private static void SetScale(Scale scale, Axis axis, bool text, bool time)
        {
            double min = axis.Minimum, max = axis.Maximum;
            if (!double.IsNaN(axis.View.Size) && (!double.IsNaN(axis.View.Position) || text))
            {
                min = double.IsNaN(axis.View.Position) ? 0.5 : axis.View.Position;
                max = min + axis.View.Size;
            }
            scale.MinAuto = double.IsNaN(min);
            scale.MaxAuto = double.IsNaN(max);
            if (!scale.MinAuto) scale.Min = min;
            if (!scale.MaxAuto) scale.Max = max;
            scale.MajorStepAuto = !(axis.Interval > 0) || text || time;
            if (!scale.MajorStepAuto) scale.MajorStep = axis.Interval;
        }

        /// <summary>Mouse zooming writes the new range back as the axes' View.</summary>
        private void Zoomed(GraphPane pane)
        {
            var area = ChartAreas[0];
            area.AxisX.View.Zoom(pane.XAxis.Scale.Min, pane.XAxis.Scale.Max);
            area.AxisY.View.Zoom(pane.YAxis.Scale.Min, pane.YAxis.Scale.Max);
        }

        /// <summary>ZedGraph's control, laid anew from the chart before each paint.</summary>
        private class Surface : ZedGraphControl
        {
            private readonly Chart owner;

            public Surface(Chart owner)
            {
                this.owner = owner;
                IsShowContextMenu = false;
                IsEnableVEdit = true;
                IsEnableHEdit = false;
                EditButtons = MouseButtons.Right;
                EditModifierKeys = Keys.None;
                IsEnableHPan = false;
                IsEnableVPan = false;
                ZoomEvent += (control, oldState, newState) => owner.Zoomed(GraphPane);
            }

            protected override void OnPaint(PaintEventArgs e)
            {
                var area = owner.ChartAreas[0];
                IsEnableHZoom = area.AxisX.View.Zoomable;
                IsEnableVZoom = area.AxisY.View.Zoomable;
                IsEnableWheelZoom = IsEnableHZoom || IsEnableVZoom;
                owner.Lay(GraphPane);
                AxisChange();
                base.OnPaint(e);
            }
        }

        /// <summary>A series' points as ZedGraph reads them; a dragged point's new Y goes into the series.</summary>
        private class PointsOf : IPointListEdit
        {
            private readonly Series series;
            private readonly bool text;

            public PointsOf(Series series, bool text)
            {
                this.series = series;
                this.text = text;
            }

            public int Count => series.Points.Count;

            public PointPair this[int index]
            {
                get
                {
                    var p = series.Points[index];
                    return new PointPair(text ? index + 1 : p.XValue, p.YValues[0]);
                }
                set => series.Points[index].YValues[0] = value.Y;
            }

            public void Add(PointPair point) => series.Points.AddXY(point.X, point.Y);
            public void Add(double x, double y) => series.Points.AddXY(x, y);
            public void RemoveAt(int index) => series.Points.RemoveAt(index);

            public void Clear()
            {
                while (series.Points.Count > 0) series.Points.RemoveAt(0);
            }

            public object Clone() => new PointsOf(series, text);
        }
    }
}
