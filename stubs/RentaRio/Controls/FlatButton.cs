// Stand-in for RentaRio's FlatButton (the maker's control library, not served by any registry):
// a flat WinForms button whose border colour the designers set.
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace RentaRio
{
    public class FlatButton : Button
    {
        public FlatButton()
        {
            FlatStyle = FlatStyle.Flat;
        }

        [Category("Appearance")]
        public Color BorderColor
        {
            get { return FlatAppearance.BorderColor; }
            // WinForms refuses a transparent border colour; the designers set one for "no border".
            set { if (value.A < 255) FlatAppearance.BorderSize = 0; else FlatAppearance.BorderColor = value; }
        }
    }
}
