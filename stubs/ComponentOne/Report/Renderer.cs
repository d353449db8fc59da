// Stand-in for ComponentOne C1Report (C1.C1Report): lays a report's sections out onto pages (report header,
// page header, group headers/footers, detail per record, report footer, page footer) and draws the pages.
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Linq;

namespace C1.C1Report
{
    /// <summary>One thing placed on a page; positions in twips from the page's top-left corner.</summary>
    internal class PageItem
    {
        public RectangleF Rect;
        public string Text;
        public Font Font;
        public Color Fore = Color.Black, Back = Color.Transparent;
        public FieldAlignEnum Align;
        public bool Wrap, Border;
        public Image Image;
        public int Band;
    }

    internal class ReportPage
    {
        public readonly List<PageItem> Items = new List<PageItem>();

        /// <summary>
        /// Draws the page. Positions are twips; they are drawn as points (twips / 20) scaled to the
        /// surface's units by unitsPerPoint (96/72 for a 96 dpi bitmap, 100/72 for a printer page).
        /// </summary>
        public void Draw(Graphics g, float unitsPerPoint)
        {
            var state = g.Save();
            g.ScaleTransform(unitsPerPoint, unitsPerPoint);
            g.SmoothingMode = SmoothingMode.AntiAlias;
            foreach (var it in Items)
            {
                var r = new RectangleF(it.Rect.X / 20f, it.Rect.Y / 20f, it.Rect.Width / 20f, it.Rect.Height / 20f);
                if (it.Back.A > 0) using (var b = new SolidBrush(it.Back)) g.FillRectangle(b, r);
                if (it.Image != null)
                {
                    float f = Math.Min(r.Width / it.Image.Width, r.Height / it.Image.Height);
                    g.DrawImage(it.Image, r.X, r.Y, it.Image.Width * f, it.Image.Height * f);
                }
                if (!string.IsNullOrEmpty(it.Text))
                    using (var sf = Format(it.Align, it.Wrap))
                    using (var b = new SolidBrush(it.Fore))
                        g.DrawString(it.Text, WorldFont(it.Font), b, r, sf);
                if (it.Border) using (var p = new Pen(Color.Black, 0.5f)) g.DrawRectangle(p, r.X, r.Y, r.Width, r.Height);
            }
            g.Restore(state);
        }

        static readonly Dictionary<Font, Font> worldFonts = new Dictionary<Font, Font>();
        /// <summary>The font sized in world units (its points), so the page's scale sizes it.</summary>
        internal static Font WorldFont(Font f)
        {
            lock (worldFonts)
            {
                Font w;
                if (!worldFonts.TryGetValue(f, out w)) worldFonts[f] = w = new Font(f.FontFamily, f.SizeInPoints, f.Style, GraphicsUnit.World);
                return w;
            }
        }

        internal static StringFormat Format(FieldAlignEnum a, bool wrap)
        {
            var sf = new StringFormat();
            string s = a.ToString();
            sf.Alignment = s.StartsWith("Right") ? StringAlignment.Far : s.StartsWith("Center") ? StringAlignment.Center : StringAlignment.Near;
            sf.LineAlignment = s.EndsWith("Bottom") ? StringAlignment.Far : s.EndsWith("Middle") ? StringAlignment.Center : StringAlignment.Near;
            if (!wrap) { sf.FormatFlags |= StringFormatFlags.NoWrap; sf.Trimming = StringTrimming.EllipsisCharacter; }
            return sf;
        }
    }

    internal class Renderer
    {
        readonly C1Report report; readonly bool flow; readonly DataRow masterRow; readonly Field masterField;
        readonly List<ReportPage> pages = new List<ReportPage>();
        ReportPage page; double y; int totalPages, band;
        List<DataRow> allRows; DataRow lastRow;
        static readonly Graphics measure = CreateMeasure();

        static Graphics CreateMeasure() { var g = Graphics.FromImage(new Bitmap(1, 1)); g.ScaleTransform(96f / 72f, 96f / 72f); return g; }

