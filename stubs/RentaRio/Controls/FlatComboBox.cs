// Stand-in for RentaRio's FlatComboBox (the maker's control library, not served by any registry):
// an owner-drawn, multi-column WinForms ComboBox of FlatComboBoxItem rows with a flat, coloured border.
// The nested enums hold every member name the designers use, in all their spellings.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Globalization;
using System.Windows.Forms;

namespace RentaRio
{
    public class FlatComboBox : ComboBox
    {
        public enum BorderType
        {
            None = 0, NoBorder, bNone,
            Flat, FixedSingle, Single, SingleBorder, Simple, FlatBorder, FlatSingle, FullBorder, F_ComboBorder,
            Flat3D, Square, CustomBorder, Custom_Light, Custom_Dark, Mouseover_User_Defined,
            BlackThin, ThinDotted, twoPixel, Thick,
            ThreeD, Raised, Sunken, WindowsStyle, System, DefaultBorder, StandardBorder, Office2000
        }

        public enum CustomDropDownStyle
        {
            DropDown = 0, None, Default, Normal, Standard, Auto, Classic, Flat, PlainStyle, DropDownCombo, DropDownNormal,
            ComboMultiColumn,
            DropDownList, MyDropDownList, F_DropDownList, FDropDownList, CustomDropDownList, Custom_Style_Dropdown_List,
            StandardList, List,
            Simple, SimpleCombo, ListBox
        }

        public enum ComboDataSource
        {
            None = 0, NotSet, Manual, Normal, Standard, Auto, All, Append, Items, Text, List, Collection, CustomList,
            SharedList, ListSource, Custom, CustomLoading, CustomCommand, Loading, forCombobox, FromControl, Company,
            DataTable, Recordset, SQL, F_SQL, FromSQL, SQLDatabase, SQLRecord, SystemData
        }

        private const int WM_PAINT = 0x000F;

        private BorderType borderStyle = BorderType.None;
        private CustomDropDownStyle dropDownStyle = CustomDropDownStyle.DropDown;
        private Color normalBorderColor = SystemColors.ControlDark;
        private Color highlightBorderColor = SystemColors.Highlight;
        private Color dropDownArrowBackColor = Color.Empty;
        private bool hot;
        private readonly Timer hoverTimer = new Timer();

        public FlatComboBox()
        {
            DrawMode = DrawMode.OwnerDrawFixed;
            FlatStyle = FlatStyle.Flat;
            hoverTimer.Tick += HoverTimer_Tick;
        }

        // ---- Appearance ----

        [Category("Appearance")]
        public BorderType BorderStyle
        {
            get { return borderStyle; }
            set
            {
                borderStyle = value;
                FlatStyle = BorderGroup(value) == 2 ? FlatStyle.Standard : FlatStyle.Flat;
                Invalidate();
            }
        }

        [Category("Appearance")]
        public Color NormalBorderColor
        {
            get { return normalBorderColor; }
            set { normalBorderColor = value; Invalidate(); }
        }

        [Category("Appearance")]
        public Color HighlightBorderColor
        {
            get { return highlightBorderColor; }
            set { highlightBorderColor = value; Invalidate(); }
        }

        /// <summary>Draw the border in HighlightBorderColor while the mouse is over the combo or it has the focus.</summary>
        [Category("Behavior")]
        public bool HighlightBorderOnMouseEvents { get; set; }

        /// <summary>Highlight the border only once the mouse has stayed ManagingFastMouseMovingInterval ms, so a fast pass does not flicker.</summary>
        [Category("Behavior")]
        public bool ManagingFastMouseMoving { get; set; }

        [Category("Behavior")]
        public int ManagingFastMouseMovingInterval { get; set; } = 30;

        [Category("Appearance")]
        public Color DropDownArrowBackColor
        {
            get { return dropDownArrowBackColor; }
            set { dropDownArrowBackColor = value; Invalidate(); }
        }

