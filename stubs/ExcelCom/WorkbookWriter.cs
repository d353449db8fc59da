// Stand-in for Excel's own file writing (see Application.cs): writes a workbook's worksheets, their cells,
// fonts and column widths as an Office Open XML workbook through DocumentFormat.OpenXml. Chart sheets are
// not written.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Spreadsheet;

namespace Excel
{
    internal static class WorkbookWriter
    {
        private const string DefaultFont = "Calibri";

        public static bool IsBold(Worksheet sheet, int row, int column)
        {
            bool bold = false;
            foreach (FontRule rule in sheet.FontRules)
                if (rule.Bold.HasValue && rule.Areas.Any(a => a.Contains(row, column))) bold = rule.Bold.Value;
            return bold;
        }

        public static string FontName(Worksheet sheet, int row, int column)
        {
            string name = DefaultFont;
            foreach (FontRule rule in sheet.FontRules)
                if (rule.Name != null && rule.Areas.Any(a => a.Contains(row, column))) name = rule.Name;
            return name;
        }

        public static string DisplayText(object value)
        {
            if (value is DateTime) return ((DateTime)value).ToString("G", CultureInfo.CurrentCulture);
            IFormattable f = value as IFormattable;
            return f != null ? f.ToString(null, CultureInfo.CurrentCulture) : Convert.ToString(value, CultureInfo.CurrentCulture) ?? "";
        }

        public static void Save(Workbook book, string path)
        {
            List<Worksheet> worksheets = book.AllSheets.OfType<Worksheet>().ToList();
            string directory = Path.GetDirectoryName(Path.GetFullPath(path));
            if (!Directory.Exists(directory)) throw new DirectoryNotFoundException(directory);

            using (SpreadsheetDocument doc = SpreadsheetDocument.Create(path, SpreadsheetDocumentType.Workbook))
            {
                WorkbookPart workbookPart = doc.AddWorkbookPart();
                Fonts fonts = new Fonts(MakeFont(false, DefaultFont));
                CellFormats formats = new CellFormats(new CellFormat { NumberFormatId = 0, FontId = 0, FillId = 0, BorderId = 0, FormatId = 0 });
                Dictionary<string, uint> formatIndex = new Dictionary<string, uint> { { "0|False|" + DefaultFont, 0 } };
                Dictionary<string, uint> fontIndex = new Dictionary<string, uint> { { "False|" + DefaultFont, 0 } };

                DocumentFormat.OpenXml.Spreadsheet.Sheets sheets = new DocumentFormat.OpenXml.Spreadsheet.Sheets();
                uint sheetId = 1;
                foreach (Worksheet sheet in worksheets)
                {
                    WorksheetPart part = workbookPart.AddNewPart<WorksheetPart>();
                    DocumentFormat.OpenXml.Spreadsheet.Worksheet ws = new DocumentFormat.OpenXml.Spreadsheet.Worksheet();
                    ws.AppendChild(new SheetViews(new SheetView { WorkbookViewId = 0U, TabSelected = sheet == book.ActiveSheet }));
                    if (sheet.ColumnWidths.Count > 0)
                    {
                        Columns columns = new Columns();
                        foreach (KeyValuePair<int, double> w in sheet.ColumnWidths.OrderBy(p => p.Key))
                            columns.AppendChild(new Column { Min = (uint)w.Key, Max = (uint)w.Key, Width = w.Value, CustomWidth = true });
                        ws.AppendChild(columns);
                    }

                    SheetData data = new SheetData();
                    Row row = null;
                    foreach (KeyValuePair<long, object> cell in sheet.Values)
                    {
                        int r = (int)(cell.Key / (Area.MaxColumn + 1)), c = (int)(cell.Key % (Area.MaxColumn + 1));
                        if (row == null || row.RowIndex.Value != (uint)r)
                        {
                            row = new Row { RowIndex = (uint)r };
                            data.AppendChild(row);
                        }
                        bool bold = IsBold(sheet, r, c);
                        string fontName = FontName(sheet, r, c);
                        // Only dates get a number format here, one fixed built-in format, and
                        // every other value is saved as General, whereas Excel saves whatever
                        // number format each cell carries.
                        uint numberFormat = cell.Value is DateTime ? 22U : 0U;

                        string fontKey = bold + "|" + fontName;
                        uint font;
                        if (!fontIndex.TryGetValue(fontKey, out font))
                        {
                            font = (uint)fonts.ChildElements.Count;
                            fonts.AppendChild(MakeFont(bold, fontName));
                            fontIndex[fontKey] = font;
                        }
                        string formatKey = numberFormat + "|" + fontKey;
                        uint style;
                        if (!formatIndex.TryGetValue(formatKey, out style))
                        {
                            style = (uint)formats.ChildElements.Count;
                            formats.AppendChild(new CellFormat
                            {
                                NumberFormatId = numberFormat, FontId = font, FillId = 0, BorderId = 0, FormatId = 0,
                                ApplyFont = font != 0, ApplyNumberFormat = numberFormat != 0
                            });
                            formatIndex[formatKey] = style;
                        }

                        Cell xmlCell = MakeCell(CellReference(r, c), cell.Value);
                        if (style != 0) xmlCell.StyleIndex = style;
                        row.AppendChild(xmlCell);
                    }
                    ws.AppendChild(data);
                    part.Worksheet = ws;
                    sheets.AppendChild(new Sheet { Id = workbookPart.GetIdOfPart(part), SheetId = sheetId++, Name = sheet.Name });
                }

                WorkbookStylesPart stylesPart = workbookPart.AddNewPart<WorkbookStylesPart>();
                fonts.Count = (uint)fonts.ChildElements.Count;
                formats.Count = (uint)formats.ChildElements.Count;
                stylesPart.Stylesheet = new Stylesheet(
                    fonts,
                    new Fills(new Fill(new PatternFill { PatternType = PatternValues.None }),
                              new Fill(new PatternFill { PatternType = PatternValues.Gray125 })) { Count = 2 },
                    new Borders(new Border(new LeftBorder(), new RightBorder(), new TopBorder(), new BottomBorder(), new DiagonalBorder())) { Count = 1 },
                    new CellStyleFormats(new CellFormat { NumberFormatId = 0, FontId = 0, FillId = 0, BorderId = 0 }) { Count = 1 },
                    formats,
                    new CellStyles(new CellStyle { Name = "Normal", FormatId = 0, BuiltinId = 0 }) { Count = 1 });

                int active = Math.Max(0, worksheets.IndexOf(book.ActiveSheet as Worksheet));
                workbookPart.Workbook = new DocumentFormat.OpenXml.Spreadsheet.Workbook(
                    new BookViews(new WorkbookView { ActiveTab = (uint)active }), sheets);
            }
        }