        public Renderer(C1Report r) { report = r; }
        Renderer(C1Report r, Field master, DataRow masterRow) { report = r; flow = true; masterField = master; this.masterRow = masterRow; }

        IEnumerable<Section> Of(SectionTypeEnum t) { return report.sections.Where(s => s.Type == t && s.Visible); }
        double Bottom { get { return report.Layout.PageHeight - report.Layout.MarginBottom - Of(SectionTypeEnum.PageFooter).Sum(s => s.Height); } }

        public List<ReportPage> Run(int pagesForNumbering)
        {
            totalPages = pagesForNumbering;
            allRows = report.GetRows();
            page = new ReportPage(); pages.Add(page); pageNo = 1; y = report.Layout.MarginTop;
            foreach (var s in Of(SectionTypeEnum.ReportHeader)) Place(Build(s, allRows.FirstOrDefault(), allRows), s);
            foreach (var s in Of(SectionTypeEnum.PageHeader)) Place(Build(s, allRows.FirstOrDefault(), allRows), s);
            contentStart = y;
            Body();
            FinishPage();
            return pages;
        }

        /// <summary>Lays out a subreport (no paging) and returns its items and height, relative to (0,0).</summary>
        internal static List<PageItem> Flow(C1Report sub, Field master, DataRow masterRow, int page, int pages, out double height)
        {
            var r = new Renderer(sub, master, masterRow) { totalPages = pages };
            r.page = new ReportPage(); r.y = 0; r.pageNo = page;
            var rows = sub.GetRows();
            if (!string.IsNullOrEmpty(master.LinkMaster) && !string.IsNullOrEmpty(master.LinkChild) && masterRow != null && masterRow.Table.Columns.Contains(master.LinkMaster))
            {
                var key = masterRow[master.LinkMaster];
                rows = rows.Where(x => x.Table.Columns.Contains(master.LinkChild) && Equals(Convert.ToString(x[master.LinkChild]), Convert.ToString(key))).ToList();
            }
            r.allRows = rows;
            if (rows.Count > 0) r.Body(); // a subreport with no records prints nothing
            height = r.y;
            return r.page.Items;
        }

        int pageNo; double contentStart;

        void Body()
        {
            if (flow)
            {
                foreach (var s in Of(SectionTypeEnum.ReportHeader)) Emit(s, allRows.FirstOrDefault(), allRows);
                foreach (var s in Of(SectionTypeEnum.PageHeader)) Emit(s, allRows.FirstOrDefault(), allRows);
            }
            var groupCols = report.sections.Where(s => (s.Type == SectionTypeEnum.GroupHeader || s.Type == SectionTypeEnum.GroupFooter) && !string.IsNullOrEmpty(s.GroupBy))
                .Select(s => s.GroupBy).Distinct(StringComparer.OrdinalIgnoreCase).ToList();
            Groups(0, groupCols, allRows);
            foreach (var s in Of(SectionTypeEnum.ReportFooter)) Emit(s, lastRow ?? allRows.LastOrDefault(), allRows);
        }

        void Groups(int level, List<string> cols, List<DataRow> rows)
        {
            if (level >= cols.Count)
            {
                foreach (var r in rows) { lastRow = r; foreach (var s in Of(SectionTypeEnum.Detail)) Emit(s, r, new[] { r }); }
                return;
            }
            // GroupBy is read only as a column name, and rows are not sorted. Each run of equal
            // neighbouring values forms one group, so keys A, B, A give three groups, and a
            // missing column puts every row in one group. ComponentOne evaluates the group's
            // expression and can sort the records by it through the group's Sort setting.
            string col = cols[level];
            var runs = new List<List<DataRow>>(); string last = null;
            foreach (var r in rows)
            {
                string k = r.Table.Columns.Contains(col) ? Convert.ToString(r[col]) : "";
                if (runs.Count == 0 || k != last) runs.Add(new List<DataRow>());
                runs[runs.Count - 1].Add(r); last = k;
            }
            foreach (var run in runs)
            {
                foreach (var s in Of(SectionTypeEnum.GroupHeader).Where(s => string.Equals(s.GroupBy, col, StringComparison.OrdinalIgnoreCase))) Emit(s, run[0], run);
                Groups(level + 1, cols, run);
                foreach (var s in Of(SectionTypeEnum.GroupFooter).Where(s => string.Equals(s.GroupBy, col, StringComparison.OrdinalIgnoreCase))) Emit(s, run[run.Count - 1], run);
            }
        }

