// Stand-in for Infragistics.Win (NetAdvantage WinForms core): appearances, value lists, embeddable editors, enums.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace Infragistics.Win
{
    public enum DefaultableBoolean { Default, True, False }
    public enum UIElementBorderStyle { Default, None, Solid, Dotted, Dashed, Inset, Raised, Rounded4Thick }
    public enum GradientStyle { Default, None, Vertical, Horizontal, ForwardDiagonal, BackwardDiagonal, Elliptical, Circular }
    public enum GradientAlignment { Default, Element, Client, Form }
    public enum HeaderStyle { Default, Standard, WindowsXPCommand, XPThemed }
    public enum TextTrimming { Default, None, Character, Word, EllipsisCharacter, EllipsisWord, EllipsisPath }
    public enum CheckStyle { Default, CheckBox, Standard }
    public enum Alpha { Default, Opaque, Transparent, UseAlphaLevel }
    public enum HAlign { Default, Left, Center, Right }
    public enum VAlign { Default, Top, Middle, Bottom }
    public enum DropDownStyle { Default, DropDown, DropDownList }
    public enum AutoCompleteMode { Default, None, Append, Suggest, SuggestAppend }
    public enum UIElementButtonStyle { Default, Button, Button3D, ButtonSoft, Flat, Borderless, Office2003Button, VisualStudio2005Button }
    public enum ButtonDisplayStyle { Always, OnMouseEnter, OnMouseHover, Never }
    [Flags] public enum SpecialKeys { None = 0, Shift = 1, Ctrl = 2, Alt = 4, All = 7 }

    /// <summary>Font settings of an appearance; applied over the owner's font.</summary>
    public class FontData
    {
        /// <summary>
        /// Bold is the only font setting in this stub; the library's FontData also has other
        /// settings such as Italic, Underline, Name and SizeInPoints, which this stub has no way to
        /// set.
        /// </summary>
        public DefaultableBoolean Bold { get; set; }

        internal Font Apply(Font baseFont)
        {
            if (baseFont == null || Bold == DefaultableBoolean.Default) return baseFont;
            return new Font(baseFont, Bold == DefaultableBoolean.True ? baseFont.Style | FontStyle.Bold : baseFont.Style & ~FontStyle.Bold);
        }
    }

    /// <summary>Colours, font and alignment of an element. Empty colours mean "not set".</summary>
    public class Appearance
    {
        public Appearance() { }
        public Appearance(string key) { Key = key; }
        public string Key { get; set; }
        public Color BackColor { get; set; }
        public Color BackColor2 { get; set; }
        public Color ForeColor { get; set; }
        public Color BorderColor { get; set; }
        public Color BorderColor2 { get; set; }
        public GradientStyle BackGradientStyle { get; set; }
        public GradientAlignment BackGradientAlignment { get; set; }
        public TextTrimming TextTrimming { get; set; }
        public HAlign TextHAlign { get; set; }
        public VAlign TextVAlign { get; set; }
        public Alpha ThemedElementAlpha { get; set; }
        public object Image { get; set; }
        public Image ImageBackground { get; set; }
        public HAlign ImageHAlign { get; set; }
        public VAlign ImageVAlign { get; set; }
        private FontData _fontData;
        public FontData FontData => _fontData ?? (_fontData = new FontData());
        public string TextHAlignAsString
        {
            get => TextHAlign.ToString();
            set => TextHAlign = (HAlign)Enum.Parse(typeof(HAlign), value, true);
        }
        internal bool HasFont => _fontData != null;

        /// <summary>Image as a picture (the property may hold an Image or nothing).</summary>
        internal Image ImageValue => Image as Image;

        internal static ContentAlignment ToAlignment(HAlign h, VAlign v)
        {
            int col = h == HAlign.Center ? 1 : h == HAlign.Right ? 2 : 0;
            int row = v == VAlign.Top ? 0 : v == VAlign.Bottom ? 2 : 1;
            return (ContentAlignment)(1 << (row * 4 + col));
        }

        internal static DataGridViewContentAlignment ToGridAlignment(HAlign h, VAlign v)
        {
            return (DataGridViewContentAlignment)(int)ToAlignment(h, v);
        }
    }

    /// <summary>One entry of a value list: the stored value and the text shown for it.</summary>
    public class ValueListItem
    {
        public ValueListItem() { }
        public ValueListItem(object dataValue) { DataValue = dataValue; }
        public ValueListItem(object dataValue, string displayText) { DataValue = dataValue; DisplayText = displayText; }
        public object DataValue { get; set; }
        private string _displayText;
        public string DisplayText
        {
            get => _displayText ?? (DataValue == null ? "" : Convert.ToString(DataValue));
            set => _displayText = value;
        }
        public CheckState CheckState { get; set; }
        public override string ToString() => DisplayText;
    }

    public class ValueListItemsCollection : IEnumerable
    {
        private readonly List<ValueListItem> _items = new List<ValueListItem>();
        private readonly ValueList _owner;
        internal ValueListItemsCollection(ValueList owner) { _owner = owner; }
        public int Count => _items.Count;
        public ValueListItem this[int index] => _items[index];
        public ValueListItem Add(ValueListItem item) { _items.Add(item); _owner.OnChanged(); return item; }
        public ValueListItem Add(object dataValue, string displayText) => Add(new ValueListItem(dataValue, displayText));
        public void Remove(ValueListItem item) { _items.Remove(item); _owner.OnChanged(); }
        public void Clear() { _items.Clear(); _owner.OnChanged(); }
        internal int IndexOf(ValueListItem item) => _items.IndexOf(item);
        public ValueListItem[] All => _items.ToArray();
        public IEnumerator GetEnumerator() => new ValueListItemEnumerator(_items);
    }

    public class ValueListItemEnumerator : IEnumerator
    {
        private readonly IList<ValueListItem> _items;
        private int _pos = -1;
        internal ValueListItemEnumerator(IList<ValueListItem> items) { _items = items; }
        public ValueListItem Current => _items[_pos];
        object IEnumerator.Current => Current;
        public bool MoveNext() => ++_pos < _items.Count;
        public void Reset() => _pos = -1;
    }

    /// <summary>A list of value/text pairs, used by grid cells and combo editors.</summary>
    public class ValueList
    {
        public ValueList() { ValueListItems = new ValueListItemsCollection(this); }
        public ValueListItemsCollection ValueListItems { get; }
        internal event EventHandler Changed;
        internal void OnChanged() => Changed?.Invoke(this, EventArgs.Empty);

        public ValueListItem FindByDataValue(object value)
        {
            foreach (ValueListItem i in ValueListItems)
                if (SameValue(i.DataValue, value)) return i;
            return null;
        }

        internal ValueListItem FindByDisplayText(string text)
        {
            foreach (ValueListItem i in ValueListItems)
                if (string.Equals(i.DisplayText, text, StringComparison.CurrentCultureIgnoreCase)) return i;
            return null;
        }

        internal string GetText(object dataValue) => FindByDataValue(dataValue)?.DisplayText ?? (dataValue == null || dataValue is DBNull ? "" : Convert.ToString(dataValue));
        internal object GetValue(string text) => FindByDisplayText(text)?.DataValue;

        public ValueList Clone()
        {
            var c = new ValueList();
            foreach (ValueListItem i in ValueListItems) c.ValueListItems.Add(new ValueListItem(i.DataValue, i.DisplayText) { CheckState = i.CheckState });
            return c;
        }

        internal static bool SameValue(object a, object b)
        {
            if (a is DBNull) a = null;
            if (b is DBNull) b = null;
            if (a == null || b == null) return a == null && b == null;
            if (a.Equals(b)) return true;
            try
            {
                if (a is IConvertible && b is IConvertible && !(a is string) && !(b is string))
                    return Convert.ToDecimal(a) == Convert.ToDecimal(b);
            }
            catch (Exception) { }
            return string.Equals(Convert.ToString(a), Convert.ToString(b));
        }
    }

    /// <summary>Finds the list behind a data source (a table's rows, a list) and its items' properties.</summary>
    internal static class BindingLists
    {
        public static IList GetList(object dataSource, string dataMember)
        {
            object o = dataSource;
            if (o is System.Data.DataSet ds)
                return string.IsNullOrEmpty(dataMember) ? (ds.Tables.Count > 0 ? ds.Tables[0].DefaultView : null) : ds.Tables[dataMember]?.DefaultView;
            if (o is IListSource ls) o = ls.GetList();
            if (!string.IsNullOrEmpty(dataMember) && o != null)
                o = TypeDescriptor.GetProperties(o).Find(dataMember, true)?.GetValue(o);
            if (o is IListSource ls2) o = ls2.GetList();
            if (o is IList list) return list;
            if (o is IEnumerable e) return new ArrayList(e.Cast<object>().ToList());
            return o == null ? null : new ArrayList { o };
        }

        public static PropertyDescriptorCollection GetItemProperties(IList list)
        {
            if (list is ITypedList tl) return tl.GetItemProperties(null);
            if (list == null) return PropertyDescriptorCollection.Empty;
            var itemType = list.GetType().GetInterfaces().Where(i => i.IsGenericType && i.GetGenericTypeDefinition() == typeof(IList<>)).Select(i => i.GetGenericArguments()[0]).FirstOrDefault();
            if (itemType != null && itemType != typeof(object)) return TypeDescriptor.GetProperties(itemType);
            return list.Count > 0 && list[0] != null ? TypeDescriptor.GetProperties(list[0]) : PropertyDescriptorCollection.Empty;
        }
    }

    /// <summary>A misspelt word found in a text: its place in the text.</summary>
    public class SpellInfo
    {
        internal SpellInfo(string word, int start) { Word = word; StartIndex = start; }
        internal string Word { get; }
        internal int StartIndex { get; }
        public override string ToString() => Word;
    }

    /// <summary>Base of the editors a grid cell or column uses in place of plain text editing.</summary>
    public abstract class EmbeddableEditorBase
    {
        /// <summary>The control editing a grid cell through this editor right now (set by the grid), if any.</summary>
        internal Control LiveControl;
    }

    /// <summary>An embeddable editor that carries buttons on its right.</summary>
    public abstract class EmbeddableEditorButtonBase : EmbeddableEditorBase
    {
        public event UltraWinEditors.EditorButtonEventHandler EditorButtonClick;
        internal void OnEditorButtonClick(UltraWinEditors.EditorButtonEventArgs e) => EditorButtonClick?.Invoke(this, e);
        public UltraWinEditors.EditorButtonsCollection ButtonsRight { get; } = new UltraWinEditors.EditorButtonsCollection();
    }

    /// <summary>Plain text cell editor: its TextBox settings (MaxLength) apply while a cell is edited.</summary>
    public class EditorWithText : EmbeddableEditorButtonBase
    {
        public TextBox TextBox { get; } = new TextBox();
        public UltraWinMaskedEdit.MaskMode MaskDisplayMode { get; set; }
    }
}

namespace Infragistics.Win.UltraWinMaskedEdit
{
    public enum MaskMode { Raw, IncludeLiterals, IncludePromptChars, IncludeBoth, IncludeLiteralsWithPadding }
}

namespace Infragistics.Win.UltraWinToolbars
{
    /// <summary>A toolbar menu entry (named by 016's IMainChildForm only).</summary>
    public class MenuTool
    {
    }
}
