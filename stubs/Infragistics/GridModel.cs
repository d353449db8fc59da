// Stand-in for Infragistics.Win.UltraWinGrid: the grid's layout model (layout, bands, columns, rows, cells, filters).
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Windows.Forms;
using Infragistics.Win.UltraWinEditors;

namespace Infragistics.Win.UltraWinGrid
{
    public enum CellClickAction { Default, Edit, RowSelect, CellSelect, EditAndSelectText }
    public enum ViewStyleBand { Default, Vertical, Horizontal, OutlookGroupBy }
    public enum ScrollStyle { Default, Immediate, Deferred }
    public enum ScrollBounds { Default, ScrollToLastItem, ScrollToFill }
    public enum HeaderClickAction { Default, Select, SortSingle, SortMulti, ExternalSortSingle, ExternalSortMulti }
    public enum ColumnStyle { Default, Edit, EditButton, CheckBox, TriStateCheckBox, DropDown, DropDownList, DropDownValidate, Button, DropDownCalendar, Date, DateTime, DateTimeWithoutDropDown, Time, TimeWithSpin, FormattedText, Image, Integer, Double, Currency, URL }
    public enum Activation { AllowEdit, ActivateOnly, NoEdit, Disabled }
    public enum PerformAutoSizeType { None, VisibleRows, AllRowsInBand }
    public enum FilterUIType { Default, HeaderIcons, FilterRow }
    public enum FilterComparisionOperator { Equals, NotEquals, LessThan, LessThanOrEqualTo, GreaterThan, GreaterThanOrEqualTo, Like, NotLike, Match, DoesNotMatch, StartsWith, DoesNotStartWith, EndsWith, DoesNotEndWith, Contains, DoesNotContain, Custom }
    public enum FilterLogicalOperator { And, Or }
    public enum FilterEvaluationTrigger { Default, OnCellValueChange, OnLeaveCell, OnLeaveRow, OnEnterKey, OnEnterKeyOrLeaveCell, OnEnterKeyOrLeaveRow }
    public enum FilterOperatorLocation { Default, WithOperand, AboveOperand, Hidden }
    public enum FilterOperatorDropDownItems { None = 0, All = -1 }
    public enum FilterOperatorDefaultValue { Default, Equals, NotEquals, LessThan, LessThanOrEqualTo, GreaterThan, GreaterThanOrEqualTo, Like, Match, StartsWith, Contains, EndsWith }
    public enum FilterOperandStyle { Default, None, Edit, DropDownList, Combo, UseColumnEditor }
    public enum FilterClearButtonLocation { Default, Hidden, Row, Cell, RowAndCell }
    public enum RowSizing { Default, Fixed, Free, Sychronized, AutoFixed, AutoFree }
    public enum RowSelectorNumberStyle { Default, None, VisibleIndex, RowIndex, ListIndex }
    public enum ColumnAutoSizeMode { Default, None, VisibleRows, SiblingRowsOnly, AllRowsInBand }
    public enum AutoFitStyle { None, ResizeAllColumns, ExtendLastColumn }
    public enum AllowAddNew { Default, Yes, No, TabRepeat, FixedAddRowOnTop, FixedAddRowOnBottom, TemplateOnTop, TemplateOnBottom }
    public enum AllowColMoving { Default, NotAllowed, WithinBand, WithinGroup }
    public enum AllowColSizing { Default, None, Synchronized, Free }
    public enum FixedHeaderIndicator { Default, Button, None }
    public enum RowLayoutStyle { None, ColumnLayout, GroupLayout }
    internal enum SortIndicator { None, Ascending, Descending }
    public enum UltraGridAction { None = 0, FirstRowInGrid, LastRowInGrid, NextRow, PrevRow, NextCell, PrevCell, EnterEditMode, ExitEditMode, CommitRow, NextRowIntoEdit, UndoCell, UndoRow, DeleteRows, ToggleCheckbox, ActivateCell, ToggleDropdown }
    [Flags] public enum UltraGridState { None = 0, InEdit = 1, Row = 2, Cell = 4, FirstRow = 8, LastRow = 16, HasDropdown = 32, IsCheckbox = 64 }

