// Stand-in for Infragistics.Win.UltraWinChart.UltraChart and the Infragistics.UltraChart.* appearance types:
// a control that draws its DataSource table as a plain column, bar, line, pie or doughnut chart.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.Drawing.Printing;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using Infragistics.UltraChart.Resources.Appearance;
using Infragistics.UltraChart.Shared.Events;
using Infragistics.UltraChart.Shared.Styles;

namespace Infragistics.UltraChart.Shared.Styles
{
    public enum ChartType { ColumnChart, BarChart, AreaChart, LineChart, PieChart, DoughnutChart, StackColumnChart, StackBarChart, Stacked100ColumnChart, Stacked100BarChart, ColumnChart3D, BarChart3D, PieChart3D, DoughnutChart3D, StackAreaChart, ScatterChart }
    public enum TextOrientation { Horizontal, VerticalLeftFacing, VerticalRightFacing, Custom }
    public enum AxisTickStyle { Smart, DataInterval, Percentage }
    public enum AxisRangeType { Automatic, Custom }
    public enum AxisItemLabelFormat { None, ItemLabel, DataValue, Custom }
    public enum AxisSeriesLabelFormat { None, SeriesLabel, Custom }
    public enum TooltipStyle { None, DataValue, Custom }
    public enum ColorModels { CustomLinear, CustomRandom, CustomSkin, LinearRange, PureRandom }
    public enum ColorScaling { None, Increasing, Decreasing, Oscillating, Random }
    public enum GradientStyle { None, Horizontal, Vertical, GlossBottom, GlossTop, HorizontalBump }
    public enum GradientColoringStyle { Darken, Lighten }
    public enum PieLabelFormat { None, ItemLabel, DataValue, Custom }
    public enum NullHandling { Zero, DontPlot, InterpolateSimple }
    public enum SymbolIcon { None, Circle, Square, Diamond, Triangle, Random }
    public enum SymbolIconSize { Auto, Small, Medium, Large }
}

namespace Infragistics.UltraChart.Resources.Appearance
{
    /// <summary>A fill colour for chart elements.</summary>
    public class PaintElement
    {
        public PaintElement() { }
        public PaintElement(Color fill) { Fill = fill; }
        public PaintElement(Color fill, Color fillStopColor, GradientStyle fillGradientStyle) { Fill = fill; FillStopColor = fillStopColor; FillGradientStyle = fillGradientStyle; }
        public Color Fill { get; set; }
        internal Color FillStopColor { get; set; }
        internal GradientStyle FillGradientStyle { get; set; }
        internal Infragistics.UltraChart.Resources.IChartComponent Component;
        public void SetComponent(Infragistics.UltraChart.Resources.IChartComponent component) => Component = component;
        public PaintElement Clone() => new PaintElement(Fill, FillStopColor, FillGradientStyle) { Component = Component };
        public bool Match(PaintElement other) => other != null && other.Fill == Fill && other.FillStopColor == FillStopColor && other.FillGradientStyle == FillGradientStyle;
    }

    /// <summary>Colours one element: Row/Column -2 mean every row/column.</summary>
    public class Override
    {
        public int Row { get; set; } = -2;
        public int Column { get; set; } = -2;
        public PaintElement PE { get; set; } = new PaintElement();
    }

    public class OverrideCollection : IEnumerable
    {
        private readonly List<Override> _list = new List<Override>();
        public int Count => _list.Count;
        public Override this[int index] => _list[index];
        public int Add(Override o) { _list.Add(o); return _list.Count - 1; }
        public OverrideCollection Overrides => this;
        public void Clear() => _list.Clear();
        public IEnumerator GetEnumerator() => _list.GetEnumerator();
    }

    public class TitleAppearance
    {
        public string Text { get; set; } = "";
        public Font Font { get; set; } = new Font("Microsoft Sans Serif", 8f);
        public StringAlignment HorizontalAlign { get; set; } = StringAlignment.Near;
        public bool Visible { get; set; }
        public int Extent { get; set; } = 26;
        public Color FontColor { get; set; } = Color.Black;
        internal Infragistics.UltraChart.Resources.IChartComponent Component;
        public void SetComponent(Infragistics.UltraChart.Resources.IChartComponent component) => Component = component;
    }

    public class SeriesLabelsAppearance
    {
        public Font Font { get; set; } = new Font("Microsoft Sans Serif", 7f);
        public AxisSeriesLabelFormat Format { get; set; } = AxisSeriesLabelFormat.SeriesLabel;
        public TextOrientation Orientation { get; set; }
        public int OrientationAngle { get; set; }
        public bool Visible { get; set; } = true;
    }

