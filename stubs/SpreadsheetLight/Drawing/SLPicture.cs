// Stand-in for SpreadsheetLight.Drawing.SLPicture (no registry serves SpreadsheetLight):
// an image placed on a worksheet at a zero-based row/column anchor, at its own pixel size.
using DocumentFormat.OpenXml.Packaging;

namespace SpreadsheetLight.Drawing
{
    public class SLPicture
    {
        public SLPicture(byte[] data, PartTypeInfo imageType)
        {
            Data = data;
            ImageType = imageType;
            using (var ms = new System.IO.MemoryStream(data))
            using (var img = System.Drawing.Image.FromStream(ms))
            {
                WidthPixels = img.Width;
                HeightPixels = img.Height;
                float dpiX = img.HorizontalResolution > 0 ? img.HorizontalResolution : 96f;
                float dpiY = img.VerticalResolution > 0 ? img.VerticalResolution : 96f;
                // Shown at 96 dpi screen size, like a picture inserted by hand.
                WidthPixels = (int)System.Math.Round(img.Width * 96.0 / dpiX);
                HeightPixels = (int)System.Math.Round(img.Height * 96.0 / dpiY);
            }
        }

        internal byte[] Data { get; }
        internal PartTypeInfo ImageType { get; }
        internal int WidthPixels { get; }
        internal int HeightPixels { get; }
        internal double TopRow { get; private set; }
        internal double LeftColumn { get; private set; }

        /// <summary>Anchors the picture's top-left corner; both are zero-based (row 0 is row 1).</summary>
        public void SetPosition(double topRow, double leftColumn)
        {
            TopRow = topRow;
            LeftColumn = leftColumn;
        }
    }
}