    /// <summary>The grid's whole layout: its bands, default settings (Override) and look.</summary>
    public class UltraGridLayout
    {
        internal readonly UltraGrid Grid;
        internal UltraGridLayout(UltraGrid grid) { Grid = grid; Bands = new BandsCollection(this); }
        public BandsCollection Bands { get; }
        public UltraGridOverride Override { get; } = new UltraGridOverride();
        public GroupByBox GroupByBox { get; } = new GroupByBox();
        private Appearance _appearance;
        public Appearance Appearance { get => _appearance ?? (_appearance = new Appearance()); set => _appearance = value; }
        public UIElementBorderStyle BorderStyle { get; set; }
        public ScrollBounds ScrollBounds { get; set; }
        public ScrollStyle ScrollStyle { get; set; }
        public ViewStyleBand ViewStyleBand { get; set; }
        public DefaultableBoolean CaptionVisible { get; set; }
        public int MaxColScrollRegions { get; set; }
        public int MaxRowScrollRegions { get; set; }
        public bool UseFixedHeaders { get; set; }
        private AutoFitStyle _autoFit;
        public AutoFitStyle AutoFitStyle { get => _autoFit; set { _autoFit = value; Grid?.LayoutChanged(); } }
        public UIElement UIElement => new UIElement(Grid, null, null);

        /// <summary>Sizes every column of every band to its header and cell texts.</summary>
        public void PerformAutoResizeColumns(bool sizeHiddenColumns, PerformAutoSizeType autoSizeType)
        {
            foreach (UltraGridBand b in Bands)
                foreach (UltraGridColumn c in b.Columns)
                    if (sizeHiddenColumns || !c.Hidden) c.PerformAutoResize(autoSizeType);
        }
    }

    public class GroupByBox
    {
        public bool Hidden { get; set; }
        public UIElementBorderStyle BorderStyle { get; set; }
        public Appearance Appearance { get; set; } = new Appearance();
        public Appearance BandLabelAppearance { get; set; } = new Appearance();
        public Appearance PromptAppearance { get; set; } = new Appearance();
    }

    /// <summary>Settings that apply to all bands (DisplayLayout.Override) or to one band (Band.Override).</summary>
    public class UltraGridOverride
    {
        public DefaultableBoolean AllowUpdate { get; set; }
        public DefaultableBoolean AllowDelete { get; set; }
        public DefaultableBoolean AllowRowFiltering { get; set; }
        public DefaultableBoolean RowSelectors { get; set; }
        public DefaultableBoolean CellMultiLine { get; set; }
        public AllowAddNew AllowAddNew { get; set; }
        public AllowColMoving AllowColMoving { get; set; }
        public AllowColSizing AllowColSizing { get; set; }
        public HeaderClickAction HeaderClickAction { get; set; }
        public CellClickAction CellClickAction { get; set; }
        public HeaderStyle HeaderStyle { get; set; }
        public FilterUIType FilterUIType { get; set; }
        public FilterEvaluationTrigger FilterEvaluationTrigger { get; set; }
        public FilterOperatorLocation FilterOperatorLocation { get; set; }
        public FilterOperatorDropDownItems FilterOperatorDropDownItems { get; set; }
        public FilterOperatorDefaultValue FilterOperatorDefaultValue { get; set; }
        public FilterOperandStyle FilterOperandStyle { get; set; }
        public FilterClearButtonLocation FilterClearButtonLocation { get; set; }
        public FixedHeaderIndicator FixedHeaderIndicator { get; set; }
        public RowSizing RowSizing { get; set; }
        public RowSelectorNumberStyle RowSelectorNumberStyle { get; set; }
        public UIElementBorderStyle BorderStyleRow { get; set; }
        public UIElementBorderStyle BorderStyleCell { get; set; }
        public int CellPadding { get; set; }
        public int ActiveCellBorderThickness { get; set; }
        public int MinRowHeight { get; set; }
        public Appearance ActiveRowAppearance { get; set; } = new Appearance();
        public Appearance ActiveCellAppearance { get; set; } = new Appearance();
        public Appearance HeaderAppearance { get; set; } = new Appearance();
        public Appearance RowAppearance { get; set; } = new Appearance();
        public Appearance RowAlternateAppearance { get; set; } = new Appearance();
        public Appearance CellAppearance { get; set; } = new Appearance();
        public Appearance SelectedRowAppearance { get; set; } = new Appearance();
        public Appearance TemplateAddRowAppearance { get; set; } = new Appearance();
        public Appearance GroupByRowAppearance { get; set; } = new Appearance();
        public Appearance CardAreaAppearance { get; set; } = new Appearance();
        public Appearance FilterCellAppearance { get; set; } = new Appearance();
    }

    public class BandsCollection : IEnumerable
    {
        private readonly List<UltraGridBand> _bands = new List<UltraGridBand>();
        internal readonly UltraGridLayout Layout;
        /// <summary>
        /// In this stub the collection starts with one band at index 0, and nothing here adds
        /// another. Infragistics instead builds one band for each level of the data source's
        /// hierarchy.
        /// </summary>
        internal BandsCollection(UltraGridLayout layout) { Layout = layout; _bands.Add(new UltraGridBand(layout, 0)); }
        public int Count => _bands.Count;
        public UltraGridBand this[int index] => _bands[index];
        public IEnumerator GetEnumerator() => _bands.GetEnumerator();
    }

