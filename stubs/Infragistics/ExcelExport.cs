// Stand-in for Infragistics.Win.UltraWinGrid.ExcelExport: writes a grid's visible columns and rows to a
// workbook file (Office Open XML spreadsheet, through DocumentFormat.OpenXml).
using System;
using System.ComponentModel;
using System.Globalization;
using System.Linq;
using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Spreadsheet;

namespace Infragistics.Win.UltraWinGrid.ExcelExport
{
    public class UltraGridExcelExporter : Component
    {

        /// <summary>Writes one sheet: a header row of captions, then each visible row's cell values.</summary>
        public void Export(UltraGrid grid, string fileName)
        {
            var band = grid.DisplayLayout.Bands[0];
            var cols = band.Columns.Cast<UltraGridColumn>().Where(c => !c.Hidden).ToList();
            var rows = grid.Rows.Cast<UltraGridRow>().Where(r => !r.Hidden && !r.IsFilteredOut).ToList();
            using (var doc = SpreadsheetDocument.Create(fileName, SpreadsheetDocumentType.Workbook))
            {
                var wbPart = doc.AddWorkbookPart();
                wbPart.Workbook = new Workbook();
                var wsPart = wbPart.AddNewPart<WorksheetPart>();
                var data = new SheetData();
                var header = new Row { RowIndex = 1U };
                foreach (var c in cols) header.Append(TextCell(c.Header.Caption));
                data.Append(header);
                uint r = 2;
                foreach (var row in rows)
                {
                    var xr = new Row { RowIndex = r++ };
                    foreach (var c in cols)
                    {
                        var cell = row.Cells[c];
                        var v = cell.Value;
                        bool listed = cell.ResolvedValueList != null;
                        if (!listed && v != null && !(v is DBNull) && IsNumber(v))
                            xr.Append(new Cell { DataType = CellValues.Number, CellValue = new CellValue(Convert.ToDouble(v).ToString("R", CultureInfo.InvariantCulture)) });
                        else if (!listed && v is bool b)
                            xr.Append(new Cell { DataType = CellValues.Boolean, CellValue = new CellValue(b ? "1" : "0") });
                        else
                            xr.Append(TextCell(cell.Text));
                    }
                    data.Append(xr);
                }
                wsPart.Worksheet = new Worksheet(data);
                var sheets = wbPart.Workbook.AppendChild(new Sheets());
                sheets.Append(new Sheet { Id = wbPart.GetIdOfPart(wsPart), SheetId = 1U, Name = string.IsNullOrEmpty(grid.Name) ? "Sheet1" : grid.Name.Length > 31 ? grid.Name.Substring(0, 31) : grid.Name });
                wbPart.Workbook.Save();
            }
        }

        private static Cell TextCell(string text) => new Cell { DataType = CellValues.InlineString, InlineString = new InlineString(new Text(text ?? "") { Space = SpaceProcessingModeValues.Preserve }) };

        private static bool IsNumber(object v) => v is int || v is long || v is short || v is byte || v is decimal || v is double || v is float;
    }
}
