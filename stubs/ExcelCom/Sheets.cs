// Stand-in for Excel's COM Sheets/Worksheets/Charts collections, Worksheet and Chart (see Application.cs):
// sheets are added, named, selected and deleted as the late-bound callers do; a worksheet keeps its cells.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;

namespace Excel
{
    /// <summary>
    /// A workbook keeps one ordered list of worksheets and chart sheets, and a reference to the
    /// active one. Each Sheets collection is a filtered view that rebuilds its member list on every
    /// call, so counts, 1-based indexes and enumeration follow adds and deletes at once. Worksheets
    /// hold a cell map, font rules and column widths. Charts record their type, source range and
    /// legend settings.
    /// </summary>
    internal enum SheetKind { All, Worksheets, Charts }

    public class Sheets : IEnumerable
    {
        private readonly Workbook book;
        private readonly SheetKind kind;

        internal Sheets(Workbook book, SheetKind kind)
        {
            this.book = book;
            this.kind = kind;
        }

        private List<object> Members()
        {
            return book.AllSheets.Where(s => kind == SheetKind.All ||
                                             kind == SheetKind.Worksheets && s is Worksheet ||
                                             kind == SheetKind.Charts && s is Chart).ToList();
        }

        public int Count { get { return Members().Count; } }

        /// <summary>1-based position or the sheet's name.</summary>
        public object this[object Index]
        {
            get
            {
                List<object> members = Members();
                string name = Index as string;
                if (name != null)
                {
                    object found = members.FirstOrDefault(s => string.Equals(SheetName(s), name, StringComparison.OrdinalIgnoreCase));
                    if (found == null) throw new ArgumentException("No sheet named " + name);
                    return found;
                }
                return members[Convert.ToInt32(Index) - 1];
            }
        }

        /// <summary>
        /// Adds a worksheet (or, in Charts, a chart sheet) after After or before Before; with neither,
        /// before the active sheet. The new sheet becomes the active one.
        /// </summary>
        public object Add(object Before = null, object After = null)
        {
            object sheet = kind == SheetKind.Charts
                ? (object)new Chart(book, book.NextChartName())
                : new Worksheet(book, book.NextSheetName());
            int at;
            if (!Arg.IsMissing(After)) at = book.AllSheets.IndexOf(After) + 1;
            else if (!Arg.IsMissing(Before)) at = book.AllSheets.IndexOf(Before);
            else at = Math.Max(0, book.AllSheets.IndexOf(book.ActiveSheet));
            if (at < 0) at = book.AllSheets.Count;
            book.AllSheets.Insert(at, sheet);
            book.ActiveSheet = sheet;
            return sheet;
        }

        /// <summary>Enumerates a snapshot, so sheets can be deleted inside a For Each.</summary>
        public IEnumerator GetEnumerator()
        {
            return Members().GetEnumerator();
        }

        internal static string SheetName(object sheet)
        {
            Worksheet ws = sheet as Worksheet;
            return ws != null ? ws.Name : ((Chart)sheet).Name;
        }
    }

    public class Worksheet
    {
        internal readonly Workbook Book;
        internal readonly SortedDictionary<long, object> Values = new SortedDictionary<long, object>();
        internal readonly List<FontRule> FontRules = new List<FontRule>();
        internal readonly Dictionary<int, double> ColumnWidths = new Dictionary<int, double>();
        private string name;

        internal Worksheet(Workbook book, string name)
        {
            Book = book;
            this.name = name;
        }

        public string Name
        {
            get { return name; }
            set
            {
                if (string.IsNullOrEmpty(value) || value.Length > 31 || value.IndexOfAny(new[] { ':', '\\', '/', '?', '*', '[', ']' }) >= 0)
                    throw new ArgumentException("That sheet name is not allowed: " + value);
                foreach (object other in Book.AllSheets)
                    if (other != this && string.Equals(Sheets.SheetName(other), value, StringComparison.OrdinalIgnoreCase))
                        throw new ArgumentException("That sheet name is already taken: " + value);
                name = value;
            }
        }

        public void Activate()
        {
            Book.ActiveSheet = this;
        }

        public void Select()
        {
            Book.ActiveSheet = this;
        }