    /// <summary>One level of rows and its columns (the grid shows one band: its data source's list).</summary>
    public class UltraGridBand
    {
        internal readonly UltraGridLayout Layout;
        internal UltraGridBand(UltraGridLayout layout, int index)
        {
            Layout = layout; Index = index;
            Columns = new ColumnsCollection(this);
            ColumnFilters = new ColumnFiltersCollection(this);
            SortedColumns = new SortedColumnsCollection(this);
        }
        internal int Index { get; }
        public ColumnsCollection Columns { get; }
        public ColumnFiltersCollection ColumnFilters { get; }
        public SortedColumnsCollection SortedColumns { get; }
        public UltraGridOverride Override { get; } = new UltraGridOverride();
        public RowLayoutStyle RowLayoutStyle { get; set; }
        public bool CardView { get; set; }
        public CardSettings CardSettings { get; } = new CardSettings();

        /// <summary>Sizes this band's columns to their header and cell texts.</summary>
        public void PerformAutoResizeColumns(bool sizeHiddenColumns, PerformAutoSizeType autoSizeType)
        {
            foreach (UltraGridColumn c in Columns)
                if (sizeHiddenColumns || !c.Hidden) c.PerformAutoResize(autoSizeType);
        }
        internal UltraGrid Grid => Layout.Grid;

        /// <summary>Adds a row to the data source's list and makes it the active row.</summary>
        public UltraGridRow AddNew() => Grid.AddNewRow();

        /// <summary>The Override setting of this band if set, else of the layout.</summary>
        internal T Resolve<T>(Func<UltraGridOverride, T> get, T unset)
        {
            var v = get(Override);
            if (!EqualityComparer<T>.Default.Equals(v, unset)) return v;
            return get(Layout.Override);
        }
    }

    public enum CardStyle { StandardLabels, MergedLabels, Compressed, VariableHeight }

    /// <summary>Settings of a band shown as cards (kept; the band's rows are shown as rows).</summary>
    public class CardSettings
    {
        public string CaptionField { get; set; }
        public bool ShowCaption { get; set; }
        public CardStyle Style { get; set; }
        public int MaxCardAreaCols { get; set; }
        public int MaxCardAreaRows { get; set; }
        public bool AutoFit { get; set; }
    }

    public class ColumnsCollection : IEnumerable
    {
        private readonly List<UltraGridColumn> _cols = new List<UltraGridColumn>();
        internal UltraGridBand Band { get; }
        internal ColumnsCollection(UltraGridBand band) { Band = band; }
        public int Count => _cols.Count;
        public UltraGridColumn this[int index] => _cols[index];
        public UltraGridColumn this[string key]
        {
            get
            {
                var c = Find(key);
                if (c == null) throw new ArgumentException("Key not found: " + key, nameof(key));
                return c;
            }
        }
        public UltraGridColumn this[object key] => key is string s ? this[s] : this[Convert.ToInt32(key)];
        internal UltraGridColumn Find(string key) => _cols.FirstOrDefault(c => string.Equals(c.Key, key, StringComparison.OrdinalIgnoreCase));
        public bool Exists(string key) => Find(key) != null;
        internal int IndexOf(string key) => _cols.FindIndex(c => string.Equals(c.Key, key, StringComparison.OrdinalIgnoreCase));
        public int BoundColumnsCount => _cols.Count(c => c.IsBound);

        /// <summary>Adds an unbound column (its cell values live in the grid rows).</summary>
        public UltraGridColumn Add(string key)
        {
            var c = new UltraGridColumn(Band, key, null);
            _cols.Add(c);
            Band.Grid?.LayoutChanged();
            return c;
        }
        internal void AddBound(UltraGridColumn c) => _cols.Add(c);
        internal void RemoveBound() => _cols.RemoveAll(c => c.IsBound);
        public void ClearUnbound() { _cols.RemoveAll(c => !c.IsBound); Band.Grid?.LayoutChanged(); }
        internal void Clear() => _cols.Clear();
        public IEnumerator GetEnumerator() => _cols.ToList().GetEnumerator();
    }

    /// <summary>A header: its caption and look.</summary>
    public abstract class HeaderBase
    {
        public abstract string Caption { get; set; }
        private Appearance _appearance;
        public Appearance Appearance { get => _appearance ?? (_appearance = new Appearance()); set => _appearance = value; }
        internal bool HasAppearance => _appearance != null;
    }