        [Category("Appearance")]
        public Color DropDownBackColor { get; set; } = SystemColors.Window;

        [Category("Appearance")]
        public Color DropDownForeColor { get; set; } = SystemColors.WindowText;

        [Category("Appearance")]
        public Color GridLineColor { get; set; } = Color.LightGray;

        [Category("Appearance")]
        public bool GridLineHorizontal { get; set; }

        [Category("Appearance")]
        public bool GridLineVertical { get; set; }

        // ---- Columns ----

        /// <summary>Number of columns shown in the drop-down list (Text, Col2, Col3, Col4).</summary>
        [Category("Appearance")]
        public int ColumnNum { get; set; } = 1;

        /// <summary>Column widths in pixels, separated by ";" (e.g. "300;100").</summary>
        [Category("Appearance")]
        public string ColumnWidth { get; set; } = "121";

        // ---- Behaviour ----

        [Category("Behavior")]
        public new CustomDropDownStyle DropDownStyle
        {
            get { return dropDownStyle; }
            set
            {
                dropDownStyle = value;
                base.DropDownStyle = ToComboBoxStyle(value);
            }
        }

        /// <summary>How the list is filled; the forms fill it themselves through Items.</summary>
        [Category("Data")]
        public ComboDataSource LoadingType { get; set; } = ComboDataSource.None;

        /// <summary>Typed text must match an item: on leaving, the item it names, else the first it begins, is selected; other text is undone.</summary>
        [Category("Behavior")]
        public bool LimitToList { get; set; }

        [Category("Behavior")]
        public CharacterCasing CharacterCasing { get; set; } = CharacterCasing.Normal;

        /// <summary>ID of the selected FlatComboBoxItem; -1 when nothing (or no FlatComboBoxItem) is selected.</summary>
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public int ID
        {
            get
            {
                FlatComboBoxItem item = SelectedItem as FlatComboBoxItem;
                return item == null ? -1 : item.ID;
            }
        }

        private static ComboBoxStyle ToComboBoxStyle(CustomDropDownStyle style)
        {
            switch (style)
            {
                case CustomDropDownStyle.DropDownList:
                case CustomDropDownStyle.MyDropDownList:
                case CustomDropDownStyle.F_DropDownList:
                case CustomDropDownStyle.FDropDownList:
                case CustomDropDownStyle.CustomDropDownList:
                case CustomDropDownStyle.Custom_Style_Dropdown_List:
                case CustomDropDownStyle.StandardList:
                case CustomDropDownStyle.List:
                    return ComboBoxStyle.DropDownList;
                case CustomDropDownStyle.ListBox:
                    return ComboBoxStyle.Simple;
                default: // Simple and SimpleCombo too: one-line combos (22 px high on every form), typed into or dropped down
                    return ComboBoxStyle.DropDown;
            }
        }

        protected override void OnKeyPress(KeyPressEventArgs e)
        {
            if (CharacterCasing == CharacterCasing.Upper)
                e.KeyChar = char.ToUpper(e.KeyChar, CultureInfo.CurrentCulture);
            else if (CharacterCasing == CharacterCasing.Lower)
                e.KeyChar = char.ToLower(e.KeyChar, CultureInfo.CurrentCulture);
            base.OnKeyPress(e);
        }

        protected override void OnValidating(CancelEventArgs e)
        {
            if (LimitToList && base.DropDownStyle != ComboBoxStyle.DropDownList)
            {
                string typed = Text;
                int match = -1;
                for (int i = 0; i < Items.Count; i++)
                {
                    if (string.Equals(GetItemText(Items[i]), typed, StringComparison.CurrentCultureIgnoreCase))
                    {
                        match = i;
                        break;
                    }
                }
                for (int i = 0; match < 0 && typed.Length > 0 && i < Items.Count; i++)
                {
                    if (GetItemText(Items[i]).StartsWith(typed, StringComparison.CurrentCultureIgnoreCase)) match = i;
                }
                if (match >= 0)
                {
                    if (SelectedIndex != match) SelectedIndex = match;
                }
                else if (typed.Length > 0)
                {
                    Text = SelectedIndex >= 0 ? GetItemText(SelectedItem) : "";
                }
            }
            base.OnValidating(e);
        }

