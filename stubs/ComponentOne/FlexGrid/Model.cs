// Stand-in for ComponentOne C1FlexGrid (C1.Win.C1FlexGrid): rows, columns, styles, ranges, tree nodes
// and the event arguments the suite's grids use.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;

namespace C1.Win.C1FlexGrid
{
    /// <summary>What a row and a column share.</summary>
    public abstract class RowCol
    {
        internal C1FlexGridBase grid;
        internal int index = -1;
        bool visible = true;
        CellStyle style;
        internal RowCol(C1FlexGridBase g) { grid = g; }

        public int Index { get { return index; } }
        public Type DataType { get; set; }
        public object UserData { get; set; }
        public string Format { get; set; }
        public bool AllowMerging { get; set; }
        public bool AllowEditing { get; set; } = true;
        public bool AllowSorting { get; set; } = true;
        public TextAlignEnum TextAlign { get; set; } = TextAlignEnum.GeneralCenter;
        public TextAlignEnum TextAlignFixed { get; set; } = TextAlignEnum.GeneralCenter;
        public ImageAlignEnum ImageAlign { get; set; } = ImageAlignEnum.LeftCenter;
        public bool Visible { get { return visible; } set { visible = value; grid?.Changed(); } }

        /// <summary>The row's or column's own style, or Nothing.</summary>
        public CellStyle Style
        {
            get { return style; }
            set { style = value; grid?.Changed(); }
        }
        internal CellStyle OwnStyle { get { return style; } }
    }

    internal class Cell
    {
        public object Data, UserData; public CellStyle Style; public Image Image;
    }

    public class Row : RowCol
    {
        internal readonly Dictionary<Column, Cell> cells = new Dictionary<Column, Cell>();
        internal int level; internal bool isNode, collapsed, isSubtotal; internal Node node;
        internal System.Data.DataRow dataRow;
        internal Row subFirst;
        internal Row(C1FlexGridBase g) : base(g) { }

        /// <summary>
        /// Height is internal in this stub, while the library's Row exposes Height publicly.
        /// </summary>
        internal int Height { get; set; } = -1;
        public object this[int col] { get { return grid.GetData(index, col); } set { grid.SetData(index, col, value); } }
        public object this[string col] { get { return grid.GetData(index, col); } set { grid.SetData(index, col, value); } }
        public bool IsNode { get { return isNode; } set { isNode = value; grid?.Changed(); } }
        public Node Node { get { return node ?? (node = new Node(this)); } }

        internal Cell GetCell(Column c, bool create)
        {
            Cell cell;
            if (!cells.TryGetValue(c, out cell) && create) { cell = new Cell(); cells[c] = cell; }
            return cell;
        }
    }

    public class Column : RowCol
    {
        internal Column(C1FlexGridBase g) : base(g) { }
        public string Name { get; set; }
        public string Caption
        {
            get { return grid.Rows.Fixed > 0 && grid.Rows.Count > 0 ? Convert.ToString(grid.GetData(0, index)) : Name; }
            set { if (grid.Rows.Fixed > 0 && grid.Rows.Count > 0) grid.SetData(0, index, value); }
        }
        public int Width { get; set; } = -1;
        internal int WidthDisplay { get { return Width < 0 ? grid.Cols.DefaultSize : Width; } }
        public string ComboList { get; set; }
        public string EditMask { get; set; }
        public IDictionary DataMap { get; set; }
        public System.Windows.Forms.Control Editor { get; set; }
        public SortFlags Sort { get; set; }
        public bool IsVisible { get { return Visible && WidthDisplay > 0; } }
        public int Left { get { return grid.ColumnLeft(index); } }
        public object this[int row] { get { return grid.GetData(row, index); } set { grid.SetData(row, index, value); } }
    }

    public class RowCollection : IEnumerable
    {
        readonly C1FlexGridBase grid; internal readonly List<Row> list = new List<Row>();
        int fixedRows = 1;
        internal RowCollection(C1FlexGridBase g) { grid = g; }

        public int Count
        {
            get { return list.Count; }
            set
            {
                while (list.Count > value) list.RemoveAt(list.Count - 1);
                while (list.Count < value) { var r = new Row(grid); r.index = list.Count; list.Add(r); }
                grid.Changed();
            }
        }
        public int Fixed { get { return fixedRows; } set { fixedRows = value; if (Count < value) Count = value; grid.Changed(); } }
        public int DefaultSize { get; set; } = 18;
        public Row this[int i] { get { return list[i]; } }
        public Row Add() { var r = new Row(grid); r.index = list.Count; list.Add(r); grid.Changed(); return r; }
        public void Remove(int i) { list.RemoveAt(i); Renumber(); grid.Changed(); }
        public IEnumerator GetEnumerator() { return list.ToArray().GetEnumerator(); }
        internal void Renumber() { for (int i = 0; i < list.Count; i++) list[i].index = i; }
        internal void InsertRow(int i, Row r) { list.Insert(i, r); Renumber(); }
    }

