// Stand-in for SpreadsheetLight's SLTable and SLTableStyleTypeValues (no registry serves SpreadsheetLight):
// an Excel table (ListObject) over a cell range whose first row holds the column headers.
namespace SpreadsheetLight
{
    public enum SLTableStyleTypeValues
    {
        Medium4
    }

    public class SLTable
    {
        internal SLTable(int startRow, int startColumn, int endRow, int endColumn)
        {
            StartRow = startRow;
            StartColumn = startColumn;
            EndRow = endRow;
            EndColumn = endColumn;
        }

        internal int StartRow { get; }
        internal int StartColumn { get; }
        internal int EndRow { get; }
        internal int EndColumn { get; }
        internal SLTableStyleTypeValues? Style { get; private set; }

        /// <summary>The table's name in the workbook; must be unique there and hold no spaces.</summary>
        public string DisplayName { get; set; }

        public bool HasBandedRows { get; set; }

        public void SetTableStyle(SLTableStyleTypeValues style)
        {
            Style = style;
        }
    }
}