        /// <summary>Removes the sheet; a workbook keeps at least one worksheet.</summary>
        public void Delete()
        {
            // Excel asks the user to confirm a deletion while DisplayAlerts is on, but this
            // deletes at once, whatever DisplayAlerts holds.
            if (Book.AllSheets.Count(s => s is Worksheet) <= 1)
                throw new InvalidOperationException("A workbook must contain at least one worksheet.");
            int index = Book.AllSheets.IndexOf(this);
            Book.AllSheets.Remove(this);
            if (Book.ActiveSheet == this) Book.ActiveSheet = Book.AllSheets[Math.Min(index, Book.AllSheets.Count - 1)];
        }

        /// <summary>Cells(row, column) is one cell; Cells with no arguments is the whole sheet.</summary>
        public Range Cells(object RowIndex = null, object ColumnIndex = null)
        {
            if (Arg.IsMissing(RowIndex) && Arg.IsMissing(ColumnIndex))
                return new Range(this, new Area(1, 1, Area.MaxRow, Area.MaxColumn));
            int row = Convert.ToInt32(RowIndex), column = Convert.ToInt32(ColumnIndex);
            return new Range(this, new Area(row, column, row, column));
        }

        /// <summary>Range("A1"), Range("A1:F1,C3"), or the block between two corners, Range("A1", "F1").</summary>
        public Range Range(object Cell1, object Cell2 = null)
        {
            List<Area> areas = Area.Parse(Arg.Text(Cell1));
            if (!Arg.IsMissing(Cell2))
            {
                Range second = Cell2 as Range;
                List<Area> other = second != null ? second.Areas : Area.Parse(Arg.Text(Cell2));
                Area a = areas[0], b = other[0];
                areas = new List<Area> { new Area(Math.Min(a.Row1, b.Row1), Math.Min(a.Col1, b.Col1),
                                                  Math.Max(a.Row2, b.Row2), Math.Max(a.Col2, b.Col2)) };
            }
            return new Range(this, areas);
        }

        /// <summary>Columns("A:F") or Columns(n): whole columns; no argument: every column.</summary>
        public Range Columns(object ColumnIndex = null)
        {
            if (Arg.IsMissing(ColumnIndex)) return new Range(this, new Area(1, 1, Area.MaxRow, Area.MaxColumn));
            string text = ColumnIndex as string;
            if (text == null)
            {
                int c = Convert.ToInt32(ColumnIndex);
                return new Range(this, new Area(1, c, Area.MaxRow, c));
            }
            return new Range(this, Area.Parse(text.Contains(":") ? text : text + ":" + text));
        }
    }

    public class Chart
    {
        private readonly Workbook book;

        internal Chart(Workbook book, string name)
        {
            this.book = book;
            Name = name;
            Legend = new Legend();
        }

        /// <summary>
        /// Excel rejects a duplicate or invalid chart sheet name, but this setter, and Location
        /// through it, accepts any text.
        /// </summary>
        public string Name { get; set; }

        /// <summary>Excel's XlChartType number (e.g. 65 pie, 5 bar, 51 line).</summary>
        public int ChartType { get; set; }

        public bool HasLegend { get; set; }

        public Legend Legend { get; }

        internal Range Source { get; private set; }
        internal int PlotBy { get; private set; }

        public void SetSourceData(object Source, object PlotBy = null)
        {
            this.Source = (Range)Source;
            this.PlotBy = Arg.IsMissing(PlotBy) ? 2 : Convert.ToInt32(PlotBy);
        }

        /// <summary>Where 1 (xlLocationAsNewSheet): the chart stays a chart sheet, named Name.</summary>
        public Chart Location(object Where, object Name = null)
        {
            // Excel also accepts other Where values, such as xlLocationAsObject, which embeds the
            // chart in a worksheet, but here any value other than 1 throws.
            if (Convert.ToInt32(Where) != 1)
                throw new NotSupportedException("Only a chart on its own sheet (xlLocationAsNewSheet) is supported.");
            string name = Arg.Text(Name);
            if (!string.IsNullOrEmpty(name)) this.Name = name;
            return this;
        }

        public void Select()
        {
            book.ActiveSheet = this;
        }
    }

    public class Legend
    {
        /// <summary>Excel's XlLegendPosition number (e.g. -4131 left).</summary>
        public int Position { get; set; }
    }
}