    public class AxisLabelAppearance
    {
        public Font Font { get; set; } = new Font("Microsoft Sans Serif", 7f);
        public AxisItemLabelFormat ItemFormat { get; set; } = AxisItemLabelFormat.ItemLabel;
        public string ItemFormatString { get; set; } = "<ITEM_LABEL>";
        public TextOrientation Orientation { get; set; }
        public int OrientationAngle { get; set; }
        public StringAlignment VerticalAlign { get; set; } = StringAlignment.Center;
        public StringAlignment HorizontalAlign { get; set; } = StringAlignment.Near;
        public SeriesLabelsAppearance SeriesLabels { get; } = new SeriesLabelsAppearance();
        public bool Visible { get; set; } = true;
    }

    public class AxisItem
    {
        public int Extent { get; set; } = 60;
        public AxisLabelAppearance Labels { get; } = new AxisLabelAppearance();
        public AxisRangeType RangeType { get; set; }
        public double RangeMin { get; set; }
        public double RangeMax { get; set; }
        public AxisTickStyle TickmarkStyle { get; set; }
        public double TickmarkInterval { get; set; }
        public bool Visible { get; set; } = true;
    }

    public class AxisAppearance
    {
        public AxisItem X { get; } = new AxisItem();
        public AxisItem Y { get; } = new AxisItem();
    }

    public class TooltipsAppearance
    {
        public Font Font { get; set; }
        public TooltipStyle Format { get; set; } = TooltipStyle.DataValue;
        public string FormatString { get; set; }
    }

    public class LegendAppearance
    {
        public bool Visible { get; set; }
        public Font Font { get; set; } = new Font("Microsoft Sans Serif", 7f);
        public int SpanPercentage { get; set; } = 25;
        public int BorderThickness { get; set; } = 1;
    }

    public class ColorAppearance
    {
        public Color[] CustomPalette { get; set; }
        public ColorModels ModelStyle { get; set; }
        public ColorScaling Scaling { get; set; }
    }

    public class GradientEffect
    {
        public GradientColoringStyle Coloring { get; set; }
        public GradientStyle Style { get; set; }
    }

    public class EffectsCollection : IEnumerable
    {
        private readonly List<object> _list = new List<object>();
        public int Add(object effect) { _list.Add(effect); return _list.Count - 1; }
        public void Clear() => _list.Clear();
        public int Count => _list.Count;
        public IEnumerator GetEnumerator() => _list.GetEnumerator();
    }

    public class BorderAppearance
    {
        public Color Color { get; set; } = Color.Gray;
        public int Thickness { get; set; } = 1;
    }

    /// <summary>A text drawn on one data point (Row, Column) of a bar or column chart.</summary>
    public class ChartTextAppearance
    {
        public int Row { get; set; }
        public int Column { get; set; }
        public string ItemFormatString { get; set; }
        public bool Visible { get; set; }
        public Font ChartTextFont { get; set; }
        public Color FontColor { get; set; } = Color.Black;
        public StringAlignment HorizontalAlign { get; set; } = StringAlignment.Center;
        public StringAlignment VerticalAlign { get; set; } = StringAlignment.Center;
    }

    public class ChartTextCollection : IEnumerable
    {
        private readonly List<ChartTextAppearance> _list = new List<ChartTextAppearance>();
        public int Add(ChartTextAppearance t) { _list.Add(t); return _list.Count - 1; }
        public void Clear() => _list.Clear();
        public int Count => _list.Count;
        public IEnumerator GetEnumerator() => _list.GetEnumerator();
    }

    public class BarChartAppearance
    {
        public int BarSpacing { get; set; }
        public ChartTextCollection ChartText { get; } = new ChartTextCollection();
    }
    public class BarChart3DAppearance : BarChartAppearance { }

    public class ColumnChartAppearance
    {
        public int ColumnSpacing { get; set; }
        public ChartTextCollection ChartText { get; } = new ChartTextCollection();
    }
    public class ColumnChart3DAppearance : ColumnChartAppearance { }

    public class PieLabelAppearance
    {
        public Font Font { get; set; } = new Font("Microsoft Sans Serif", 7f);
        public PieLabelFormat Format { get; set; } = PieLabelFormat.ItemLabel;
        public string FormatString { get; set; } = "<ITEM_LABEL>";
        public bool Visible { get; set; } = true;
    }

    public class PieChartAppearance
    {
        public PieLabelAppearance Labels { get; } = new PieLabelAppearance();
        public double OthersCategoryPercent { get; set; } = 3;
    }
    public class PieChart3DAppearance : PieChartAppearance { }
    public class DoughnutAppearance : PieChartAppearance { public int InnerRadius { get; set; } = 40; }
    public class DoughnutChart3DAppearance : DoughnutAppearance { }

    public class IconAppearance
    {
        public SymbolIcon Icon { get; set; }
        public SymbolIconSize IconSize { get; set; }
    }

