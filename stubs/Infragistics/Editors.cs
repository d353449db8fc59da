// Stand-in for Infragistics.Win.UltraWinEditors: combo, numeric and check editors and their editor buttons.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinEditors
{
    /// <summary>
    /// Imitates the UltraWinEditors controls by wrapping a plain WinForms control: the combo editor
    /// copies its ValueList items into an inner ComboBox, and the numeric editor filters keystrokes
    /// in an inner TextBox. Editor buttons are rebuilt as bordered labels in a right-docked panel
    /// each time ButtonsRight gains one, and their clicks go through PerformButtonClick. In the
    /// combo, _updating counts nested BeginUpdate calls so the list is refilled once, at the last
    /// EndUpdate, and _syncing keeps those refills from raising SelectionChanged or ValueChanged.
    /// Numeric text parses to int, decimal or double according to NumericType, and to DBNull when
    /// it is empty or unparsable.
    /// </summary>
    public enum NumericType { Integer, Double, Decimal }

    /// <summary>A button shown beside an editor's text.</summary>
    public class EditorButton
    {
        public EditorButton() { }
        public string Key { get; set; }
        public string Text { get; set; }
        public UIElementButtonStyle ButtonStyle { get; set; }
        private Appearance _appearance;
        public Appearance Appearance { get => _appearance ?? (_appearance = new Appearance()); set => _appearance = value; }
        public event EditorButtonEventHandler Click;
        internal void OnClick(EditorButtonEventArgs e) => Click?.Invoke(this, e);
    }

    public delegate void EditorButtonEventHandler(object sender, EditorButtonEventArgs e);

    public class EditorButtonEventArgs : EventArgs
    {
        public EditorButtonEventArgs(EditorButton button, object context) { Button = button; Context = context; }
        public EditorButton Button { get; }
        public object Context { get; }
    }

    public class EditorButtonsCollection : IEnumerable
    {
        private readonly List<EditorButton> _list = new List<EditorButton>();
        internal event EventHandler Changed;
        public int Count => _list.Count;
        public int Add(EditorButton button) { _list.Add(button); Changed?.Invoke(this, EventArgs.Empty); return _list.Count - 1; }
        public IEnumerator GetEnumerator() => _list.GetEnumerator();
    }

    public class ValidationErrorEventArgs : EventArgs
    {
        internal ValidationErrorEventArgs(string invalidText) { InvalidText = invalidText; }
        public string InvalidText { get; }
        public bool RetainFocus { get; set; } = true;
    }

    /// <summary>
    /// Common body of the editor controls: an inner WinForms control with the editor buttons at its right.
    /// The buttons raise EditorButtonClick; the inner control's key and text events are passed on.
    /// </summary>
    public abstract class UltraEditorBase : Control, ISupportInitialize
    {
        private readonly FlowLayoutPanel _buttonPanel = new FlowLayoutPanel { Dock = DockStyle.Right, AutoSize = true, WrapContents = false, Margin = Padding.Empty, Padding = Padding.Empty };
        protected readonly Control Inner;
        private Appearance _appearance;

        protected UltraEditorBase(Control inner)
        {
            Inner = inner;
            Inner.Dock = DockStyle.Fill;
            Controls.Add(Inner);
            Controls.Add(_buttonPanel);
            ButtonsRight.Changed += (s, e) => BuildButtons();
            Inner.KeyDown += (s, e) => OnKeyDown(e);
            Inner.KeyUp += (s, e) => OnKeyUp(e);
            Inner.KeyPress += (s, e) => OnKeyPress(e);
            Inner.TextChanged += (s, e) => OnTextChanged(e);
            Inner.Click += (s, e) => OnClick(e);
            Inner.DoubleClick += (s, e) => OnDoubleClick(e);
            Inner.MouseClick += (s, e) => OnMouseClick(e);
            Inner.GotFocus += (s, e) => { BeforeEnterEditMode?.Invoke(this, new CancelEventArgs()); ApplyAppearance(); };
            Inner.LostFocus += (s, e) => { AfterExitEditMode?.Invoke(this, EventArgs.Empty); ApplyAppearance(); };
            Inner.HandleCreated += (s, e) => ApplyAppearance();
            Size = new Size(100, 21);
        }

        public EditorButtonsCollection ButtonsRight { get; } = new EditorButtonsCollection();
        public Appearance Appearance
        {
            get => _appearance ?? (_appearance = new Appearance());
            set { _appearance = value; ApplyAppearance(); }
        }
        /// <summary>
        /// UseOsThemes and BorderStyle are only stored and never read in this stub, so the inner
        /// control keeps its own look; in the Infragistics editors they change how the control is
        /// drawn.
        /// </summary>
        public DefaultableBoolean UseOsThemes { get; set; }
        public UIElementBorderStyle BorderStyle { get; set; }
        public event EditorButtonEventHandler EditorButtonClick;
        public event EventHandler ValueChanged;
        public event CancelEventHandler BeforeEnterEditMode;
        public event EventHandler AfterExitEditMode;

        public override string Text { get => Inner.Text; set => Inner.Text = value; }
        public override Font Font { get => base.Font; set { base.Font = value; Inner.Font = value; } }
        protected override void OnEnabledChanged(EventArgs e) { base.OnEnabledChanged(e); Inner.Enabled = Enabled; }
        protected override void OnGotFocus(EventArgs e) { base.OnGotFocus(e); Inner.Focus(); }
        protected override void OnPaint(PaintEventArgs e) { ApplyAppearance(); base.OnPaint(e); }
        // The editor is as tall as its text needs, whatever room a layout leaves it (a collapsed table row gives none).
        protected override void SetBoundsCore(int x, int y, int width, int height, BoundsSpecified specified) =>
            base.SetBoundsCore(x, y, width, Math.Max(height, Inner.PreferredSize.Height), specified);

        internal void ApplyAppearance()
        {
            // Only BackColor and ForeColor reach the inner control in this stub, while
            // Infragistics appearances also carry gradients, fonts and images that the real
            // editors draw.
            if (_appearance == null) return;
            if (!_appearance.BackColor.IsEmpty && Inner.BackColor != _appearance.BackColor) Inner.BackColor = _appearance.BackColor;
            if (!_appearance.ForeColor.IsEmpty && Inner.ForeColor != _appearance.ForeColor) Inner.ForeColor = _appearance.ForeColor;
        }

        protected virtual void OnValueChanged(EventArgs e) => ValueChanged?.Invoke(this, e);

        /// <summary>Raises the click of an editor button, for this control or a grid cell it edits.</summary>
        internal void PerformButtonClick(EditorButton button, object context)
        {
            var e = new EditorButtonEventArgs(button, context);
            button.OnClick(e);
            EditorButtonClick?.Invoke(this, e);
        }

        /// <summary>An editor button: a bordered label, as Mono's Button shows no text at the height of a grid row.</summary>
        internal static Label MakeButton(EditorButton b, Action click)
        {
            var btn = new Label { Text = b.Text ?? "", Width = 22, Margin = Padding.Empty, Padding = Padding.Empty, BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle,
                                  TextAlign = ContentAlignment.MiddleCenter, ImageAlign = ContentAlignment.MiddleCenter };
            var a = b.Appearance;
            if (a != null)
            {
                if (!a.BackColor.IsEmpty) btn.BackColor = a.BackColor;
                if (!a.ForeColor.IsEmpty) btn.ForeColor = a.ForeColor;
                if (a.ImageValue != null) btn.Image = a.ImageValue;
            }
            btn.Click += (s, e) => click();
            return btn;
        }

        private void BuildButtons()
        {
            _buttonPanel.Controls.Clear();
            foreach (EditorButton b in ButtonsRight)
            {
                var button = b;
                var btn = MakeButton(b, () => PerformButtonClick(button, this));
                btn.Height = Height;
                _buttonPanel.Controls.Add(btn);
            }
        }

        public void BeginInit() { }
        public void EndInit() { }
    }

    public class CheckedListSettings
    {
        public CheckStyle CheckBoxStyle { get; set; }
    }

    /// <summary>
    /// A drop-down list of value/text items: selects by value, reports unknown typed text through
    /// ItemNotInList when LimitToList is set, and with CheckBoxStyle CheckBox lets several items be ticked.
    /// </summary>
    public class UltraComboEditor : UltraEditorBase
    {
        private readonly ComboBox _combo;
        private ValueList _valueList = new ValueList();
        private int _updating;
        private bool _syncing;
        private DropDownStyle _dropDownStyle;
        private object _dataSource;
        private ToolStripDropDown _checkPopup;

        public UltraComboEditor() : base(new ComboBox { DropDownStyle = ComboBoxStyle.DropDown, FormattingEnabled = false })
        {
            _combo = (ComboBox)Inner;
            _valueList.Changed += ValueList_Changed;
            _combo.SelectedIndexChanged += (s, e) => { if (!_syncing) { OnSelectionChanged(EventArgs.Empty); OnValueChanged(EventArgs.Empty); } };
            _combo.TextChanged += (s, e) => { if (!_syncing && _combo.SelectedIndex < 0) OnValueChanged(EventArgs.Empty); };
            _combo.Validating += Combo_Validating;
            _combo.DropDown += (s, e) => { if (CheckedListSettings.CheckBoxStyle == CheckStyle.CheckBox) BeginInvoke((Action)ShowCheckList); };
        }

        public ValueListItemsCollection Items => _valueList.ValueListItems;
        /// <summary>The items' list; setting it shows another list's items.</summary>
        public ValueList ValueList
        {
            get => _valueList;
            set
            {
                _valueList.Changed -= ValueList_Changed;
                _valueList = value ?? new ValueList();
                _valueList.Changed += ValueList_Changed;
                RefillCombo();
            }
        }
        private void ValueList_Changed(object sender, EventArgs e) { if (_updating == 0) RefillCombo(); }

        /// <summary>Whether a text is the display text of one of the items.</summary>
        public bool IsItemInList(string text) => _valueList.FindByDisplayText(text) != null;
        public CheckedListSettings CheckedListSettings { get; } = new CheckedListSettings();
        public bool LimitToList { get; set; }
        public string NullText { get; set; }
        private string _displayMember, _valueMember;
        public string DisplayMember { get => _displayMember; set { _displayMember = value; FillFromDataSource(); } }
        public string ValueMember { get => _valueMember; set { _valueMember = value; FillFromDataSource(); } }
        public bool IsUpdating => _updating > 0;
        public event EventHandler SelectionChanged;
        public event ValidationErrorEventHandler ItemNotInList;

        public DropDownStyle DropDownStyle
        {
            get => _dropDownStyle;
            set { _dropDownStyle = value; _combo.DropDownStyle = value == DropDownStyle.DropDownList ? ComboBoxStyle.DropDownList : ComboBoxStyle.DropDown; }
        }

        public AutoCompleteMode AutoCompleteMode
        {
            get => _autoComplete;
            set
            {
                _autoComplete = value;
                if (_combo.DropDownStyle == ComboBoxStyle.DropDownList) return;
                _combo.AutoCompleteMode = value == AutoCompleteMode.Append ? System.Windows.Forms.AutoCompleteMode.Append
                    : value == AutoCompleteMode.Suggest ? System.Windows.Forms.AutoCompleteMode.Suggest
                    : value == AutoCompleteMode.SuggestAppend ? System.Windows.Forms.AutoCompleteMode.SuggestAppend
                    : System.Windows.Forms.AutoCompleteMode.None;
                _combo.AutoCompleteSource = AutoCompleteSource.ListItems;
            }
        }
        private AutoCompleteMode _autoComplete;

        /// <summary>A table or list whose rows become the items (ValueMember, DisplayMember).</summary>
        public object DataSource
        {
            get => _dataSource;
            set { _dataSource = value; FillFromDataSource(); }
        }

        private void FillFromDataSource()
        {
            if (_dataSource == null) return;
            BeginUpdate();
            Items.Clear();
            var list = BindingLists.GetList(_dataSource, null);
            var props = BindingLists.GetItemProperties(list);
            PropertyDescriptor vp = _valueMember != null ? props.Find(_valueMember, true) : null;
            PropertyDescriptor dp = _displayMember != null ? props.Find(_displayMember, true) : null;
            if (vp == null && props.Count > 0) vp = props[0];
            if (dp == null) dp = props.Count > 1 && _displayMember == null ? props[1] : vp;
            if (list != null)
                foreach (var o in list)
                    Items.Add(new ValueListItem(vp?.GetValue(o) ?? o, Convert.ToString(dp?.GetValue(o) ?? o)));
            EndUpdate();
        }

        public void BeginUpdate() { _updating++; _combo.BeginUpdate(); }
        public void EndUpdate()
        {
            if (_updating == 0) return;
            _updating--;
            _combo.EndUpdate();
            if (_updating == 0) RefillCombo();
        }

        private void RefillCombo()
        {
            _syncing = true;
            try
            {
                var selected = SelectedItem;
                _combo.Items.Clear();
                foreach (ValueListItem i in Items) _combo.Items.Add(i);
                _combo.SelectedIndex = selected != null ? Items.IndexOf(selected) : -1;
            }
            finally { _syncing = false; }
        }

        public ValueListItem SelectedItem
        {
            get => _combo.SelectedItem as ValueListItem;
            set => SelectedIndex = value == null ? -1 : Items.IndexOf(value);
        }

        public int SelectedIndex
        {
            get => _combo.SelectedIndex;
            set
            {
                if (_updating > 0 && _combo.Items.Count != Items.Count) RefillCombo();
                if (value == _combo.SelectedIndex) return;
                _combo.SelectedIndex = value;
                if (value < 0 && _combo.DropDownStyle != ComboBoxStyle.DropDownList) _combo.Text = "";
            }
        }

        /// <summary>The selected item's value; typed text when it matches no item and the list is not limited.</summary>
        public object Value
        {
            get
            {
                if (SelectedItem != null) return SelectedItem.DataValue;
                if (CheckedListSettings.CheckBoxStyle == CheckStyle.CheckBox) return null;
                return string.IsNullOrEmpty(_combo.Text) || LimitToList ? null : _combo.Text;
            }
            set
            {
                var item = _valueList.FindByDataValue(value);
                if (item != null) SelectedItem = item;
                else
                {
                    SelectedIndex = -1;
                    if (value != null && !(value is DBNull) && !LimitToList && _combo.DropDownStyle != ComboBoxStyle.DropDownList) _combo.Text = Convert.ToString(value);
                }
            }
        }

        /// <summary>Clears the selection and the text.</summary>
        public void Clear() { SelectedIndex = -1; _combo.Text = ""; }

        /// <summary>The items ticked when CheckBoxStyle is CheckBox.</summary>
        public IList CheckedItems => Items.All.Where(i => i.CheckState == CheckState.Checked).ToList();

        protected virtual void OnSelectionChanged(EventArgs e) => SelectionChanged?.Invoke(this, e);

        private void Combo_Validating(object sender, CancelEventArgs e)
        {
            if (!LimitToList || _combo.SelectedIndex >= 0 || CheckedListSettings.CheckBoxStyle == CheckStyle.CheckBox) return;
            var match = _valueList.FindByDisplayText(_combo.Text);
            if (match != null) { SelectedItem = match; return; }
            var args = new ValidationErrorEventArgs(_combo.Text);
            ItemNotInList?.Invoke(this, args);
            if (args.RetainFocus && _combo.Text.Length > 0) e.Cancel = true;
            else if (_combo.Text.Length > 0) _combo.Text = "";
        }

        private void ShowCheckList()
        {
            _combo.DroppedDown = false;
            var list = new CheckedListBox { CheckOnClick = true, BorderStyle = System.Windows.Forms.BorderStyle.None, Width = Math.Max(Width, 150) };
            foreach (ValueListItem i in Items) list.Items.Add(i, i.CheckState == CheckState.Checked);
            list.Height = Math.Min(300, Math.Max(1, Items.Count) * list.ItemHeight + 6);
            list.ItemCheck += (s, e) =>
            {
                ((ValueListItem)list.Items[e.Index]).CheckState = e.NewValue;
                BeginInvoke((Action)(() => { ShowCheckedText(); OnValueChanged(EventArgs.Empty); }));
            };
            _checkPopup?.Dispose();
            _checkPopup = new ToolStripDropDown { Padding = Padding.Empty };
            _checkPopup.Items.Add(new ToolStripControlHost(list) { Margin = Padding.Empty, Padding = Padding.Empty, AutoSize = false, Size = list.Size });
            _checkPopup.Show(this, new Point(0, Height));
        }

        private void ShowCheckedText()
        {
            _syncing = true;
            try { _combo.Text = string.Join(", ", CheckedItems.Cast<ValueListItem>().Select(i => i.DisplayText)); }
            finally { _syncing = false; }
        }
    }

    public delegate void ValidationErrorEventHandler(object sender, ValidationErrorEventArgs e);

    /// <summary>A text box that takes numbers only, shaped by MaskInput (e.g. "-nnnnn", "nnn.nn").</summary>
    public class UltraNumericEditor : UltraEditorBase
    {
        private readonly TextBox _text;
        private string _maskInput;

        public UltraNumericEditor() : base(new TextBox())
        {
            _text = (TextBox)Inner;
            _text.KeyPress += (s, e) => { if (!AcceptsChar(_text.Text, _text.SelectionStart, _text.SelectionLength, e.KeyChar)) e.Handled = true; };
            _text.TextChanged += (s, e) => OnValueChanged(EventArgs.Empty);
            _text.TextAlign = HorizontalAlignment.Right;
        }

        public NumericType NumericType { get; set; }
        public UltraWinMaskedEdit.MaskMode MaskDisplayMode { get; set; }
        /// <summary>
        /// Only stored: this stub never shows spin buttons, whereas the Infragistics numeric editor
        /// shows them as this style says.
        /// </summary>
        public ButtonDisplayStyle SpinButtonDisplayStyle { get; set; } = ButtonDisplayStyle.Never;

        public string MaskInput
        {
            get => _maskInput;
            set { _maskInput = value; _text.MaxLength = MaxLengthOf(value); }
        }

        internal bool AllowsNegative => _maskInput != null && _maskInput.Contains("-");
        internal int Decimals
        {
            get
            {
                if (NumericType == NumericType.Integer) return 0;
                if (string.IsNullOrEmpty(_maskInput)) return 15;
                int dot = _maskInput.IndexOf('.');
                return dot < 0 ? 0 : _maskInput.Substring(dot + 1).Count(c => c == 'n' || c == '#');
            }
        }

        internal static int MaxLengthOf(string mask)
        {
            if (string.IsNullOrEmpty(mask)) return 32767;
            var m = mask.Replace("{LOC}", "");
            return m.Count(c => c == 'n' || c == '#' || c == '.' || c == '-' || c == ',');
        }

        /// <summary>Whether a typed character may go into the text at the given place.</summary>
        internal bool AcceptsChar(string text, int pos, int selLen, char c)
        {
            if (char.IsControl(c)) return true;
            string dec = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator;
            string rest = text.Remove(pos, Math.Min(selLen, text.Length - pos));
            if (char.IsDigit(c))
            {
                int dot = rest.IndexOf(dec, StringComparison.Ordinal);
                return dot < 0 || pos <= dot || rest.Length - dot - dec.Length < Decimals;
            }
            if (c == '-') return AllowsNegative && pos == 0 && !rest.StartsWith("-");
            if (dec.Contains(c) || c == '.') return Decimals > 0 && !rest.Contains(dec);
            return false;
        }

        public object Value
        {
            get => ParseNumber(_text.Text, NumericType);
            set => _text.Text = value == null || value is DBNull ? "" : FormatNumber(value, Decimals);
        }

        internal static object ParseNumber(string s, NumericType type)
        {
            if (string.IsNullOrWhiteSpace(s) || s == "-") return DBNull.Value;
            s = s.Replace(".", CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator);
            switch (type)
            {
                case NumericType.Integer: return int.TryParse(s, NumberStyles.Integer, CultureInfo.CurrentCulture, out var i) ? (object)i : DBNull.Value;
                case NumericType.Decimal: return decimal.TryParse(s, NumberStyles.Number, CultureInfo.CurrentCulture, out var m) ? (object)m : DBNull.Value;
                default: return double.TryParse(s, NumberStyles.Float, CultureInfo.CurrentCulture, out var d) ? (object)d : DBNull.Value;
            }
        }

        internal static string FormatNumber(object value, int decimals)
        {
            try { return Math.Round(Convert.ToDecimal(value), Math.Min(decimals, 15)).ToString(CultureInfo.CurrentCulture); }
            catch (Exception) { return Convert.ToString(value); }
        }
    }

    /// <summary>A check box.</summary>
    public class UltraCheckEditor : CheckBox, ISupportInitialize
    {
        public void BeginInit() { }
        public void EndInit() { }
    }
}
