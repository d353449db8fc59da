// Stand-in for Excel's COM Range and Font objects (see Application.cs): a set of rectangular cell areas of
// one worksheet whose Value, font (Bold, Name) and column widths (AutoFit) the late-bound callers set.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;

namespace Excel
{
    /// <summary>
    /// A worksheet keeps its cells in a sorted map keyed by row × 16385 + column, so B2 is 2 ×
    /// 16385 + 2 = 32772. A Range is a list of 1-based rectangles over that map. Setting Value
    /// writes or removes one key per cell, Font appends rules, and AutoFit reads the stored cells
    /// back into column widths.
    /// </summary>
    internal struct Area
    {
        public const int MaxRow = 1048576;
        public const int MaxColumn = 16384;
        public readonly int Row1, Col1, Row2, Col2;

        public Area(int row1, int col1, int row2, int col2)
        {
            if (row1 < 1 || col1 < 1 || row2 > MaxRow || col2 > MaxColumn || row1 > row2 || col1 > col2)
                throw new ArgumentOutOfRangeException("area", "Cell references are 1-based and within the sheet.");
            Row1 = row1; Col1 = col1; Row2 = row2; Col2 = col2;
        }

        public bool Contains(int row, int column)
        {
            return row >= Row1 && row <= Row2 && column >= Col1 && column <= Col2;
        }

        /// <summary>Parses A1-style references: "B2", "A1:F1", "A:F", "C1:C10,E1:E10".</summary>
        public static List<Area> Parse(string address)
        {
            if (string.IsNullOrEmpty(address)) throw new ArgumentException("Empty range reference.");
            List<Area> areas = new List<Area>();
            foreach (string part in address.Split(','))
            {
                string[] corners = part.Replace("$", "").Trim().Split(':');
                if (corners.Length > 2) throw new ArgumentException("Bad range reference: " + address);
                int r1, c1, r2, c2;
                ParseCorner(corners[0], out r1, out c1);
                if (corners.Length == 2) ParseCorner(corners[1], out r2, out c2);
                else { r2 = r1; c2 = c1; }
                // A bare column ("A:F") is every row; a bare row ("1:3") every column.
                if (r1 == 0 && r2 == 0) { r1 = 1; r2 = MaxRow; }
                if (c1 == 0 && c2 == 0) { c1 = 1; c2 = MaxColumn; }
                if (r1 == 0 || r2 == 0 || c1 == 0 || c2 == 0) throw new ArgumentException("Bad range reference: " + address);
                areas.Add(new Area(Math.Min(r1, r2), Math.Min(c1, c2), Math.Max(r1, r2), Math.Max(c1, c2)));
            }
            return areas;
        }

        private static void ParseCorner(string text, out int row, out int column)
        {
            int i = 0;
            column = 0;
            while (i < text.Length && char.IsLetter(text[i]))
            {
                column = column * 26 + (char.ToUpperInvariant(text[i]) - 'A' + 1);
                i++;
            }
            row = 0;
            string digits = text.Substring(i);
            if (digits.Length > 0 && !int.TryParse(digits, NumberStyles.None, CultureInfo.InvariantCulture, out row))
                throw new ArgumentException("Bad cell reference: " + text);
            if (column == 0 && row == 0) throw new ArgumentException("Bad cell reference: " + text);
        }
    }

    internal sealed class FontRule
    {
        public List<Area> Areas;
        public bool? Bold;
        public string Name;
    }

    public class Range
    {
        internal readonly Worksheet Sheet;
        internal readonly List<Area> Areas;

        internal Range(Worksheet sheet, Area area) : this(sheet, new List<Area> { area })
        {
        }

        internal Range(Worksheet sheet, List<Area> areas)
        {
            Sheet = sheet;
            Areas = areas;
        }

        internal static long Key(int row, int column)
        {
            return (long)row * (Area.MaxColumn + 1) + column;
        }

