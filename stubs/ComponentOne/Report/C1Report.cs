// Stand-in for ComponentOne C1Report (C1.C1Report): a plain report renderer. It loads one report from the
// suite's layout XML (see LAYOUT.md beside this file), takes its rows from the DataSource it is handed (or runs
// its RecordSource on its ConnectionString), lays the fields out section by section onto pages, and previews
// (PrintDocument, page images), prints and exports them (PDF through PDFsharp, Excel workbook).
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Data.SqlClient;
using System.Drawing;
using System.Drawing.Printing;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Xml;

namespace C1.C1Report
{
    /// <summary>
    /// This stub's FileFormatEnum holds only PDF and Excel, so RenderToFile and RenderToStream can
    /// write just those two formats, while the ComponentOne enum also lists others such as HTML,
    /// RTF and text.
    /// </summary>
    public enum FileFormatEnum { PDF, Excel }
    public enum FieldAlignEnum { LeftTop, CenterTop, RightTop, LeftMiddle, CenterMiddle, RightMiddle, LeftBottom, CenterBottom, RightBottom }
    /// <summary>
    /// SectionTypeEnum is internal in this stub, so calling code cannot pick a section by its type,
    /// which ComponentOne C1Report allows; here SectionCollection offers only a lookup by name.
    /// </summary>
    internal enum SectionTypeEnum { ReportHeader, PageHeader, GroupHeader, Detail, GroupFooter, PageFooter, ReportFooter }

    public class ReportEventArgs : EventArgs
    {
        public ReportEventArgs(Exception ex) { Exception = ex; }
        public Exception Exception { get; }
        internal bool Handled { get; set; }
    }
    public delegate void ReportEventHandler(object sender, ReportEventArgs e);

    [DesignerCategory("Code")]
    public class C1Report : Component, ISupportInitialize
    {
        internal XmlDocument sourceDoc;
        internal readonly List<Section> sections = new List<Section>();
        List<ReportPage> pages = new List<ReportPage>();
        PrintDocument document;

        public C1Report()
        {
            Fields = new FieldCollection(this); Sections = new SectionCollection(this);
        }

        public string ReportName { get; set; }
        public DataSourceInfo DataSource { get; } = new DataSourceInfo();
        public FieldCollection Fields { get; }
        public SectionCollection Sections { get; }
        public LayoutInfo Layout { get; } = new LayoutInfo();
        public ReportInfoClass ReportInfo { get; } = new ReportInfoClass();
        public event ReportEventHandler ReportError;

        /// <summary>The layout of one report as XML (a &lt;Report&gt; or a &lt;Reports&gt; holding it).</summary>
        public string ReportDefinition
        {
            get { return sourceDoc == null ? "" : sourceDoc.OuterXml; }
            set
            {
                if (string.IsNullOrEmpty(value)) return;
                var doc = new XmlDocument(); doc.LoadXml(value);
                var first = doc.DocumentElement.Name == "Report" ? doc.DocumentElement : doc.DocumentElement.SelectSingleNode("Report") as XmlElement;
                if (first != null) Load(doc, first.GetAttribute("Name"));
            }
        }

        public void BeginInit() { }
        public void EndInit() { }

        // ------------------------------------------------------------------ loading
        public void Load(XmlDocument doc, string reportName)
        {
            var el = FindReport(doc, reportName);
            if (el == null) throw new ArgumentException("Report '" + reportName + "' is not in the layout XML.");
            sourceDoc = doc; sections.Clear(); pages.Clear(); document = null;
            ReportName = el.GetAttribute("Name");
            ReportInfo.Title = el.GetAttribute("Title");
            DataSource.RecordSource = el.GetAttribute("RecordSource");
            DataSource.ConnectionString = el.GetAttribute("ConnectionString");
            Layout.Read(el);
            foreach (XmlElement se in el.SelectNodes("Section"))
            {
                var s = new Section(this, se);
                sections.Add(s);
                foreach (XmlElement fe in se.SelectNodes("Field")) s.fields.Add(Field.Read(this, s, fe));
            }
        }

        internal static XmlElement FindReport(XmlDocument doc, string name)
        {
            if (doc?.DocumentElement == null) return null;
            IEnumerable<XmlElement> all = doc.DocumentElement.Name == "Report" ? new[] { doc.DocumentElement } : doc.DocumentElement.SelectNodes("Report").Cast<XmlElement>();
            return all.FirstOrDefault(e => string.Equals(e.GetAttribute("Name"), name, StringComparison.OrdinalIgnoreCase));
        }