    public class ColumnCollection : IEnumerable
    {
        readonly C1FlexGridBase grid; internal readonly List<Column> list = new List<Column>();
        int fixedCols = 1;
        internal ColumnCollection(C1FlexGridBase g) { grid = g; }

        public int Count
        {
            get { return list.Count; }
            set
            {
                while (list.Count > value) list.RemoveAt(list.Count - 1);
                while (list.Count < value) { var c = new Column(grid); c.index = list.Count; list.Add(c); }
                grid.Changed();
            }
        }
        public int Fixed { get { return fixedCols; } set { fixedCols = value; if (Count < value) Count = value; grid.Changed(); } }
        public int Frozen { get; set; }
        /// <summary>
        /// DefaultSize is internal in this stub, while the library lets callers read and set the
        /// default column width publicly, as the row collection here does.
        /// </summary>
        internal int DefaultSize { get; set; } = 75;
        public int MaxSize { get; set; }
        public Column this[int i] { get { return list[i]; } }
        public Column this[string name]
        {
            get
            {
                foreach (var c in list) if (string.Equals(c.Name, name, StringComparison.OrdinalIgnoreCase)) return c;
                throw new ArgumentException("No column named '" + name + "'.");
            }
        }
        public Column Add() { var c = new Column(grid); c.index = list.Count; list.Add(c); grid.Changed(); return c; }
        public Column Insert(int i) { var c = new Column(grid); list.Insert(i, c); Renumber(); grid.Changed(); return c; }
        public void Remove(Column c) { list.Remove(c); foreach (var r in grid.Rows.list) r.cells.Remove(c); Renumber(); grid.Changed(); }
        public void Move(int from, int to)
        {
            var c = list[from]; list.RemoveAt(from); list.Insert(Math.Max(0, Math.Min(to, list.Count)), c); Renumber(); grid.Changed();
        }
        public IEnumerator GetEnumerator() { return list.ToArray().GetEnumerator(); }
        internal void Renumber() { for (int i = 0; i < list.Count; i++) list[i].index = i; }
        internal int IndexOf(string name)
        {
            for (int i = 0; i < list.Count; i++) if (string.Equals(list[i].Name, name, StringComparison.OrdinalIgnoreCase)) return i;
            return -1;
        }
    }

    /// <summary>A named set of cell appearance settings; unset values come from the style it is based on.</summary>
    public class CellStyle
    {
        internal CellStyle basedOn;
        Color? back, fore; Font font; string format; bool? wrap; TextAlignEnum? align;
        internal Func<Font> defaultFont;
        internal CellStyle(string name, CellStyle basedOn) { Name = name; this.basedOn = basedOn; }

        public string Name { get; internal set; }
        public Color BackColor { get { return back ?? basedOn?.BackColor ?? SystemColors.Window; } set { back = value; } }
        public Color ForeColor { get { return fore ?? basedOn?.ForeColor ?? SystemColors.WindowText; } set { fore = value; } }
        public Font Font { get { return font ?? basedOn?.Font ?? defaultFont?.Invoke() ?? Control_DefaultFont; } set { font = value; } }
        public string Format { get { return format ?? basedOn?.Format; } set { format = value; } }
        public bool WordWrap { get { return wrap ?? basedOn?.WordWrap ?? false; } set { wrap = value; } }
        /// <summary>
        /// TextAlign and HasTextAlign are internal in this stub, while the library's CellStyle
        /// exposes TextAlign publicly.
        /// </summary>
        internal TextAlignEnum TextAlign { get { return align ?? basedOn?.TextAlign ?? TextAlignEnum.GeneralCenter; } set { align = value; } }
        internal bool HasTextAlign { get { return align.HasValue || (basedOn != null && basedOn.HasTextAlign); } }
        static Font Control_DefaultFont { get { return System.Windows.Forms.Control.DefaultFont; } }