    public class LineAppearance
    {
        public string Key { get; set; }
        public int Thickness { get; set; } = 2;
        public IconAppearance IconAppearance { get; } = new IconAppearance();
    }

    public class LineAppearancesCollection : IEnumerable
    {
        private readonly List<LineAppearance> _list = new List<LineAppearance>();
        public int Count => _list.Count;
        public LineAppearance this[int index] => _list[index];
        public int Add(LineAppearance a) { _list.Add(a); return _list.Count - 1; }
        public void Clear() => _list.Clear();
        public LineAppearance FromKey(string key) => _list.FirstOrDefault(a => a.Key == key);
        public IEnumerator GetEnumerator() => _list.GetEnumerator();
    }

    public class LineChartAppearance
    {
        public bool HighLightLines { get; set; }
        public NullHandling NullHandling { get; set; }
        public LineAppearancesCollection LineAppearances { get; } = new LineAppearancesCollection();
    }

    public class Transform3DAppearance
    {
        public float XRotation { get; set; }
        public float Scale { get; set; } = 100;
    }

    /// <summary>Which columns of the data source the chart plots.</summary>
    public class ChartDataAppearance
    {
        internal readonly HashSet<string> Excluded = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
        internal Func<DataTable> Table = () => null;
        public bool SwapRowsAndColumns { get; set; }
        public void IncludeColumn(DataColumn column, bool include) => IncludeColumn(column.ColumnName, include);
        public void IncludeColumn(string name, bool include) { if (include) Excluded.Remove(name); else Excluded.Add(name); }
        public void IncludeColumn(int index, bool include) { var t = Table(); if (t != null && index < t.Columns.Count) IncludeColumn(t.Columns[index].ColumnName, include); }
        public bool IsColumnExcluded(int index) { var t = Table(); return t != null && index < t.Columns.Count && Excluded.Contains(t.Columns[index].ColumnName); }
    }
}

namespace Infragistics.UltraChart.Shared.Events
{
    /// <summary>Raised after the chart is drawn, to let the caller draw more on it (e.g. threshold lines).</summary>
    public class FillSceneGraphEventArgs : EventArgs
    {
        internal FillSceneGraphEventArgs(Graphics g, RectangleF plot, double min, double max, int items) { Graphics = g; PlotArea = plot; _min = min; _max = max; _items = items; }
        private readonly double _min, _max;
        private readonly int _items;
        public Graphics Graphics { get; }
        public RectangleF PlotArea { get; }
        /// <summary>Pixel row of a value on the value axis.</summary>
        public float MapY(double value) => _max == _min ? PlotArea.Bottom : (float)(PlotArea.Bottom - (value - _min) / (_max - _min) * PlotArea.Height);
    }

    public delegate void FillSceneGraphEventHandler(object sender, FillSceneGraphEventArgs e);
}

namespace Infragistics.Win.UltraWinChart
{
    public class UltraChart : Control, ISupportInitialize, Infragistics.UltraChart.Resources.IChartComponent
    {
        private static readonly Color[] DefaultPalette = { Color.SteelBlue, Color.IndianRed, Color.OliveDrab, Color.Goldenrod, Color.MediumPurple, Color.Teal, Color.Chocolate, Color.SlateGray };
        private object _dataSource;
        private DataTable _table;

        public UltraChart()
        {
            SetStyle(ControlStyles.ResizeRedraw | ControlStyles.OptimizedDoubleBuffer | ControlStyles.AllPaintingInWmPaint | ControlStyles.UserPaint, true);
            Data.Table = () => _table;
            Size = new Size(400, 300);
            BackColor = Color.White;
        }