        internal Field FindField(string name)
        {
            foreach (var s in sections) foreach (var f in s.fields) if (string.Equals(f.Name, name, StringComparison.OrdinalIgnoreCase)) return f;
            return null;
        }
        internal IEnumerable<Field> AllFields { get { return sections.SelectMany(s => s.fields); } }

        // ------------------------------------------------------------------ data
        internal List<DataRow> GetRows()
        {
            object src = DataSource.Recordset;
            if (src == null && !string.IsNullOrEmpty(DataSource.RecordSource) && !string.IsNullOrEmpty(DataSource.ConnectionString))
            {
                // ComponentOne C1Report treats ConnectionString as an OLE DB string; this stub
                // drops each part that starts with Provider and opens the rest with SqlClient, so
                // it can query only a source that SqlConnection accepts.
                var cs = string.Join(";", DataSource.ConnectionString.Split(';').Where(p => !p.Trim().StartsWith("Provider", StringComparison.OrdinalIgnoreCase)));
                var table = new DataTable();
                using (var cn = new SqlConnection(cs))
                using (var da = new SqlDataAdapter(DataSource.RecordSource, cn)) da.Fill(table);
                DataSource.Recordset = src = table;
            }
            if (src is DataTable) return ((DataTable)src).Rows.Cast<DataRow>().Where(r => r.RowState != DataRowState.Deleted).ToList();
            if (src is DataView) return ((DataView)src).Cast<DataRowView>().Select(v => v.Row).ToList();
            if (src is DataSet && ((DataSet)src).Tables.Count > 0) return ((DataSet)src).Tables[0].Rows.Cast<DataRow>().ToList();
            return new List<DataRow>();
        }

        // ------------------------------------------------------------------ rendering
        /// <summary>Lays the report out into pages.</summary>
        public void Render()
        {
            try
            {
                var first = new Renderer(this).Run(0);
                pages = new Renderer(this).Run(first.Count);
            }
            catch (Exception ex)
            {
                var e = new ReportEventArgs(ex);
                ReportError?.Invoke(this, e);
                if (!e.Handled) throw;
                pages = new List<ReportPage>();
            }
            document = null; pageImages = null;
        }

        void EnsureRendered() { if (pages.Count == 0) Render(); }

        /// <summary>The number of pages of the last rendering.</summary>
        public int Page { get { return pages.Count; } }
        public int GetPageCount() { EnsureRendered(); return pages.Count; }

        List<Image> pageImages;
        /// <summary>A picture of each page at 96 dpi.</summary>
        public List<Image> PageImages
        {
            get
            {
                EnsureRendered();
                if (pageImages == null)
                {
                    pageImages = new List<Image>();
                    foreach (var p in pages)
                    {
                        var bmp = new Bitmap(Math.Max(1, (int)(Layout.PageWidth / 15f)), Math.Max(1, (int)(Layout.PageHeight / 15f)));
                        bmp.SetResolution(96, 96);
                        using (var g = Graphics.FromImage(bmp)) { g.Clear(Color.White); p.Draw(g, 96f / 72f); }
                        pageImages.Add(bmp);
                    }
                }
                return pageImages;
            }
        }