        /// <summary>Reads "Key:Value;" pairs as written in a grid's StyleInfo.</summary>
        internal void Parse(string definition)
        {
            foreach (var part in definition.Split(';'))
            {
                int i = part.IndexOf(':'); if (i <= 0) continue;
                string k = part.Substring(0, i).Trim(), v = part.Substring(i + 1).Trim();
                try
                {
                    var cc = new ColorConverter();
                    switch (k)
                    {
                        case "BackColor": BackColor = (Color)cc.ConvertFromInvariantString(v); break;
                        case "ForeColor": ForeColor = (Color)cc.ConvertFromInvariantString(v); break;
                        case "Font": Font = (Font)new FontConverter().ConvertFromInvariantString(v); break;
                        case "Format": Format = v; break;
                        case "WordWrap": WordWrap = string.Equals(v, "true", StringComparison.OrdinalIgnoreCase); break;
                        case "TextAlign": TextAlign = (TextAlignEnum)Enum.Parse(typeof(TextAlignEnum), v); break;
                    }
                }
                catch (Exception) { /* a value this stand-in cannot read keeps the inherited one */ }
            }
        }
    }

    public class CellStyleCollection
    {
        readonly Dictionary<string, CellStyle> styles = new Dictionary<string, CellStyle>(StringComparer.OrdinalIgnoreCase);
        internal CellStyleCollection(Func<Font> font)
        {
            var normal = new CellStyle("Normal", null) { defaultFont = font };
            styles["Normal"] = normal;
            Add("Alternate", normal);
            var fx = Add("Fixed", normal); fx.BackColor = SystemColors.Control; fx.ForeColor = SystemColors.ControlText;
            var hl = Add("Highlight", normal); hl.BackColor = SystemColors.Highlight; hl.ForeColor = SystemColors.HighlightText;
            var fc = Add("Focus", normal); fc.BackColor = SystemColors.Window;
            var ea = Add("EmptyArea", normal); ea.BackColor = SystemColors.AppWorkspace;
            Color[] sub = { Color.FromArgb(0, 0, 128), Color.FromArgb(64, 64, 160), Color.FromArgb(128, 128, 192), Color.FromArgb(192, 192, 224), Color.FromArgb(224, 224, 240), Color.FromArgb(240, 240, 250) };
            for (int i = 0; i < 6; i++)
            {
                var s = Add("Subtotal" + i, normal); s.BackColor = sub[i]; s.ForeColor = i < 2 ? Color.White : Color.Black;
            }
        }
        public CellStyle this[string name] { get { CellStyle s; return styles.TryGetValue(name, out s) ? s : null; } }
        public CellStyle this[CellStyleEnum e] { get { return this[e.ToString()]; } }
        public CellStyle Normal { get { return this["Normal"]; } }
        public CellStyle Alternate { get { return this["Alternate"]; } }
        public CellStyle Fixed { get { return this["Fixed"]; } }
        public CellStyle Highlight { get { return this["Highlight"]; } }
        public CellStyle Focus { get { return this["Focus"]; } }
        public CellStyle EmptyArea { get { return this["EmptyArea"]; } }
        public CellStyle Add(string name) { return Add(name, Normal); }
        public CellStyle Add(string name, string basedOn) { return Add(name, this[basedOn] ?? Normal); }
        public CellStyle Add(string name, CellStyle basedOn)
        {
            CellStyle s;
            if (styles.TryGetValue(name, out s)) return s;
            s = new CellStyle(name, basedOn); styles[name] = s; return s;
        }
    }

    /// <summary>A block of cells; setting Data or UserData sets every cell in it.</summary>
    public class CellRange
    {
        /// <summary>
        /// CellRange is a class in this stub, so copies of a range share one set of corners, while
        /// the library's CellRange is a struct that is copied on assignment.
        /// </summary>
        readonly C1FlexGridBase grid;
        public int r1, r2;
        /// <summary>
        /// c1 and c2 are internal in this stub, while the library's CellRange exposes them as
        /// public fields beside r1 and r2.
        /// </summary>
        internal int c1, c2;
        internal CellRange(C1FlexGridBase g, int row1, int col1, int row2, int col2)
        { grid = g; r1 = Math.Min(row1, row2); r2 = Math.Max(row1, row2); c1 = Math.Min(col1, col2); c2 = Math.Max(col1, col2); }
        public object Data
        {
            get { return grid.GetData(r1, c1); }
            set { for (int r = r1; r <= r2; r++) for (int c = c1; c <= c2; c++) grid.SetData(r, c, value); }
        }
        public object UserData
        {
            get { return grid.GetUserData(r1, c1); }
            set { for (int r = r1; r <= r2; r++) for (int c = c1; c <= c2; c++) grid.SetUserData(r, c, value); }
        }
    }

    /// <summary>The outline node of a row: rows after a node row belong to it until the next node of the same or a lower level.</summary>
    public class Node
    {
        readonly Row row;
        internal Node(Row r) { row = r; }
        public int Level { get { return row.level; } set { row.level = value; row.grid?.Changed(); } }
        public bool Collapsed { get { return row.collapsed; } set { row.collapsed = value; row.grid?.Changed(); } }
        /// <summary>The node's row and the rows of its children, across all columns.</summary>
        public CellRange GetCellRange() { var g = row.grid; return new CellRange(g, row.index, 0, g.LastDescendant(row.index), g.Cols.Count - 1); }

