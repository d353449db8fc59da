// Stand-in for ComponentOne C1Excel (C1.C1Excel): a workbook of sheets, cells and styles written as a real
// Office Open XML spreadsheet through DocumentFormat.OpenXml.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Printing;
using System.IO;
using System.Linq;
using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Packaging;
using X = DocumentFormat.OpenXml.Spreadsheet;

namespace C1.C1Excel
{
    public enum CompatibilityMode { Excel2003, Excel2007 }
    public enum FileFormat { Biff8, OpenXml }

    public class C1XLBook
    {
        public C1XLBook() { Sheets = new XLSheetCollection(); Sheets.Add("Sheet1"); }
        public XLSheetCollection Sheets { get; }
        public CompatibilityMode CompatibilityMode { get; set; } = CompatibilityMode.Excel2007;
        /// <summary>
        /// This font is never passed to the writer, whose default font is always 10-point Arial; in
        /// ComponentOne the book's DefaultFont is the default for its cells.
        /// </summary>
        public Font DefaultFont { get; set; } = new Font("Arial", 10f);
        /// <summary>
        /// The format argument is ignored here and the workbook is always written as an Office Open
        /// XML package; in ComponentOne, FileFormat.Biff8 writes the older binary .xls format.
        /// CompatibilityMode is never read by this stub either.
        /// </summary>
        public void Save(Stream stream, FileFormat format) { XlsxWriter.Write(stream, Sheets.list); }
    }

    public class XLSheetCollection
    {
        internal readonly List<XLSheet> list = new List<XLSheet>();
        internal XLSheet this[int i] { get { return list[i]; } }
        public void Clear() { list.Clear(); }
        public XLSheet Add(string name) { var s = new XLSheet(name); list.Add(s); return s; }
    }

    public class XLSheet
    {
        internal readonly SortedDictionary<int, SortedDictionary<int, XLCell>> cells = new SortedDictionary<int, SortedDictionary<int, XLCell>>();
        internal readonly Dictionary<int, XLColumn> columns = new Dictionary<int, XLColumn>();
        internal XLSheet(string name) { Name = name; }
        internal string Name { get; set; }
        public XLPrintSettings PrintSettings { get; } = new XLPrintSettings();
        public XLCell this[int row, int col]
        {
            get
            {
                SortedDictionary<int, XLCell> r;
                if (!cells.TryGetValue(row, out r)) cells[row] = r = new SortedDictionary<int, XLCell>();
                XLCell c;
                if (!r.TryGetValue(col, out c)) r[col] = c = new XLCell();
                return c;
            }
        }
        public XLColumn Columns(int index)
        {
            XLColumn c;
            if (!columns.TryGetValue(index, out c)) columns[index] = c = new XLColumn();
            return c;
        }
    }

    public class XLColumn
    {
        /// <summary>Width in twips; -1 keeps the default.</summary>
        public int Width { get; set; } = -1;
        public bool Visible { get; set; } = true;
    }

    public class XLPrintSettings
    {
        public bool Landscape { get; set; }
        public PaperKind PaperKind { get; set; } = PaperKind.A4;
    }

    public class XLCell
    {
        public object Value { get; set; }
        public XLStyle Style { get; set; }
    }

    public class XLStyle
    {
        public XLStyle(C1XLBook book) { }
        public string Format { get; set; }
        public Font Font { get; set; }
        public bool WordWrap { get; set; }
        public Color BackColor { get; set; } = Color.Empty;
        public Color ForeColor { get; set; } = Color.Empty;
    }

    /// <summary>Writes sheets to an .xlsx package.</summary>
    internal static class XlsxWriter
    {
        public static void Write(string fileName, IEnumerable<XLSheet> sheets)
        {
            using (var fs = new FileStream(fileName, FileMode.Create, FileAccess.ReadWrite)) Write(fs, sheets);
        }