        void NewPage(DataRow row)
        {
            page = new ReportPage(); pages.Add(page); pageNo = pages.Count;
            y = report.Layout.MarginTop;
            foreach (var s in Of(SectionTypeEnum.PageHeader)) Place(Build(s, row, allRows), s);
            contentStart = y;
        }

        void FinishPage()
        {
            double fy = report.Layout.PageHeight - report.Layout.MarginBottom - Of(SectionTypeEnum.PageFooter).Sum(s => s.Height);
            foreach (var s in Of(SectionTypeEnum.PageFooter)) { y = fy; var b = Build(s, lastRow ?? allRows.FirstOrDefault(), allRows); Place(b, s); fy += s.Height; }
        }

        class Built { public List<PageItem> Items = new List<PageItem>(); public double Height; }

        void Emit(Section s, DataRow row, IList<DataRow> scope)
        {
            var b = Build(s, row, scope);
            if (!flow && y + b.Height > Bottom && y > contentStart)
            {
                FinishPage(); NewPage(row);
                b = Build(s, row, scope);
            }
            Place(b, s);
        }

        void Place(Built b, Section s)
        {
            double left = flow ? 0 : report.Layout.MarginLeft;
            if (s.BackColor.A > 0) page.Items.Add(new PageItem { Rect = new RectangleF((float)left, (float)y, (float)(report.Layout.PageWidth - left - (flow ? 0 : report.Layout.MarginRight)), (float)b.Height), Back = s.BackColor, Band = band });
            foreach (var it in b.Items) { it.Rect.Offset((float)left, (float)y); it.Band = band; page.Items.Add(it); }
            band++;
            y += b.Height;
        }

        Built Build(Section s, DataRow row, IList<DataRow> scope)
        {
            var ctx = new EvalContext { Row = row, ScopeRows = scope, Page = pageNo, Pages = totalPages, Report = report };
            var b = new Built { Height = s.Height };
            var grown = new List<KeyValuePair<double, double>>(); // a field's bottom in the layout, and how far it and the fields above it grew
            foreach (var f in s.fields.Where(x => x.Visible).OrderBy(x => x.Top))
            {
                double h = f.Height, top = f.Top + grown.Where(g => g.Key <= f.Top).Select(g => g.Value).DefaultIfEmpty(0).Max();
                if (f.Subreport != null)
                {
                    double sh; var items = Flow(f.Subreport, f, row, pageNo, totalPages, out sh);
                    foreach (var it in items) { it.Rect.Offset((float)f.Left, (float)top); b.Items.Add(it); }
                    h = f.CanGrow ? Math.Max(f.Height, sh) : f.Height;
                }
                else if (f is CustomFields.Chart)
                {
                    var img = ChartImage((CustomFields.Chart)f, scope);
                    if (img != null) b.Items.Add(new PageItem { Rect = new RectangleF((float)f.Left, (float)top, (float)f.Width, (float)f.Height), Image = img, Border = f.Border });
                }
                else
                {
                    var img = f.PictureImage();
                    string text = img != null && !f.Calculated ? "" : f.Display(ctx);
                    if (f.CanGrow && text.Length > 0)
                    {
                        SizeF size; lock (measure) size = measure.MeasureString(text, ReportPage.WorldFont(f.Font), (int)Math.Max(1, f.Width / 20));
                        h = Math.Max(f.Height, size.Height * 20 + 20);
                    }
                    b.Items.Add(new PageItem { Rect = new RectangleF((float)f.Left, (float)top, (float)f.Width, (float)h), Text = text, Font = f.Font, Fore = f.ForeColor, Back = f.BackColor, Align = f.Align, Wrap = f.WordWrap, Border = f.Border, Image = img });
                }
                grown.Add(new KeyValuePair<double, double>(f.Top + f.Height, top - f.Top + h - f.Height));
                if (s.CanGrow) b.Height = Math.Max(b.Height, top + h);
            }
            return b;
        }

