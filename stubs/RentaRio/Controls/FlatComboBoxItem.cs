// Stand-in for RentaRio's FlatComboBoxItem (the maker's control library, not served by any registry):
// one row of a FlatComboBox, with its display text, up to three more columns and a numeric ID.
using System.Drawing;

namespace RentaRio
{
    public class FlatComboBoxItem
    {
        public FlatComboBoxItem(string text, string col2 = "", string col3 = "", string col4 = "", int id = 0)
        {
            Text = text ?? "";
            Col2 = col2 ?? "";
            Col3 = col3 ?? "";
            Col4 = col4 ?? "";
            ID = id;
        }

        /// <summary>First column; the text the combo shows (its DisplayMember is "Text").</summary>
        public string Text { get; set; }

        /// <summary>The first column under its column name.</summary>
        public string Col1 { get { return Text; } set { Text = value; } }

        public string Col2 { get; set; }
        public string Col3 { get; set; }
        public string Col4 { get; set; }

        public int ID { get; set; }

        /// <summary>The item's number (its ID); callers that number items by position use it as the list index.</summary>
        public int Index { get { return ID; } }

        /// <summary>Text colour in the drop-down list; Color.Empty uses the combo's DropDownForeColor.</summary>
        public Color ForeColor { get; set; } = Color.Empty;

        public override string ToString()
        {
            return Text;
        }
    }
}