    public class ColumnHeader : HeaderBase
    {
        private readonly UltraGridColumn _column;
        internal ColumnHeader(UltraGridColumn column) { _column = column; }
        private string _caption;
        public override string Caption { get => _caption ?? _column.Key; set { _caption = value; _column.Changed(); } }
        public bool Fixed { get; set; }
    }

    public class RowLayoutColumnInfo
    {
        public int OriginX { get; set; }
        public int OriginY { get; set; }
        public int SpanX { get; set; }
        public int SpanY { get; set; }
        public Size PreferredCellSize { get; set; }
    }

    /// <summary>A column: bound to a property of the data source's items, or unbound.</summary>
    public class UltraGridColumn
    {
        internal readonly PropertyDescriptor Property;
        internal UltraGridColumn(UltraGridBand band, string key, PropertyDescriptor property)
        {
            Band = band; Key = key; Property = property;
            Header = new ColumnHeader(this);
            if (property != null) _dataType = property.PropertyType;
        }
        internal UltraGridBand Band { get; }
        public string Key { get; }
        internal int Index => Band.Columns.IndexOf(Key);
        internal bool IsBound => Property != null;
        public ColumnHeader Header { get; }
        public bool TabStop { get; set; } = true;
        internal void Changed() => Band.Grid?.LayoutChanged();

        private bool _hidden;
        public bool Hidden { get => _hidden; set { _hidden = value; Changed(); } }
        private int _width = 100;
        public int Width { get => _width; set { _width = Math.Max(Math.Max(value, MinWidth), 5); if (MaxWidth > 0 && _width > MaxWidth) _width = MaxWidth; Changed(); } }
        internal void SetWidthFromView(int width) => _width = width;
        private int _minWidth;
        public int MinWidth { get => _minWidth; set { _minWidth = value; if (_width < value) Width = value; else Changed(); } }
        private int _maxWidth;
        public int MaxWidth { get => _maxWidth; set { _maxWidth = value; if (value > 0 && _width > value) Width = value; else Changed(); } }
        private string _format;
        public string Format { get => _format; set { _format = value; Changed(); } }
        public string NullText { get; set; } = "";
        public Activation CellActivation { get; set; }
        public CellClickAction CellClickAction { get; set; }
        private ColumnStyle _style;
        public ColumnStyle Style { get => _style; set { _style = value; Changed(); } }
        public ValueList ValueList { get; set; }
        public Control EditorComponent { get; set; }
        public EmbeddableEditorBase Editor { get; set; }
        public Appearance CellAppearance { get; set; } = new Appearance();
        public DefaultableBoolean CellMultiLine { get; set; }
        public ColumnAutoSizeMode AutoSizeMode { get; set; }
        public DefaultableBoolean AutoSizeEdit { get; set; }
        public UltraWinSpellChecker.UltraSpellChecker SpellChecker { get; set; }
        public RowLayoutColumnInfo RowLayoutColumnInfo { get; } = new RowLayoutColumnInfo();
        internal SortIndicator SortIndicator { get; set; }
        private Type _dataType = typeof(string);
        public Type DataType { get => _dataType; set { _dataType = value ?? typeof(string); Changed(); } }

        internal bool IsCheckBox => _style == ColumnStyle.CheckBox || _style == ColumnStyle.TriStateCheckBox
            || (_style == ColumnStyle.Default && (_dataType == typeof(bool) || _dataType == typeof(bool?)) && ValueList == null);

        public void PerformAutoResize() => PerformAutoResize(PerformAutoSizeType.AllRowsInBand);

        /// <summary>Sets the width to fit the header and the cell texts.</summary>
        internal void PerformAutoResize(PerformAutoSizeType type)
        {
            var grid = Band.Grid;
            Font font = grid?.Font ?? Control.DefaultFont;
            int w = TextRenderer.MeasureText(Header.Caption ?? "", font).Width + 20;
            if (grid != null)
            {
                IEnumerable<UltraGridRow> rows = type == PerformAutoSizeType.VisibleRows ? grid.VisibleRows : grid.Rows.Cast<UltraGridRow>();
                // In this stub only the first 1000 rows are measured, even for AllRowsInBand. A
                // wider text further down the band can therefore be clipped. Infragistics measures
                // every row of the band in that mode.
                foreach (var r in rows.Take(1000))
                    w = Math.Max(w, TextRenderer.MeasureText(r.Cells[this].Text ?? "", font).Width + 10);
            }
            Width = w;
        }
    }