        private static DocumentFormat.OpenXml.Spreadsheet.Font MakeFont(bool bold, string name)
        {
            DocumentFormat.OpenXml.Spreadsheet.Font font = new DocumentFormat.OpenXml.Spreadsheet.Font();
            if (bold) font.AppendChild(new Bold());
            // Every font is written at size 11, whereas Excel saves each cell's own font size.
            font.AppendChild(new FontSize { Val = 11 });
            font.AppendChild(new FontName { Val = name });
            return font;
        }

        private static Cell MakeCell(string reference, object v)
        {
            Cell cell = new Cell { CellReference = reference };
            if (v is bool)
            {
                cell.DataType = CellValues.Boolean;
                cell.CellValue = new CellValue((bool)v ? "1" : "0");
            }
            else if (v is DateTime)
            {
                cell.CellValue = new CellValue(((DateTime)v).ToOADate().ToString("R", CultureInfo.InvariantCulture));
            }
            else if (v is byte || v is sbyte || v is short || v is ushort || v is int || v is uint || v is long || v is ulong ||
                     v is float || v is double || v is decimal)
            {
                cell.CellValue = new CellValue(Convert.ToString(v, CultureInfo.InvariantCulture));
            }
            else
            {
                // Text is written as an inline string, whereas Excel itself puts cell text into
                // the workbook's shared string table.
                cell.DataType = CellValues.InlineString;
                cell.InlineString = new InlineString(new Text(DisplayText(v)) { Space = SpaceProcessingModeValues.Preserve });
            }
            return cell;
        }

        private static string CellReference(int row, int column)
        {
            string letters = "";
            for (int c = column; c > 0; c = (c - 1) / 26)
                letters = (char)('A' + (c - 1) % 26) + letters;
            return letters + row.ToString(CultureInfo.InvariantCulture);
        }
    }
}
