// Stand-in for SpreadsheetLight's SLStyle, SLFont and SLAlignment (no registry serves SpreadsheetLight):
// a cell's font, number format and horizontal alignment, written into the workbook's style sheet on save.
using Color = System.Drawing.Color;
using DocumentFormat.OpenXml.Spreadsheet;

namespace SpreadsheetLight
{
    public class SLStyle
    {
        public SLFont Font { get; set; }

        /// <summary>Excel number format, e.g. "0.00%" or "dd/mm/yyyy hh:MM:ss"; null keeps General.</summary>
        public string FormatCode { get; set; }

        public SLAlignment Alignment { get; set; }
    }

    public class SLFont
    {
        public bool Bold { get; set; }

        /// <summary>Points; 0 keeps the workbook's default size (11).</summary>
        public double FontSize { get; set; }

        /// <summary>Color.Empty keeps the default (automatic) colour.</summary>
        public Color FontColor { get; set; } = Color.Empty;
    }

    public class SLAlignment
    {
        public HorizontalAlignmentValues? Horizontal { get; set; }
    }
}
