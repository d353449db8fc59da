// Stand-in for SpreadsheetLight's SLDocument (no registry serves SpreadsheetLight): a workbook held in
// memory (worksheets of cells with styles, tables and pictures) and written as a real .xlsx package
// through DocumentFormat.OpenXml. A new document has one empty sheet, "Sheet1", selected.
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.IO;
using System.Linq;
using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Spreadsheet;
using SpreadsheetLight.Drawing;
using A = DocumentFormat.OpenXml.Drawing;
using Xdr = DocumentFormat.OpenXml.Drawing.Spreadsheet;
using Pic = DocumentFormat.OpenXml.Drawing.Pictures;

namespace SpreadsheetLight
{
    /// <summary>
    /// Keeps each worksheet in memory as cells keyed by row and column, plus column widths, tables
    /// and pictures, and builds the .xlsx package only in SaveAs, which writes cells, styles,
    /// drawings and tables sheet by sheet. Every edit goes to the selected sheet. Values are stored
    /// as given and get their cell type only when saved.
    /// </summary>
    public class SLDocument : IDisposable
    {
        private sealed class SLCell
        {
            public object Value;
            public SLStyle Style;
        }

        private sealed class SLSheet
        {
            public string Name;
            public readonly SortedDictionary<long, SLCell> Cells = new SortedDictionary<long, SLCell>();
            public readonly Dictionary<int, double> ColumnWidths = new Dictionary<int, double>();
            public readonly List<SLTable> Tables = new List<SLTable>();
            public readonly List<SLPicture> Pictures = new List<SLPicture>();

            public SLCell Cell(int row, int column)
            {
                long key = Key(row, column);
                SLCell cell;
                if (!Cells.TryGetValue(key, out cell))
                {
                    cell = new SLCell();
                    Cells.Add(key, cell);
                }
                return cell;
            }
        }

        private const int MaxColumns = 16384;
        private readonly List<SLSheet> sheets = new List<SLSheet>();
        private SLSheet current;

        public SLDocument()
        {
            current = new SLSheet { Name = "Sheet1" };
            sheets.Add(current);
        }

        private static long Key(int row, int column)
        {
            return (long)row * (MaxColumns + 1) + column;
        }

        private SLSheet Find(string name)
        {
            return sheets.FirstOrDefault(s => string.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase));
        }

        private static void CheckCell(int row, int column)
        {
            // An out-of-range cell throws here, so SetCellValue and SetCellStyle raise
            // ArgumentOutOfRangeException. SpreadsheetLight's setters instead return false for a
            // row or column outside the worksheet.
            if (row < 1 || row > 1048576 || column < 1 || column > MaxColumns)
                throw new ArgumentOutOfRangeException("row/column", "Rows and columns are 1-based and within Excel's limits.");
        }

        // ---- Worksheets ----

        /// <summary>Adds an empty worksheet; false when the name is taken.</summary>
        public bool AddWorksheet(string worksheetName)
        {
            if (string.IsNullOrEmpty(worksheetName) || Find(worksheetName) != null) return false;
            // The added sheet is not selected here, so later writes still go to the current sheet.
            // SpreadsheetLight makes the newly added worksheet the selected one.
            sheets.Add(new SLSheet { Name = worksheetName });
            return true;
        }

        /// <summary>Makes the named worksheet the one written to (and shown first when opened).</summary>
        public bool SelectWorksheet(string worksheetName)
        {
            SLSheet sheet = Find(worksheetName);
            if (sheet == null) return false;
            current = sheet;
            return true;
        }

        /// <summary>Removes a worksheet; a workbook keeps at least one.</summary>
        public bool DeleteWorksheet(string worksheetName)
        {
            SLSheet sheet = Find(worksheetName);
            if (sheet == null || sheets.Count == 1) return false;
            sheets.Remove(sheet);
            if (current == sheet) current = sheets[0];
            return true;
        }

        // ---- Cells ----