    public class SortedColumnsCollection : IEnumerable
    {
        private readonly List<UltraGridColumn> _list = new List<UltraGridColumn>();
        private readonly UltraGridBand _band;
        internal SortedColumnsCollection(UltraGridBand band) { _band = band; }
        public int Count => _list.Count;
        internal void Add(UltraGridColumn column, bool descending)
        {
            if (!_list.Contains(column)) _list.Add(column);
            column.SortIndicator = descending ? SortIndicator.Descending : SortIndicator.Ascending;
            _band.Grid?.ApplySort();
        }
        internal void Clear() { foreach (var c in _list) c.SortIndicator = SortIndicator.None; _list.Clear(); _band.Grid?.ApplySort(); }
        public IEnumerator GetEnumerator() => _list.GetEnumerator();
    }

    /// <summary>One condition of a column filter.</summary>
    public class FilterCondition
    {
        public FilterCondition(FilterComparisionOperator op, object compareValue) { ComparisionOperator = op; CompareValue = compareValue; }
        internal UltraGridColumn Column;
        internal readonly FilterComparisionOperator ComparisionOperator;
        internal readonly object CompareValue;

        internal bool Matches(object value, string text)
        {
            string cmp = Convert.ToString(CompareValue) ?? "";
            text = text ?? "";
            var ci = StringComparison.CurrentCultureIgnoreCase;
            switch (ComparisionOperator)
            {
                case FilterComparisionOperator.Equals: return ValueList.SameValue(value, CompareValue) || string.Equals(text, cmp, ci);
                case FilterComparisionOperator.NotEquals: return !(ValueList.SameValue(value, CompareValue) || string.Equals(text, cmp, ci));
                case FilterComparisionOperator.StartsWith: return text.StartsWith(cmp, ci);
                case FilterComparisionOperator.DoesNotStartWith: return !text.StartsWith(cmp, ci);
                case FilterComparisionOperator.EndsWith: return text.EndsWith(cmp, ci);
                case FilterComparisionOperator.DoesNotEndWith: return !text.EndsWith(cmp, ci);
                case FilterComparisionOperator.Contains: return text.IndexOf(cmp, ci) >= 0;
                case FilterComparisionOperator.DoesNotContain: return text.IndexOf(cmp, ci) < 0;
                case FilterComparisionOperator.Like: return Microsoft.VisualBasic.CompilerServices.LikeOperator.LikeString(text, cmp, Microsoft.VisualBasic.CompareMethod.Text);
                case FilterComparisionOperator.NotLike: return !Microsoft.VisualBasic.CompilerServices.LikeOperator.LikeString(text, cmp, Microsoft.VisualBasic.CompareMethod.Text);
                case FilterComparisionOperator.Match: return System.Text.RegularExpressions.Regex.IsMatch(text, cmp);
                case FilterComparisionOperator.DoesNotMatch: return !System.Text.RegularExpressions.Regex.IsMatch(text, cmp);
                default:
                    int c = UltraGrid.CompareValues(value, CompareValue);
                    switch (ComparisionOperator)
                    {
                        case FilterComparisionOperator.LessThan: return c < 0;
                        case FilterComparisionOperator.LessThanOrEqualTo: return c <= 0;
                        case FilterComparisionOperator.GreaterThan: return c > 0;
                        case FilterComparisionOperator.GreaterThanOrEqualTo: return c >= 0;
                    }
                    return true;
            }
        }
    }

    public class FilterConditionsCollection : IEnumerable
    {
        private readonly List<FilterCondition> _list = new List<FilterCondition>();
        private readonly ColumnFilter _owner;
        internal FilterConditionsCollection(ColumnFilter owner) { _owner = owner; }
        public int Count => _list.Count;
        public FilterCondition this[int index] => _list[index];
        public int Add(FilterCondition condition) { condition.Column = condition.Column ?? _owner.Column; _list.Add(condition); _owner.Changed(); return _list.Count - 1; }
        public int Add(FilterComparisionOperator op, object compareValue) => Add(new FilterCondition(op, compareValue));
        public void Clear() { _list.Clear(); _owner.Changed(); }
        public IEnumerator GetEnumerator() => _list.GetEnumerator();
    }

    /// <summary>The filter conditions on one column; rows that fail them are filtered out.</summary>
    public class ColumnFilter
    {
        internal ColumnFilter(UltraGridColumn column) { Column = column; FilterConditions = new FilterConditionsCollection(this); }
        internal UltraGridColumn Column { get; }
        public FilterConditionsCollection FilterConditions { get; }
        private FilterLogicalOperator _logical;
        public FilterLogicalOperator LogicalOperator { get => _logical; set { _logical = value; Changed(); } }
        public void ClearFilterConditions() => FilterConditions.Clear();
        internal void Changed() => Column.Band.Grid?.ApplyFilters();