        public ChartType ChartType { get; set; }
        public AxisAppearance Axis { get; } = new AxisAppearance();
        public TitleAppearance TitleTop { get; } = new TitleAppearance { Visible = true };
        public TitleAppearance TitleBottom { get; } = new TitleAppearance();
        public TitleAppearance TitleLeft { get; } = new TitleAppearance();
        /// <summary>
        /// No tooltip is ever shown from these settings, because this stub handles no mouse input,
        /// whereas the Infragistics chart shows a tooltip for the data point under the pointer.
        /// </summary>
        public TooltipsAppearance Tooltips { get; } = new TooltipsAppearance();
        public LegendAppearance Legend { get; } = new LegendAppearance();
        public ColorAppearance ColorModel { get; } = new ColorAppearance();
        /// <summary>
        /// Effects added here are stored but never read when drawing, whereas the Infragistics
        /// chart applies gradient and other effects to its elements.
        /// </summary>
        public EffectsCollection Effects { get; } = new EffectsCollection();
        public OverrideCollection Override { get; } = new OverrideCollection();
        public ChartDataAppearance Data { get; } = new ChartDataAppearance();
        public BarChartAppearance BarChart { get; } = new BarChart3DAppearance();
        public ColumnChartAppearance ColumnChart { get; } = new ColumnChart3DAppearance();
        public PieChartAppearance PieChart { get; } = new PieChartAppearance();
        public PieChartAppearance PieChart3D { get; } = new PieChart3DAppearance();
        public DoughnutAppearance DoughnutChart { get; } = new DoughnutAppearance();
        public DoughnutAppearance DoughnutChart3D { get; } = new DoughnutChart3DAppearance();
        public LineChartAppearance LineChart { get; } = new LineChartAppearance();
        /// <summary>
        /// These 3D settings are kept but never read, and every 3D chart type is drawn flat like
        /// its 2D counterpart, unlike the Infragistics chart, which renders those types in three
        /// dimensions.
        /// </summary>
        public Transform3DAppearance Transform3D { get; private set; } = new Transform3DAppearance();
        public BorderAppearance Border { get; } = new BorderAppearance();
        public string EmptyChartText { get; set; } = "";
        public BorderStyle BorderStyle { get; set; }
        public event FillSceneGraphEventHandler FillSceneGraph;

        public object DataSource { get => _dataSource; set { _dataSource = value; DataBind(); } }

        /// <summary>Reads the data source into the table the chart draws.</summary>
        public void DataBind()
        {
            // Only a DataTable, a DataView or the first table of a DataSet is read, so any other
            // source, such as an array or an IList that the Infragistics chart can bind, leaves
            // the chart showing EmptyChartText.
            _table = _dataSource as DataTable ?? (_dataSource as DataView)?.ToTable() ?? (_dataSource as DataSet)?.Tables.Cast<DataTable>().FirstOrDefault();
            Invalidate();
        }

        public void InvalidateLayers() => Invalidate();
        public void ResetTransform3D() => Transform3D = new Transform3DAppearance();
        public void BeginInit() { }
        public void EndInit() { }

        public void SaveTo(Stream stream, ImageFormat format) { using (var bmp = Render()) bmp.Save(stream, format); if (stream.CanSeek) stream.Position = 0; }
        public void SaveTo(string fileName, ImageFormat format) { using (var bmp = Render()) bmp.Save(fileName, format); }

        /// <summary>Prints the chart on one page, scaled to fit.</summary>
        public void PrintChart()
        {
            using (var doc = new PrintDocument())
            using (var bmp = Render())
            {
                doc.PrintPage += (s, e) =>
                {
                    var m = e.MarginBounds;
                    float scale = Math.Min((float)m.Width / bmp.Width, (float)m.Height / bmp.Height);
                    e.Graphics.DrawImage(bmp, m.Left, m.Top, bmp.Width * scale, bmp.Height * scale);
                };
                using (var dlg = new PrintDialog { Document = doc })
                    if (dlg.ShowDialog(FindForm()) == DialogResult.OK) doc.Print();
            }
        }

        private Bitmap Render()
        {
            var bmp = new Bitmap(Math.Max(1, Width), Math.Max(1, Height));
            using (var g = Graphics.FromImage(bmp)) { g.Clear(BackColor); Draw(g, new Rectangle(0, 0, bmp.Width, bmp.Height)); }
            return bmp;
        }

        protected override void OnPaint(PaintEventArgs e) { base.OnPaint(e); Draw(e.Graphics, ClientRectangle); }

        #region Drawing

        private class Series { public string Name; public double?[] Values; }

        /// <summary>Item labels (one per data row) and series (one per plotted numeric column), or swapped.</summary>
        private void GetData(out string[] items, out List<Series> series, out int[] seriesColumns)
        {
            items = new string[0]; series = new List<Series>(); seriesColumns = new int[0];
            var t = _table;
            if (t == null) return;
            var cols = t.Columns.Cast<DataColumn>().Where(c => !Data.Excluded.Contains(c.ColumnName)).ToList();
            var labelCol = cols.FirstOrDefault(c => !IsNumeric(c.DataType)) ?? t.Columns.Cast<DataColumn>().FirstOrDefault(c => !IsNumeric(c.DataType));
            var valueCols = cols.Where(c => c != labelCol && IsNumeric(c.DataType)).ToList();
            var rows = t.Rows.Cast<DataRow>().Where(r => r.RowState != DataRowState.Deleted).ToList();
            items = rows.Select((r, i) => labelCol != null ? Convert.ToString(r[labelCol]) : (i + 1).ToString()).ToArray();
            foreach (var c in valueCols)
                series.Add(new Series { Name = c.ColumnName, Values = rows.Select(r => r[c] is DBNull ? (double?)null : Convert.ToDouble(r[c])).ToArray() });
            seriesColumns = valueCols.Select(c => c.Ordinal).ToArray();
            if (Data.SwapRowsAndColumns)
            {
                var cur = series;
                var swapped = items.Select((name, i) => new Series { Name = name, Values = cur.Select(s => s.Values[i]).ToArray() }).ToList();
                items = series.Select(s => s.Name).ToArray();
                series = swapped;
            }
        }

