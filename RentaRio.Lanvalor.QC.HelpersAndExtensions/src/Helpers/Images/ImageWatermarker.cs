/*
 * Stamps text onto an image: ApplyTextToBottomRight decodes the input stream and redraws it onto a
 * new bitmap at the size GetSuggestedSize returns, which equals the original. It then paints white
 * bold text over a half-transparent black box in the bottom-right corner and re-encodes in the
 * source format, with GIF switched to PNG, returning a new MemoryStream.
 */
using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.Drawing.Text;
using System.IO;

namespace RentaRio.Lanvalor.QC.HelpersAndExtensions.Helpers.Images
{
    public class ImageWatermarker
    {
        public ImageWatermarker()
        {

        }

        private Size GetImageSize(Image img)
        {
            return new Size(img.Width, img.Height);
        }

        private Size GetSuggestedSize(Size originalSize)
        {
            return new Size(originalSize.Width, originalSize.Height);
        }
        
        /// <summary>
        /// Applies the text to bottom right.
        /// </summary>
        public Stream ApplyTextToBottomRight(Stream input, string text)
        {
            Image img = Image.FromStream(input);

            // The source format is captured here so the redrawn bitmap can be saved in the same
            // encoding as the input.
            var format = img.RawFormat;

            var size = GetImageSize(img);
            var newsize = GetSuggestedSize(size);

            Bitmap bitmap = new Bitmap(newsize.Width, newsize.Height);
            Graphics g = Graphics.FromImage(bitmap);
            g.Clear(Color.Transparent);
            // Draw original image 
            g.DrawImage(img, new Rectangle(0, 0, newsize.Width, newsize.Height), new Rectangle(0, 0, size.Width, size.Height), GraphicsUnit.Pixel);

            // Adaptively reduce the font size to accommodate small images
            float settingSize = 0.05f;
            // Font height is 5% of the image height, with a floor of 12 pixels: a 600-pixel-tall
            // image gets 30, while a 200-pixel one would get 10 and is raised to 12.
            int fontHeight = (int)(newsize.Height * settingSize);
            if (fontHeight < 12)
            {
                fontHeight = 12;
            }

            Font font = new Font("Arial", fontHeight, FontStyle.Bold, GraphicsUnit.Pixel);
            SizeF stringSize = g.MeasureString(text, font);
            // The backing box is 10 pixels wider and taller than the measured text and anchored to
            // the corner, so this 5-pixel inset leaves 5 pixels of padding around the text.
            Point offset = new Point((int)(newsize.Width - stringSize.Width - 5), (int)(newsize.Height - stringSize.Height - 5));

            // Draw the string
            SolidBrush recBrush = new SolidBrush(Color.FromArgb(128,  Color.Black));
            int x = (int)(stringSize.Width + 10);
            int y = (int)(stringSize.Height + 10);
            var recStart = new Rectangle(newsize.Width - x, newsize.Height - y, x, y);
            g.FillRectangle(recBrush, recStart);
            g.DrawString(text, font, Brushes.White, offset);

            // Gif compression artifacts are visually awful
            if (format.Equals(ImageFormat.Gif)) format = ImageFormat.Png;

            // Create out stream
            MemoryStream msNew = new MemoryStream();
            bitmap.Save(msNew, format);
            byte[] stampedBytes = msNew.ToArray();

            // Tidy up
            img.Dispose();
            msNew.Dispose();
            bitmap.Dispose();
            g.Dispose();

            return new MemoryStream(stampedBytes);
        }
    }
}
