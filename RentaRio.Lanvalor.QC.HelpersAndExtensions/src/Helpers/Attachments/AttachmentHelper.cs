using System;
using System.Collections.Generic;
using System.IO;

namespace RentaRio.Lanvalor.QC.HelpersAndExtensions.Helpers.Attachments
{
    /// <summary>
    /// The extension check and the leading-byte check are separate; TIFF and PDF pass the byte
    /// check but are not in the extension list.
    /// </summary>
    public class AttachmentHelper
    {
        /// <summary>
        /// Checks whether a filename contains a valid image file format based on 
        /// the extension.
        /// </summary>
        /// <param name="filename">
        /// The source filename that needs checking.
        /// </param>
        /// <returns>
        /// True if the file has a valid extension. False otherwise.
        /// </returns>
        public static bool HasValidImageExtension(string filename)
        {
            var knownFileExts = new List<string>();
            knownFileExts.AddRange(new[] { ".png", ".jpg", ".gif", ".bmp" });

            // A name without a dot is compared whole, so "png" fails while ".png" and "a.PNG"
            // pass.
            if (filename.Contains("."))
            {
                var fi = new System.IO.FileInfo(filename);
                filename = fi.Extension;
            }

            return knownFileExts.Contains(filename.ToLower());
        }

        /// <summary>
        /// Gets whether the file is an image or a pdf based on the "magic number" in the 
        /// start of the file. We can use this to check uploaded files
        /// to see if they are in fact the file they claim to be.
        /// </summary>
        /// <param name="attachment">
        /// The file to be checked.
        /// </param>
        /// <returns>
        /// True if they are.
        /// False otherwise.
        /// </returns>
        public static bool IsImageOrPdf(byte[] attachment)
        {
            // Gif check
            if (MatchBytes(new byte[] { 0x47, 0x49, 0x46, 0x38 }, attachment)) return true;

            // Jpeg check
            if (MatchBytes(new byte[]{0xFF, 0xD8, 0xFF}, attachment)) return true;

            // Png check
            if (MatchBytes(new byte[]{0x89, 0x50, 0x4E, 0x47, 0x0D, 0x0A, 0x1A, 0x0A }, attachment)) return true;

            // Tiff
            if (MatchBytes(new byte[]{0x4D, 0x4D, 0x00, 0x2A}, attachment)) return true;
            // TIFF allows either byte order, so both headers are accepted.
            if (MatchBytes(new byte[]{0x49, 0x49, 0x2A, 0x00}, attachment)) return true;

            // Pdf
            if (MatchBytes(new byte[]{0x25, 0x50, 0x44, 0x46, 0x2D}, attachment)) return true;

            // BMP 
            if (MatchBytes(new byte[]{0x42, 0x4D}, attachment)) return true;

            return false;
        }

        private static bool MatchBytes(byte[] magic, byte[] attachment)
        {
            try
            {
                // Input under four bytes never matches. A null array, or one shorter than a longer
                // signature, throws inside the try and is caught as no match.
                if (attachment.Length < 4) return false;

                // Only the first magic.Length bytes are compared, and the rest of the file is not
                // inspected.
                for (var x = 0; x <= magic.Length - 1; x++)
                {
                    if (attachment[x] != magic[x])
                        return false;
                }

                return true;
            }
            catch
            {
                return false;
            }
        }
    }
}