        private static bool IsNumeric(Type t) => t == typeof(int) || t == typeof(long) || t == typeof(short) || t == typeof(byte) || t == typeof(decimal) || t == typeof(double) || t == typeof(float);

        private Color ColorFor(int seriesIndex, int item, int count)
        {
            foreach (Override o in Override)
                if ((o.Row == -2 || o.Row == item) && (o.Column == -2 || o.Column == seriesIndex) && o.PE != null && !o.PE.Fill.IsEmpty)
                    return o.PE.Fill;
            // The custom palette is used whenever it holds any colours, whatever ModelStyle and
            // Scaling say, and a fixed palette is used otherwise, whereas the Infragistics chart
            // chooses colours by its color model.
            var pal = ColorModel.CustomPalette != null && ColorModel.CustomPalette.Length > 0 ? ColorModel.CustomPalette : DefaultPalette;
            return pal[((seriesIndex < 0 ? item : seriesIndex) % pal.Length + pal.Length) % pal.Length];
        }

        internal static string FormatLabel(string format, string item, string series, double? value, double? percent)
        {
            if (string.IsNullOrEmpty(format)) return item;
            return Regex.Replace(format, @"<(ITEM_LABEL|SERIES_LABEL|DATA_VALUE|PERCENT_VALUE)(?::([^>]*))?>", m =>
            {
                string f = m.Groups[2].Success ? m.Groups[2].Value : null;
                switch (m.Groups[1].Value)
                {
                    case "ITEM_LABEL": return item;
                    case "SERIES_LABEL": return series;
                    case "DATA_VALUE": return value.HasValue ? value.Value.ToString(f ?? "0.##", CultureInfo.CurrentCulture) : "";
                    default: return percent.HasValue ? percent.Value.ToString(f ?? "0.##", CultureInfo.CurrentCulture) : "";
                }
            });
        }

        private void DrawTitle(Graphics g, TitleAppearance t, Rectangle r, bool vertical)
        {
            if (!t.Visible || string.IsNullOrEmpty(t.Text)) return;
            using (var sf = new StringFormat { Alignment = t.HorizontalAlign, LineAlignment = StringAlignment.Center })
            using (var b = new SolidBrush(t.FontColor))
            {
                if (!vertical) { g.DrawString(t.Text, t.Font, b, r, sf); return; }
                var st = g.Save();
                g.TranslateTransform(r.Left, r.Bottom);
                g.RotateTransform(-90);
                g.DrawString(t.Text, t.Font, b, new RectangleF(0, 0, r.Height, r.Width), sf);
                g.Restore(st);
            }
        }

        private static void DrawRotated(Graphics g, string text, Font font, Brush brush, PointF anchor, float angle, bool alignEnd)
        {
            var size = g.MeasureString(text, font);
            var st = g.Save();
            g.TranslateTransform(anchor.X, anchor.Y);
            g.RotateTransform(angle);
            g.DrawString(text, font, brush, alignEnd ? -size.Width : 0, -size.Height / 2);
            g.Restore(st);
        }

        private static float AngleOf(TextOrientation o, int custom) =>
            o == TextOrientation.VerticalLeftFacing ? -90 : o == TextOrientation.VerticalRightFacing ? 90 : o == TextOrientation.Custom ? -custom : 0;