        // ---- Drawing the rows ----

        private float[] ColumnWidths()
        {
            string[] parts = (ColumnWidth ?? "").Split(';');
            float[] widths = new float[parts.Length];
            for (int i = 0; i < parts.Length; i++)
            {
                float w;
                if (!float.TryParse(parts[i].Trim(), NumberStyles.Float, CultureInfo.CurrentCulture, out w) &&
                    !float.TryParse(parts[i].Trim(), NumberStyles.Float, CultureInfo.InvariantCulture, out w))
                    w = 0;
                widths[i] = w;
            }
            return widths;
        }

        private static string ColumnText(object item, int column)
        {
            FlatComboBoxItem fi = item as FlatComboBoxItem;
            if (fi == null) return column == 0 ? Convert.ToString(item, CultureInfo.CurrentCulture) : "";
            switch (column)
            {
                case 0: return fi.Text;
                case 1: return fi.Col2;
                case 2: return fi.Col3;
                case 3: return fi.Col4;
                default: return "";
            }
        }

        protected override void OnDrawItem(DrawItemEventArgs e)
        {
            if (e.Index < 0 || e.Index >= Items.Count)
            {
                e.DrawBackground();
                base.OnDrawItem(e);
                return;
            }

            object item = Items[e.Index];
            bool editPortion = (e.State & DrawItemState.ComboBoxEdit) != 0;
            bool selected = (e.State & DrawItemState.Selected) != 0;
            FlatComboBoxItem fi = item as FlatComboBoxItem;

            Color back = selected ? SystemColors.Highlight : (editPortion ? BackColor : DropDownBackColor);
            Color fore;
            if (selected) fore = SystemColors.HighlightText;
            else if (fi != null && !fi.ForeColor.IsEmpty) fore = fi.ForeColor;
            else fore = editPortion ? ForeColor : DropDownForeColor;

            using (SolidBrush b = new SolidBrush(back))
                e.Graphics.FillRectangle(b, e.Bounds);

            Rectangle bounds = e.Bounds;
            const TextFormatFlags flags = TextFormatFlags.Left | TextFormatFlags.VerticalCenter |
                                          TextFormatFlags.EndEllipsis | TextFormatFlags.NoPrefix | TextFormatFlags.SingleLine;

            if (editPortion)
            {
                TextRenderer.DrawText(e.Graphics, GetItemText(item), e.Font ?? Font, bounds, fore, flags);
            }
            else
            {
                int columns = Math.Max(1, Math.Min(4, ColumnNum));
                float[] widths = ColumnWidths();
                int x = bounds.Left;
                using (Pen grid = new Pen(GridLineColor))
                {
                    for (int c = 0; c < columns; c++)
                    {
                        int w = c == columns - 1 || c >= widths.Length || widths[c] <= 0
                            ? bounds.Right - x
                            : (int)Math.Round(widths[c]);
                        if (w <= 0) break;
                        Rectangle cell = new Rectangle(x, bounds.Top, w, bounds.Height);
                        TextRenderer.DrawText(e.Graphics, ColumnText(item, c), e.Font ?? Font, cell, fore, flags);
                        x += w;
                        if (GridLineVertical && c < columns - 1)
                            e.Graphics.DrawLine(grid, x - 1, bounds.Top, x - 1, bounds.Bottom - 1);
                    }
                    if (GridLineHorizontal)
                        e.Graphics.DrawLine(grid, bounds.Left, bounds.Bottom - 1, bounds.Right, bounds.Bottom - 1);
                }
            }

            e.DrawFocusRectangle();
            base.OnDrawItem(e);
        }

