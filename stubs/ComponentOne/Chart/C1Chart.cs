// Stand-in for ComponentOne C1Chart (C1.Win.C1Chart): a chart control that draws its series plainly
// (lines, bars, areas, pie, radar, candles) on two Y axes, and prints or saves the picture.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.Drawing.Printing;
using System.Globalization;
using System.Linq;
using System.Windows.Forms;

namespace C1.Win.C1Chart
{
    public enum Chart2DTypeEnum { XYPlot = 0, Pie = 1, Bar = 2, Area = 3, Radar = 4, Candle = 5 }
    public enum AnnotationMethodEnum { Values, ValueLabels }
    public enum LinePatternEnum { Solid, Dash, Dot }
    public enum SymbolShapeEnum { None, Dot, Box }
    public enum PrintScaleEnum { None, ScaleToFit }
    public enum LegendOrientationEnum { Auto, Vertical, Horizontal }
    public enum BorderStyleEnum { None, Empty, Solid, Raised, Inset }
    public enum AttachMethodEnum { Coordinate, DataCoordinate, DataIndex }
    public enum LabelCompassEnum { North, South, East, West, NorthEast, NorthWest, SouthEast, SouthWest, Auto }

    [DesignerCategory("Code")]
    public class C1Chart : Control, ISupportInitialize
    {
        bool repaint = true;
        public C1Chart()
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.UserPaint | ControlStyles.ResizeRedraw, true);
            Reset();
        }

        public ChartArea ChartArea { get; private set; }
        public ChartGroups ChartGroups { get; private set; }
        public Title Header { get; private set; }
        public Title Footer { get; private set; }
        public Legend Legend { get; private set; }
        public ChartLabels ChartLabels { get; private set; }
        /// <summary>
        /// Interaction.Enabled is only stored in this stub and nothing reads it, while in C1Chart
        /// turning it on lets the user zoom, scroll and rotate the chart with the mouse.
        /// </summary>
        public Interaction Interaction { get; } = new Interaction();
        /// <summary>The designer's saved chart settings (kept, not interpreted).</summary>
        public string PropBag { get; set; }
        /// <summary>
        /// DataSource is stored but never read here, so series must be filled by hand, whereas
        /// C1Chart can bind its series to a data source.
        /// </summary>
        public object DataSource { get; set; }
        public bool PrintDialogUsage { get; set; }
        public bool Repaint { get { return repaint; } set { repaint = value; if (value) Invalidate(); } }

        public void BeginInit() { }
        public void EndInit() { }

        /// <summary>Back to an empty chart: no series, default axes, titles and legend.</summary>
        public void Reset()
        {
            ChartArea = new ChartArea(); ChartGroups = new ChartGroups();
            Header = new Title(); Footer = new Title { Visible = false }; Legend = new Legend();
            ChartLabels = new ChartLabels();
            Invalidate();
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            if (!repaint) return;
            Draw(e.Graphics, ClientRectangle);
        }

        public void SaveImage(string fileName, ImageFormat format)
        {
            using (var bmp = new Bitmap(Math.Max(1, Width), Math.Max(1, Height)))
            {
                using (var g = Graphics.FromImage(bmp)) Draw(g, new Rectangle(0, 0, bmp.Width, bmp.Height));
                bmp.Save(fileName, format);
            }
        }

        public void PrintChart(PrintScaleEnum scale)
        {
            var doc = new PrintDocument { DocumentName = Header.Text ?? Name };
            doc.PrintPage += (s, e) =>
            {
                var m = e.MarginBounds; var size = Size;
                if (scale == PrintScaleEnum.ScaleToFit && size.Width > 0 && size.Height > 0)
                {
                    float f = Math.Min(m.Width / (float)size.Width, m.Height / (float)size.Height);
                    size = new Size((int)(size.Width * f), (int)(size.Height * f));
                }
                Draw(e.Graphics, new Rectangle(m.Location, size));
            };
            if (PrintDialogUsage)
                using (var pd = new PrintDialog { Document = doc, UseEXDialog = true })
                    if (pd.ShowDialog(FindForm()) != DialogResult.OK) return;
            doc.Print();
        }

        static readonly Color[] Palette = { Color.Blue, Color.Red, Color.Green, Color.Orange, Color.Purple, Color.Teal, Color.Brown, Color.Magenta };

        internal void Draw(Graphics g, Rectangle bounds)
        {
            g.SmoothingMode = SmoothingMode.AntiAlias;
            using (var b = new SolidBrush(BackColor)) g.FillRectangle(b, bounds);
            var area = Rectangle.Inflate(bounds, -8, -8);
            var font = Font;
            if (Header.Visible && !string.IsNullOrEmpty(Header.Text))
            {
                var hf = Header.Style.Font ?? font; int h = TextRenderer.MeasureText(Header.Text, hf).Height + 4;
                TextRenderer.DrawText(g, Header.Text, hf, new Rectangle(area.Left, area.Top, area.Width, h), ForeColor, TextFormatFlags.HorizontalCenter);
                area = new Rectangle(area.Left, area.Top + h, area.Width, area.Height - h);
            }
            if (Footer.Visible && !string.IsNullOrEmpty(Footer.Text))
            {
                var ff = Footer.Style.Font ?? font; int h = TextRenderer.MeasureText(Footer.Text, ff).Height + 4;
                TextRenderer.DrawText(g, Footer.Text, ff, new Rectangle(area.Left, area.Bottom - h, area.Width, h), ForeColor, TextFormatFlags.HorizontalCenter);
                area.Height -= h;
            }
            var series = new List<Tuple<ChartGroup, ChartDataSeries, Color>>();
            int n = 0;
            foreach (var grp in ChartGroups.All)
                foreach (ChartDataSeries s in grp.ChartData.SeriesList)
                    series.Add(Tuple.Create(grp, s, s.LineStyle.ColorSet ? s.LineStyle.Color : Palette[n++ % Palette.Length]));
            if (Legend.Visible && series.Count > 0)
            {
                int lw = series.Max(t => TextRenderer.MeasureText(t.Item2.Label ?? "", font).Width) + 24;
                // The legend is always drawn as a vertical list at the top right of the area, and
                // Legend.Location and Legend.Orientation are never read; C1Chart places and
                // orients the legend by those properties.
                var lr = new Rectangle(area.Right - lw, area.Top, lw, series.Count * (font.Height + 2) + 4);
                area.Width -= lw + 6;
                if (Legend.Style.Border.BorderStyle != BorderStyleEnum.None) g.DrawRectangle(Pens.Gray, lr);
                int y = lr.Top + 2;
                foreach (var t in series)
                {
                    using (var b = new SolidBrush(t.Item3)) g.FillRectangle(b, lr.Left + 4, y + 3, 10, font.Height - 6);
                    TextRenderer.DrawText(g, t.Item2.Label ?? "", font, new Point(lr.Left + 18, y), ForeColor);
                    y += font.Height + 2;
                }
            }
            var pie = ChartGroups.Group0.ChartType == Chart2DTypeEnum.Pie;
            // Only Group0's type decides whether the chart is a pie, and each series gives one
            // slice from its first Y value only; C1Chart draws one pie for each point index, with
            // a slice for each series.
            if (pie) { DrawPie(g, area, series, font); return; }

            var ax = ChartArea.AxisX; var ay = ChartArea.AxisY; var ay2 = ChartArea.AxisY2;
            var g0 = series.Where(t => t.Item1 == ChartGroups.Group0).ToList();
            var g1 = series.Where(t => t.Item1 != ChartGroups.Group0).ToList();
            double xmin, xmax, ymin, ymax, y2min, y2max;
            Range(ax, series.SelectMany(t => t.Item2.XValues()), out xmin, out xmax);
            bool bars = series.Any(t => t.Item1.ChartType == Chart2DTypeEnum.Bar || t.Item1.ChartType == Chart2DTypeEnum.Candle);
            if (bars && !ax.MinSet) xmin -= 0.5;
            if (bars && !ax.MaxSet) xmax += 0.5;
            Range(ay, g0.SelectMany(t => t.Item2.YValues()), out ymin, out ymax);
            Range(ay2, g1.SelectMany(t => t.Item2.YValues()), out y2min, out y2max);
            int left = 50, bottom = 40, right = g1.Count > 0 ? 50 : 10;
            var plot = new Rectangle(area.Left + left, area.Top + 4, Math.Max(10, area.Width - left - right), Math.Max(10, area.Height - bottom - 4));
            if (ChartArea.PlotArea.Boxed) g.DrawRectangle(Pens.Black, plot);
            g.DrawLine(Pens.Black, plot.Left, plot.Bottom, plot.Right, plot.Bottom);
            g.DrawLine(Pens.Black, plot.Left, plot.Top, plot.Left, plot.Bottom);
            Func<double, float> px = x => plot.Left + (float)((x - xmin) / (xmax - xmin) * plot.Width);
            Func<double, double, double, float> py = (y, lo, hi) => plot.Bottom - (float)((y - lo) / (hi - lo) * plot.Height);
            // Y axes
            for (int i = 0; i <= 5; i++)
            {
                double v = ymin + (ymax - ymin) * i / 5; float y = py(v, ymin, ymax);
                // Only the Y axis gets grid lines here, so AxisX.GridMajor and AxisY2.GridMajor
                // are never read; C1Chart draws major grid lines for any axis that turns them on.
                if (ay.GridMajor.Visible && i > 0) using (var p = new Pen(Color.LightGray)) g.DrawLine(p, plot.Left, y, plot.Right, y);
                TextRenderer.DrawText(g, v.ToString("0.##", CultureInfo.CurrentCulture), ay.Font ?? font, new Rectangle(area.Left, (int)y - 8, left - 4, 16), ForeColor, TextFormatFlags.Right | TextFormatFlags.VerticalCenter);
                if (g1.Count > 0)
                {
                    double v2 = y2min + (y2max - y2min) * i / 5;
                    TextRenderer.DrawText(g, v2.ToString("0.##", CultureInfo.CurrentCulture), ay2.Font ?? font, new Rectangle(plot.Right + 4, (int)y - 8, right - 4, 16), ForeColor, TextFormatFlags.Left | TextFormatFlags.VerticalCenter);
                }
            }
            // X axis
            if (ax.AnnoMethod == AnnotationMethodEnum.ValueLabels && ax.ValueLabels.Count > 0)
            {
                foreach (var vl in ax.ValueLabels.Items)
                {
                    if (vl.Key < xmin || vl.Key > xmax) continue;
                    DrawXLabel(g, vl.Value, ax.Font ?? font, px(vl.Key), plot.Bottom + 2, ax.AnnotationRotation);
                }
            }
            else for (int i = 0; i <= 5; i++)
                {
                    double v = xmin + (xmax - xmin) * i / 5;
                    DrawXLabel(g, v.ToString("0.##", CultureInfo.CurrentCulture), ax.Font ?? font, px(v), plot.Bottom + 2, 0);
                }
            if (!string.IsNullOrEmpty(ax.Text)) TextRenderer.DrawText(g, ax.Text, ax.Font ?? font, new Rectangle(plot.Left, area.Bottom - font.Height, plot.Width, font.Height), ForeColor, TextFormatFlags.HorizontalCenter);
            if (!string.IsNullOrEmpty(ay.Text)) TextRenderer.DrawText(g, ay.Text, ay.Font ?? font, new Point(area.Left, area.Top - 2), ForeColor);
            if (g1.Count > 0 && !string.IsNullOrEmpty(ay2.Text)) TextRenderer.DrawText(g, ay2.Text, ay2.Font ?? font, new Rectangle(plot.Right - 150, area.Top - 2, 150 + right, font.Height), ForeColor, TextFormatFlags.Right);

            g.SetClip(Rectangle.Inflate(plot, 1, 1));
            foreach (var grp in ChartGroups.All)
            {
                var list = series.Where(t => t.Item1 == grp).ToList(); if (list.Count == 0) continue;
                double lo = grp == ChartGroups.Group0 ? ymin : y2min, hi = grp == ChartGroups.Group0 ? ymax : y2max;
                double[] stack = null;
                int si = 0;
                foreach (var t in list)
                {
                    var s = t.Item2; var color = t.Item3; var xs = s.XValues().ToArray(); var ys = s.YValues().ToArray();
                    int count = Math.Min(xs.Length, ys.Length);
                    if (grp.Stacked) { if (stack == null) stack = new double[count]; for (int i = 0; i < count && i < stack.Length; i++) ys[i] = stack[i] += ys[i]; }
                    using (var pen = new Pen(color, Math.Max(1, s.LineStyle.Thickness)))
                    using (var brush = new SolidBrush(color))
                    {
                        switch (grp.ChartType)
                        {
                            case Chart2DTypeEnum.Bar:
                                {
                                    float slot = (float)(plot.Width / Math.Max(1, xmax - xmin)), w = Math.Max(2, slot * 0.8f / list.Count);
                                    for (int i = 0; i < count; i++)
                                    {
                                        float x = px(xs[i]) - slot * 0.4f + si * w, y = py(ys[i], lo, hi), y0 = py(Math.Max(lo, 0), lo, hi);
                                        g.FillRectangle(brush, x, Math.Min(y, y0), w, Math.Abs(y0 - y));
                                    }
                                    break;
                                }
                            case Chart2DTypeEnum.Area:
                                if (count > 1)
                                {
                                    var pts = new List<PointF> { new PointF(px(xs[0]), py(Math.Max(lo, 0), lo, hi)) };
                                    for (int i = 0; i < count; i++) pts.Add(new PointF(px(xs[i]), py(ys[i], lo, hi)));
                                    pts.Add(new PointF(px(xs[count - 1]), py(Math.Max(lo, 0), lo, hi)));
                                    using (var ab = new SolidBrush(Color.FromArgb(128, color))) g.FillPolygon(ab, pts.ToArray());
                                }
                                break;
                            case Chart2DTypeEnum.Candle:
                                {
                                    var y1 = s.Y1.Values; var y2 = s.Y2.Values; var y3 = s.Y3.Values;
                                    for (int i = 0; i < count; i++)
                                    {
                                        if (ys[i] == 0 && (i >= y1.Length || y1[i] == 0)) continue;
                                        float x = px(xs[i]);
                                        double high = ys[i], low = i < y1.Length ? y1[i] : ys[i];
                                        g.DrawLine(pen, x, py(high, lo, hi), x, py(low, lo, hi));
                                        if (i < y2.Length && i < y3.Length)
                                        {
                                            float a = py(y2[i], lo, hi), b = py(y3[i], lo, hi);
                                            g.FillRectangle(brush, x - 3, Math.Min(a, b), 6, Math.Max(1, Math.Abs(a - b)));
                                        }
                                    }
                                    break;
                                }
                            case Chart2DTypeEnum.Radar:
                                {
                                    var c = new PointF(plot.Left + plot.Width / 2f, plot.Top + plot.Height / 2f); float r = Math.Min(plot.Width, plot.Height) / 2f;
                                    var pts = new List<PointF>();
                                    for (int i = 0; i < count; i++)
                                    {
                                        double ang = 2 * Math.PI * i / Math.Max(1, count) - Math.PI / 2, f = (ys[i] - lo) / (hi - lo);
                                        pts.Add(new PointF(c.X + (float)(Math.Cos(ang) * r * f), c.Y + (float)(Math.Sin(ang) * r * f)));
                                    }
                                    if (pts.Count > 2) g.DrawPolygon(pen, pts.ToArray());
                                    break;
                                }
                            default:
                                {
                                    var pts = Enumerable.Range(0, count).Select(i => new PointF(px(xs[i]), py(ys[i], lo, hi))).ToArray();
                                    // A Dash pattern is drawn as a solid line and a Dot pattern
                                    // draws no line at all, leaving only symbols; C1Chart draws
                                    // dashed and dotted lines for these patterns.
                                    if (pts.Length > 1 && s.LineStyle.Pattern != LinePatternEnum.Dot) g.DrawLines(pen, pts);
                                    var sym = s.SymbolStyle; int sz = Math.Max(3, sym.Size);
                                    // Every shape other than None is drawn as a filled circle, so
                                    // Box looks the same as Dot here, while C1Chart draws Box as a
                                    // square.
                                    if (sym.Shape != SymbolShapeEnum.None)
                                        using (var sb = new SolidBrush(sym.ColorSet ? sym.Color : color))
                                            foreach (var p in pts) g.FillEllipse(sb, p.X - sz / 2f, p.Y - sz / 2f, sz, sz);
                                    break;
                                }
                        }
                    }
                    si++;
                }
            }
            g.ResetClip();
        }

        void DrawXLabel(Graphics g, string text, Font f, float x, float y, int rotation)
        {
            if (rotation == 0) { var sz = g.MeasureString(text, f); g.DrawString(text, f, Brushes.Black, x - sz.Width / 2, y); return; }
            var st = g.Save(); g.TranslateTransform(x, y); g.RotateTransform(-rotation);
            var s2 = g.MeasureString(text, f); g.DrawString(text, f, Brushes.Black, -s2.Width, -s2.Height / 2); g.Restore(st);
        }

        void DrawPie(Graphics g, Rectangle area, List<Tuple<ChartGroup, ChartDataSeries, Color>> series, Font font)
        {
            var vals = series.Select(t => Math.Max(0, t.Item2.YValues().FirstOrDefault())).ToList();
            double total = vals.Sum(); if (total <= 0) return;
            int d = Math.Min(area.Width, area.Height) - 20; var r = new Rectangle(area.Left + (area.Width - d) / 2, area.Top + (area.Height - d) / 2, d, d);
            float start = -90;
            for (int i = 0; i < series.Count; i++)
            {
                float sweep = (float)(vals[i] / total * 360);
                using (var b = new SolidBrush(series[i].Item3)) g.FillPie(b, r, start, sweep);
                g.DrawPie(Pens.White, r, start, sweep);
                // Chart labels are drawn only on pie charts and are matched by SeriesIndex alone,
                // so AttachMethod, Compass, Connected, GroupIndex and PointIndex have no effect;
                // C1Chart places labels on every chart type by those settings.
                var lbl = ChartLabels.LabelsCollection.Items.FirstOrDefault(l => l.Visible && l.AttachMethodData.SeriesIndex == i);
                if (lbl != null && !string.IsNullOrEmpty(lbl.Text))
                {
                    double mid = (start + sweep / 2) * Math.PI / 180; float rr = d / 2f + lbl.Offset;
                    var p = new PointF(r.Left + d / 2f + (float)Math.Cos(mid) * rr, r.Top + d / 2f + (float)Math.Sin(mid) * rr);
                    var sz = g.MeasureString(lbl.Text, font);
                    g.DrawString(lbl.Text, font, Brushes.Black, p.X - (Math.Cos(mid) < 0 ? sz.Width : 0), p.Y - sz.Height / 2);
                }
                start += sweep;
            }
        }

        static void Range(Axis a, IEnumerable<double> values, out double min, out double max)
        {
            var v = values.ToList();
            min = a.MinSet ? a.Min : v.Count > 0 ? Math.Min(0, v.Min()) : 0;
            max = a.MaxSet ? a.Max : v.Count > 0 ? v.Max() : 1;
            if (max <= min) max = min + 1;
        }
    }

    public class Interaction { public bool Enabled { get; set; } }

    public class Style
    {
        public Font Font { get; set; }
        public Border Border { get; } = new Border();
    }
    public class Border { public BorderStyleEnum BorderStyle { get; set; } = BorderStyleEnum.None; }

    public class Title
    {
        public string Text { get; set; }
        public bool Visible { get; set; } = true;
        public Style Style { get; } = new Style();
    }

    public class Legend
    {
        public bool Visible { get; set; }
        public Point Location { get; set; }
        public LegendOrientationEnum Orientation { get; set; }
        public Style Style { get; } = new Style();
    }

    public class ChartArea
    {
        public Axis AxisX { get; } = new Axis();
        public Axis AxisY { get; } = new Axis();
        public Axis AxisY2 { get; } = new Axis();
        public PlotArea PlotArea { get; } = new PlotArea();
        /// <summary>
        /// ChartArea.Location and ChartArea.Size are never read, so the plot always fills the
        /// control; C1Chart positions and sizes the chart area by them.
        /// </summary>
        public Point Location { get; set; }
        public Size Size { get; set; }
    }

    public class PlotArea
    {
        public bool Boxed { get; set; }
        /// <summary>
        /// View3D.Depth and View3D.Elevation are never read and every chart is drawn flat, whereas
        /// C1Chart uses them to give the plot a 3D look.
        /// </summary>
        public View3D View3D { get; } = new View3D();
    }
    public class View3D { public int Depth { get; set; } public int Elevation { get; set; } }

    public class Axis
    {
        double min, max;
        internal bool MinSet, MaxSet;
        public double Min { get { return min; } set { min = value; MinSet = true; } }
        public double Max { get { return max; } set { max = value; MaxSet = true; } }
        public string Text { get; set; }
        public Font Font { get; set; }
        public GridLines GridMajor { get; } = new GridLines();
        public ValueLabelsCollection ValueLabels { get; } = new ValueLabelsCollection();
        public AnnotationMethodEnum AnnoMethod { get; set; }
        public int AnnotationRotation { get; set; }
    }
    public class GridLines { public bool Visible { get; set; } }

    public class ValueLabelsCollection
    {
        internal readonly List<KeyValuePair<double, string>> Items = new List<KeyValuePair<double, string>>();
        internal int Count { get { return Items.Count; } }
        public void Clear() { Items.Clear(); }
        public void Add(double value, string text) { Items.Add(new KeyValuePair<double, string>(value, text)); }
    }

    public class ChartGroups
    {
        public ChartGroup Group0 { get; } = new ChartGroup();
        public ChartGroup Group1 { get; } = new ChartGroup();
        public ChartGroup this[int i] { get { return i == 0 ? Group0 : Group1; } }
        internal IEnumerable<ChartGroup> All { get { yield return Group0; yield return Group1; } }
    }

    public class ChartGroup
    {
        public Chart2DTypeEnum ChartType { get; set; } = Chart2DTypeEnum.XYPlot;
        public bool Stacked { get; set; }
        public ChartData ChartData { get; } = new ChartData();
    }

    public class ChartData { public ChartDataSeriesCollection SeriesList { get; } = new ChartDataSeriesCollection(); }

    public class ChartDataSeriesCollection : IEnumerable
    {
        readonly List<ChartDataSeries> list = new List<ChartDataSeries>();
        public int Add(ChartDataSeries s) { list.Add(s); return list.Count - 1; }
        public ChartDataSeries AddNewSeries() { var s = new ChartDataSeries(); list.Add(s); return s; }
        public void Clear() { list.Clear(); }
        public IEnumerator GetEnumerator() { return list.GetEnumerator(); }
    }

    public class ChartDataSeries
    {
        public string Label { get; set; }
        public ChartDataArray X { get; } = new ChartDataArray();
        public ChartDataArray Y { get; } = new ChartDataArray();
        public ChartDataArray Y1 { get; } = new ChartDataArray();
        public ChartDataArray Y2 { get; } = new ChartDataArray();
        public ChartDataArray Y3 { get; } = new ChartDataArray();
        public PointDataArray PointData { get; } = new PointDataArray();
        public ChartLineStyle LineStyle { get; set; } = new ChartLineStyle();
        public ChartSymbolStyle SymbolStyle { get; set; } = new ChartSymbolStyle();

        internal IEnumerable<double> XValues()
        {
            if (PointData.Length > 0) return PointData.Points.Select(p => (double)p.X);
            if (X.Length > 0) return X.Values;
            return Enumerable.Range(0, Y.Length).Select(i => (double)i);
        }
        internal IEnumerable<double> YValues() { return PointData.Length > 0 ? PointData.Points.Select(p => (double)p.Y) : Y.Values; }
    }

    /// <summary>The values of one series coordinate; setting past the end grows it.</summary>
    public class ChartDataArray
    {
        internal double[] Values = new double[0];
        public int Length { get { return Values.Length; } set { Array.Resize(ref Values, Math.Max(0, value)); } }
        public object this[int i]
        {
            get { return Values[i]; }
            set { if (i >= Values.Length) Array.Resize(ref Values, i + 1); Values[i] = value == null || value is DBNull ? 0 : Convert.ToDouble(value, CultureInfo.CurrentCulture); }
        }
        public void CopyDataIn(Array data)
        {
            Values = new double[data.Length];
            for (int i = 0; i < data.Length; i++) { var v = data.GetValue(i); Values[i] = v == null || v is DBNull ? 0 : Convert.ToDouble(v, CultureInfo.CurrentCulture); }
        }
    }

    public class PointDataArray
    {
        internal PointF[] Points = new PointF[0];
        public int Length { get { return Points.Length; } set { Array.Resize(ref Points, Math.Max(0, value)); } }
        public PointF this[int i] { get { return Points[i]; } set { if (i >= Points.Length) Array.Resize(ref Points, i + 1); Points[i] = value; } }
    }

    public class ChartLineStyle
    {
        Color color;
        internal bool ColorSet;
        public Color Color { get { return color; } set { color = value; ColorSet = true; } }
        public LinePatternEnum Pattern { get; set; }
        public int Thickness { get; set; } = 1;
    }

    public class ChartSymbolStyle
    {
        Color color;
        internal bool ColorSet;
        public Color Color { get { return color; } set { color = value; ColorSet = true; } }
        public SymbolShapeEnum Shape { get; set; } = SymbolShapeEnum.None;
        public int Size { get; set; } = 5;
    }

    public class ChartLabels { public LabelsCollection LabelsCollection { get; } = new LabelsCollection(); }

    public class LabelsCollection
    {
        internal readonly List<Label> Items = new List<Label>();
        public Label AddNewLabel() { var l = new Label(); Items.Add(l); return l; }
    }

    public class Label
    {
        public AttachMethodEnum AttachMethod { get; set; }
        public AttachMethodData AttachMethodData { get; } = new AttachMethodData();
        public string Text { get; set; }
        public LabelCompassEnum Compass { get; set; }
        public bool Connected { get; set; }
        public int Offset { get; set; }
        public bool Visible { get; set; }
    }

    public class AttachMethodData
    {
        public int GroupIndex { get; set; }
        public int PointIndex { get; set; }
        public int SeriesIndex { get; set; }
    }
}