        internal bool Passes(UltraGridRow row)
        {
            if (FilterConditions.Count == 0) return true;
            var cell = row.Cells[Column];
            object v = cell.Value; string t = cell.Text;
            var results = FilterConditions.Cast<FilterCondition>().Select(c => c.Matches(v, t));
            return _logical == FilterLogicalOperator.Or ? results.Any(x => x) : results.All(x => x);
        }
    }

    public class ColumnFiltersCollection : IEnumerable
    {
        private readonly Dictionary<UltraGridColumn, ColumnFilter> _filters = new Dictionary<UltraGridColumn, ColumnFilter>();
        private readonly UltraGridBand _band;
        internal ColumnFiltersCollection(UltraGridBand band) { _band = band; }
        public ColumnFilter this[string key] => this[_band.Columns[key]];
        internal ColumnFilter this[UltraGridColumn column]
        {
            get
            {
                if (!_filters.TryGetValue(column, out var f)) _filters[column] = f = new ColumnFilter(column);
                return f;
            }
        }
        public void ClearAllFilters() { foreach (var f in _filters.Values) f.FilterConditions.Clear(); _band.Grid?.ApplyFilters(); }
        internal bool Passes(UltraGridRow row) => _filters.Values.Where(f => f.Column.Band.Columns.Exists(f.Column.Key)).All(f => f.Passes(row));
        public IEnumerator GetEnumerator() => _band.Columns.Cast<UltraGridColumn>().Select(c => this[c]).ToList().GetEnumerator();
    }

    /// <summary>The rows of the grid, in display order.</summary>
    public class RowsCollection : IEnumerable
    {
        internal readonly List<UltraGridRow> List = new List<UltraGridRow>();
        private readonly UltraGrid _grid;
        internal RowsCollection(UltraGrid grid) { _grid = grid; }
        public int Count => List.Count;
        public UltraGridRow this[int index] => List[index];
        public UltraGridRow FilterRow => _grid.FilterRow;
        public RowEnumerator GetEnumerator() => new RowEnumerator(List.ToList());
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    /// <summary>Walks a snapshot of a rows collection.</summary>
    public class RowEnumerator : IEnumerator
    {
        private readonly List<UltraGridRow> _rows; private int _i = -1;
        internal RowEnumerator(List<UltraGridRow> rows) { _rows = rows; }
        public UltraGridRow Current => _rows[_i];
        object IEnumerator.Current => Current;
        public bool MoveNext() => ++_i < _rows.Count;
        public void Reset() => _i = -1;
    }

    /// <summary>A row: one item of the data source's list, plus the values of unbound columns.</summary>
    public class UltraGridRow
    {
        internal readonly UltraGrid Grid;
        internal readonly Dictionary<UltraGridColumn, object> UnboundValues = new Dictionary<UltraGridColumn, object>();
        internal bool Modified;
        internal UltraGridRow(UltraGrid grid, object listObject)
        {
            Grid = grid; ListObject = listObject;
            Cells = new CellsCollection(this);
        }
        public object ListObject { get; internal set; }
        public CellsCollection Cells { get; }
        internal UltraGridBand Band => Grid.DisplayLayout.Bands[0];
        public int Index => IsFilterRow ? -1 : Grid.Rows.List.IndexOf(this);
        public int ListIndex => Grid.ListIndexOf(ListObject);
        public bool IsFilterRow { get; internal set; }
        /// <summary>A row added by AddNew and not yet committed to its table.</summary>
        public bool IsAddRow => ListObject is System.Data.DataRowView drv && drv.IsNew;
        public bool IsFilteredOut => !IsFilterRow && !Band.ColumnFilters.Passes(this);
        public Activation Activation { get; set; }
        private bool _hidden;
        public bool Hidden { get => _hidden; set { if (_hidden == value) return; _hidden = value; Grid.RowsChanged(); } }
        private Appearance _appearance;
        public Appearance Appearance { get => _appearance ?? (_appearance = new Appearance()); set { _appearance = value; Grid.Invalidate(); } }
        internal bool HasAppearance => _appearance != null;
        public bool Selected { get => Grid.IsRowSelected(this); set => Grid.SelectRow(this, value); }
        public bool Activate() { Grid.ActiveRow = this; return Grid.ActiveRow == this; }