        /// <summary>Moves this node with its children to be the last child of another node.</summary>
        public void Move(NodeMoveEnum how, Node target)
        {
            var g = row.grid; var list = g.Rows.list;
            int start = row.index, end = g.LastDescendant(start);
            if (target.row.index >= start && target.row.index <= end) return;
            var block = list.GetRange(start, end - start + 1);
            list.RemoveRange(start, block.Count); g.Rows.Renumber();
            int delta = target.Level + 1 - row.level;
            foreach (var r in block) r.level += delta;
            int at = g.LastDescendant(target.row.index) + 1;
            list.InsertRange(at, block); g.Rows.Renumber(); g.Changed();
        }
    }

    public class GridTree
    {
        readonly C1FlexGridBase grid; int column = -1; TreeStyleFlags style = TreeStyleFlags.Complete;
        internal GridTree(C1FlexGridBase g) { grid = g; }
        public int Column { get { return column; } set { column = value; grid.Changed(); } }
        public TreeStyleFlags Style { get { return style; } set { style = value; grid.Changed(); } }
        /// <summary>
        /// Indent is internal in this stub, while the library's GridTree exposes it publicly.
        /// </summary>
        internal int Indent { get; set; } = 12;
    }

    public class RowColEventArgs : EventArgs
    {
        public RowColEventArgs(int row, int col) { Row = row; Col = col; }
        public int Row { get; }
        public int Col { get; }
        public bool Cancel { get; set; }
    }

    public class ValidateEditEventArgs : RowColEventArgs
    {
        public ValidateEditEventArgs(int row, int col, CheckEnum check) : base(row, col) { Checkbox = check; }
        public CheckEnum Checkbox { get; }
    }

    public class RangeEventArgs : EventArgs
    {
        public RangeEventArgs(CellRange oldRange, CellRange newRange) { OldRange = oldRange; NewRange = newRange; }
        public CellRange OldRange { get; }
        public CellRange NewRange { get; }
    }

    public class SortColEventArgs : EventArgs
    {
        public SortColEventArgs(int col, SortFlags order) { Col = col; Order = order; }
        public int Col { get; }
        public SortFlags Order { get; }
    }

    public class DragRowColEventArgs : EventArgs
    {
        public DragRowColEventArgs(int col, int position) { Col = col; Position = position; }
        public int Col { get; }
        public int Position { get; }
        public bool Cancel { get; set; }
    }

    public class BeforeMouseDownEventArgs : System.Windows.Forms.MouseEventArgs
    {
        public BeforeMouseDownEventArgs(System.Windows.Forms.MouseEventArgs e) : base(e.Button, e.Clicks, e.X, e.Y, e.Delta) { }
        public bool Cancel { get; set; }
    }

    public class OwnerDrawCellEventArgs : EventArgs
    {
        readonly C1FlexGridBase grid; internal bool drawn;
        internal OwnerDrawCellEventArgs(C1FlexGridBase g, Graphics gr, int row, int col, Rectangle bounds, CellStyle style, string text)
        { grid = g; Graphics = gr; Row = row; Col = col; Bounds = bounds; Style = style; Text = text; }
        public Graphics Graphics { get; }
        public int Row { get; }
        public int Col { get; }
        public Rectangle Bounds { get; }
        /// <summary>
        /// Style, Text and Handled are internal in this stub, while the library's
        /// OwnerDrawCellEventArgs lets handlers set them publicly to change how a cell is drawn.
        /// </summary>
        internal CellStyle Style { get; set; }
        internal string Text { get; set; }
        internal bool Handled { get; set; }
        /// <summary>Draws the cell as the grid would, so the handler can draw over it.</summary>
        public void DrawCell() { grid.DrawCellContent(Graphics, Row, Col, Bounds, Style, Text); drawn = true; Handled = true; }
    }

    public delegate void RowColEventHandler(object sender, RowColEventArgs e);
    public delegate void ValidateEditEventHandler(object sender, ValidateEditEventArgs e);
    public delegate void RangeEventHandler(object sender, RangeEventArgs e);
    public delegate void SortColEventHandler(object sender, SortColEventArgs e);
    public delegate void DragRowColEventHandler(object sender, DragRowColEventArgs e);
    public delegate void BeforeMouseDownEventHandler(object sender, BeforeMouseDownEventArgs e);
    public delegate void OwnerDrawCellEventHandler(object sender, OwnerDrawCellEventArgs e);
}