        /// <summary>Draws titles, legend and the plot of the data into the given rectangle.</summary>
        public void Draw(Graphics g, Rectangle bounds)
        {
            g.SmoothingMode = SmoothingMode.AntiAlias;
            if (Border.Color.A > 0 && Border.Thickness > 0 || BorderStyle != BorderStyle.None)
                using (var p = new Pen(Border.Color.A > 0 ? Border.Color : Color.Gray, Math.Max(1, Border.Thickness))) g.DrawRectangle(p, bounds.X, bounds.Y, bounds.Width - 1, bounds.Height - 1);
            var area = Rectangle.Inflate(bounds, -4, -4);
            if (TitleTop.Visible && !string.IsNullOrEmpty(TitleTop.Text)) { DrawTitle(g, TitleTop, new Rectangle(area.X, area.Y, area.Width, TitleTop.Extent), false); area.Y += TitleTop.Extent; area.Height -= TitleTop.Extent; }
            if (TitleBottom.Visible && !string.IsNullOrEmpty(TitleBottom.Text)) { DrawTitle(g, TitleBottom, new Rectangle(area.X, area.Bottom - TitleBottom.Extent, area.Width, TitleBottom.Extent), false); area.Height -= TitleBottom.Extent; }
            if (TitleLeft.Visible && !string.IsNullOrEmpty(TitleLeft.Text)) { DrawTitle(g, TitleLeft, new Rectangle(area.X, area.Y, TitleLeft.Extent, area.Height), true); area.X += TitleLeft.Extent; area.Width -= TitleLeft.Extent; }

            GetData(out var items, out var series, out var seriesCols);
            if (items.Length == 0 || series.Count == 0)
            {
                using (var sf = new StringFormat { Alignment = StringAlignment.Center, LineAlignment = StringAlignment.Center })
                    g.DrawString(EmptyChartText ?? "", Font, Brushes.Gray, area, sf);
                return;
            }
            bool pie = ChartType == ChartType.PieChart || ChartType == ChartType.PieChart3D || ChartType == ChartType.DoughnutChart || ChartType == ChartType.DoughnutChart3D;
            if (Legend.Visible)
            {
                int w = area.Width * Math.Max(5, Math.Min(90, Legend.SpanPercentage)) / 100;
                var lr = new Rectangle(area.Right - w, area.Y, w, area.Height);
                area.Width -= w + 4;
                var names = pie ? items : series.Select(s => s.Name).ToArray();
                float y = lr.Y + 4, lh = Legend.Font.GetHeight(g) + 4;
                for (int i = 0; i < names.Length && y + lh <= lr.Bottom; i++, y += lh)
                {
                    using (var b = new SolidBrush(pie ? ColorFor(-1, i, names.Length) : ColorFor(i, -1, names.Length))) g.FillRectangle(b, lr.X + 4, y + 2, lh - 6, lh - 6);
                    g.DrawString(names[i], Legend.Font, Brushes.Black, lr.X + lh + 2, y);
                }
                if (Legend.BorderThickness > 0) g.DrawRectangle(Pens.Gray, lr.X, lr.Y, lr.Width - 1, lr.Height - 1);
            }
            if (pie) DrawPie(g, area, items, series[0]);
            else DrawAxes(g, area, items, series);
        }

        private void DrawPie(Graphics g, Rectangle area, string[] items, Series s)
        {
            var pa = ChartType == ChartType.PieChart ? PieChart : ChartType == ChartType.PieChart3D ? PieChart3D : ChartType == ChartType.DoughnutChart ? DoughnutChart : (PieChartAppearance)DoughnutChart3D;
            double total = s.Values.Sum(v => Math.Max(0, v ?? 0));
            int d = Math.Max(10, Math.Min(area.Width, area.Height) - 40);
            var r = new Rectangle(area.X + (area.Width - d) / 2, area.Y + (area.Height - d) / 2, d, d);
            float start = -90;
            // Every positive value gets its own slice and OthersCategoryPercent is never read,
            // whereas the Infragistics pie merges slices below that percentage into a single
            // others slice.
            for (int i = 0; i < items.Length; i++)
            {
                double v = Math.Max(0, s.Values[i] ?? 0);
                if (v <= 0 || total <= 0) continue;
                float sweep = (float)(v / total * 360);
                // Slices, bars and columns are filled with one solid colour, so the stop colour
                // and gradient style of a PaintElement are ignored, unlike the Infragistics chart,
                // which draws those gradients.
                using (var b = new SolidBrush(ColorFor(-1, i, items.Length))) g.FillPie(b, r, start, sweep);
                g.DrawPie(Pens.White, r, start, sweep);
                if (pa.Labels.Visible && pa.Labels.Format != PieLabelFormat.None)
                {
                    double mid = (start + sweep / 2) * Math.PI / 180;
                    var text = pa.Labels.Format == PieLabelFormat.DataValue ? v.ToString("0.##") : pa.Labels.Format == PieLabelFormat.ItemLabel ? items[i]
                             : FormatLabel(pa.Labels.FormatString, items[i], s.Name, v, v / total * 100);
                    var size = g.MeasureString(text, pa.Labels.Font);
                    float lx = r.X + d / 2f + (float)Math.Cos(mid) * (d / 2f + 6), ly = r.Y + d / 2f + (float)Math.Sin(mid) * (d / 2f + 6);
                    g.DrawString(text, pa.Labels.Font, Brushes.Black, Math.Cos(mid) < 0 ? lx - size.Width : lx, ly - size.Height / 2);
                }
                start += sweep;
            }
            if (pa is DoughnutAppearance da)
            {
                int inner = d * Math.Max(0, Math.Min(99, da.InnerRadius)) / 100;
                using (var b = new SolidBrush(BackColor)) g.FillEllipse(b, r.X + (d - inner) / 2, r.Y + (d - inner) / 2, inner, inner);
            }
        }