        /// <summary>Commits the row's pending changes to its data source item.</summary>
        public bool Update() => Grid.CommitRow(this);
        public void CancelUpdate()
        {
            if (ListObject is IEditableObject eo) eo.CancelEdit();
            Modified = false;
            Grid.Invalidate();
        }
        public bool Delete() => Delete(false);
        public bool Delete(bool displayPrompt) => Grid.DeleteRow(this, displayPrompt);
        public object GetCellValue(string key) => Cells[key].Value;
    }

    public class CellsCollection : IEnumerable
    {
        private readonly UltraGridRow _row;
        private readonly Dictionary<UltraGridColumn, UltraGridCell> _cells = new Dictionary<UltraGridColumn, UltraGridCell>();
        internal CellsCollection(UltraGridRow row) { _row = row; }
        public int Count => _row.Band.Columns.Count;
        internal UltraGridCell this[UltraGridColumn column]
        {
            get
            {
                if (!_cells.TryGetValue(column, out var c)) _cells[column] = c = new UltraGridCell(_row, column);
                return c;
            }
        }
        public UltraGridCell this[string key] => this[_row.Band.Columns[key]];
        public UltraGridCell this[int index] => this[_row.Band.Columns[index]];
        public UltraGridCell this[object key] => key is UltraGridColumn col ? this[col] : key is string s ? this[s] : this[Convert.ToInt32(key)];
        public CellEnumerator GetEnumerator() => new CellEnumerator(_row.Band.Columns.Cast<UltraGridColumn>().Select(c => this[c]).ToList());
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    /// <summary>Walks the cells of a row, one per column.</summary>
    public class CellEnumerator : IEnumerator
    {
        private readonly List<UltraGridCell> _cells; private int _i = -1;
        internal CellEnumerator(List<UltraGridCell> cells) { _cells = cells; }
        public UltraGridCell Current => _cells[_i];
        object IEnumerator.Current => Current;
        public bool MoveNext() => ++_i < _cells.Count;
        public void Reset() => _i = -1;
    }

    /// <summary>A cell: the value of one column in one row, with its own look and editor.</summary>
    public class UltraGridCell
    {
        internal UltraGridCell(UltraGridRow row, UltraGridColumn column) { Row = row; Column = column; }
        public UltraGridRow Row { get; }
        public UltraGridColumn Column { get; }
        internal UltraGridBand Band => Column.Band;
        public bool IsFilterRowCell => Row.IsFilterRow;
        public Activation Activation { get; set; }
        private ColumnStyle _style;
        public ColumnStyle Style { get => _style; set { _style = value; Row.Grid.Invalidate(); } }
        public ValueList ValueList { get; set; }
        public Control EditorComponent { get; set; }
        public EmbeddableEditorBase Editor { get; set; }
        public EmbeddableEditorBase EditorResolved => Editor ?? Column.Editor ?? Row.Grid.DefaultEditor;
        internal Control EditorComponentResolved => EditorComponent ?? Column.EditorComponent;
        private Appearance _appearance;
        public Appearance Appearance { get => _appearance ?? (_appearance = new Appearance()); set { _appearance = value; Row.Grid.Invalidate(); } }
        internal bool HasAppearance => _appearance != null;
        public bool IsInEditMode => Row.Grid.IsCellInEdit(this);

        /// <summary>The value of the cell; setting it writes to the data source item (or the unbound store).</summary>
        public object Value
        {
            get => Row.Grid.GetCellValue(this);
            set => Row.Grid.CommitUserValue(this, value, true);
        }

        /// <summary>The text shown: the value through the value list or the column's Format.</summary>
        public string Text => Row.Grid.GetCellText(this);

        public bool CanEnterEditMode => Row.Grid.CanEdit(this);
        public bool Activate() { Row.Grid.ActiveCell = this; return Row.Grid.ActiveCell == this; }
        internal ValueList ResolvedValueList
        {
            get
            {
                if (ValueList != null) return ValueList;
                if (EditorComponentResolved is UltraComboEditor cbo) return cbo.ValueList;
                return Column.ValueList;
            }
        }
        internal ColumnStyle ResolvedStyle => _style != ColumnStyle.Default ? _style : Column.Style;
    }

    /// <summary>The selected rows and cells of the grid.</summary>
    public class Selected
    {
        private readonly UltraGrid _grid;
        internal Selected(UltraGrid grid) { _grid = grid; }
        public SelectedRowsCollection Rows => new SelectedRowsCollection(_grid);
        public SelectedCellsCollection Cells => new SelectedCellsCollection(_grid);
    }