        /// <summary>A PrintDocument that prints the rendered pages.</summary>
        public PrintDocument Document
        {
            get
            {
                // Mono's print preview leaves its preview controller on the document it showed: printed so, it would only be
                // previewed again (no job to the printer) and the pages the preview shows disposed.
                if (document != null && document.PrintController.IsPreview) document.PrintController = new StandardPrintController();
                if (document != null) return document;
                EnsureRendered();
                var doc = new PrintDocument { DocumentName = string.IsNullOrEmpty(ReportInfo.Title) ? ReportName : ReportInfo.Title };
                var ps = doc.DefaultPageSettings;
                ps.Landscape = Layout.Landscape;
                if (Layout.PaperSize == PaperKind.Custom || Layout.PaperSize == PaperKind.A4 || Layout.PaperSize == PaperKind.Letter)
                {
                    // Mono's print preview lays every page out upright whatever Landscape says: a landscape page is paper of its turned size.
                    ps.Landscape = false;
                    float w = (float)(Layout.PageWidth / 14.4), h = (float)(Layout.PageHeight / 14.4);
                    ps.PaperSize = new PaperSize(Layout.PaperSize.ToString(), (int)Math.Round(w), (int)Math.Round(h)) { RawKind = (int)Layout.PaperSize };
                }
                ps.Margins = new Margins((int)(Layout.MarginLeft / 14.4), (int)(Layout.MarginRight / 14.4), (int)(Layout.MarginTop / 14.4), (int)(Layout.MarginBottom / 14.4));
                int next = 0;
                doc.BeginPrint += (s, e) =>
                {
                    // laid out again so that changes made after Render (such as a logo picture) print
                    var keep = document; Render(); document = keep;
                    next = doc.PrinterSettings.PrintRange == PrintRange.SomePages ? Math.Max(0, doc.PrinterSettings.FromPage - 1) : 0;
                };
                doc.PrintPage += (s, e) =>
                {
                    int last = doc.PrinterSettings.PrintRange == PrintRange.SomePages ? Math.Min(pages.Count, doc.PrinterSettings.ToPage) : pages.Count;
                    if (next < pages.Count)
                    {
                        var g = e.Graphics;
                        g.TranslateTransform(-e.PageSettings.HardMarginX, -e.PageSettings.HardMarginY);
                        // Mono's printer page draws text in points whatever its unit (shapes in hundredths of an inch): printed in points.
                        if (!doc.PrintController.IsPreview) g.PageUnit = GraphicsUnit.Point;
                        pages[next].Draw(g, g.PageUnit == GraphicsUnit.Point ? 1f : 100f / 72f); // preview pages are in hundredths of an inch
                    }
                    next++;
                    e.HasMorePages = next < last;
                };
                document = doc;
                return doc;
            }
        }

        public void RenderToFile(string fileName, FileFormatEnum format)
        {
            using (var fs = new FileStream(fileName, FileMode.Create, FileAccess.ReadWrite)) RenderToStream(fs, format);
        }

