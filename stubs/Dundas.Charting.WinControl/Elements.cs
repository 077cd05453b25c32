// Stand-in for the Dundas chart control (Dundas.Charting.WinControl), which no registry serves.
// This file holds the chart's model: series, data points, chart areas and their axes, legends,
// titles and the enums the project uses, with only the members the project calls. Chart.cs hands
// the drawing on to ZedGraph. (System.Windows.Forms.DataVisualization would be the natural target,
// but Mono's copy of it throws NotImplementedException as soon as a series or an area is added.)

using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;

namespace Dundas.Charting.WinControl
{
    /// <summary>
    /// Holds the chart model as plain in-memory objects: a series owns its DataPointCollection, a
    /// chart area owns two axes and each axis its view, and series, areas, legends and titles sit
    /// in list-backed collections whose Add appends and hands back the new element. Nothing here
    /// draws or raises events. A point added with a text X value keeps XValue at 0 and carries the
    /// text as AxisLabel, while a DateTime becomes its OLE automation date. A missing series name
    /// throws ArgumentException, but a missing chart area name gives null.
    /// </summary>
    public enum AxisType { Primary, Secondary }

    public enum ChartValueTypes { Double, Time }

    public enum SeriesChartType { Line, Area, Bar, Column, Point, Bubble, StepLine, Spline }

    public enum MarkerStyle { None, Circle }

    /// <summary>Order follows the legend position list in frmProperties.</summary>
    public enum LegendDocking { Top, Right, Bottom, Left }

    public enum GradientType { None, DiagonalRight }

    /// <summary>A position in percent of the chart.</summary>
    public class ElementPosition
    {
        public float X { get; set; }
        public float Y { get; set; }
        public float Width { get; set; }
        public float Height { get; set; }

        public ElementPosition() { }

        public ElementPosition(float x, float y, float width, float height)
        {
            X = x; Y = y; Width = width; Height = height;
        }

        public void FromRectangleF(RectangleF rect)
        {
            X = rect.X; Y = rect.Y; Width = rect.Width; Height = rect.Height;
        }

        public RectangleF ToRectangleF() => new RectangleF(X, Y, Width, Height);
    }

    public class DataPoint
    {
        public double XValue { get; set; }
        public double[] YValues { get; set; } = new double[1];
        /// <summary>The text given as X value; the point then stands at its index.</summary>
        public string AxisLabel { get; set; } = "";
        public bool ShowLabelAsValue { get; set; }
        public MarkerStyle MarkerStyle { get; set; }

        public DataPoint() { }

        public DataPoint(double xValue, double yValue)
        {
            XValue = xValue;
            YValues = new[] { yValue };
        }
    }

    public class DataPointCollection : IEnumerable<DataPoint>
    {
        private readonly List<DataPoint> points = new List<DataPoint>();

        public int Count => points.Count;

        /// <summary>A point set in place of another keeps that one's axis label when it has none.</summary>
        public DataPoint this[int index]
        {
            get => points[index];
            set
            {
                if (string.IsNullOrEmpty(value.AxisLabel)) value.AxisLabel = points[index].AxisLabel;
                points[index] = value;
            }
        }


        /// <summary>Text X values become axis labels, dates their OLE date; returns the new index.</summary>
        public int AddXY(object xValue, params object[] yValue)
        {
            var point = new DataPoint();
            if (xValue is string text)
                point.AxisLabel = text;
            else
                point.XValue = ToDouble(xValue);
            point.YValues = new double[yValue.Length];
            for (int i = 0; i < yValue.Length; i++) point.YValues[i] = ToDouble(yValue[i]);
            points.Add(point);
            return points.Count - 1;
        }

        public void RemoveAt(int index) => points.RemoveAt(index);

        public DataPoint FindMaxValue()
        {
            DataPoint found = null;
            foreach (var p in points)
                if (found == null || p.YValues[0] > found.YValues[0]) found = p;
            return found;
        }

        public DataPoint FindMinValue()
        {
            DataPoint found = null;
            foreach (var p in points)
                if (found == null || p.YValues[0] < found.YValues[0]) found = p;
            return found;
        }

        public IEnumerator<DataPoint> GetEnumerator() => points.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => points.GetEnumerator();

        private static double ToDouble(object value) =>
            value is DateTime date ? date.ToOADate() : Convert.ToDouble(value);
    }

    public class Series
    {
        private readonly Dictionary<string, string> attributes = new Dictionary<string, string>();

        public Series() { }
        public Series(string name) { Name = name; }

        public string Name { get; set; } = "";
        /// <summary>Empty draws in the palette colour of the series' index.</summary>
        public Color Color { get; set; } = Color.Empty;
        public bool Enabled { get; set; } = true;
        public SeriesChartType Type { get; set; } = SeriesChartType.Line;
        public AxisType YAxisType { get; set; } = AxisType.Primary;
        public DataPointCollection Points { get; } = new DataPointCollection();
        public string ChartArea { get; set; } = "";
        public bool ShowInLegend { get; set; } = true;
        public Color BorderColor { get; set; } = Color.Empty;
        public int BorderWidth { get; set; } = 1;
        public bool ShowLabelAsValue { get; set; }
        public string LabelFormat { get; set; } = "";
        public MarkerStyle MarkerStyle { get; set; }
        public int MarkerSize { get; set; } = 5;
        public ChartValueTypes XValueType { get; set; }
        public ChartValueTypes YValueType { get; set; }

        /// <summary>Custom attributes such as PixelPointWidth, DrawingStyle and LabelStyle.</summary>
        public string this[string name]
        {
            get => attributes.TryGetValue(name, out var value) ? value : "";
            set => attributes[name] = value;
        }
    }