        public bool SetCellValue(int rowIndex, int columnIndex, string data)
        {
            CheckCell(rowIndex, columnIndex);
            current.Cell(rowIndex, columnIndex).Value = data;
            return true;
        }

        public bool SetCellStyle(int rowIndex, int columnIndex, SLStyle style)
        {
            CheckCell(rowIndex, columnIndex);
            current.Cell(rowIndex, columnIndex).Style = style;
            return true;
        }

        /// <summary>Writes the table's rows from the anchor cell down, after a row of column names when includeHeader.</summary>
        public bool ImportDataTable(int startRowIndex, int startColumnIndex, DataTable data, bool includeHeader)
        {
            CheckCell(startRowIndex, startColumnIndex);
            int row = startRowIndex;
            if (includeHeader)
            {
                foreach (DataColumn column in data.Columns)
                    current.Cell(row, startColumnIndex + column.Ordinal).Value = column.ColumnName;
                row++;
            }
            foreach (DataRow dataRow in data.Rows)
            {
                foreach (DataColumn column in data.Columns)
                {
                    object value = dataRow[column];
                    if (value == null || value == DBNull.Value) continue;
                    current.Cell(row, startColumnIndex + column.Ordinal).Value = value;
                }
                row++;
            }
            return true;
        }

        /// <summary>Sets each column's width to fit its longest text, up to maximumWidth characters.</summary>
        public void AutoFitColumn(int startColumnIndex, int endColumnIndex, double maximumWidth)
        {
            for (int column = startColumnIndex; column <= endColumnIndex; column++)
            {
                double width = 0;
                foreach (KeyValuePair<long, SLCell> pair in current.Cells)
                {
                    if ((int)(pair.Key % (MaxColumns + 1)) != column || pair.Value.Value == null) continue;
                    SLCell cell = pair.Value;
                    // Width is estimated from the character count, scaled by font size and
                    // boldness, plus 2. SpreadsheetLight's autofit measures the rendered text in
                    // the cell's font, so widths can differ.
                    double chars = DisplayText(cell).Length;
                    double size = cell.Style != null && cell.Style.Font != null && cell.Style.Font.FontSize > 0
                        ? cell.Style.Font.FontSize : 11;
                    double factor = size / 11.0 * (cell.Style != null && cell.Style.Font != null && cell.Style.Font.Bold ? 1.1 : 1.0);
                    width = Math.Max(width, chars * factor + 2);
                }
                if (width <= 0) continue;
                current.ColumnWidths[column] = Math.Min(width, maximumWidth);
            }
        }

        private static string DisplayText(SLCell cell)
        {
            object v = cell.Value;
            if (v is DateTime) return ((DateTime)v).ToString("G", CultureInfo.CurrentCulture);
            if (v is IFormattable) return ((IFormattable)v).ToString(null, CultureInfo.CurrentCulture);
            return Convert.ToString(v, CultureInfo.CurrentCulture) ?? "";
        }

        // ---- Tables and pictures ----

        public SLTable CreateTable(int startRowIndex, int startColumnIndex, int endRowIndex, int endColumnIndex)
        {
            CheckCell(startRowIndex, startColumnIndex);
            CheckCell(endRowIndex, endColumnIndex);
            return new SLTable(Math.Min(startRowIndex, endRowIndex), Math.Min(startColumnIndex, endColumnIndex),
                               Math.Max(startRowIndex, endRowIndex), Math.Max(startColumnIndex, endColumnIndex));
        }

        public bool InsertTable(SLTable table)
        {
            foreach (SLSheet sheet in sheets)
                if (sheet.Tables.Any(t => string.Equals(t.DisplayName, table.DisplayName, StringComparison.OrdinalIgnoreCase)))
                    return false;
            current.Tables.Add(table);
            return true;
        }

        public bool InsertPicture(SLPicture picture)
        {
            current.Pictures.Add(picture);
            return true;
        }

