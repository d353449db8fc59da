/*
 * Checks that stamping text onto a picture keeps its size, darkens only the bottom-right corner,
 * and returns PNG even when the input was GIF. Each test builds a white image in memory, hands
 * that stream to the watermarker and reopens the returned stream as an image to inspect it.
 */
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using RentaRio.Lanvalor.QC.HelpersAndExtensions.Helpers.Images;
using Xunit;

namespace CSharpTests
{
    public class ImageWatermarkerTests
    {
        /// <summary>
        /// Encodes a 300×200 all-white bitmap in the given format, so any pixel that is not white
        /// in the result must come from the watermark.
        /// </summary>
        private static MemoryStream WhiteImage(ImageFormat format)
        {
            var ms = new MemoryStream();
            using (var bmp = new Bitmap(300, 200))
            {
                using (var g = Graphics.FromImage(bmp)) g.Clear(Color.White);
                bmp.Save(ms, format);
            }
            // Rewinds so the watermarker reads the encoded image from its first byte rather than
            // from the end.
            ms.Position = 0;
            return ms;
        }

        [Fact]
        public void TextBoxIsStampedBottomRightAndSizeIsKept()
        {
            using (var input = WhiteImage(ImageFormat.Png))
            using (var output = new ImageWatermarker().ApplyTextToBottomRight(input, "QC 15/12/2026"))
            using (var result = new Bitmap(output))
            {
                Assert.Equal(new Size(300, 200), result.Size);
                Assert.True(result.RawFormat.Equals(ImageFormat.Png));
                // The half-transparent black box darkens the corner; the opposite corner stays white.
                Assert.True(result.GetPixel(297, 197).R < 200);
                // Pixel (2, 2) is in the top-left corner, far from the box, so it must still equal
                // white exactly, alpha included.
                Assert.Equal(Color.White.ToArgb(), result.GetPixel(2, 2).ToArgb());
            }
        }

        [Fact]
        public void GifIsReturnedAsPng()
        {
            using (var input = WhiteImage(ImageFormat.Gif))
            using (var output = new ImageWatermarker().ApplyTextToBottomRight(input, "QC"))
            using (var result = Image.FromStream(output))
            {
                Assert.True(result.RawFormat.Equals(ImageFormat.Png));
            }
        }
    }
}