        /// <summary>
        /// The first cell's value. Setting it fills every cell of the range. As in Excel, text that reads as a
        /// number is stored as a number, and a leading apostrophe keeps text as text (the apostrophe is dropped).
        /// </summary>
        public object Value
        {
            // Excel returns a two-dimensional array for a range of several cells, but this getter
            // gives only the top-left cell of the first area, or null when that cell is empty.
            get
            {
                object v;
                return Sheet.Values.TryGetValue(Key(Areas[0].Row1, Areas[0].Col1), out v) ? v : null;
            }
            set
            {
                object stored = Store(value);
                // Excel sets a range of any size, but here a range of more than a million cells
                // throws before any cell is written.
                if (Areas.Sum(a => (long)(a.Row2 - a.Row1 + 1) * (a.Col2 - a.Col1 + 1)) > 1000000)
                    throw new NotSupportedException("The stand-in sets values on ranges of up to a million cells.");
                foreach (Area a in Areas)
                    for (int r = a.Row1; r <= a.Row2; r++)
                        for (int c = a.Col1; c <= a.Col2; c++)
                        {
                            if (stored == null) Sheet.Values.Remove(Key(r, c));
                            else Sheet.Values[Key(r, c)] = stored;
                        }
            }
        }

        private static object Store(object value)
        {
            if (value == null || value is DBNull) return null;
            string text = value as string;
            if (text == null) return value;
            if (text.StartsWith("'", StringComparison.Ordinal)) return text.Substring(1);
            double number;
            if (text.Trim().Length > 0 && double.TryParse(text, NumberStyles.Float | NumberStyles.AllowThousands, CultureInfo.CurrentCulture, out number))
                return number;
            return text.Length == 0 ? null : text;
        }

        public Font Font { get { return new Font(this); } }

        /// <summary>The whole columns that the range spans.</summary>
        public Range EntireColumn
        {
            get { return new Range(Sheet, Areas.Select(a => new Area(1, a.Col1, Area.MaxRow, a.Col2)).ToList()); }
        }

        /// <summary>Sets each column of the range to the width of its longest text (within the range's rows).</summary>
        public object AutoFit()
        {
            foreach (Area a in Areas)
                for (int c = a.Col1; c <= a.Col2 && c <= LastUsedColumn(); c++)
                {
                    double width = 0;
                    foreach (KeyValuePair<long, object> cell in Sheet.Values)
                    {
                        int row = (int)(cell.Key / (Area.MaxColumn + 1)), column = (int)(cell.Key % (Area.MaxColumn + 1));
                        if (column != c || row < a.Row1 || row > a.Row2) continue;
                        double factor = WorkbookWriter.IsBold(Sheet, row, column) ? 1.1 : 1.0;
                        // Excel measures the rendered text, but here the width is the displayed
                        // text's length in characters, times 1.1 when bold, plus 1.5.
                        width = Math.Max(width, WorkbookWriter.DisplayText(cell.Value).Length * factor + 1.5);
                    }
                    if (width > 0) Sheet.ColumnWidths[c] = Math.Min(width, 255);
                }
            return true;
        }

        private int LastUsedColumn()
        {
            int last = 0;
            foreach (long key in Sheet.Values.Keys) last = Math.Max(last, (int)(key % (Area.MaxColumn + 1)));
            return last;
        }
    }

    public class Font
    {
        private readonly Range range;

        internal Font(Range range)
        {
            this.range = range;
        }

        public bool Bold
        {
            get { return WorkbookWriter.IsBold(range.Sheet, range.Areas[0].Row1, range.Areas[0].Col1); }
            set { range.Sheet.FontRules.Add(new FontRule { Areas = range.Areas, Bold = value }); }
        }

        public string Name
        {
            get { return WorkbookWriter.FontName(range.Sheet, range.Areas[0].Row1, range.Areas[0].Col1); }
            set { range.Sheet.FontRules.Add(new FontRule { Areas = range.Areas, Name = value }); }
        }
    }
}