        // ---- Border and drop-down arrow ----

        // 0: no border; 1: flat border drawn here; 2: the system's own 3-D look.
        private static int BorderGroup(BorderType type)
        {
            switch (type)
            {
                case BorderType.None:
                case BorderType.NoBorder:
                case BorderType.bNone:
                    return 0;
                case BorderType.ThreeD:
                case BorderType.Raised:
                case BorderType.Sunken:
                case BorderType.WindowsStyle:
                case BorderType.System:
                case BorderType.DefaultBorder:
                case BorderType.StandardBorder:
                case BorderType.Office2000:
                    return 2;
                default:
                    return 1;
            }
        }

        protected override void WndProc(ref Message m)
        {
            base.WndProc(ref m);
            if (m.Msg == WM_PAINT && IsHandleCreated && Width > 0 && Height > 0)
            {
                using (Graphics g = CreateGraphics())
                    PaintChrome(g);
            }
        }

        private void PaintChrome(Graphics g)
        {
            Rectangle r = new Rectangle(0, 0, Width - 1, Height - 1);

            if (!dropDownArrowBackColor.IsEmpty && base.DropDownStyle != ComboBoxStyle.Simple)
            {
                int bw = SystemInformation.VerticalScrollBarWidth;
                Rectangle button = new Rectangle(Width - bw - 1, 1, bw, Height - 2);
                using (SolidBrush b = new SolidBrush(dropDownArrowBackColor))
                    g.FillRectangle(b, button);
                int cx = button.Left + button.Width / 2, cy = button.Top + button.Height / 2;
                Point[] arrow = { new Point(cx - 4, cy - 2), new Point(cx + 4, cy - 2), new Point(cx, cy + 2) };
                using (SolidBrush b = new SolidBrush(Enabled ? ForeColor : SystemColors.GrayText))
                    g.FillPolygon(b, arrow);
            }

            if (BorderGroup(borderStyle) != 1) return;

            Color color = hot && HighlightBorderOnMouseEvents ? highlightBorderColor : normalBorderColor;
            if (borderStyle == BorderType.BlackThin) color = Color.Black;
            if (borderStyle == BorderType.Mouseover_User_Defined && !hot) color = BackColor;
            float width = borderStyle == BorderType.twoPixel || borderStyle == BorderType.Thick ? 2f : 1f;
            using (Pen p = new Pen(color, width))
            {
                if (borderStyle == BorderType.ThinDotted) p.DashStyle = DashStyle.Dot;
                if (width > 1f) r.Inflate(-1, -1);
                g.DrawRectangle(p, r);
            }
        }

        private void SetHot(bool value)
        {
            if (hot == value) return;
            hot = value;
            Invalidate();
        }

        private void HoverTimer_Tick(object sender, EventArgs e)
        {
            hoverTimer.Stop();
            SetHot(true);
        }

        protected override void OnMouseEnter(EventArgs e)
        {
            base.OnMouseEnter(e);
            if (!HighlightBorderOnMouseEvents) return;
            if (ManagingFastMouseMoving && ManagingFastMouseMovingInterval > 0)
            {
                hoverTimer.Interval = ManagingFastMouseMovingInterval;
                hoverTimer.Start();
            }
            else
            {
                SetHot(true);
            }
        }

        protected override void OnMouseLeave(EventArgs e)
        {
            base.OnMouseLeave(e);
            hoverTimer.Stop();
            if (!Focused) SetHot(false);
        }

        protected override void OnGotFocus(EventArgs e)
        {
            base.OnGotFocus(e);
            if (HighlightBorderOnMouseEvents) SetHot(true);
        }

        protected override void OnLostFocus(EventArgs e)
        {
            base.OnLostFocus(e);
            SetHot(false);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing) hoverTimer.Dispose();
            base.Dispose(disposing);
        }
    }
}