    public class SeriesCollection : IEnumerable<Series>
    {
        private readonly List<Series> list = new List<Series>();

        public int Count => list.Count;
        public Series this[int index] => list[index];

        public Series this[string name]
        {
            get
            {
                int index = GetIndex(name);
                if (index < 0) throw new ArgumentException("No series named " + name);
                return list[index];
            }
        }


        public Series Add(string name) => Add(new Series(name));

        public Series Add(Series series)
        {
            list.Add(series);
            return series;
        }

        /// <summary>The index of the series with this name, or -1.</summary>
        public int GetIndex(string name) => list.FindIndex(s => s.Name == name);

        public void RemoveAt(int index) => list.RemoveAt(index);
        public void Clear() => list.Clear();

        public IEnumerator<Series> GetEnumerator() => list.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => list.GetEnumerator();
    }

    public class Grid { public bool Enabled { get; set; } = true; }

    public class TickMark { public bool Enabled { get; set; } = true; }

    public class LabelStyle { public bool Enabled { get; set; } = true; }

    public class AxisScrollBar { public bool Enabled { get; set; } }

    /// <summary>The shown part of an axis: from Position, Size wide (NaN: the whole axis).</summary>
    public class AxisDataView
    {
        public double Position { get; set; } = double.NaN;
        public double Size { get; set; } = double.NaN;
        /// <summary>Whether the user may zoom this axis with the mouse.</summary>
        public bool Zoomable { get; set; }

        public void Zoom(double viewStart, double viewEnd)
        {
            Position = viewStart;
            Size = viewEnd - viewStart;
        }
    }

    public class Axis
    {
        public string Title { get; set; } = "";
        public Font TitleFont { get; set; }
        public Color TitleColor { get; set; } = Color.Black;
        /// <summary>0: automatic.</summary>
        public double Interval { get; set; }
        /// <summary>NaN: automatic.</summary>
        public double Maximum { get; set; } = double.NaN;
        public double Minimum { get; set; } = double.NaN;
        public AxisDataView View { get; } = new AxisDataView();
        public AxisScrollBar ScrollBar { get; } = new AxisScrollBar();
        public bool Margin { get; set; } = true;
        public bool StartFromZero { get; set; } = true;
        public Grid MajorGrid { get; } = new Grid();
        public TickMark MajorTickMark { get; } = new TickMark();
        public LabelStyle LabelStyle { get; } = new LabelStyle();
        public Color LineColor { get; set; } = Color.Black;
        public int LineWidth { get; set; } = 1;
    }

    public class ChartArea3DStyle
    {
        public bool Enable3D { get; set; }
        public int XAngle { get; set; } = 30;
        public int YAngle { get; set; } = 30;
        public int WallWidth { get; set; } = 7;
        public bool RightAngleAxes { get; set; }
    }

    public class ChartArea3D
    {
        public ChartArea3DStyle Area3DStyle { get; } = new ChartArea3DStyle();
    }

    public class ChartArea : ChartArea3D
    {
        public ChartArea(string name) { Name = name; }

        public string Name { get; set; }
        public Color BackColor { get; set; } = Color.White;
        public Color BorderColor { get; set; } = Color.Black;
        public ElementPosition Position { get; set; } = new ElementPosition();
        public ElementPosition InnerPlotPosition { get; set; } = new ElementPosition();
        public Axis AxisX { get; } = new Axis();
        public Axis AxisY { get; } = new Axis();
        public GradientType BackGradientType { get; set; }
        public bool Visible { get; set; } = true;
    }

    public class ChartAreaCollection : IEnumerable<ChartArea>
    {
        private readonly List<ChartArea> list = new List<ChartArea>();

        public int Count => list.Count;
        public ChartArea this[int index] => list[index];
        public ChartArea this[string name] => list.Find(a => a.Name == name);

        public ChartArea Add(string name)
        {
            var area = new ChartArea(name);
            list.Add(area);
            return area;
        }

        public IEnumerator<ChartArea> GetEnumerator() => list.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => list.GetEnumerator();
    }

    public class Legend
    {
        public Legend(string name) { Name = name; }

        public string Name { get; set; }
        public bool Enabled { get; set; } = true;
        public LegendDocking Docking { get; set; } = LegendDocking.Right;
        public bool DockInsideChartArea { get; set; } = true;
        public string DockToChartArea { get; set; } = "";
    }

    public class LegendCollection : IEnumerable<Legend>
    {
        private readonly List<Legend> list = new List<Legend>();

        public int Count => list.Count;
        public Legend this[int index] => list[index];

        public Legend Add(string name)
        {
            var legend = new Legend(name);
            list.Add(legend);
            return legend;
        }

        public IEnumerator<Legend> GetEnumerator() => list.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => list.GetEnumerator();
    }

    public class Title
    {
        public Title(string text) { Text = text; }

        public string Text { get; set; }
        public Font Font { get; set; }
        public ContentAlignment Alignment { get; set; } = ContentAlignment.MiddleCenter;
        public Color ShadowColor { get; set; } = Color.Empty;
        public int ShadowOffset { get; set; }
    }

    public class TitleCollection : IEnumerable<Title>
    {
        private readonly List<Title> list = new List<Title>();

        public int Count => list.Count;
        /// <summary>Nothing when there is no title at that index.</summary>
        public Title this[int index] => index >= 0 && index < list.Count ? list[index] : null;

        public Title Add(string text)
        {
            var title = new Title(text);
            list.Add(title);
            return title;
        }

        public void Clear() => list.Clear();

        public IEnumerator<Title> GetEnumerator() => list.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => list.GetEnumerator();
    }
}