        // ---- Saving ----

        public void SaveAs(Stream stream)
        {
            // The package is built in memory, then copied, so any writable stream will do.
            using (MemoryStream ms = new MemoryStream())
            {
                using (SpreadsheetDocument doc = SpreadsheetDocument.Create(ms, SpreadsheetDocumentType.Workbook))
                    WritePackage(doc);
                ms.Position = 0;
                ms.CopyTo(stream);
            }
            stream.Flush();
        }

        public void Dispose()
        {
            sheets.Clear();
            current = null;
        }

        private void WritePackage(SpreadsheetDocument doc)
        {
            WorkbookPart workbookPart = doc.AddWorkbookPart();
            StyleSheetBuilder styles = new StyleSheetBuilder();
            Sheets sheetList = new Sheets();
            uint sheetId = 1, tableId = 1;

            foreach (SLSheet sheet in sheets)
            {
                WorksheetPart wsPart = workbookPart.AddNewPart<WorksheetPart>();
                Worksheet ws = new Worksheet();
                ws.AppendChild(new SheetViews(new SheetView { WorkbookViewId = 0U, TabSelected = sheet == current }));

                if (sheet.ColumnWidths.Count > 0)
                {
                    Columns cols = new Columns();
                    foreach (KeyValuePair<int, double> w in sheet.ColumnWidths.OrderBy(p => p.Key))
                        cols.AppendChild(new Column { Min = (uint)w.Key, Max = (uint)w.Key, Width = w.Value, CustomWidth = true });
                    ws.AppendChild(cols);
                }

                SheetData sheetData = new SheetData();
                Row row = null;
                foreach (KeyValuePair<long, SLCell> pair in sheet.Cells)
                {
                    int r = (int)(pair.Key / (MaxColumns + 1));
                    int c = (int)(pair.Key % (MaxColumns + 1));
                    if (row == null || row.RowIndex.Value != (uint)r)
                    {
                        row = new Row { RowIndex = (uint)r };
                        sheetData.AppendChild(row);
                    }
                    row.AppendChild(MakeCell(CellReference(r, c), pair.Value, styles));
                }
                ws.AppendChild(sheetData);

                if (sheet.Pictures.Count > 0)
                {
                    DrawingsPart drawingsPart = wsPart.AddNewPart<DrawingsPart>();
                    WritePictures(drawingsPart, sheet.Pictures);
                    ws.AppendChild(new DocumentFormat.OpenXml.Spreadsheet.Drawing { Id = wsPart.GetIdOfPart(drawingsPart) });
                }

                if (sheet.Tables.Count > 0)
                {
                    TableParts tableParts = new TableParts { Count = (uint)sheet.Tables.Count };
                    foreach (SLTable table in sheet.Tables)
                    {
                        TableDefinitionPart tablePart = wsPart.AddNewPart<TableDefinitionPart>();
                        tablePart.Table = MakeTable(sheet, table, tableId++);
                        tableParts.AppendChild(new TablePart { Id = wsPart.GetIdOfPart(tablePart) });
                    }
                    ws.AppendChild(tableParts);
                }

                wsPart.Worksheet = ws;
                sheetList.AppendChild(new Sheet { Id = workbookPart.GetIdOfPart(wsPart), SheetId = sheetId++, Name = sheet.Name });
            }

            WorkbookStylesPart stylesPart = workbookPart.AddNewPart<WorkbookStylesPart>();
            stylesPart.Stylesheet = styles.Build();

            workbookPart.Workbook = new Workbook(
                new BookViews(new WorkbookView { ActiveTab = (uint)sheets.IndexOf(current) }),
                sheetList);
        }

