// Stand-in for ComponentOne C1FlexGrid (C1.Win.C1FlexGrid.C1FlexGrid): a custom-drawn grid addressed by
// row and column, with fixed rows/columns, styles, editing, sorting, subtotals/outline tree, printing and
// saving, carrying only the members the suite's screens call.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Drawing.Printing;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Forms;

namespace C1.Win.C1FlexGrid
{
    public class C1FlexGrid : C1FlexGridBase { }

    [DesignerCategory("Code")]
    public class C1FlexGridBase : Control, ISupportInitialize
    {
        readonly RowCollection rows; readonly ColumnCollection cols; readonly CellStyleCollection styles;
        readonly GridTree tree;
        readonly VScrollBar vbar = new VScrollBar(); readonly HScrollBar hbar = new HScrollBar();
        int row = -1, col = -1, rowSel = -1, colSel = -1, scrollRow, scrollCol, updating;
        bool redraw = true, inSetData;
        object dataSource;

        public C1FlexGridBase()
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.UserPaint | ControlStyles.ResizeRedraw | ControlStyles.Selectable, true);
            rows = new RowCollection(this); cols = new ColumnCollection(this);
            styles = new CellStyleCollection(() => Font);
            tree = new GridTree(this);
            rows.Count = 50; cols.Count = 10;
            vbar.Dock = DockStyle.Right; hbar.Dock = DockStyle.Bottom;
            vbar.Visible = hbar.Visible = false;
            vbar.Scroll += (s, e) => { scrollRow = vbar.Value; Invalidate(); };
            hbar.Scroll += (s, e) => { scrollCol = hbar.Value; Invalidate(); };
            Controls.Add(vbar); Controls.Add(hbar);
            BackColor = SystemColors.Window;
            TabStop = true;
        }

        // ------------------------------------------------------------------ structure
        public RowCollection Rows { get { return rows; } }
        public ColumnCollection Cols { get { return cols; } }
        public CellStyleCollection Styles { get { return styles; } }
        public GridTree Tree { get { return tree; } }

        public bool AllowEditing { get; set; } = true;
        /// <summary>When set, moving down from the last row while editing adds a new row.</summary>
        public bool AllowAddNew { get; set; }
        public AllowSortingEnum AllowSorting { get; set; } = AllowSortingEnum.SingleColumn;
        public AllowMergingEnum AllowMerging { get; set; } = AllowMergingEnum.None;
        public AllowDraggingEnum AllowDragging { get; set; } = AllowDraggingEnum.Columns;
        public SelectionModeEnum SelectionMode { get; set; } = SelectionModeEnum.Default;
        public SubtotalPositionEnum SubtotalPosition { get; set; } = SubtotalPositionEnum.AboveData;
        public DrawModeEnum DrawMode { get; set; } = DrawModeEnum.Normal;
        public KeyActionEnum KeyActionTab { get; set; } = KeyActionEnum.None;
        /// <summary>
        /// Stored but never read when painting, so every value draws the same; in ComponentOne a
        /// visual style changes the look of the grid's built-in styles.
        /// </summary>
        public VisualStyle VisualStyle { get; set; }
        public Util.BaseControls.BorderStyleEnum BorderStyle { get; set; } = Util.BaseControls.BorderStyleEnum.FixedSingle;
        /// <summary>
        /// Never read, so truncated cells show no label; in ComponentOne this shows a cell's full
        /// text in a tooltip when it does not fit.
        /// </summary>
        public bool ShowCellLabels { get; set; }
        /// <summary>Items offered when the next cell is edited ("a|b", leading "|" = free text, "..." = button).</summary>
        public string ComboList { get; set; }
        public string EditMask { get; set; }

        /// <summary>The column layout as the designer writes it: "count,fixed,...,defaultWidth,Columns:".</summary>
        public string ColumnInfo
        {
            // Only the column count, the fixed count and the default width are written, and
            // nothing follows "Columns:"; in ComponentOne each column's own settings are
            // serialised after that marker.
            get { return string.Format("{0},{1},0,0,0,{2},Columns:", cols.Count, cols.Fixed, cols.DefaultSize); }
            set
            {
                // Everything after "Columns:" is dropped here, so per-column widths, names and
                // captions in a designer string are not applied, unlike ComponentOne, which
                // restores them.
                var parts = (value ?? "").Split(new[] { "Columns:" }, StringSplitOptions.None)[0].Split(',');
                int n;
                if (parts.Length > 0 && int.TryParse(parts[0], out n)) cols.Count = n;
                if (parts.Length > 1 && int.TryParse(parts[1], out n)) cols.Fixed = n;
                if (parts.Length > 5 && int.TryParse(parts[5], out n) && n > 0) cols.DefaultSize = n;
            }
        }

        /// <summary>Named style definitions "Name{Key:Value;...}" as the designer writes them.</summary>
        public string StyleInfo
        {
            // Always an empty string in this stub, so styles set through the setter or in code
            // cannot be read back; ComponentOne returns the serialised style definitions.
            get { return ""; }
            set
            {
                if (string.IsNullOrEmpty(value)) return;
                foreach (var def in value.Split('}'))
                {
                    int i = def.IndexOf('{'); if (i <= 0) continue;
                    string name = def.Substring(0, i).Trim();
                    if (name.Length > 0) styles.Add(name).Parse(def.Substring(i + 1));
                }
            }
        }

        public bool Redraw { get { return redraw; } set { redraw = value; if (value) Changed(); } }
        /// <summary>The designer's initialisation brackets: painting waits until EndInit.</summary>
        public void BeginInit() { updating++; }
        public void EndInit() { EndUpdate(); }
        public void BeginUpdate() { updating++; }
        public void EndUpdate() { if (updating > 0) updating--; Changed(); }

        internal void Changed()
        {
            if (updating > 0 || !redraw) return;
            if (row >= rows.Count) row = rowSel = rows.Count - 1;
            if (col >= cols.Count) col = colSel = cols.Count - 1;
            Invalidate();
        }

        // ------------------------------------------------------------------ data
        public object this[int r, int c] { get { return GetData(r, c); } set { SetData(r, c, value); } }
        public object this[int r, string c] { get { return GetData(r, c); } set { SetData(r, c, value); } }

        int ColIndex(string name)
        {
            int i = cols.IndexOf(name);
            if (i < 0) throw new ArgumentException("No column named '" + name + "'.");
            return i;
        }

        public object GetData(int r, int c)
        {
            if (r < 0 || r >= rows.Count || c < 0 || c >= cols.Count) return null;
            var cell = rows[r].GetCell(cols[c], false);
            return cell == null ? null : cell.Data;
        }
        public object GetData(int r, string c) { return GetData(r, ColIndex(c)); }

        public bool SetData(int r, int c, object value) { return SetData(r, c, value, true); }
        public bool SetData(int r, string c, object value) { return SetData(r, ColIndex(c), value, true); }
        public bool SetData(int r, int c, object value, bool coerce)
        {
            var rw = rows[r]; var column = cols[c];
            if (coerce && r >= rows.Fixed && !rw.isSubtotal)
            {
                value = Coerce(value, column.DataType);
                // a value that doesn't convert to the column's DataType is refused: the cell keeps what it had
                if (value != null && !(value is DBNull) && column.DataType != null && !column.DataType.IsInstanceOfType(value)) return false;
            }
            var cell = rw.GetCell(column, true);
            // An empty cell given no value stays unchanged: no CellChanged.
            bool unchanged = (cell.Data == null || cell.Data is DBNull) && (value == null || value is DBNull);
            cell.Data = value;
            if (rw.dataRow != null && !string.IsNullOrEmpty(column.Name) && rw.dataRow.Table.Columns.Contains(column.Name))
            {
                try { rw.dataRow[column.Name] = value ?? DBNull.Value; } catch (Exception) { }
            }
            if (!inSetData && !unchanged)
            {
                inSetData = true;
                try { CellChanged?.Invoke(this, new RowColEventArgs(r, c)); } finally { inSetData = false; }
            }
            Changed();
            return true;
        }

        static object Coerce(object value, Type t)
        {
            if (t == null || value == null || t.IsInstanceOfType(value)) return value;
            // DBNull, like a blank text, is no value of the column's type: the cell is left empty, as a bound row's NULL is
            if (value is DBNull || (value is string && ((string)value).Trim().Length == 0 && t != typeof(string))) return null;
            try { return Convert.ChangeType(value, t, CultureInfo.CurrentCulture); }
            catch (Exception) { return value; }
        }

        public object GetUserData(int r, int c) { var cell = rows[r].GetCell(cols[c], false); return cell == null ? null : cell.UserData; }
        public object GetUserData(int r, string c) { return GetUserData(r, ColIndex(c)); }
        public void SetUserData(int r, int c, object value) { rows[r].GetCell(cols[c], true).UserData = value; }
        public Image GetCellImage(int r, int c) { var cell = rows[r].GetCell(cols[c], false); return cell == null ? null : cell.Image; }
        public void SetCellImage(int r, int c, Image img) { rows[r].GetCell(cols[c], true).Image = img; Changed(); }
        public CellStyle GetCellStyle(int r, int c) { var cell = rows[r].GetCell(cols[c], false); return cell == null ? null : cell.Style; }
        public void SetCellStyle(int r, int c, CellStyle s) { rows[r].GetCell(cols[c], true).Style = s; Changed(); }
        public void SetCellStyle(int r, int c, string styleName) { SetCellStyle(r, c, styles[styleName]); }
        public CellRange GetCellRange(int r1, int c1, int r2, int c2) { return new CellRange(this, r1, c1, r2, c2); }

        public string GetDataDisplay(int r, string c) { return GetDataDisplay(r, ColIndex(c)); }
        /// <summary>The text a cell shows: DataMap entry, else the value in the column's format.</summary>
        public string GetDataDisplay(int r, int c)
        {
            var v = GetData(r, c);
            if (v == null || v is DBNull) return "";
            var column = cols[c];
            if (r >= rows.Fixed && column.DataMap != null && column.DataMap.Contains(v)) return Convert.ToString(column.DataMap[v]);
            var cell = rows[r].GetCell(column, false);
            string fmt = cell?.Style?.Format;
            if (string.IsNullOrEmpty(fmt) && r >= rows.Fixed) fmt = column.Format;
            if (string.IsNullOrEmpty(fmt) && r >= rows.Fixed && rows[r].OwnStyle != null) fmt = rows[r].OwnStyle.Format;
            if (!string.IsNullOrEmpty(fmt) && v is IFormattable && !(v is string))
            {
                try { return ((IFormattable)v).ToString(fmt, CultureInfo.CurrentCulture); } catch (FormatException) { }
            }
            if (v is DateTime && string.IsNullOrEmpty(fmt))
            {
                var d = (DateTime)v; return d.TimeOfDay == TimeSpan.Zero ? d.ToShortDateString() : d.ToString(CultureInfo.CurrentCulture);
            }
            return Convert.ToString(v, CultureInfo.CurrentCulture);
        }

        public object DataSource
        {
            get { return dataSource; }
            // Bind copies the source's rows and values into cells once, at assignment; later
            // changes to the table or view do not appear until DataSource is set again, whereas
            // ComponentOne follows the bound source as it changes. Edits still go back to the
            // bound DataRow through SetData.
            set { dataSource = value; Bind(); }
        }

        void Bind()
        {
            DataTable table = dataSource as DataTable;
            IEnumerable<DataRow> source = null;
            if (dataSource is DataView) { table = ((DataView)dataSource).Table; source = ((DataView)dataSource).Cast<DataRowView>().Select(v => v.Row); }
            else if (dataSource is DataSet && ((DataSet)dataSource).Tables.Count > 0) table = ((DataSet)dataSource).Tables[0];
            if (table == null) { rows.Count = rows.Fixed; return; }
            if (source == null) source = table.Rows.Cast<DataRow>().Where(r => r.RowState != DataRowState.Deleted);
            BeginUpdate();
            try
            {
                int fixedCols = cols.Fixed;
                rows.list.Clear(); rows.Count = Math.Max(1, rows.Fixed);
                cols.list.Clear(); cols.Count = fixedCols + table.Columns.Count;
                for (int i = 0; i < table.Columns.Count; i++)
                {
                    var c = cols[fixedCols + i]; var dc = table.Columns[i];
                    c.Name = dc.ColumnName; c.DataType = dc.DataType; c.Caption = dc.Caption;
                }
                foreach (var dr in source)
                {
                    var r = rows.Add(); r.dataRow = dr;
                    for (int i = 0; i < table.Columns.Count; i++)
                    {
                        var v = dr[i]; r.GetCell(cols[fixedCols + i], true).Data = v is DBNull ? null : v;
                    }
                }
            }
            finally { EndUpdate(); }
        }

        /// <summary>Empties every cell and gives the columns back their default settings (the counts stay).</summary>
        public void Clear()
        {
            foreach (var r in rows.list) r.cells.Clear();
            int n = cols.Count; cols.list.Clear(); cols.Count = n;
            Changed();
        }

        /// <summary>Adds a row whose tab-separated fields fill the cells from the first column.</summary>
        public Row AddItem(string item)
        {
            var r = rows.Add(); var f = (item ?? "").Split('\t');
            for (int i = 0; i < f.Length && i < cols.Count; i++) SetData(r.Index, i, f[i]);
            return r;
        }
        public void RemoveItem(int index) { rows.Remove(index); }

        // ------------------------------------------------------------------ selection
        public int Row { get { return row; } set { Select(value, col < 0 ? cols.Fixed : col); } }
        public int Col { get { return col; } set { Select(row < 0 ? rows.Fixed : row, value); } }
        public int RowSel { get { return rowSel; } set { rowSel = value; Changed(); } }
        public int ColSel { get { return colSel; } set { colSel = value; Changed(); } }
        public int MouseRow { get; private set; } = -1;
        public int MouseCol { get; private set; } = -1;
        internal CellRange Selection { get { return new CellRange(this, row, col, rowSel, colSel); } }

        public void Select(int r, int c) { Select(r, c, r, c); }
        public void Select(int r1, int c1, int r2, int c2)
        {
            if (!FinishEditing(false)) return;
            var old = Selection;
            bool moved = r1 != row || c1 != col;
            row = r1; col = c1; rowSel = r2; colSel = c2;
            if (moved) RowColChange?.Invoke(this, EventArgs.Empty);
            SelChange?.Invoke(this, EventArgs.Empty);
            AfterSelChange?.Invoke(this, new RangeEventArgs(old, Selection));
            ShowCell(r1, c1);
            Changed();
        }

        public int TopRow
        {
            get { var l = ScrollRows(); return l.Count == 0 ? rows.Fixed : l[Math.Min(scrollRow, l.Count - 1)]; }
            set { var l = ScrollRows(); int p = l.IndexOf(value); if (p >= 0) { scrollRow = p; Changed(); } }
        }
        public int LeftCol
        {
            get { var l = ScrollCols(); return l.Count == 0 ? cols.Fixed : l[Math.Min(scrollCol, l.Count - 1)]; }
            set { var l = ScrollCols(); int p = l.IndexOf(value); if (p >= 0) { scrollCol = p; Changed(); } }
        }
        public int BottomRow
        {
            get
            {
                LayoutCells(out var dr, out var dc);
                var last = dr.Where(d => d.Pos + d.Size <= DataHeight).LastOrDefault();
                return last == null ? TopRow : last.Index;
            }
        }

        // ------------------------------------------------------------------ layout
        internal class Span { public int Index, Pos, Size; }
        int DataWidth { get { return ClientSize.Width - (vbar.Visible ? vbar.Width : 0); } }
        int DataHeight { get { return ClientSize.Height - (hbar.Visible ? hbar.Height : 0); } }
        int RowHeight(Row r) { return r.Height >= 0 ? r.Height : Math.Max(rows.DefaultSize, Font.Height + 4); }

        /// <summary>
        /// Rows hidden inside collapsed nodes: a node's children are the rows after it up to the next node
        /// of the same or a lower level, or the rows before it for subtotals placed below their data.
        /// </summary>
        bool[] CollapsedRows()
        {
            var hidden = new bool[rows.Count];
            for (int i = rows.Fixed; i < rows.Count; i++)
            {
                var r = rows[i];
                if (!r.isNode || !r.collapsed) continue;
                int step = r.isSubtotal && SubtotalPosition == SubtotalPositionEnum.BelowData ? -1 : 1;
                for (int k = i + step; k >= rows.Fixed && k < rows.Count; k += step)
                {
                    if (rows[k].isNode && rows[k].level <= r.level) break;
                    hidden[k] = true;
                }
            }
            return hidden;
        }

        /// <summary>The scrollable rows that can be shown (visible, not inside a collapsed node).</summary>
        List<int> ScrollRows()
        {
            var l = new List<int>(); var hidden = CollapsedRows();
            for (int i = rows.Fixed; i < rows.Count; i++) if (rows[i].Visible && !hidden[i]) l.Add(i);
            return l;
        }
        List<int> ScrollCols()
        {
            var l = new List<int>();
            for (int i = cols.Fixed + cols.Frozen; i < cols.Count; i++) if (cols[i].Visible) l.Add(i);
            return l;
        }

        void LayoutCells(out List<Span> dr, out List<Span> dc)
        {
            dr = new List<Span>(); dc = new List<Span>();
            int y = 0;
            for (int i = 0; i < Math.Min(rows.Fixed, rows.Count); i++) if (rows[i].Visible) { int h = RowHeight(rows[i]); dr.Add(new Span { Index = i, Pos = y, Size = h }); y += h; }
            var sr = ScrollRows(); scrollRow = Math.Max(0, Math.Min(scrollRow, Math.Max(0, sr.Count - 1)));
            for (int k = scrollRow; k < sr.Count && y < DataHeight; k++) { int h = RowHeight(rows[sr[k]]); dr.Add(new Span { Index = sr[k], Pos = y, Size = h }); y += h; }
            int x = 0;
            for (int i = 0; i < Math.Min(cols.Fixed + cols.Frozen, cols.Count); i++) if (cols[i].Visible) { int w = cols[i].WidthDisplay; dc.Add(new Span { Index = i, Pos = x, Size = w }); x += w; }
            var sc = ScrollCols(); scrollCol = Math.Max(0, Math.Min(scrollCol, Math.Max(0, sc.Count - 1)));
            for (int k = scrollCol; k < sc.Count && x < DataWidth; k++) { int w = cols[sc[k]].WidthDisplay; dc.Add(new Span { Index = sc[k], Pos = x, Size = w }); x += w; }
        }

        void UpdateScrollBars()
        {
            var sr = ScrollRows(); var sc = ScrollCols();
            int fixedH = 0; for (int i = 0; i < Math.Min(rows.Fixed, rows.Count); i++) if (rows[i].Visible) fixedH += RowHeight(rows[i]);
            int totalH = fixedH + sr.Sum(i => RowHeight(rows[i]));
            int fixedW = 0; for (int i = 0; i < Math.Min(cols.Fixed + cols.Frozen, cols.Count); i++) if (cols[i].Visible) fixedW += cols[i].WidthDisplay;
            int totalW = fixedW + sc.Sum(i => cols[i].WidthDisplay);
            bool v = totalH > ClientSize.Height, h = totalW > ClientSize.Width - (v ? vbar.Width : 0);
            if (h && !v) v = totalH > ClientSize.Height - hbar.Height;
            if (vbar.Visible != v) vbar.Visible = v;
            if (hbar.Visible != h) hbar.Visible = h;
            if (v) { vbar.Minimum = 0; vbar.Maximum = Math.Min(FirstInView(sr, i => RowHeight(rows[i]), DataHeight - fixedH, sr.Count - 1), Math.Max(0, sr.Count - 1)); vbar.LargeChange = 1; vbar.Value = scrollRow = Math.Min(scrollRow, vbar.Maximum); }
            else scrollRow = 0;
            if (h) { hbar.Minimum = 0; hbar.Maximum = Math.Min(FirstInView(sc, i => cols[i].WidthDisplay, DataWidth - fixedW, sc.Count - 1), Math.Max(0, sc.Count - 1)); hbar.LargeChange = 1; hbar.Value = scrollCol = Math.Min(scrollCol, hbar.Maximum); }
            else scrollCol = 0;
        }

        /// <summary>The first scroll position from which the items up to l[p] fit in the space (the last one's is the scroll range's end).</summary>
        static int FirstInView(List<int> l, Func<int, int> size, int avail, int p)
        {
            int s = 0, top = p;
            while (top >= 0 && s + size(l[top]) <= avail) { s += size(l[top]); top--; }
            return top + 1;
        }

        internal int ColumnLeft(int c)
        {
            int x = 0;
            for (int i = 0; i < c && i < cols.Count; i++) if (cols[i].Visible) x += cols[i].WidthDisplay;
            return x;
        }

        /// <summary>Scrolls so that a cell is in view.</summary>
        internal void ShowCell(int r, int c)
        {
            var sr = ScrollRows(); int p = sr.IndexOf(r);
            if (p >= 0)
            {
                if (p < scrollRow) scrollRow = p;
                else
                {
                    int avail = DataHeight; for (int i = 0; i < Math.Min(rows.Fixed, rows.Count); i++) if (rows[i].Visible) avail -= RowHeight(rows[i]);
                    scrollRow = Math.Max(scrollRow, FirstInView(sr, i => RowHeight(rows[i]), avail, p));
                }
            }
            var sc = ScrollCols(); int q = sc.IndexOf(c);
            if (q >= 0 && q < scrollCol) scrollCol = q;
            else if (q >= 0)
            {
                int avail = DataWidth; for (int i = 0; i < Math.Min(cols.Fixed + cols.Frozen, cols.Count); i++) if (cols[i].Visible) avail -= cols[i].WidthDisplay;
                scrollCol = Math.Max(scrollCol, FirstInView(sc, i => cols[i].WidthDisplay, avail, q));
            }
        }

        bool HitTest(Point p, out int r, out int c)
        {
            LayoutCells(out var dr, out var dc);
            var rs = dr.FirstOrDefault(s => p.Y >= s.Pos && p.Y < s.Pos + s.Size);
            var cs = dc.FirstOrDefault(s => p.X >= s.Pos && p.X < s.Pos + s.Size);
            r = rs == null ? -1 : rs.Index; c = cs == null ? -1 : cs.Index;
            return rs != null && cs != null;
        }

        Rectangle CellRect(int r, int c)
        {
            LayoutCells(out var dr, out var dc);
            var rs = dr.FirstOrDefault(s => s.Index == r); var cs = dc.FirstOrDefault(s => s.Index == c);
            if (rs == null || cs == null) return Rectangle.Empty;
            return new Rectangle(cs.Pos, rs.Pos, cs.Size, rs.Size);
        }

        // ------------------------------------------------------------------ painting
        protected override void OnPaint(PaintEventArgs e)
        {
            if (updating > 0 || !redraw) return;
            UpdateScrollBars();
            var g = e.Graphics;
            g.Clear(styles.EmptyArea.BackColor);
            LayoutCells(out var dr, out var dc);
            var covered = new HashSet<long>();
            foreach (var rs in dr)
            {
                foreach (var cs in dc)
                {
                    long key = ((long)rs.Index << 32) | (uint)cs.Index;
                    if (covered.Contains(key)) continue;
                    var rect = new Rectangle(cs.Pos, rs.Pos, cs.Size, rs.Size);
                    string text = GetDataDisplay(rs.Index, cs.Index);
                    // merged cells: equal neighbours to the right, else below; with Nodes, long text of a node row spills into empty cells to the right
                    if (text.Length > 0)
                    {
                        int ci = dc.IndexOf(cs);
                        while (ci + 1 < dc.Count && CanMerge(rs.Index, cs.Index, true) && CanMerge(rs.Index, dc[ci + 1].Index, true) && (AllowMerging == AllowMergingEnum.Nodes ? GetDataDisplay(rs.Index, dc[ci + 1].Index).Length == 0 && MeasureCol(cs.Index, rs.Index, rs.Index, 0, AutoSizeFlags.None) > rect.Width : GetDataDisplay(rs.Index, dc[ci + 1].Index) == text))
                        { ci++; rect.Width += dc[ci].Size; covered.Add(((long)rs.Index << 32) | (uint)dc[ci].Index); }
                        if (rect.Width == cs.Size)
                        {
                            int ri = dr.IndexOf(rs);
                            while (ri + 1 < dr.Count && CanMerge(rs.Index, cs.Index, false) && CanMerge(dr[ri + 1].Index, cs.Index, false) && GetDataDisplay(dr[ri + 1].Index, cs.Index) == text)
                            { ri++; rect.Height += dr[ri].Size; covered.Add(((long)dr[ri].Index << 32) | (uint)cs.Index); }
                        }
                    }
                    PaintCell(g, rs.Index, cs.Index, rect, text);
                }
            }
            if (editor != null) editor.Bounds = CellRect(editRow, editCol);
            if (BorderStyle != Util.BaseControls.BorderStyleEnum.None)
                ControlPaint.DrawBorder(g, ClientRectangle, SystemColors.ControlDark, ButtonBorderStyle.Solid);
            base.OnPaint(e);
        }

        bool CanMerge(int r, int c, bool across)
        {
            if (AllowMerging == AllowMergingEnum.None) return false;
            bool isFixed = r < rows.Fixed || c < cols.Fixed;
            if (AllowMerging == AllowMergingEnum.FixedOnly && !isFixed) return false;
            if (AllowMerging == AllowMergingEnum.Nodes) return across && rows[r].isNode;
            return across ? rows[r].AllowMerging : cols[c].AllowMerging;
        }

        CellStyle StyleFor(int r, int c)
        {
            var cell = rows[r].GetCell(cols[c], false);
            if (cell != null && cell.Style != null) return cell.Style;
            if (r < rows.Fixed || c < cols.Fixed) return styles.Fixed;
            if (rows[r].OwnStyle != null) return rows[r].OwnStyle;
            if (cols[c].OwnStyle != null) return cols[c].OwnStyle;
            return styles.Normal;
        }

        bool InSelection(int r, int c)
        {
            if (row < rows.Fixed || col < 0) return false;
            if (SelectionMode == SelectionModeEnum.Row) return r >= Math.Min(row, rowSel) && r <= Math.Max(row, rowSel);
            return r >= Math.Min(row, rowSel) && r <= Math.Max(row, rowSel) && c >= Math.Min(col, colSel) && c <= Math.Max(col, colSel);
        }

        void PaintCell(Graphics g, int r, int c, Rectangle rect, string text)
        {
            var style = StyleFor(r, c);
            if (DrawMode == DrawModeEnum.OwnerDraw && OwnerDrawCell != null)
            {
                var a = new OwnerDrawCellEventArgs(this, g, r, c, rect, style, text);
                OwnerDrawCell(this, a);
                if (a.Handled) return;
                style = a.Style; text = a.Text;
            }
            DrawCellContent(g, r, c, rect, style, text);
        }

        internal void DrawCellContent(Graphics g, int r, int c, Rectangle rect, CellStyle style, string text)
        {
            bool isFixed = r < rows.Fixed || c < cols.Fixed;
            Color back = style.BackColor, fore = style.ForeColor;
            if (!isFixed && style == styles.Normal && styles.Alternate.BackColor != styles.Normal.BackColor && ((r - rows.Fixed) % 2 == 1)) back = styles.Alternate.BackColor;
            if (!isFixed && InSelection(r, c))
            {
                bool cursor = r == row && c == col && SelectionMode != SelectionModeEnum.Row;
                var s = cursor ? styles.Focus : styles.Highlight;
                back = s.BackColor; fore = s.ForeColor;
            }
            using (var b = new SolidBrush(back)) g.FillRectangle(b, rect);
            using (var p = new Pen(isFixed ? SystemColors.ControlDark : Color.FromArgb(220, 220, 220)))
            {
                g.DrawLine(p, rect.Right - 1, rect.Top, rect.Right - 1, rect.Bottom - 1);
                g.DrawLine(p, rect.Left, rect.Bottom - 1, rect.Right - 1, rect.Bottom - 1);
            }
            var inner = Rectangle.Inflate(rect, -2, 0);
            // outline tree
            if (tree.Column == c && r >= rows.Fixed && tree.Style != TreeStyleFlags.None)
            {
                int level = TreeLevel(r);
                int indent = (level + (rows[r].isNode ? 0 : 1)) * tree.Indent;
                if (rows[r].isNode && (tree.Style & TreeStyleFlags.Symbols) != 0)
                {
                    var box = new Rectangle(inner.Left + indent + 1, rect.Top + (rect.Height - 9) / 2, 9, 9);
                    g.FillRectangle(Brushes.White, box); g.DrawRectangle(Pens.Gray, box);
                    g.DrawLine(Pens.Black, box.Left + 2, box.Top + 4, box.Right - 2, box.Top + 4);
                    if (rows[r].collapsed) g.DrawLine(Pens.Black, box.Left + 4, box.Top + 2, box.Left + 4, box.Bottom - 2);
                }
                inner = new Rectangle(inner.Left + indent + 14, inner.Top, Math.Max(0, inner.Width - indent - 14), inner.Height);
            }
            var img = GetCellImage(r, c);
            if (img != null)
            {
                int ix = cols[c].ImageAlign == ImageAlignEnum.CenterCenter ? inner.Left + (inner.Width - img.Width) / 2 : inner.Left;
                g.DrawImage(img, ix, rect.Top + (rect.Height - img.Height) / 2, img.Width, img.Height);
                if (cols[c].ImageAlign == ImageAlignEnum.LeftCenter) { int w = img.Width + 2; inner = new Rectangle(inner.Left + w, inner.Top, Math.Max(0, inner.Width - w), inner.Height); }
            }
            var v = GetData(r, c);
            if (!isFixed && (v is bool || cols[c].DataType == typeof(bool)) && !rows[r].isSubtotal)
            {
                bool on = v is bool && (bool)v;
                var box = new Rectangle(rect.Left + (rect.Width - 13) / 2, rect.Top + (rect.Height - 13) / 2, 13, 13);
                ControlPaint.DrawCheckBox(g, box, on ? ButtonState.Checked | ButtonState.Flat : ButtonState.Flat);
                return;
            }
            if (!isFixed && r == row && c == col && EditComboList(c).Contains("..."))
            {
                var btn = new Rectangle(rect.Right - 18, rect.Top + 1, 16, rect.Height - 3);
                ControlPaint.DrawButton(g, btn, ButtonState.Normal);
                TextRenderer.DrawText(g, "...", Font, btn, SystemColors.ControlText, TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter);
                inner.Width -= 18;
            }
            if (text.Length == 0) return;
            var flags = TextFormatFlags.NoPrefix | TextFormatFlags.EndEllipsis;
            flags |= style.WordWrap ? TextFormatFlags.WordBreak : TextFormatFlags.SingleLine;
            flags |= AlignFlags(Align(r, c, style, v));
            TextRenderer.DrawText(g, text, style.Font, inner, fore, flags);
        }

        int TreeLevel(int r)
        {
            if (rows[r].isNode) return rows[r].level;
            if (SubtotalPosition == SubtotalPositionEnum.BelowData)
            {
                for (int k = r + 1; k < rows.Count; k++)
                    if (rows[k].isNode) { if (rows[k].isSubtotal) return rows[k].level; break; }
            }
            for (int k = r - 1; k >= rows.Fixed; k--) if (rows[k].isNode) return rows[k].level;
            return -1;
        }

        TextAlignEnum Align(int r, int c, CellStyle style, object v)
        {
            bool isFixed = r < rows.Fixed || c < cols.Fixed;
            TextAlignEnum a = TextAlignEnum.GeneralCenter;
            if (style.HasTextAlign) a = style.TextAlign;
            if (a == TextAlignEnum.GeneralCenter) a = isFixed ? rows[r].TextAlignFixed : rows[r].TextAlign;
            if (a == TextAlignEnum.GeneralCenter) a = isFixed ? cols[c].TextAlignFixed : cols[c].TextAlign;
            if (a == TextAlignEnum.GeneralCenter)
                a = !isFixed && v != null && (v is decimal || v is double || v is float || v is int || v is long || v is short || v is byte) ? TextAlignEnum.RightCenter : TextAlignEnum.LeftCenter;
            return a;
        }

        static TextFormatFlags AlignFlags(TextAlignEnum a)
        {
            string s = a.ToString();
            var f = s.StartsWith("Right") ? TextFormatFlags.Right : s.StartsWith("Center") ? TextFormatFlags.HorizontalCenter : TextFormatFlags.Left;
            f |= s.EndsWith("Top") ? TextFormatFlags.Top : s.EndsWith("Bottom") ? TextFormatFlags.Bottom : TextFormatFlags.VerticalCenter;
            return f;
        }

        // ------------------------------------------------------------------ mouse and keyboard
        int resizeCol = -1, resizeStartX, resizeStartW, dragCol = -1;

        protected override void OnMouseMove(MouseEventArgs e)
        {
            int r, c; HitTest(e.Location, out r, out c); MouseRow = r; MouseCol = c;
            if (resizeCol >= 0 && e.Button == MouseButtons.Left)
            {
                cols[resizeCol].Width = Math.Max(4, resizeStartW + e.X - resizeStartX); Invalidate();
            }
            else Cursor = ResizeColumnAt(e.Location) >= 0 ? Cursors.VSplit : Cursors.Default;
            base.OnMouseMove(e);
        }

        int ResizeColumnAt(Point p)
        {
            LayoutCells(out var dr, out var dc);
            int fixedH = dr.Where(s => s.Index < rows.Fixed).Sum(s => s.Size);
            if (p.Y >= fixedH || rows.Fixed == 0) return -1;
            var hit = dc.FirstOrDefault(s => Math.Abs(p.X - (s.Pos + s.Size)) <= 2);
            return hit == null ? -1 : hit.Index;
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            Focus();
            int r, c; HitTest(e.Location, out r, out c); MouseRow = r; MouseCol = c;
            var before = new BeforeMouseDownEventArgs(e);
            BeforeMouseDown?.Invoke(this, before);
            if (before.Cancel) { base.OnMouseDown(e); return; }
            if (e.Button == MouseButtons.Left)
            {
                int rc = ResizeColumnAt(e.Location);
                if (rc >= 0) { resizeCol = rc; resizeStartX = e.X; resizeStartW = cols[rc].WidthDisplay; base.OnMouseDown(e); return; }
                if (r >= 0 && r < rows.Fixed && c >= 0) dragCol = c;
                else if (r >= rows.Fixed && c >= 0)
                {
                    var rect = CellRect(r, c);
                    if (tree.Column == c && rows[r].isNode && e.X < rect.Left + (TreeLevel(r) + 1) * tree.Indent + 14)
                    {
                        rows[r].collapsed = !rows[r].collapsed; Changed();
                    }
                    else if (c >= cols.Fixed)
                    {
                        bool buttonHit = r == row && c == col && EditComboList(c).Contains("...") && e.X >= rect.Right - 18;
                        if ((ModifierKeys & Keys.Shift) != 0 && SelectionMode != SelectionModeEnum.Cell && row >= rows.Fixed) Select(row, col, r, c);
                        else Select(r, c);
                        if (buttonHit) CellButtonClick?.Invoke(this, new RowColEventArgs(r, c));
                        else if (IsBoolCell(r, c)) StartEditing(r, c);
                    }
                }
            }
            base.OnMouseDown(e);
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            if (resizeCol >= 0)
            {
                int c = resizeCol; resizeCol = -1;
                AfterResizeColumn?.Invoke(this, new RowColEventArgs(-1, c));
            }
            else if (dragCol >= 0 && e.Button == MouseButtons.Left)
            {
                int from = dragCol; dragCol = -1;
                int r, to; HitTest(e.Location, out r, out to);
                // Any AllowDragging value other than None lets columns be dragged, Rows included,
                // and rows can never be dragged; in ComponentOne, Rows allows row dragging and not
                // column dragging.
                if (to >= 0 && to != from && AllowDragging != AllowDraggingEnum.None && from >= cols.Fixed && to >= cols.Fixed)
                {
                    var a = new DragRowColEventArgs(from, to);
                    BeforeDragColumn?.Invoke(this, a);
                    if (!a.Cancel) { cols.Move(from, to); AfterDragColumn?.Invoke(this, new DragRowColEventArgs(from, to)); }
                }
                else if (to == from && from >= 0 && AllowSorting != AllowSortingEnum.None && cols[from].AllowSorting)
                {
                    var order = cols[from].Sort == SortFlags.Ascending ? SortFlags.Descending : SortFlags.Ascending;
                    foreach (var cc in cols.list) cc.Sort = SortFlags.None;
                    Sort(order, from);
                    AfterSort?.Invoke(this, new SortColEventArgs(from, order));
                }
            }
            base.OnMouseUp(e);
        }

        protected override void OnDoubleClick(EventArgs e)
        {
            base.OnDoubleClick(e);
            if (MouseRow >= rows.Fixed && MouseCol >= cols.Fixed && MouseRow == row && MouseCol == col && !IsBoolCell(row, col)) StartEditing(row, col);
        }

        protected override void OnMouseWheel(MouseEventArgs e)
        {
            scrollRow = Math.Max(0, scrollRow - Math.Sign(e.Delta) * 3); Invalidate(); base.OnMouseWheel(e);
        }

        protected override bool IsInputKey(Keys keyData)
        {
            switch (keyData & Keys.KeyCode)
            {
                case Keys.Up: case Keys.Down: case Keys.Left: case Keys.Right: case Keys.Enter: case Keys.PageUp: case Keys.PageDown: case Keys.Home: case Keys.End: return true;
                case Keys.Tab: return KeyActionTab != KeyActionEnum.None;
            }
            return base.IsInputKey(keyData);
        }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e);
            if (e.Handled || rows.Count <= rows.Fixed) return;
            int r = Math.Max(row, rows.Fixed), c = Math.Max(col, cols.Fixed);
            var sr = ScrollRows(); var sc = ScrollCols();
            for (int i = cols.Fixed; i < cols.Fixed + cols.Frozen && i < cols.Count; i++) if (cols[i].Visible) sc.Insert(i - cols.Fixed, i);
            int pr = Math.Max(0, sr.IndexOf(r)), pc = Math.Max(0, sc.IndexOf(c));
            switch (e.KeyCode)
            {
                case Keys.Up: pr--; break;
                case Keys.Down:
                    if (AllowAddNew && AllowEditing && pr == sr.Count - 1) { rows.Add(); sr = ScrollRows(); }
                    pr++; break;
                case Keys.Left: pc--; break;
                case Keys.Right: pc++; break;
                case Keys.PageUp: pr -= 10; break;
                case Keys.PageDown: pr += 10; break;
                case Keys.Home: pc = 0; break;
                case Keys.End: pc = sc.Count - 1; break;
                case Keys.Enter:
                    if (AllowAddNew && AllowEditing && pr == sr.Count - 1) { rows.Add(); sr = ScrollRows(); }
                    pr++; break;
                // Every KeyActionTab value other than None moves across and leaves the grid past
                // its first or last cell; in ComponentOne the value chooses the kind of move
                // (down, across, or across and out).
                case Keys.Tab:
                    if (e.Shift) pc--; else pc++;
                    if (pc >= sc.Count) { pc = 0; pr++; if (pr >= sr.Count) { Parent?.SelectNextControl(this, true, true, true, true); return; } }
                    if (pc < 0) { pc = sc.Count - 1; pr--; if (pr < 0) { Parent?.SelectNextControl(this, false, true, true, true); return; } }
                    break;
                case Keys.F2: StartEditing(r, c); return;
                case Keys.Space: if (IsBoolCell(r, c)) StartEditing(r, c); return;
                default: return;
            }
            if (sr.Count == 0 || sc.Count == 0) return;
            pr = Math.Max(0, Math.Min(pr, sr.Count - 1)); pc = Math.Max(0, Math.Min(pc, sc.Count - 1));
            Select(sr[pr], sc[pc]); e.Handled = true;
        }

        protected override void OnKeyPress(KeyPressEventArgs e)
        {
            base.OnKeyPress(e);
            if (e.Handled || char.IsControl(e.KeyChar) || row < rows.Fixed || col < cols.Fixed || IsBoolCell(row, col)) return;
            if (StartEditing(row, col) && editor is TextBoxBase)
            {
                editor.Text = e.KeyChar.ToString(); ((TextBoxBase)editor).SelectionStart = 1;
                e.Handled = true;
            }
        }

        // ------------------------------------------------------------------ editing
        Control editor; int editRow = -1, editCol = -1; bool ownEditor;

        /// <summary>The control editing the current cell, or Nothing when no cell is being edited.</summary>
        public Control Editor { get { return editor; } }

        bool IsBoolCell(int r, int c)
        {
            if (r < rows.Fixed || c < cols.Fixed || rows[r].isSubtotal) return false;
            return cols[c].DataType == typeof(bool) || GetData(r, c) is bool;
        }

        string EditComboList(int c) { return !string.IsNullOrEmpty(ComboList) ? ComboList : (cols[c].ComboList ?? ""); }

        /// <summary>Opens the editor on a cell (after BeforeEdit); Boolean cells toggle at once.</summary>
        internal bool StartEditing(int r, int c)
        {
            FinishEditing(false);
            if (!AllowEditing || r < rows.Fixed || c < cols.Fixed || !cols[c].AllowEditing || rows[r].isSubtotal) return false;
            var be = new RowColEventArgs(r, c);
            BeforeEdit?.Invoke(this, be);
            if (be.Cancel) return false;
            if (IsBoolCell(r, c))
            {
                bool now = !(GetData(r, c) is bool && (bool)GetData(r, c));
                var ve = new ValidateEditEventArgs(r, c, now ? CheckEnum.Checked : CheckEnum.Unchecked);
                ValidateEdit?.Invoke(this, ve);
                if (ve.Cancel) return false;
                SetData(r, c, now);
                AfterEdit?.Invoke(this, new RowColEventArgs(r, c));
                return true;
            }
            var column = cols[c]; string list = EditComboList(c);
            ownEditor = column.Editor == null;
            if (!ownEditor) editor = column.Editor;
            else if (column.DataMap != null || (list.Length > 0 && list.Trim('|') != "..."))
            {
                var cb = new ComboBox { DropDownStyle = list.StartsWith("|") ? ComboBoxStyle.DropDown : ComboBoxStyle.DropDownList };
                if (column.DataMap != null) foreach (DictionaryEntry d in column.DataMap) cb.Items.Add(Convert.ToString(d.Value));
                else foreach (var item in list.Split('|')) if (item.Length > 0 && item != "...") cb.Items.Add(item);
                editor = cb;
            }
            else
            {
                string mask = !string.IsNullOrEmpty(EditMask) ? EditMask : column.EditMask;
                editor = string.IsNullOrEmpty(mask) ? (Control)new TextBox { BorderStyle = System.Windows.Forms.BorderStyle.None } : new MaskedTextBox(mask) { BorderStyle = System.Windows.Forms.BorderStyle.None };
            }
            editRow = r; editCol = c;
            ShowCell(r, c);
            if (editor.Parent != this) { if (ownEditor) Controls.Add(editor); else { editor.Parent?.Controls.Remove(editor); Controls.Add(editor); } }
            editor.Bounds = CellRect(r, c);
            editor.Font = StyleFor(r, c).Font;
            var text = column.DataMap != null ? GetDataDisplay(r, c) : Convert.ToString(GetData(r, c));
            if (editor is ComboBox && ((ComboBox)editor).DropDownStyle == ComboBoxStyle.DropDownList)
                ((ComboBox)editor).SelectedIndex = ((ComboBox)editor).Items.IndexOf(text);
            else editor.Text = text;
            editor.KeyDown += EditorKeyDown; editor.Leave += EditorLeave;
            editor.Visible = true; editor.BringToFront(); editor.Focus();
            if (editor is TextBoxBase) ((TextBoxBase)editor).SelectAll();
            return true;
        }

        void EditorKeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Escape) { FinishEditing(true); Focus(); e.Handled = true; }
            else if (e.KeyCode == Keys.Enter || (e.KeyCode == Keys.Tab && KeyActionTab != KeyActionEnum.None))
            {
                if (FinishEditing(false)) { Focus(); OnKeyDown(e); }
                e.Handled = true; e.SuppressKeyPress = true;
            }
        }
        // Mono raises Leave when the window is activated again (after a message box) while the editor stays active: no finish then
        void EditorLeave(object sender, EventArgs e) { if (editor?.GetContainerControl()?.ActiveControl != editor) FinishEditing(false); }

        /// <summary>Ends editing: ValidateEdit may keep the editor open; otherwise the value is stored and AfterEdit raised, unless the column's DataType refuses it.</summary>
        bool finishing, refused;
        internal bool FinishEditing(bool cancel)
        {
            if (editor == null) return true;
            if (finishing || (refused && !cancel)) return false;
            int r = editRow, c = editCol;
            if (!cancel)
            {
                var ve = new ValidateEditEventArgs(r, c, CheckEnum.None);
                finishing = true;
                try { ValidateEdit?.Invoke(this, ve); } finally { finishing = false; }
                // refused: not asked again while the click or key that asked is handled (Mono moves focus more than once for a click); then back to the editor
                if (ve.Cancel) { refused = true; BeginInvoke(new Action(() => { refused = false; editor?.Focus(); })); return false; }
            }
            var ed = editor; string text = ed.Text;
            editor = null; editRow = editCol = -1;
            ed.KeyDown -= EditorKeyDown; ed.Leave -= EditorLeave;
            ed.Visible = false;
            if (ownEditor) { Controls.Remove(ed); ed.Dispose(); }
            if (!cancel)
            {
                object value = text;
                var map = cols[c].DataMap;
                if (map != null) foreach (DictionaryEntry d in map) if (Convert.ToString(d.Value) == text) { value = d.Key; break; }
                if (SetData(r, c, value)) AfterEdit?.Invoke(this, new RowColEventArgs(r, c));
            }
            Invalidate();
            return true;
        }

        // ------------------------------------------------------------------ sorting, sizing, outline
        public void Sort(SortFlags order, int col1) { Sort(order, col1, col1); }
        public void Sort(SortFlags order, int col1, int col2)
        {
            FinishEditing(false);
            int from = rows.Fixed;
            var list = rows.list;
            // rows are sorted within each run between node rows, so an outline keeps its shape
            while (from < list.Count)
            {
                if (list[from].isNode) { from++; continue; }
                int to = from; while (to < list.Count && !list[to].isNode) to++;
                var run = list.GetRange(from, to - from);
                var keyed = run.Select((rw, i) => new KeyValuePair<Row, int>(rw, i)).ToList();
                keyed.Sort((a, b) =>
                {
                    for (int c = Math.Min(col1, col2); c <= Math.Max(col1, col2); c++)
                    {
                        int k = CompareValues(a.Key.GetCell(cols[c], false)?.Data, b.Key.GetCell(cols[c], false)?.Data);
                        if (k != 0) return (order & SortFlags.Descending) != 0 ? -k : k;
                    }
                    return a.Value.CompareTo(b.Value);
                });
                var sorted = keyed.Select(x => x.Key).ToList();
                for (int i = 0; i < sorted.Count; i++) list[from + i] = sorted[i];
                from = to;
            }
            rows.Renumber();
            for (int c = Math.Min(col1, col2); c <= Math.Max(col1, col2) && c < cols.Count; c++) cols[c].Sort = order;
            Changed();
        }

        static int CompareValues(object a, object b)
        {
            bool na = a == null || a is DBNull, nb = b == null || b is DBNull;
            if (na || nb) return na == nb ? 0 : na ? -1 : 1;
            double da, db;
            if (IsNumber(a) && IsNumber(b) && double.TryParse(Convert.ToString(a, CultureInfo.InvariantCulture), NumberStyles.Any, CultureInfo.InvariantCulture, out da)
                && double.TryParse(Convert.ToString(b, CultureInfo.InvariantCulture), NumberStyles.Any, CultureInfo.InvariantCulture, out db)) return da.CompareTo(db);
            if (a is DateTime && b is DateTime) return ((DateTime)a).CompareTo((DateTime)b);
            return string.Compare(Convert.ToString(a), Convert.ToString(b), StringComparison.CurrentCultureIgnoreCase);
        }
        static bool IsNumber(object v) { return v is decimal || v is double || v is float || v is int || v is long || v is short || v is byte || v is bool; }

        public void AutoSizeCols() { AutoSizeCols(0, 0, rows.Count - 1, cols.Count - 1, 0, AutoSizeFlags.None); }
        public void AutoSizeCols(int col1, int col2, int extraSpace) { AutoSizeCols(0, col1, rows.Count - 1, col2, extraSpace, AutoSizeFlags.None); }
        public void AutoSizeCols(int row1, int col1, int row2, int col2, int extraSpace) { AutoSizeCols(row1, col1, row2, col2, extraSpace, AutoSizeFlags.None); }
        public void AutoSizeCols(int row1, int col1, int row2, int col2, int extraSpace, AutoSizeFlags flags)
        {
            for (int c = Math.Max(0, col1); c <= col2 && c < cols.Count; c++) cols[c].Width = MeasureCol(c, row1, row2, extraSpace, flags);
            Changed();
        }
        public void AutoSizeCol(int c) { AutoSizeCol(c, 0); }
        public void AutoSizeCol(int c, int extraSpace) { if (c >= 0 && c < cols.Count) { cols[c].Width = MeasureCol(c, 0, rows.Count - 1, extraSpace, AutoSizeFlags.None); Changed(); } }

        int MeasureCol(int c, int row1, int row2, int extra, AutoSizeFlags flags)
        {
            int w = 8;
            for (int r = Math.Max(0, row1); r <= row2 && r < rows.Count; r++)
            {
                if ((flags & AutoSizeFlags.IgnoreHidden) != 0 && !rows[r].Visible) continue;
                string t = GetDataDisplay(r, c);
                if (t.Length == 0) continue;
                if ((flags & AutoSizeFlags.IgnoreMerged) != 0 && ((c > 0 && CanMerge(r, c, true) && GetDataDisplay(r, c - 1) == t) || (c + 1 < cols.Count && CanMerge(r, c, true) && GetDataDisplay(r, c + 1) == t))) continue;
                int tw = TextRenderer.MeasureText(t, StyleFor(r, c).Font).Width + 6;
                if (tree.Column == c && r >= rows.Fixed) tw += (TreeLevel(r) + 1) * tree.Indent + 14;
                w = Math.Max(w, tw);
            }
            w += extra;
            if (cols.MaxSize > 0) w = Math.Min(w, cols.MaxSize);
            return w;
        }

        public void AutoSizeRow(int r)
        {
            int h = Math.Max(rows.DefaultSize, Font.Height + 4);
            for (int c = 0; c < cols.Count; c++)
            {
                if (!cols[c].Visible) continue;
                string t = GetDataDisplay(r, c); if (t.Length == 0) continue;
                var s = StyleFor(r, c);
                var size = s.WordWrap ? TextRenderer.MeasureText(t, s.Font, new Size(cols[c].WidthDisplay - 4, 0), TextFormatFlags.WordBreak) : TextRenderer.MeasureText(t, s.Font);
                h = Math.Max(h, size.Height + 4);
            }
            rows[r].Height = h; Changed();
        }
        public void AutoSizeRows() { for (int r = 0; r < rows.Count; r++) AutoSizeRow(r); }

        internal int LastDescendant(int nodeIndex)
        {
            int level = rows[nodeIndex].level, i = nodeIndex + 1;
            while (i < rows.Count && !(rows[i].isNode && rows[i].level <= level)) i++;
            return i - 1;
        }

        public void Subtotal(AggregateEnum function) { if (function == AggregateEnum.Clear) ClearSubtotals(); }
        public void Subtotal(AggregateEnum function, int level, int groupOn, int totalOn) { Subtotal(function, level, groupOn, totalOn, null); }
        public void Subtotal(AggregateEnum function, int level, int groupOn, int totalOn, string caption)
        { Subtotal(function, level, groupOn < 0 ? -1 : Math.Min(cols.Fixed, groupOn), groupOn, totalOn, caption); }

        /// <summary>
        /// Inserts a node row of the given level for each run of data rows whose values in columns
        /// groupFrom..groupTo are equal (all rows when groupTo is -1), holding the aggregate of totalOn;
        /// a node row of this level or a lower one already there ends a run.
        /// Called again for the same level and groups, it fills the existing subtotal rows.
        /// </summary>
        public void Subtotal(AggregateEnum function, int level, int groupFrom, int groupTo, int totalOn, string caption)
        {
            if (function == AggregateEnum.Clear) { ClearSubtotals(); return; }
            var data = rows.list.Skip(rows.Fixed).Where(r => !r.isNode).ToList();
            var groups = new List<List<Row>>(); string lastKey = null;
            foreach (var r in rows.list.Skip(rows.Fixed))
            {
                if (r.isNode) { if (r.level <= level) lastKey = null; continue; }
                string key = groupTo < 0 ? "" : string.Join("\u0001", Enumerable.Range(Math.Max(0, groupFrom), groupTo - Math.Max(0, groupFrom) + 1).Select(c => Convert.ToString(r.GetCell(cols[c], false)?.Data)));
                if (lastKey == null || key != lastKey) groups.Add(new List<Row>());
                groups[groups.Count - 1].Add(r); lastKey = key;
            }
            double grand = 0;
            if (function == AggregateEnum.Percent && totalOn >= 0) grand = data.Sum(r => Num(r, totalOn) ?? 0);
            int captionCol = groupTo >= 0 ? groupTo : tree.Column >= 0 ? tree.Column : Math.Min(cols.Fixed, cols.Count - 1);
            foreach (var grp in groups)
            {
                var sub = rows.list.FirstOrDefault(r => r.isSubtotal && r.level == level && r.subFirst == grp[0]);
                // A subtotal row made before SubtotalPosition changed moves to the group's side the position now names.
                bool move = sub != null && (SubtotalPosition == SubtotalPositionEnum.BelowData) != (sub.index > grp[grp.Count - 1].index);
                if (move) { rows.list.Remove(sub); rows.Renumber(); }
                if (sub == null || move)
                {
                    if (!move) sub = new Row(this) { isSubtotal = true, isNode = true, level = level, subFirst = grp[0], Style = styles["Subtotal" + Math.Min(5, Math.Max(0, level))] };
                    int at;
                    if (SubtotalPosition == SubtotalPositionEnum.BelowData)
                    {
                        at = grp[grp.Count - 1].index + 1;
                        while (at < rows.Count && rows[at].isSubtotal && rows[at].level > level) at++;
                    }
                    else
                    {
                        at = grp[0].index;
                        while (at - 1 >= rows.Fixed && rows[at - 1].isSubtotal && rows[at - 1].level > level) at--;
                    }
                    rows.InsertRow(at, sub);
                    string groupText = groupTo >= 0 ? GetDataDisplay(grp[0].index, groupTo) : "";
                    string text = caption == null ? groupText : caption.Contains("{0}") ? string.Format(caption, groupText) : caption;
                    if (captionCol >= 0 && captionCol < cols.Count) sub.GetCell(cols[captionCol], true).Data = text;
                }
                if (function != AggregateEnum.None && totalOn >= 0 && totalOn < cols.Count)
                {
                    var vals = grp.Select(r => Num(r, totalOn)).Where(v => v.HasValue).Select(v => v.Value).ToList();
                    object result = null;
                    switch (function)
                    {
                        case AggregateEnum.Sum: result = vals.Sum(); break;
                        case AggregateEnum.Count: result = (double)vals.Count; break;
                        case AggregateEnum.Average: result = vals.Count > 0 ? vals.Average() : 0d; break;
                        case AggregateEnum.Max: result = vals.Count > 0 ? vals.Max() : 0d; break;
                        case AggregateEnum.Min: result = vals.Count > 0 ? vals.Min() : 0d; break;
                        case AggregateEnum.Percent: result = grand == 0 ? 0d : vals.Sum() / grand * 100; break;
                    }
                    var t = cols[totalOn].DataType;
                    if (result != null && t != null && t != typeof(string) && t != typeof(object)) result = Coerce(result, t);
                    sub.GetCell(cols[totalOn], true).Data = result;
                }
            }
            Changed();
        }

        double? Num(Row r, int c)
        {
            var v = r.GetCell(cols[c], false)?.Data;
            if (v == null || v is DBNull || v is bool) return null;
            double d;
            if (v is IConvertible && double.TryParse(Convert.ToString(v, CultureInfo.CurrentCulture), NumberStyles.Any, CultureInfo.CurrentCulture, out d)) return d;
            return null;
        }

        void ClearSubtotals()
        {
            rows.list.RemoveAll(r => r.isSubtotal); rows.Renumber(); Changed();
        }

        // ------------------------------------------------------------------ printing and saving
        /// <summary>Prints the grid's visible cells, fixed rows repeated on each page.</summary>
        public void PrintGrid(string docName, PrintGridFlags flags)
        {
            FinishEditing(false);
            var doc = new PrintDocument { DocumentName = docName ?? Name };
            var printRows = Enumerable.Range(0, rows.Fixed).Where(i => i < rows.Count && rows[i].Visible).ToList();
            var bodyRows = ScrollRows();
            var printCols = Enumerable.Range(0, cols.Count).Where(i => cols[i].Visible && cols[i].WidthDisplay > 0).ToList();
            int next = 0;
            doc.BeginPrint += (s, e) => next = 0;
            doc.PrintPage += (s, e) =>
            {
                var m = e.MarginBounds; var g = e.Graphics;
                float total = printCols.Sum(c => cols[c].WidthDisplay);
                float scale = (flags & PrintGridFlags.FitToPageWidth) != 0 && total > m.Width ? m.Width / total : 1f;
                g.TranslateTransform(m.Left, m.Top); g.ScaleTransform(scale, scale);
                float y = 0, limit = m.Height / scale;
                foreach (var r in printRows) y = PrintRow(g, r, printCols, y);
                while (next < bodyRows.Count && (y + RowHeight(rows[bodyRows[next]]) <= limit || next == 0 && y == 0)) { y = PrintRow(g, bodyRows[next], printCols, y); next++; }
                e.HasMorePages = next < bodyRows.Count;
            };
            if ((flags & PrintGridFlags.ShowPrintDialog) != 0)
            {
                using (var pd = new PrintDialog { Document = doc, UseEXDialog = true })
                    if (pd.ShowDialog(FindForm()) != DialogResult.OK) return;
            }
            if ((flags & PrintGridFlags.ShowPreviewDialog) != 0)
            {
                // Mono's preview prints through the document's own controller, which its print dialog sets to the printer
                doc.PrintController = new PreviewPrintController();
                using (var pv = new PrintPreviewDialog { Document = doc, Width = 800, Height = 600 }) pv.ShowDialog(FindForm());
            }
            else doc.Print();
        }

        float PrintRow(Graphics g, int r, List<int> printCols, float y)
        {
            int h = RowHeight(rows[r]); float x = 0;
            foreach (var c in printCols)
            {
                int w = cols[c].WidthDisplay;
                var rect = new Rectangle((int)x, (int)y, w, h);
                var style = StyleFor(r, c);
                if (style != styles.Normal) using (var b = new SolidBrush(style.BackColor)) g.FillRectangle(b, rect);
                g.DrawRectangle(Pens.Gray, rect);
                string t = GetDataDisplay(r, c);
                if (t.Length > 0)
                    TextRenderer.DrawText(g, t, style.Font, Rectangle.Inflate(rect, -2, 0), style.ForeColor,
                        TextFormatFlags.NoPrefix | TextFormatFlags.EndEllipsis | TextFormatFlags.SingleLine | AlignFlags(Align(r, c, style, GetData(r, c))));
                x += w;
            }
            return y + h;
        }

        List<List<object>> Export(FileFlags flags, out List<int> exportCols)
        {
            bool fixedCells = (flags & FileFlags.IncludeFixedCells) != 0, visible = (flags & FileFlags.VisibleOnly) != 0, shown = (flags & FileFlags.AsDisplayed) != 0;
            var ec = Enumerable.Range(fixedCells ? 0 : cols.Fixed, Math.Max(0, cols.Count - (fixedCells ? 0 : cols.Fixed))).Where(c => !visible || cols[c].Visible).ToList();
            var hidden = CollapsedRows();
            var er = Enumerable.Range(fixedCells ? 0 : rows.Fixed, Math.Max(0, rows.Count - (fixedCells ? 0 : rows.Fixed))).Where(r => !visible || (rows[r].Visible && !hidden[r])).ToList();
            exportCols = ec;
            return er.Select(r => ec.Select(c => shown || r < rows.Fixed ? (object)GetDataDisplay(r, c) : GetData(r, c)).ToList()).ToList();
        }

        /// <summary>Writes the grid to a workbook file (Office Open XML spreadsheet).</summary>
        public void SaveExcel(string fileName, string sheetName, FileFlags flags)
        {
            List<int> ec; var data = Export(flags, out ec);
            var sheet = new C1.C1Excel.XLSheet(sheetName);
            for (int r = 0; r < data.Count; r++) for (int c = 0; c < data[r].Count; c++) sheet[r, c].Value = data[r][c];
            for (int c = 0; c < ec.Count; c++) sheet.Columns(c).Width = cols[ec[c]].WidthDisplay * 15;
            C1.C1Excel.XlsxWriter.Write(fileName, new[] { sheet });
        }

        /// <summary>Writes the grid as delimited text.</summary>
        public void SaveGrid(string fileName, FileFormatEnum format, FileFlags flags)
        {
            List<int> ec; var data = Export(flags | FileFlags.AsDisplayed, out ec);
            // The format argument is ignored, and the output is always comma-separated UTF-8 text
            // of the displayed values; in ComponentOne, FileFormatEnum.TextTab writes
            // tab-separated text, for example.
            const char sep = ',';
            var sb = new StringBuilder();
            foreach (var line in data)
                sb.AppendLine(string.Join(sep.ToString(), line.Select(v =>
                {
                    string s = Convert.ToString(v);
                    return s.IndexOfAny(new[] { sep, '"', '\n', '\r' }) >= 0 ? "\"" + s.Replace("\"", "\"\"") + "\"" : s;
                })));
            File.WriteAllText(fileName, sb.ToString(), Encoding.UTF8);
        }

        // ------------------------------------------------------------------ events
        public event RowColEventHandler BeforeEdit, AfterEdit, CellChanged, CellButtonClick, AfterResizeColumn;
        public event ValidateEditEventHandler ValidateEdit;
        public event RangeEventHandler AfterSelChange;
        public event EventHandler SelChange, RowColChange;
        public event SortColEventHandler AfterSort;
        public event DragRowColEventHandler BeforeDragColumn, AfterDragColumn;
        public event BeforeMouseDownEventHandler BeforeMouseDown;
        public event OwnerDrawCellEventHandler OwnerDrawCell;
    }
}
