// Stands in for NationalInstruments.UI.WindowsForms (Measurement Studio): the WaveformGraph (trace tool), the
// ComplexGraph (wizard line charts) and the Legend, drawn with GDI+: plot area, grid, plots and cursors; a cursor
// line can be dragged with the mouse.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Linq;
using System.Windows.Forms;

namespace NationalInstruments.UI.WindowsForms
{
    public abstract class GraphBase<TPlot, TX, TY> : Control, ISupportInitialize
        where TPlot : Plot where TX : XAxis where TY : YAxis
    {
        protected GraphBase()
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw | ControlStyles.UserPaint, true);
            Plots.Changed += Redraw; XAxes.Changed += Redraw; YAxes.Changed += Redraw;
            BackColor = SystemColors.Control;
        }
        void Redraw(object sender, EventArgs e) { if (IsHandleCreated) Invalidate(); }
        public GraphElementCollection<TPlot> Plots { get; } = new GraphElementCollection<TPlot>();
        public GraphElementCollection<TX> XAxes { get; } = new GraphElementCollection<TX>();
        public GraphElementCollection<TY> YAxes { get; } = new GraphElementCollection<TY>();
        public Color PlotAreaColor { get; set; } = Color.Black;
        public Border Border { get; set; } = Border.Solid;
        public string Caption { get; set; } = "";
        public void BeginInit() { }
        public void EndInit() { Invalidate(); }
        public void ClearData() { foreach (TPlot p in Plots) p.ClearData(); }

        protected Rectangle PlotArea => new Rectangle(40, 8, Math.Max(1, Width - 50), Math.Max(1, Height - 30));

        protected static float Map(double v, Scale a, float from, float size, bool invert)
        {
            Range r = a?.Range ?? new Range(0, 10);
            double span = r.Maximum - r.Minimum;
            double f = span == 0 ? 0 : (v - r.Minimum) / span;
            return invert ? from + size - (float)(f * size) : from + (float)(f * size);
        }

        protected static double Unmap(float p, Scale a, float from, float size, bool invert)
        {
            Range r = a?.Range ?? new Range(0, 10);
            double f = (p - from) / size;
            if (invert) f = 1 - f;
            return r.Minimum + f * (r.Maximum - r.Minimum);
        }

        static DashStyle Dash(LineStyle s) => s == LineStyle.Dot ? DashStyle.Dot : s == LineStyle.Dash ? DashStyle.Dash : DashStyle.Solid;

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            Graphics g = e.Graphics;
            Rectangle pa = PlotArea;
            using (var b = new SolidBrush(PlotAreaColor)) g.FillRectangle(b, pa);
            TX xa = XAxes.FirstOrDefault();
            TY ya = YAxes.FirstOrDefault(y => y.Visible) ?? YAxes.FirstOrDefault();
            if (xa != null) DrawGrid(g, pa, xa, true);
            if (ya != null) DrawGrid(g, pa, ya, false);
            if (Border != Border.None) g.DrawRectangle(Pens.Gray, pa);
            // The area's right and bottom edges (an axis' maximum and minimum) are drawn on too.
            g.SetClip(new Rectangle(pa.X, pa.Y, pa.Width + 1, pa.Height + 1));
            foreach (TPlot p in Plots.Where(p => p.Visible && p.X.Count > 1))
            {
                Scale px = p.XAxisBase ?? xa, py = p.YAxisBase ?? ya;
                PointF[] pts = p.X.Select((x, i) => new PointF(Map(x, px, pa.Left, pa.Width, false), Map(p.Y[i], py, pa.Top, pa.Height, true))).ToArray();
                using (var pen = new Pen(p.LineColor, p.LineWidth) { DashStyle = Dash(p.LineStyle) }) g.DrawLines(pen, pts);
            }
            PaintCursors(g, pa);
            g.ResetClip();
        }

        void DrawGrid(Graphics g, Rectangle pa, Scale a, bool isX)
        {
            double iv = a.MajorDivisions.Interval, min = a.Range.Minimum, max = a.Range.Maximum;
            if (iv <= 0 || max <= min || (max - min) / iv > 200) return;
            using (var pen = new Pen(a.MajorDivisions.GridColor) { DashStyle = Dash(a.MajorDivisions.GridLineStyle) })
            using (var tb = new SolidBrush(ForeColor))
            {
                // A label that would overlap the one before it is left out (the grid line stays).
                float last = float.NaN;
                for (double v = Math.Ceiling(min / iv) * iv; v <= max + iv * 1e-9; v += iv)
                {
                    string label = v.ToString("0.##");
                    if (isX)
                    {
                        float x = Map(v, a, pa.Left, pa.Width, false);
                        if (a.MajorDivisions.GridVisible) g.DrawLine(pen, x, pa.Top, x, pa.Bottom);
                        if (float.IsNaN(last) || x - last >= g.MeasureString(label, Font).Width + 2) { g.DrawString(label, Font, tb, x - 8, pa.Bottom + 2); last = x; }
                    }
                    else
                    {
                        float y = Map(v, a, pa.Top, pa.Height, true);
                        if (a.MajorDivisions.GridVisible) g.DrawLine(pen, pa.Left, y, pa.Right, y);
                        if (float.IsNaN(last) || last - y >= Font.Height) { g.DrawString(label, Font, tb, 2, y - 6); last = y; }
                    }
                }
            }
        }

        protected virtual void PaintCursors(Graphics g, Rectangle pa) { }
    }

    public class WaveformGraph : GraphBase<WaveformPlot, XAxis, YAxis>
    {
        public WaveformGraph() { Cursors.Changed += (s, e) => { if (IsHandleCreated) Invalidate(); }; }
        public GraphElementCollection<XYCursor> Cursors { get; } = new GraphElementCollection<XYCursor>();
        XYCursor dragging; bool dragX;

        Scale CurX(XYCursor c) => c.Plot?.XAxis ?? (Scale)XAxes.FirstOrDefault();
        Scale CurY(XYCursor c) => c.Plot?.YAxis ?? (Scale)YAxes.FirstOrDefault();

        protected override void PaintCursors(Graphics g, Rectangle pa)
        {
            foreach (XYCursor c in Cursors.Where(c => c.Visible))
                using (var pen = new Pen(c.Color))
                {
                    if (c.VerticalCrosshairMode != CursorCrosshairMode.None)
                    { float x = Map(c.XPosition, CurX(c), pa.Left, pa.Width, false); g.DrawLine(pen, x, pa.Top, x, pa.Bottom); }
                    if (c.HorizontalCrosshairMode != CursorCrosshairMode.None)
                    { float y = Map(c.YPosition, CurY(c), pa.Top, pa.Height, true); g.DrawLine(pen, pa.Left, y, pa.Right, y); }
                }
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            Rectangle pa = PlotArea;
            foreach (XYCursor c in Cursors.Where(c => c.Visible))
            {
                if (c.VerticalCrosshairMode != CursorCrosshairMode.None && Math.Abs(Map(c.XPosition, CurX(c), pa.Left, pa.Width, false) - e.X) < 5) { dragging = c; dragX = true; return; }
                if (c.HorizontalCrosshairMode != CursorCrosshairMode.None && Math.Abs(Map(c.YPosition, CurY(c), pa.Top, pa.Height, true) - e.Y) < 5) { dragging = c; dragX = false; return; }
            }
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            if (dragging == null) return;
            Rectangle pa = PlotArea;
            if (dragX) dragging.MoveTo(Unmap(e.X, CurX(dragging), pa.Left, pa.Width, false), dragging.YPosition);
            else dragging.MoveTo(dragging.XPosition, Unmap(e.Y, CurY(dragging), pa.Top, pa.Height, true));
        }

        protected override void OnMouseUp(MouseEventArgs e) { base.OnMouseUp(e); dragging = null; }
    }

    public class ComplexGraph : GraphBase<ComplexPlot, ComplexXAxis, ComplexYAxis>
    {
        public ComplexGraphInteractionModes InteractionMode { get; set; }
        public bool ZoomAnimation { get; set; }
    }

    /// <summary>Lists its items: a short line in the colour of the item's plot and the item's text.</summary>
    public class Legend : Control, ISupportInitialize
    {
        public Legend() { Items.Changed += (s, e) => Invalidate(); }
        public GraphElementCollection<LegendItem> Items { get; } = new GraphElementCollection<LegendItem>();
        public void BeginInit() { }
        public void EndInit() { Invalidate(); }
        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            int y = 2;
            foreach (LegendItem i in Items)
            {
                using (var pen = new Pen(i.Source?.LineColor ?? ForeColor, 2)) e.Graphics.DrawLine(pen, 2, y + 7, 22, y + 7);
                using (var b = new SolidBrush(ForeColor)) e.Graphics.DrawString(i.Text, Font, b, 26, y);
                y += 16;
            }
        }
    }
}