        private static Cell MakeCell(string reference, SLCell slCell, StyleSheetBuilder styles)
        {
            Cell cell = new Cell { CellReference = reference };
            object v = slCell.Value;
            bool isDate = v is DateTime || v is DateTimeOffset;

            if (v == null)
            {
            }
            else if (v is string || v is char || v is Guid)
            {
                // Text is written as an inline string. SpreadsheetLight keeps cell text in the
                // shared string table, so the saved XML differs, though Excel shows the same
                // value.
                cell.DataType = CellValues.InlineString;
                cell.InlineString = new InlineString(new Text(Convert.ToString(v, CultureInfo.InvariantCulture)) { Space = SpaceProcessingModeValues.Preserve });
            }
            else if (v is bool)
            {
                cell.DataType = CellValues.Boolean;
                cell.CellValue = new CellValue((bool)v ? "1" : "0");
            }
            else if (v is DateTime)
            {
                cell.CellValue = new CellValue(((DateTime)v).ToOADate().ToString("R", CultureInfo.InvariantCulture));
            }
            else if (v is DateTimeOffset)
            {
                cell.CellValue = new CellValue(((DateTimeOffset)v).DateTime.ToOADate().ToString("R", CultureInfo.InvariantCulture));
            }
            else if (v is TimeSpan)
            {
                cell.CellValue = new CellValue(((TimeSpan)v).TotalDays.ToString("R", CultureInfo.InvariantCulture));
            }
            else if (v is byte || v is sbyte || v is short || v is ushort || v is int || v is uint || v is long || v is ulong ||
                     v is float || v is double || v is decimal)
            {
                cell.CellValue = new CellValue(Convert.ToString(v, CultureInfo.InvariantCulture));
            }
            else
            {
                cell.DataType = CellValues.InlineString;
                cell.InlineString = new InlineString(new Text(Convert.ToString(v, CultureInfo.CurrentCulture)) { Space = SpaceProcessingModeValues.Preserve });
            }

            uint styleIndex = styles.IndexOf(slCell.Style, isDate && (slCell.Style == null || slCell.Style.FormatCode == null));
            if (styleIndex != 0) cell.StyleIndex = styleIndex;
            return cell;
        }

        private static Table MakeTable(SLSheet sheet, SLTable table, uint id)
        {
            string reference = CellReference(table.StartRow, table.StartColumn) + ":" + CellReference(table.EndRow, table.EndColumn);
            string name = string.IsNullOrEmpty(table.DisplayName) ? "Table" + id : table.DisplayName;
            int count = table.EndColumn - table.StartColumn + 1;

            TableColumns columns = new TableColumns { Count = (uint)count };
            HashSet<string> used = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
            for (int i = 0; i < count; i++)
            {
                SLCell header;
                string text = sheet.Cells.TryGetValue(Key(table.StartRow, table.StartColumn + i), out header) && header.Value != null
                    ? DisplayText(header) : "";
                if (text.Length == 0) text = "Column" + (i + 1);
                string unique = text;
                for (int n = 2; !used.Add(unique); n++) unique = text + n;
                // The header cells must hold the column names as text.
                SLCell cell = sheet.Cell(table.StartRow, table.StartColumn + i);
                cell.Value = unique;
                columns.AppendChild(new TableColumn { Id = (uint)(i + 1), Name = unique });
            }

            Table t = new Table
            {
                Id = id,
                Name = name,
                DisplayName = name,
                Reference = reference,
                TotalsRowShown = false
            };
            t.AppendChild(new AutoFilter { Reference = reference });
            t.AppendChild(columns);
            t.AppendChild(new TableStyleInfo
            {
                Name = table.Style.HasValue ? "TableStyle" + table.Style.Value : "TableStyleLight1",
                ShowFirstColumn = false,
                ShowLastColumn = false,
                ShowRowStripes = table.HasBandedRows,
                ShowColumnStripes = false
            });
            return t;
        }

