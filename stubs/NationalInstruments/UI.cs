// Stands in for NationalInstruments.UI (Measurement Studio): axes, plots, cursors and legend items of the graph
// controls, only the members that 013 and 014 use. The controls that draw them are in WindowsForms.cs.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;

namespace NationalInstruments.UI
{
    public enum AxisMode { Fixed, AutoScaleLoose, AutoScaleExact, AutoScaleVisibleLoose, StripChart }
    public enum LineStyle { None, Solid, Dash, Dot, DashDot, DashDotDot }
    public enum PointStyle { None, SolidCircle, SolidSquare, Cross, Plus }
    public enum CursorCrosshairMode { None, Full }
    public enum CursorSnapMode { Floating, NearestPoint, ToPlot, Fixed }
    public enum XYCursorLabelDisplay { None, ShowX, ShowY, ShowXY }
    public enum XAxisPosition { Bottom, Top, CenterBottom, CenterTop }
    public enum YAxisPosition { Left, Right }
    [Flags] public enum ComplexGraphInteractionModes { None = 0, ZoomX = 1, ZoomY = 2, PanX = 4, PanY = 8, DragCursor = 16 }

    public class Border
    {
        public static readonly Border None = new Border();
        public static readonly Border Solid = new Border();
    }

    public class Range
    {
        public Range(double minimum, double maximum) { Minimum = minimum; Maximum = maximum; }
        public double Minimum { get; }
        public double Maximum { get; }
    }

    /// <summary>Graph element that tells its graph to draw again when it changes.</summary>
    public abstract class GraphElement : Component, ISupportInitialize
    {
        internal event EventHandler Changed;
        protected void OnChanged() { Changed?.Invoke(this, EventArgs.Empty); }
        public void BeginInit() { }
        public void EndInit() { OnChanged(); }
    }

    public class ScaleDivisions
    {
        public bool GridVisible { get; set; }
        public Color GridColor { get; set; } = Color.Gray;
        public LineStyle GridLineStyle { get; set; } = LineStyle.Solid;
        public float TickLength { get; set; } = 4f;
        public double Interval { get; set; } = 10;
        public float LineWidth { get; set; } = 1f;
    }

    public class ScaleLabeledDivisions : ScaleDivisions
    {
        public Color LabelForeColor { get; set; } = Color.Black;
    }

    public abstract class Scale : GraphElement
    {
        Range range = new Range(0, 10);
        public Range Range { get => range; set { range = value; OnChanged(); } }
        public AxisMode Mode { get; set; } = AxisMode.Fixed;
        public ScaleDivisions MajorDivisions { get; } = new ScaleLabeledDivisions();
        public bool OriginLineVisible { get; set; }
        public Color OriginLineColor { get; set; } = Color.Gray;
        public float OriginLineWidth { get; set; } = 1f;
        public Color BaseLineColor { get; set; } = Color.Black;
        public bool BaseLineVisible { get; set; }
        public bool CaptionVisible { get; set; } = true;
        public string Caption { get; set; } = "";
        public Font CaptionFont { get; set; }
        public Color CaptionBackColor { get; set; } = Color.Transparent;
        public bool AutoSpacing { get; set; } = true;
        public bool Visible { get; set; } = true;
        public double LogBase { get; set; } = 10;
    }

    public class XAxis : Scale { public XAxisPosition CaptionPosition { get; set; } }
    public class YAxis : Scale { }
    public class ComplexXAxis : XAxis { }
    public class ComplexYAxis : YAxis { }

    /// <summary>A line of points drawn against one x axis and one y axis.</summary>
    public abstract class Plot : GraphElement
    {
        protected readonly List<double> xs = new List<double>(), ys = new List<double>();
        Color lineColor = Color.Red;
        bool visible = true;
        public Color LineColor { get => lineColor; set { lineColor = value; OnChanged(); } }
        public LineStyle LineStyle { get; set; } = LineStyle.Solid;
        public float LineWidth { get; set; } = 1f;
        public PointStyle PointStyle { get; set; } = PointStyle.None;
        public bool Visible { get => visible; set { visible = value; OnChanged(); } }
        public int HistoryCapacity { get; set; } = 1000;
        public int HistoryCount => ys.Count;
        public void ClearData() { xs.Clear(); ys.Clear(); OnChanged(); }
        internal Scale XAxisBase { get; set; }
        internal Scale YAxisBase { get; set; }
        internal IList<double> X => xs;
        internal IList<double> Y => ys;
        protected void Append(double x, double y)
        {
            xs.Add(x); ys.Add(y);
            if (xs.Count > HistoryCapacity) { xs.RemoveAt(0); ys.RemoveAt(0); }
        }
    }

