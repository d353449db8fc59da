// Stand-in for Infragistics.Win.Misc: the expandable group box and its panel.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.Misc
{
    public enum GroupBoxViewStyle { Default, Office2000, Office2003, XP, VisualStudio2005 }
    public enum GroupBoxHeaderPosition { Default, TopInsideBorder, TopOnBorder, TopOutsideBorder, LeftInsideBorder, LeftOnBorder, LeftOutsideBorder, RightInsideBorder, RightOnBorder, RightOutsideBorder, BottomInsideBorder, BottomOnBorder, BottomOutsideBorder }

    /// <summary>The client area of an expandable group box; holds the box's controls.</summary>
    public class UltraExpandableGroupBoxPanel : Panel { }

    /// <summary>A group box with a header that collapses it to the header and expands it to ExpandedSize.</summary>
    public class UltraExpandableGroupBox : Control, ISupportInitialize
    {
        private const int HeaderThickness = 20;
        private bool _expanded = true;
        private Size _expandedSize;
        private GroupBoxHeaderPosition _headerPosition;

        public UltraExpandableGroupBox()
        {
            SetStyle(ControlStyles.ResizeRedraw | ControlStyles.OptimizedDoubleBuffer | ControlStyles.AllPaintingInWmPaint | ControlStyles.UserPaint, true);
        }

        public event EventHandler ExpandedStateChanged;
        /// <summary>
        /// ViewStyle is stored but never read, so the box is painted the same for every value,
        /// whereas the library's group box changes its look with the view style.
        /// </summary>
        public GroupBoxViewStyle ViewStyle { get; set; }

        public GroupBoxHeaderPosition HeaderPosition
        {
            get => _headerPosition;
            set { _headerPosition = value; PerformLayout(); Invalidate(); }
        }

        /// <summary>
        /// Only the side of the header is used here: the inside, on and outside variants of a side
        /// give the same layout and drawing, unlike the library, which places the header
        /// differently for each.
        /// </summary>
        private bool HeaderOnSide => _headerPosition >= GroupBoxHeaderPosition.LeftInsideBorder && _headerPosition <= GroupBoxHeaderPosition.RightOutsideBorder;
        private bool HeaderOnRight => _headerPosition >= GroupBoxHeaderPosition.RightInsideBorder && _headerPosition <= GroupBoxHeaderPosition.RightOutsideBorder;

        public Size ExpandedSize
        {
            get => _expandedSize.IsEmpty ? Size : _expandedSize;
            set { _expandedSize = value; if (_expanded) Size = value; }
        }

        public bool Expanded
        {
            get => _expanded;
            set
            {
                if (_expanded == value) return;
                if (!value) _expandedSize = Size;
                _expanded = value;
                Size = value ? ExpandedSize : HeaderOnSide ? new Size(HeaderThickness, Height) : new Size(Width, HeaderThickness);
                foreach (Control c in Controls) if (c is UltraExpandableGroupBoxPanel) c.Visible = value;
                ExpandedStateChanged?.Invoke(this, EventArgs.Empty);
                Invalidate();
            }
        }

        public override Rectangle DisplayRectangle
        {
            get
            {
                var r = ClientRectangle;
                if (HeaderOnSide)
                    return HeaderOnRight ? new Rectangle(r.X + 2, r.Y + 2, Math.Max(0, r.Width - HeaderThickness - 4), Math.Max(0, r.Height - 4))
                                         : new Rectangle(r.X + HeaderThickness + 2, r.Y + 2, Math.Max(0, r.Width - HeaderThickness - 4), Math.Max(0, r.Height - 4));
                return new Rectangle(r.X + 2, r.Y + HeaderThickness + 2, Math.Max(0, r.Width - 4), Math.Max(0, r.Height - HeaderThickness - 4));
            }
        }

        private Rectangle HeaderRect
        {
            get
            {
                if (!HeaderOnSide) return new Rectangle(0, 0, Width, HeaderThickness);
                return HeaderOnRight ? new Rectangle(Width - HeaderThickness, 0, HeaderThickness, Height) : new Rectangle(0, 0, HeaderThickness, Height);
            }
        }

        protected override void OnMouseClick(MouseEventArgs e)
        {
            base.OnMouseClick(e);
            if (HeaderRect.Contains(e.Location)) Expanded = !Expanded;
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            var hr = HeaderRect;
            using (var b = new SolidBrush(SystemColors.ControlLight)) e.Graphics.FillRectangle(b, hr);
            ControlPaint.DrawBorder(e.Graphics, ClientRectangle, SystemColors.ControlDark, ButtonBorderStyle.Solid);
            string text = (_expanded ? "\u25BC " : "\u25B6 ") + Text;
            var state = e.Graphics.Save();
            if (HeaderOnSide)
            {
                e.Graphics.TranslateTransform(hr.Left + hr.Width, hr.Top);
                e.Graphics.RotateTransform(90);
                TextRenderer.DrawText(e.Graphics, text, Font, new Rectangle(2, 2, hr.Height - 4, hr.Width - 4), ForeColor, TextFormatFlags.Left | TextFormatFlags.VerticalCenter);
            }
            else
                TextRenderer.DrawText(e.Graphics, text, Font, new Rectangle(hr.X + 2, hr.Y, hr.Width - 4, hr.Height), ForeColor, TextFormatFlags.Left | TextFormatFlags.VerticalCenter);
            e.Graphics.Restore(state);
        }

        protected override void OnTextChanged(EventArgs e) { base.OnTextChanged(e); Invalidate(); }
        public void BeginInit() { }
        public void EndInit() { }
    }
}