    public class SelectedRowsCollection : IEnumerable
    {
        private readonly UltraGrid _grid;
        internal SelectedRowsCollection(UltraGrid grid) { _grid = grid; }
        private List<UltraGridRow> Items => _grid.SelectedRowList();
        public int Count => Items.Count;
        public UltraGridRow this[int index] => Items[index];
        public IEnumerator GetEnumerator() => Items.GetEnumerator();
    }

    public class SelectedCellsCollection : IEnumerable
    {
        private readonly UltraGrid _grid;
        internal SelectedCellsCollection(UltraGrid grid) { _grid = grid; }
        private List<UltraGridCell> Items => _grid.SelectedCellList();
        public void Add(UltraGridCell cell) => _grid.SelectCell(cell, true);
        public void Clear() => _grid.ClearSelection();
        public IEnumerator GetEnumerator() => Items.GetEnumerator();
    }

    /// <summary>A key and grid state that trigger a grid action (kept; the grid's own keys stay in force).</summary>
    public class GridKeyActionMapping
    {
        internal readonly Keys KeyCode;
        internal readonly UltraGridAction ActionCode;
        /// <summary>
        /// In this stub the two state arguments and the two special-key arguments are dropped, so
        /// no mapping is limited by grid state or modifier keys. In Infragistics these arguments
        /// decide when the mapping applies.
        /// </summary>
        public GridKeyActionMapping(Keys keyCode, UltraGridAction actionCode, UltraGridState stateDisallowed, UltraGridState stateRequired, SpecialKeys specialKeysDisallowed, SpecialKeys specialKeysRequired)
        {
            KeyCode = keyCode; ActionCode = actionCode;
        }
    }

    public class GridKeyActionMappings
    {
        private readonly List<GridKeyActionMapping> _list = new List<GridKeyActionMapping>();
        public int Add(GridKeyActionMapping mapping) { _list.Add(mapping); return _list.Count - 1; }
    }

    public class ColScrollRegion
    {
        private readonly UltraGrid _grid;
        internal ColScrollRegion(UltraGrid grid) { _grid = grid; }
        public void ScrollRowIntoView(UltraGridRow row) => _grid.ScrollRowIntoView(row);
        /// <summary>
        /// In this stub the row scroll region argument is ignored, and the row is scrolled into
        /// view in the grid's single scrolling area. Infragistics scrolls within the given region.
        /// </summary>
        public void ScrollRowIntoView(UltraGridRow row, RowScrollRegion rowScrollRegion) => _grid.ScrollRowIntoView(row);
        /// <summary>The horizontal scroll position, in pixels.</summary>
        public int Position { get => _grid.HorizontalScrollingOffset; set { try { _grid.HorizontalScrollingOffset = Math.Max(0, value); } catch (ArgumentOutOfRangeException) { } } }
    }

    public class RowScrollRegion
    {
        private readonly UltraGrid _grid;
        internal RowScrollRegion(UltraGrid grid) { _grid = grid; }
        public void ScrollRowIntoView(UltraGridRow row) => _grid.ScrollRowIntoView(row);
    }

    public static class Resources
    {
        public static Infragistics.Shared.ResourceCustomizer Customizer { get; } = new Infragistics.Shared.ResourceCustomizer();
    }
}

namespace Infragistics.Win
{
    using Infragistics.Win.UltraWinGrid;

    /// <summary>A point of the grid's display, giving the row, cell or column header found there.</summary>
    public class UIElement
    {
        private readonly UltraGrid _grid;
        private readonly UltraGridRow _row;
        private readonly UltraGridCell _cell;
        private readonly ColumnHeader _header;
        internal UIElement(UltraGrid grid, UltraGridRow row, UltraGridCell cell, ColumnHeader header = null) { _grid = grid; _row = row; _cell = cell; _header = header; }
        public UIElement ElementFromPoint(Point point)
        {
            var hit = _grid.HitTest(point.X, point.Y);
            if (hit.Type == DataGridViewHitTestType.ColumnHeader)
                return new UIElement(_grid, null, null, _grid.ColumnAtView(hit.ColumnIndex)?.Header);
            UltraGridRow row = hit.RowIndex >= 0 ? _grid.RowAtView(hit.RowIndex) : null;
            UltraGridCell cell = row != null && hit.ColumnIndex >= 0 ? row.Cells[_grid.ColumnAtView(hit.ColumnIndex)] : null;
            return new UIElement(_grid, row, cell);
        }
        public object GetContext(Type type)
        {
            if (type == typeof(ColumnHeader)) return _header;
            if (type == typeof(UltraGridRow)) return _row;
            if (type == typeof(UltraGridCell)) return _cell;
            if (type == typeof(UltraGridColumn)) return _cell?.Column;
            return _cell ?? (object)_row;
        }
    }
}