    public class XYPlot : Plot
    {
        public XAxis XAxis { get => (XAxis)XAxisBase; set => XAxisBase = value; }
        public YAxis YAxis { get => (YAxis)YAxisBase; set => YAxisBase = value; }
        public double[] GetXData() => xs.ToArray();
        public double[] GetYData() => ys.ToArray();
    }

    /// <summary>
    /// Equally spaced y values: each appended value is DefaultIncrement (or the given increment) after the last. An x
    /// axis in StripChart mode follows the newest value, keeping its span.
    /// </summary>
    public class WaveformPlot : XYPlot
    {
        public double DefaultIncrement { get; set; } = 1.0;
        public void PlotYAppend(double[] yData, double increment)
        {
            foreach (double y in yData) Append(xs.Count == 0 ? 0 : xs[xs.Count - 1] + increment, y);
            Scale x = XAxisBase;
            double last = xs.Count > 0 ? xs[xs.Count - 1] : 0;
            if (x != null && x.Mode == AxisMode.StripChart && last > x.Range.Maximum)
                x.Range = new Range(last - (x.Range.Maximum - x.Range.Minimum), last);
            OnChanged();
        }
        public void PlotYAppend(double[] yData) => PlotYAppend(yData, DefaultIncrement);
        public void PlotYAppend(double yValue, double increment) => PlotYAppend(new[] { yValue }, increment);
    }

    public class ComplexPlot : Plot
    {
        public ComplexXAxis XAxis { get => (ComplexXAxis)XAxisBase; set => XAxisBase = value; }
        public ComplexYAxis YAxis { get => (ComplexYAxis)YAxisBase; set => YAxisBase = value; }
        public void PlotComplexAppend(ComplexDouble data) { Append(data.Real, data.Imaginary); OnChanged(); }
        public void PlotComplexAppend(ComplexDouble[] data) { foreach (var d in data) Append(d.Real, d.Imaginary); OnChanged(); }
    }

    public class AfterMoveXYCursorEventArgs : EventArgs
    {
        public AfterMoveXYCursorEventArgs(double xPosition, double yPosition) { XPosition = xPosition; YPosition = yPosition; }
        // Object, as the trace screen unboxes them with DirectCast.
        public object XPosition { get; }
        public object YPosition { get; }
    }

    /// <summary>A cross-hair cursor on a plot: a vertical line at XPosition and a horizontal one at YPosition.</summary>
    public class XYCursor : GraphElement
    {
        double x, y;
        bool visible = true;
        public XYPlot Plot { get; set; }
        public Color Color { get; set; } = Color.Yellow;
        public double XPosition { get => x; set { x = value; OnChanged(); } }
        public double YPosition { get => y; set { y = value; OnChanged(); } }
        public bool Visible { get => visible; set { visible = value; OnChanged(); } }
        public CursorSnapMode SnapMode { get; set; } = CursorSnapMode.NearestPoint;
        public XYCursorLabelDisplay LabelDisplay { get; set; }
        public Size PointSize { get; set; }
        public PointStyle PointStyle { get; set; }
        public CursorCrosshairMode HorizontalCrosshairMode { get; set; } = CursorCrosshairMode.Full;
        public CursorCrosshairMode VerticalCrosshairMode { get; set; } = CursorCrosshairMode.Full;
        public event EventHandler<AfterMoveXYCursorEventArgs> AfterMove;
        internal void MoveTo(double nx, double ny)
        {
            x = nx; y = ny; OnChanged();
            AfterMove?.Invoke(this, new AfterMoveXYCursorEventArgs(x, y));
        }
    }

    public class LegendItem : GraphElement
    {
        public Plot Source { get; set; }
        public string Text { get; set; } = "";
    }

    /// <summary>Ordered list of graph elements with the collection calls the forms make.</summary>
    public class GraphElementCollection<T> : System.Collections.ObjectModel.Collection<T> where T : GraphElement
    {
        internal event EventHandler Changed;
        void Fire(object s, EventArgs e) => Changed?.Invoke(this, EventArgs.Empty);
        public void AddRange(T[] items) { foreach (var i in items) Add(i); }
        protected override void InsertItem(int index, T item) { base.InsertItem(index, item); item.Changed += Fire; Fire(this, null); }
        protected override void RemoveItem(int index) { this[index].Changed -= Fire; base.RemoveItem(index); Fire(this, null); }
        protected override void SetItem(int index, T item) { this[index].Changed -= Fire; base.SetItem(index, item); item.Changed += Fire; Fire(this, null); }
        protected override void ClearItems() { foreach (var i in this) i.Changed -= Fire; base.ClearItems(); Fire(this, null); }
    }
}