        public static void Write(Stream stream, IEnumerable<XLSheet> sheets)
        {
            var all = sheets.ToList();
            if (all.Count == 0) all.Add(new XLSheet("Sheet1"));
            using (var doc = SpreadsheetDocument.Create(stream, SpreadsheetDocumentType.Workbook))
            {
                var wb = doc.AddWorkbookPart(); wb.Workbook = new X.Workbook();
                var styleIndex = new Dictionary<XLStyle, uint>();
                var dateStyle = new XLStyle(null) { Format = "yyyy-mm-dd hh:mm" };
                var stylesPart = wb.AddNewPart<WorkbookStylesPart>();
                var fonts = new X.Fonts(new X.Font(new X.FontSize { Val = 10 }, new X.FontName { Val = "Arial" }));
                var fills = new X.Fills(new X.Fill(new X.PatternFill { PatternType = X.PatternValues.None }), new X.Fill(new X.PatternFill { PatternType = X.PatternValues.Gray125 }));
                var borders = new X.Borders(new X.Border());
                var formats = new X.CellFormats(new X.CellFormat());
                var numFmts = new X.NumberingFormats();
                uint nextFmt = 164;
                Func<XLStyle, uint> styleOf = null;
                styleOf = s =>
                {
                    uint idx;
                    if (styleIndex.TryGetValue(s, out idx)) return idx;
                    var cf = new X.CellFormat { FontId = 0, FillId = 0, BorderId = 0 };
                    if (s.Font != null || !s.ForeColor.IsEmpty)
                    {
                        var f = new X.Font();
                        if (s.Font != null && s.Font.Bold) f.Append(new X.Bold());
                        if (s.Font != null && s.Font.Italic) f.Append(new X.Italic());
                        f.Append(new X.FontSize { Val = s.Font != null ? s.Font.SizeInPoints : 10 });
                        if (!s.ForeColor.IsEmpty) f.Append(new X.Color { Rgb = Argb(s.ForeColor) });
                        f.Append(new X.FontName { Val = s.Font != null ? s.Font.Name : "Arial" });
                        fonts.Append(f); cf.FontId = (uint)fonts.ChildElements.Count - 1; cf.ApplyFont = true;
                    }
                    if (!s.BackColor.IsEmpty)
                    {
                        fills.Append(new X.Fill(new X.PatternFill(new X.ForegroundColor { Rgb = Argb(s.BackColor) }) { PatternType = X.PatternValues.Solid }));
                        cf.FillId = (uint)fills.ChildElements.Count - 1; cf.ApplyFill = true;
                    }
                    if (!string.IsNullOrEmpty(s.Format))
                    {
                        numFmts.Append(new X.NumberingFormat { NumberFormatId = nextFmt, FormatCode = s.Format });
                        cf.NumberFormatId = nextFmt++; cf.ApplyNumberFormat = true;
                    }
                    if (s.WordWrap) { cf.Append(new X.Alignment { WrapText = true }); cf.ApplyAlignment = true; }
                    formats.Append(cf);
                    idx = (uint)formats.ChildElements.Count - 1; styleIndex[s] = idx; return idx;
                };

                var sheetsEl = wb.Workbook.AppendChild(new X.Sheets());
                uint id = 1; var usedNames = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
                foreach (var sheet in all)
                {
                    var wsPart = wb.AddNewPart<WorksheetPart>();
                    var ws = new X.Worksheet();
                    if (sheet.columns.Count > 0)
                    {
                        var colsEl = new X.Columns();
                        foreach (var kv in sheet.columns.OrderBy(k => k.Key))
                        {
                            var c = new X.Column { Min = (uint)kv.Key + 1, Max = (uint)kv.Key + 1, Width = kv.Value.Width >= 0 ? kv.Value.Width / 105.0 : 9.14, CustomWidth = kv.Value.Width >= 0 };
                            if (!kv.Value.Visible) c.Hidden = true;
                            colsEl.Append(c);
                        }
                        ws.Append(colsEl);
                    }
                    var data = new X.SheetData();
                    foreach (var rkv in sheet.cells)
                    {
                        var rowEl = new X.Row { RowIndex = (uint)rkv.Key + 1 };
                        foreach (var ckv in rkv.Value)
                        {
                            var cell = new X.Cell { CellReference = ColName(ckv.Key) + (rkv.Key + 1) };
                            var v = ckv.Value.Value; var style = ckv.Value.Style;
                            if (v == null || v is DBNull) { }
                            else if (v is DateTime)
                            {
                                cell.CellValue = new X.CellValue(((DateTime)v).ToOADate().ToString(System.Globalization.CultureInfo.InvariantCulture));
                                if (style == null || string.IsNullOrEmpty(style.Format)) style = style == null ? dateStyle : new XLStyle(null) { Format = dateStyle.Format, Font = style.Font, WordWrap = style.WordWrap, BackColor = style.BackColor, ForeColor = style.ForeColor };
                            }
                            else if (v is bool) { cell.DataType = X.CellValues.Boolean; cell.CellValue = new X.CellValue((bool)v ? "1" : "0"); }
                            else if (v is sbyte || v is byte || v is short || v is ushort || v is int || v is uint || v is long || v is ulong || v is float || v is double || v is decimal)
                                cell.CellValue = new X.CellValue(Convert.ToString(v, System.Globalization.CultureInfo.InvariantCulture));
                            else { cell.DataType = X.CellValues.InlineString; cell.InlineString = new X.InlineString(new X.Text(Convert.ToString(v)) { Space = SpaceProcessingModeValues.Preserve }); }
                            if (style != null) cell.StyleIndex = styleOf(style);
                            rowEl.Append(cell);
                        }
                        data.Append(rowEl);
                    }
                    ws.Append(data);
                    ws.Append(new X.PageMargins { Left = 0.7, Right = 0.7, Top = 0.75, Bottom = 0.75, Header = 0.3, Footer = 0.3 });
                    ws.Append(new X.PageSetup { Orientation = sheet.PrintSettings.Landscape ? X.OrientationValues.Landscape : X.OrientationValues.Portrait, PaperSize = (uint)PaperSizeCode(sheet.PrintSettings.PaperKind) });
                    wsPart.Worksheet = ws;
                    string name = SheetName(sheet.Name, id, usedNames);
                    sheetsEl.Append(new X.Sheet { Id = wb.GetIdOfPart(wsPart), SheetId = id++, Name = name });
                }
                var ss = new X.Stylesheet();
                if (numFmts.ChildElements.Count > 0) ss.Append(numFmts);
                ss.Append(fonts); ss.Append(fills); ss.Append(borders);
                ss.Append(new X.CellStyleFormats(new X.CellFormat()));
                ss.Append(formats);
                stylesPart.Stylesheet = ss;
                wb.Workbook.Save();
            }
        }

        static string SheetName(string name, uint id, HashSet<string> used)
        {
            string n = new string((name ?? "").Where(ch => "[]:*?/\\".IndexOf(ch) < 0).ToArray()).Trim();
            if (n.Length == 0) n = "Sheet" + id;
            if (n.Length > 31) n = n.Substring(0, 31);
            string b = n; int k = 2;
            while (!used.Add(n)) { string suffix = " (" + k++ + ")"; n = (b.Length + suffix.Length > 31 ? b.Substring(0, 31 - suffix.Length) : b) + suffix; }
            return n;
        }

        static int PaperSizeCode(PaperKind k)
        {
            switch (k) { case PaperKind.Letter: return 1; case PaperKind.Legal: return 5; case PaperKind.A3: return 8; case PaperKind.A5: return 11; default: return 9; }
        }

        static HexBinaryValue Argb(Color c) { return new HexBinaryValue(string.Format("FF{0:X2}{1:X2}{2:X2}", c.R, c.G, c.B)); }

        static string ColName(int c)
        {
            string s = ""; c++;
            while (c > 0) { int m = (c - 1) % 26; s = (char)('A' + m) + s; c = (c - 1) / 26; }
            return s;
        }
    }
}