        private static void WritePictures(DrawingsPart drawingsPart, List<SLPicture> pictures)
        {
            Xdr.WorksheetDrawing drawing = new Xdr.WorksheetDrawing();
            uint id = 1;
            foreach (SLPicture picture in pictures)
            {
                ImagePart imagePart = drawingsPart.AddImagePart(picture.ImageType);
                using (MemoryStream data = new MemoryStream(picture.Data))
                    imagePart.FeedData(data);
                string relId = drawingsPart.GetIdOfPart(imagePart);

                const long emuPerPixel = 9525;
                long cx = picture.WidthPixels * emuPerPixel, cy = picture.HeightPixels * emuPerPixel;
                int col = (int)Math.Floor(picture.LeftColumn), row = (int)Math.Floor(picture.TopRow);
                // Fractions of a cell become offsets at Excel's default cell size (64 x 20 pixels).
                long colOffset = (long)((picture.LeftColumn - col) * 64 * emuPerPixel);
                long rowOffset = (long)((picture.TopRow - row) * 20 * emuPerPixel);

                Xdr.OneCellAnchor anchor = new Xdr.OneCellAnchor(
                    new Xdr.FromMarker(
                        new Xdr.ColumnId(col.ToString(CultureInfo.InvariantCulture)),
                        new Xdr.ColumnOffset(colOffset.ToString(CultureInfo.InvariantCulture)),
                        new Xdr.RowId(row.ToString(CultureInfo.InvariantCulture)),
                        new Xdr.RowOffset(rowOffset.ToString(CultureInfo.InvariantCulture))),
                    new Xdr.Extent { Cx = cx, Cy = cy },
                    new Xdr.Picture(
                        new Xdr.NonVisualPictureProperties(
                            new Xdr.NonVisualDrawingProperties { Id = id + 1, Name = "Picture " + id },
                            new Xdr.NonVisualPictureDrawingProperties(new A.PictureLocks { NoChangeAspect = true })),
                        new Xdr.BlipFill(
                            new A.Blip { Embed = relId },
                            new A.Stretch(new A.FillRectangle())),
                        new Xdr.ShapeProperties(
                            new A.Transform2D(new A.Offset { X = 0, Y = 0 }, new A.Extents { Cx = cx, Cy = cy }),
                            new A.PresetGeometry(new A.AdjustValueList()) { Preset = A.ShapeTypeValues.Rectangle })),
                    new Xdr.ClientData());
                drawing.AppendChild(anchor);
                id++;
            }
            drawingsPart.WorksheetDrawing = drawing;
        }

        private static string CellReference(int row, int column)
        {
            string letters = "";
            for (int c = column; c > 0; c = (c - 1) / 26)
                letters = (char)('A' + (c - 1) % 26) + letters;
            return letters + row.ToString(CultureInfo.InvariantCulture);
        }

        /// <summary>Collects the distinct cell styles into the workbook's style sheet (cellXfs).</summary>
        private sealed class StyleSheetBuilder
        {
            private readonly Fonts fonts = new Fonts();
            private readonly NumberingFormats numberingFormats = new NumberingFormats();
            private readonly CellFormats cellFormats = new CellFormats();
            private readonly Dictionary<string, uint> formatIndex = new Dictionary<string, uint>();
            private readonly Dictionary<string, uint> fontIndex = new Dictionary<string, uint>();
            private readonly Dictionary<string, uint> numFmtIndex = new Dictionary<string, uint>();
            private uint nextNumFmtId = 164;

            public StyleSheetBuilder()
            {
                fonts.AppendChild(MakeFont(false, 11, System.Drawing.Color.Empty));
                fontIndex["0|11|"] = 0;
                cellFormats.AppendChild(new CellFormat { NumberFormatId = 0, FontId = 0, FillId = 0, BorderId = 0, FormatId = 0 });
                formatIndex["0|0|"] = 0;
            }