        private void DrawAxes(Graphics g, Rectangle area, string[] items, List<Series> series)
        {
            var type = ChartType;
            bool horizontal = type == ChartType.BarChart || type == ChartType.BarChart3D || type == ChartType.StackBarChart || type == ChartType.Stacked100BarChart;
            bool stacked = type == ChartType.StackBarChart || type == ChartType.StackColumnChart || type == ChartType.Stacked100BarChart || type == ChartType.Stacked100ColumnChart || type == ChartType.StackAreaChart;
            bool percent = type == ChartType.Stacked100BarChart || type == ChartType.Stacked100ColumnChart;
            bool line = type == ChartType.LineChart || type == ChartType.AreaChart || type == ChartType.StackAreaChart || type == ChartType.ScatterChart;
            var valueAxis = horizontal ? Axis.X : Axis.Y;
            var itemAxis = horizontal ? Axis.Y : Axis.X;

            double[] totals = Enumerable.Range(0, items.Length).Select(i => series.Sum(s => Math.Max(0, s.Values[i] ?? 0))).ToArray();
            double min, max;
            if (percent) { min = 0; max = 100; }
            else if (stacked) { min = Math.Min(0, series.SelectMany(s => s.Values).Min(v => v ?? 0)); max = totals.DefaultIfEmpty(0).Max(); }
            else { min = Math.Min(0, series.SelectMany(s => s.Values).Min(v => v ?? 0)); max = series.SelectMany(s => s.Values).Max(v => v ?? 0); }
            if (valueAxis.RangeType == AxisRangeType.Custom && valueAxis.RangeMax > valueAxis.RangeMin) { min = valueAxis.RangeMin; max = valueAxis.RangeMax; }
            if (max <= min) max = min + 1;

            var plot = new Rectangle(area.X + (horizontal ? itemAxis.Extent : valueAxis.Extent) / 2, area.Y + 4,
                                     area.Width - (horizontal ? itemAxis.Extent : valueAxis.Extent) / 2 - 4,
                                     area.Height - (horizontal ? valueAxis.Extent : itemAxis.Extent) / 2 - 4);
            if (plot.Width < 10 || plot.Height < 10) return;
            Func<double, float> mapV = v => horizontal ? (float)(plot.Left + (v - min) / (max - min) * plot.Width) : (float)(plot.Bottom - (v - min) / (max - min) * plot.Height);
            float band = (horizontal ? plot.Height : plot.Width) / (float)items.Length;

            // value axis ticks and grid lines
            double step = valueAxis.TickmarkInterval > 0 && valueAxis.TickmarkStyle == AxisTickStyle.Smart ? valueAxis.TickmarkInterval : NiceStep(max - min);
            if ((max - min) / step > 50) step = NiceStep(max - min);
            var vFont = valueAxis.Labels.Font;
            // AxisItem.Visible and the labels' Visible flag are never read here, so grid lines,
            // axis labels and the plot frame are always drawn, whereas the Infragistics chart
            // hides them when those flags are false.
            for (double v = Math.Ceiling(min / step) * step; v <= max + step / 1000; v += step)
            {
                float p = mapV(v);
                string text = valueAxis.Labels.ItemFormat == AxisItemLabelFormat.None ? "" : FormatLabel(valueAxis.Labels.ItemFormat == AxisItemLabelFormat.Custom ? valueAxis.Labels.ItemFormatString : "<DATA_VALUE>", "", "", v, null);
                var size = g.MeasureString(text, vFont);
                if (horizontal) { g.DrawLine(Pens.Gainsboro, p, plot.Top, p, plot.Bottom); g.DrawString(text, vFont, Brushes.Black, p - size.Width / 2, plot.Bottom + 2); }
                else { g.DrawLine(Pens.Gainsboro, plot.Left, p, plot.Right, p); g.DrawString(text, vFont, Brushes.Black, plot.Left - size.Width - 2, p - size.Height / 2); }
            }
            g.DrawRectangle(Pens.Gray, plot);

            // item labels
            var iLabels = itemAxis.Labels;
            bool useSeriesFont = iLabels.ItemFormat == AxisItemLabelFormat.None;
            var iFont = useSeriesFont ? iLabels.SeriesLabels.Font : iLabels.Font;
            float angle = useSeriesFont ? AngleOf(iLabels.SeriesLabels.Orientation, iLabels.SeriesLabels.OrientationAngle) : AngleOf(iLabels.Orientation, iLabels.OrientationAngle);
            if (!(useSeriesFont && iLabels.SeriesLabels.Format == AxisSeriesLabelFormat.None))
                for (int i = 0; i < items.Length; i++)
                {
                    float c = (horizontal ? plot.Top : plot.Left) + band * (i + 0.5f);
                    if (horizontal) DrawRotated(g, items[i], iFont, Brushes.Black, new PointF(plot.Left - 3, c), angle == 0 ? 0 : angle, true);
                    else if (angle == 0) { var size = g.MeasureString(items[i], iFont); g.DrawString(items[i], iFont, Brushes.Black, c - size.Width / 2, plot.Bottom + 2); }
                    else DrawRotated(g, items[i], iFont, Brushes.Black, new PointF(c, plot.Bottom + 3), angle < 0 ? -angle : angle, false);
                }

            var texts = (horizontal ? BarChart.ChartText : ColumnChart.ChartText).Cast<ChartTextAppearance>().ToList();
            // Area, stacked area and scatter charts are all drawn as plain lines over evenly
            // spaced items, with no filled area and no points placed by an X value, unlike the
            // Infragistics chart; HighLightLines is never read either.
            if (line)
            {
                for (int s = 0; s < series.Count; s++)
                {
                    var la = LineChart.LineAppearances.Count > 0 ? LineChart.LineAppearances[Math.Min(s, LineChart.LineAppearances.Count - 1)] : new LineAppearance();
                    using (var pen = new Pen(ColorFor(s, -1, series.Count), Math.Max(1, la.Thickness)))
                    using (var brush = new SolidBrush(pen.Color))
                    {
                        PointF? last = null;
                        for (int i = 0; i < items.Length; i++)
                        {
                            double? v = series[s].Values[i];
                            if (!v.HasValue && LineChart.NullHandling == NullHandling.DontPlot) { last = null; continue; }
                            // InterpolateSimple is treated like Zero, so a missing value is
                            // plotted at 0 rather than between its neighbours as in the
                            // Infragistics chart.
                            var pt = new PointF(plot.Left + band * (i + 0.5f), mapV(v ?? 0));
                            if (last.HasValue) g.DrawLine(pen, last.Value, pt);
                            if (la.IconAppearance.Icon != SymbolIcon.None)
                            {
                                float r = la.IconAppearance.IconSize == SymbolIconSize.Large ? 5 : la.IconAppearance.IconSize == SymbolIconSize.Small ? 2 : 3.5f;
                                g.FillEllipse(brush, pt.X - r, pt.Y - r, 2 * r, 2 * r);
                            }
                            last = pt;
                        }
                    }
                }
            }
            else
            {
                int spacing = horizontal ? BarChart.BarSpacing : ColumnChart.ColumnSpacing;
                for (int i = 0; i < items.Length; i++)
                {
                    float start = (horizontal ? plot.Top : plot.Left) + band * i + band * 0.1f;
                    float width = band * 0.8f;
                    float each = stacked ? width : width / series.Count;
                    double acc = 0;
                    for (int s = 0; s < series.Count; s++)
                    {
                        double v = series[s].Values[i] ?? 0;
                        if (percent) v = totals[i] > 0 ? Math.Max(0, v) / totals[i] * 100 : 0;
                        double from = stacked ? acc : 0, to = stacked ? acc + v : v;
                        acc += stacked ? v : 0;
                        float a = mapV(Math.Max(min, Math.Min(max, from))), b = mapV(Math.Max(min, Math.Min(max, to)));
                        float off = stacked ? start : start + each * s;
                        float thick = Math.Max(1, each - (stacked ? 0 : spacing));
                        var rect = horizontal ? new RectangleF(Math.Min(a, b), off, Math.Abs(b - a), thick) : new RectangleF(off, Math.Min(a, b), thick, Math.Abs(b - a));
                        using (var br = new SolidBrush(ColorFor(s, i, series.Count))) g.FillRectangle(br, rect);
                        foreach (var t in texts.Where(t => t.Visible && t.Row == i && t.Column == s))
                            using (var sf = new StringFormat { Alignment = StringAlignment.Center, LineAlignment = StringAlignment.Center })
                            using (var tb = new SolidBrush(t.FontColor))
                                g.DrawString(FormatLabel(t.ItemFormatString, items[i], series[s].Name, series[s].Values[i], null), t.ChartTextFont ?? Font, tb, rect, sf);
                    }
                }
            }
            // The Infragistics event hands over a scene graph of primitives to add to, whereas
            // this stub passes the Graphics, the plot rectangle and the value range, so handlers
            // draw straight onto the chart.
            FillSceneGraph?.Invoke(this, new FillSceneGraphEventArgs(g, plot, min, max, items.Length));
        }

        private static double NiceStep(double range)
        {
            if (range <= 0) return 1;
            double raw = range / 8, mag = Math.Pow(10, Math.Floor(Math.Log10(raw))), n = raw / mag;
            return (n < 1.5 ? 1 : n < 3 ? 2 : n < 7 ? 5 : 10) * mag;
        }

        #endregion
    }
}