        public void RenderToStream(Stream stream, FileFormatEnum format)
        {
            Render();
            if (format == FileFormatEnum.Excel) ExcelExport.Write(this, pages, stream);
            else PdfExport.Write(this, pages, stream);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && pageImages != null) foreach (var i in pageImages) i.Dispose();
            base.Dispose(disposing);
        }
    }

    public class DataSourceInfo
    {
        /// <summary>The rows to print: a DataTable, DataView or DataSet.</summary>
        public object Recordset { get; set; }
        /// <summary>
        /// In this stub RecordSource and ConnectionString are internal and are filled only from the
        /// layout's attributes by Load, while ComponentOne C1Report exposes both as public
        /// properties that code may set before rendering.
        /// </summary>
        internal string RecordSource { get; set; }
        internal string ConnectionString { get; set; }
    }

    public class ReportInfoClass { public string Title { get; set; } }

    /// <summary>Page set-up; all lengths in twips (1/1440 inch).</summary>
    public class LayoutInfo
    {
        public PaperKind PaperSize { get; set; } = PaperKind.A4;
        public double CustomWidth { get; set; } = 11906;
        public double CustomHeight { get; set; } = 16838;
        public double MarginLeft { get; set; } = 1080;
        public double MarginRight { get; set; } = 1080;
        public double MarginTop { get; set; } = 1080;
        public double MarginBottom { get; set; } = 1080;
        /// <summary>
        /// In this stub Landscape is internal and is set only from the layout's Landscape
        /// attribute, while ComponentOne's LayoutInfo lets code change the page orientation through
        /// its public Orientation property.
        /// </summary>
        internal bool Landscape { get; set; }
        internal double Width { get; set; }

        internal double PaperWidth { get { return PaperSize == PaperKind.Custom ? CustomWidth : PaperSize == PaperKind.Letter ? 12240 : 11906; } }
        internal double PaperHeight { get { return PaperSize == PaperKind.Custom ? CustomHeight : PaperSize == PaperKind.Letter ? 15840 : 16838; } }
        internal double PageWidth { get { return Landscape ? PaperHeight : PaperWidth; } }
        internal double PageHeight { get { return Landscape ? PaperWidth : PaperHeight; } }

        internal void Read(XmlElement e)
        {
            PaperKind k; double d;
            if (Enum.TryParse(e.GetAttribute("PaperSize"), true, out k)) PaperSize = k;
            Landscape = XmlUtil.XmlBool(e, "Landscape", false);
            if (XmlUtil.XmlNum(e, "CustomWidth", out d)) CustomWidth = d;
            if (XmlUtil.XmlNum(e, "CustomHeight", out d)) CustomHeight = d;
            if (XmlUtil.XmlNum(e, "MarginLeft", out d)) MarginLeft = d;
            if (XmlUtil.XmlNum(e, "MarginRight", out d)) MarginRight = d;
            if (XmlUtil.XmlNum(e, "MarginTop", out d)) MarginTop = d;
            if (XmlUtil.XmlNum(e, "MarginBottom", out d)) MarginBottom = d;
            if (XmlUtil.XmlNum(e, "Width", out d)) Width = d;
        }
    }

    internal static class XmlUtil
    {
        internal static bool XmlNum(XmlElement e, string name, out double d)
        {
            return double.TryParse(e.GetAttribute(name), NumberStyles.Float, CultureInfo.InvariantCulture, out d);
        }
        internal static double XmlNum(XmlElement e, string name, double def) { double d; return XmlNum(e, name, out d) ? d : def; }
        internal static bool XmlBool(XmlElement e, string name, bool def)
        {
            var v = e.GetAttribute(name);
            if (v.Length == 0) return def;
            return v == "1" || v == "-1" || string.Equals(v, "true", StringComparison.OrdinalIgnoreCase);
        }
    }

    public class Section
    {
        internal readonly List<Field> fields = new List<Field>();
        internal Section(C1Report r, XmlElement e)
        {
            Report = r;
            Name = e.GetAttribute("Name");
            SectionTypeEnum t;
            Type = Enum.TryParse(e.GetAttribute("Type"), true, out t) ? t : SectionTypeEnum.Detail;
            Height = XmlUtil.XmlNum(e, "Height", 300);
            Visible = XmlUtil.XmlBool(e, "Visible", true);
            GroupBy = e.GetAttribute("GroupBy");
            CanGrow = XmlUtil.XmlBool(e, "CanGrow", true);
            OnFormat = e.GetAttribute("OnFormat");
            var bc = e.GetAttribute("BackColor");
            if (bc.Length > 0) BackColor = ColorTranslator.FromHtml(bc);
        }

        internal C1Report Report { get; }
        internal string Name { get; set; }
        internal SectionTypeEnum Type { get; }
        internal double Height { get; set; }
        public bool Visible { get; set; }
        internal bool CanGrow { get; set; }
        /// <summary>Column whose change starts a new group (group header/footer sections).</summary>
        internal string GroupBy { get; set; }
        /// <summary>The layout's format script; kept, not run by this renderer.</summary>
        public string OnFormat { get; set; }
        internal Color BackColor { get; set; } = Color.Transparent;
    }

    public class SectionCollection
    {
        readonly C1Report report;
        internal SectionCollection(C1Report r) { report = r; }
        public Section this[string name] { get { return report.sections.FirstOrDefault(s => string.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase)); } }
    }

    public class FieldCollection : IEnumerable
    {
        readonly C1Report report;
        internal FieldCollection(C1Report r) { report = r; }
        public int Count { get { return report.AllFields.Count(); } }
        public Field this[int i] { get { return report.AllFields.ElementAt(i); } }
        public Field this[string name] { get { return report.FindField(name); } }
        /// <summary>Adds a field (such as a Clone) to the section it names.</summary>
        public Field Add(object field)
        {
            var f = (Field)field;
            var s = f.ParentSection ?? report.sections.FirstOrDefault(x => x.Type == SectionTypeEnum.Detail) ?? report.sections.First();
            f.ParentReport = report; f.ParentSection = s;
            if (!s.fields.Contains(f)) s.fields.Add(f);
            return f;
        }
        public IEnumerator GetEnumerator() { return report.AllFields.ToList().GetEnumerator(); }
    }

    /// <summary>One item of a section: text (fixed or a calculated expression), a picture, or a subreport.</summary>
    public class Field
    {
        public string Name { get; set; }
        public string Text { get; set; }
        internal bool Calculated { get; set; }
        public double Left { get; set; }
        internal double Top { get; set; }
        public double Width { get; set; }
        public double Height { get; set; }
        public bool Visible { get; set; } = true;
        public bool CanGrow { get; set; }
        public string Tag { get; set; }
        internal string Format { get; set; }
        public FieldAlignEnum Align { get; set; }
        internal bool WordWrap { get; set; } = true;
        internal Font Font { get; set; } = new Font("Arial", 9f);
        internal Color ForeColor { get; set; } = Color.Black;
        internal Color BackColor { get; set; } = Color.Transparent;
        internal bool Border { get; set; }
        /// <summary>An Image (or a picture file name) drawn in the field's box.</summary>
        public object Picture { get; set; }
        public C1Report Subreport { get; set; }
        internal string LinkMaster { get; set; }
        internal string LinkChild { get; set; }
        public C1Report ParentReport { get; internal set; }
        public Section ParentSection { get; internal set; }

        public object Clone()
        {
            return (Field)MemberwiseClone();
        }

        internal static Field Read(C1Report r, Section s, XmlElement e)
        {
            Field f = string.Equals(e.GetAttribute("Type"), "Chart", StringComparison.OrdinalIgnoreCase) ? new CustomFields.Chart() : new Field();
            f.ParentReport = r; f.ParentSection = s;
            f.Name = e.GetAttribute("Name");
            f.Text = e.HasAttribute("Text") ? e.GetAttribute("Text") : e.InnerText;
            f.Calculated = XmlUtil.XmlBool(e, "Calculated", false);
            f.Left = XmlUtil.XmlNum(e, "Left", 0); f.Top = XmlUtil.XmlNum(e, "Top", 0);
            f.Width = XmlUtil.XmlNum(e, "Width", 1440); f.Height = XmlUtil.XmlNum(e, "Height", 300);
            f.Visible = XmlUtil.XmlBool(e, "Visible", true);
            f.CanGrow = XmlUtil.XmlBool(e, "CanGrow", false);
            f.WordWrap = XmlUtil.XmlBool(e, "WordWrap", true);
            f.Tag = e.GetAttribute("Tag");
            f.Format = e.GetAttribute("Format");
            f.Border = XmlUtil.XmlBool(e, "Border", false);
            FieldAlignEnum a; if (Enum.TryParse(e.GetAttribute("Align"), true, out a)) f.Align = a;
            var style = FontStyle.Regular;
            if (XmlUtil.XmlBool(e, "Bold", false)) style |= FontStyle.Bold;
            if (XmlUtil.XmlBool(e, "Italic", false)) style |= FontStyle.Italic;
            if (XmlUtil.XmlBool(e, "Underline", false)) style |= FontStyle.Underline;
            f.Font = new Font(e.HasAttribute("FontName") ? e.GetAttribute("FontName") : "Arial", (float)XmlUtil.XmlNum(e, "FontSize", 9), style);
            if (e.HasAttribute("ForeColor")) f.ForeColor = ColorTranslator.FromHtml(e.GetAttribute("ForeColor"));
            if (e.HasAttribute("BackColor")) f.BackColor = ColorTranslator.FromHtml(e.GetAttribute("BackColor"));
            if (e.HasAttribute("Picture")) f.Picture = e.GetAttribute("Picture");
            f.LinkMaster = e.GetAttribute("LinkMaster"); f.LinkChild = e.GetAttribute("LinkChild");
            var sub = e.GetAttribute("Subreport");
            if (sub.Length > 0)
            {
                f.Subreport = new C1Report();
                f.Subreport.Load(r.sourceDoc, sub);
                f.CanGrow = XmlUtil.XmlBool(e, "CanGrow", true);
            }
            var chart = f as CustomFields.Chart;
            if (chart != null) { chart.DataX = e.GetAttribute("DataX"); chart.DataY = e.GetAttribute("DataY"); chart.ChartType = e.GetAttribute("ChartType"); }
            return f;
        }

        /// <summary>The field's value for a record: the expression's result when calculated, else its text.</summary>
        internal object Value(EvalContext ctx)
        {
            if (!Calculated) return Text;
            return Expression.Evaluate(Text, ctx);
        }

        internal string Display(EvalContext ctx)
        {
            object v;
            // text that is not a valid expression (e.g. a caption the code wrote over a calculated
            // field's expression) is printed as written
            try { v = Value(ctx); }
            catch (Exception) { return Text ?? ""; }
            if (Expression.IsNull(v)) return "";
            if (!string.IsNullOrEmpty(Format) && !(v is string)) return Microsoft.VisualBasic.Strings.Format(v, Format);
            if (v is double && Math.Abs((double)v - Math.Round((double)v)) < 1e-9 && string.IsNullOrEmpty(Format)) return ((double)v).ToString("0", CultureInfo.CurrentCulture);
            return Expression.Str(v);
        }

        internal Image PictureImage()
        {
            if (Picture is Image) return (Image)Picture;
            var path = Picture as string;
            if (!string.IsNullOrEmpty(path) && File.Exists(path)) { try { return Image.FromFile(path); } catch (Exception) { } }
            return null;
        }
    }
}

namespace C1.C1Report.CustomFields
{
    /// <summary>A chart drawn from the report's rows: DataX names the label column, DataY the value columns ("[A];[B]").</summary>
    public class Chart : Field
    {
        internal string DataX { get; set; }
        public string DataY { get; set; }
        internal string ChartType { get; set; }
    }
}