            private static Font MakeFont(bool bold, double size, System.Drawing.Color color)
            {
                Font font = new Font();
                if (bold) font.AppendChild(new Bold());
                font.AppendChild(new FontSize { Val = size });
                if (!color.IsEmpty) font.AppendChild(new Color { Rgb = color.ToArgb().ToString("X8", CultureInfo.InvariantCulture) });
                font.AppendChild(new FontName { Val = "Calibri" });
                font.AppendChild(new FontFamilyNumbering { Val = 2 });
                return font;
            }

            public uint IndexOf(SLStyle style, bool defaultDate)
            {
                uint font = 0, numFmt = 0;
                HorizontalAlignmentValues? horizontal = null;

                if (style != null && style.Font != null)
                {
                    SLFont f = style.Font;
                    double size = f.FontSize > 0 ? f.FontSize : 11;
                    string key = (f.Bold ? "1" : "0") + "|" + size.ToString("R", CultureInfo.InvariantCulture) + "|" +
                                 (f.FontColor.IsEmpty ? "" : f.FontColor.ToArgb().ToString("X8", CultureInfo.InvariantCulture));
                    if (!fontIndex.TryGetValue(key, out font))
                    {
                        font = (uint)fonts.ChildElements.Count;
                        fonts.AppendChild(MakeFont(f.Bold, size, f.FontColor));
                        fontIndex[key] = font;
                    }
                }

                if (style != null && !string.IsNullOrEmpty(style.FormatCode))
                {
                    if (!numFmtIndex.TryGetValue(style.FormatCode, out numFmt))
                    {
                        numFmt = nextNumFmtId++;
                        numberingFormats.AppendChild(new NumberingFormat { NumberFormatId = numFmt, FormatCode = style.FormatCode });
                        numFmtIndex[style.FormatCode] = numFmt;
                    }
                }
                else if (defaultDate)
                {
                    numFmt = 22; // built-in "m/d/yyyy h:mm"
                }

                if (style != null && style.Alignment != null) horizontal = style.Alignment.Horizontal;

                string formatKey = numFmt + "|" + font + "|" + (horizontal.HasValue ? horizontal.Value.ToString() : "");
                uint index;
                if (formatIndex.TryGetValue(formatKey, out index)) return index;

                CellFormat format = new CellFormat { NumberFormatId = numFmt, FontId = font, FillId = 0, BorderId = 0, FormatId = 0 };
                if (numFmt != 0) format.ApplyNumberFormat = true;
                if (font != 0) format.ApplyFont = true;
                if (horizontal.HasValue)
                {
                    format.ApplyAlignment = true;
                    format.AppendChild(new Alignment { Horizontal = horizontal.Value });
                }
                index = (uint)cellFormats.ChildElements.Count;
                cellFormats.AppendChild(format);
                formatIndex[formatKey] = index;
                return index;
            }

            public Stylesheet Build()
            {
                Stylesheet sheet = new Stylesheet();
                if (numberingFormats.ChildElements.Count > 0)
                {
                    numberingFormats.Count = (uint)numberingFormats.ChildElements.Count;
                    sheet.AppendChild(numberingFormats);
                }
                fonts.Count = (uint)fonts.ChildElements.Count;
                sheet.AppendChild(fonts);
                sheet.AppendChild(new Fills(
                    new Fill(new PatternFill { PatternType = PatternValues.None }),
                    new Fill(new PatternFill { PatternType = PatternValues.Gray125 })) { Count = 2 });
                sheet.AppendChild(new Borders(new Border(new LeftBorder(), new RightBorder(), new TopBorder(), new BottomBorder(), new DiagonalBorder())) { Count = 1 });
                sheet.AppendChild(new CellStyleFormats(new CellFormat { NumberFormatId = 0, FontId = 0, FillId = 0, BorderId = 0 }) { Count = 1 });
                cellFormats.Count = (uint)cellFormats.ChildElements.Count;
                sheet.AppendChild(cellFormats);
                sheet.AppendChild(new CellStyles(new CellStyle { Name = "Normal", FormatId = 0, BuiltinId = 0 }) { Count = 1 });
                return sheet;
            }
        }
    }
}