        /// <summary>Draws the chart field's rows: one bar series per DataY column, labelled by DataX.</summary>
        static Image ChartImage(CustomFields.Chart f, IList<DataRow> rows)
        {
            // Every chart comes out as bars, whatever chart type the field is set to.
            // ComponentOne's Chart field also draws line, area, pie and other chart types.
            var ys = (f.DataY ?? "").Split(';').Select(c => c.Trim().Trim('[', ']')).Where(c => c.Length > 0).ToList();
            var data = (rows ?? new DataRow[0]).ToList();
            int w = Math.Max(10, (int)(f.Width / 15 * 2)), h = Math.Max(10, (int)(f.Height / 15 * 2));
            var bmp = new Bitmap(w, h);
            using (var g = Graphics.FromImage(bmp))
            using (var font = new Font("Arial", 14f, GraphicsUnit.Pixel))
            {
                g.Clear(Color.White); g.SmoothingMode = SmoothingMode.AntiAlias;
                ys = ys.Where(c => data.Count > 0 && data[0].Table.Columns.Contains(c)).ToList();
                if (ys.Count == 0 || data.Count == 0) return bmp;
                Color[] pal = { Color.SteelBlue, Color.IndianRed, Color.SeaGreen, Color.Orange, Color.MediumPurple, Color.Teal, Color.Goldenrod, Color.SlateGray };
                double max = 0;
                foreach (var r in data) foreach (var c in ys) { double d; if (double.TryParse(Convert.ToString(r[c]), out d)) max = Math.Max(max, d); }
                if (max <= 0) max = 1;
                int legendH = 20 * ((ys.Count + 2) / 3), left = 50, bottom = 40 + legendH;
                var plot = new Rectangle(left, 10, w - left - 10, h - bottom - 10);
                g.DrawLine(Pens.Black, plot.Left, plot.Bottom, plot.Right, plot.Bottom); g.DrawLine(Pens.Black, plot.Left, plot.Top, plot.Left, plot.Bottom);
                for (int i = 0; i <= 4; i++)
                {
                    float yy = plot.Bottom - plot.Height * i / 4f;
                    g.DrawLine(Pens.LightGray, plot.Left + 1, yy, plot.Right, yy);
                    g.DrawString((max * i / 4).ToString("0.#"), font, Brushes.Black, 2, yy - 8);
                }
                float slot = plot.Width / (float)data.Count, bw = slot * 0.8f / ys.Count;
                for (int i = 0; i < data.Count; i++)
                {
                    for (int k = 0; k < ys.Count; k++)
                    {
                        double d; double.TryParse(Convert.ToString(data[i][ys[k]]), out d);
                        float bh = (float)(d / max * plot.Height);
                        using (var br = new SolidBrush(pal[k % pal.Length])) g.FillRectangle(br, plot.Left + i * slot + slot * 0.1f + k * bw, plot.Bottom - bh, bw, bh);
                    }
                    string label = !string.IsNullOrEmpty(f.DataX) && data[i].Table.Columns.Contains(f.DataX.Trim('[', ']')) ? Convert.ToString(data[i][f.DataX.Trim('[', ']')]) : (i + 1).ToString();
                    g.DrawString(label, font, Brushes.Black, new RectangleF(plot.Left + i * slot, plot.Bottom + 2, slot, 36), new StringFormat { Alignment = StringAlignment.Center });
                }
                for (int k = 0; k < ys.Count; k++)
                {
                    int lx = left + (k % 3) * ((w - left) / 3), ly = h - legendH + (k / 3) * 20;
                    using (var br = new SolidBrush(pal[k % pal.Length])) g.FillRectangle(br, lx, ly + 3, 12, 12);
                    g.DrawString(ys[k], font, Brushes.Black, lx + 16, ly);
                }
            }
            return bmp;
        }
    }
}
