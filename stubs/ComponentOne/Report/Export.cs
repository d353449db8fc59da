// Stand-in for ComponentOne C1Report (C1.C1Report): writes rendered pages as PDF (through PDFsharp) or as an
// Excel workbook (one row per laid-out section, its texts in left-to-right order).
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using PdfSharp.Drawing;
using PdfSharp.Drawing.Layout;
using PdfSharp.Fonts;
using PdfSharp.Pdf;

namespace C1.C1Report
{
    internal static class PdfExport
    {
        public static void Write(C1Report report, List<ReportPage> pages, Stream stream)
        {
            SystemFonts.Install();
            var doc = new PdfDocument();
            doc.Info.Title = string.IsNullOrEmpty(report.ReportInfo.Title) ? report.ReportName : report.ReportInfo.Title;
            var fonts = new Dictionary<string, XFont>();
            foreach (var p in pages.DefaultIfEmpty(new ReportPage()))
            {
                var pg = doc.AddPage();
                pg.Width = XUnit.FromPoint(report.Layout.PageWidth / 20); pg.Height = XUnit.FromPoint(report.Layout.PageHeight / 20);
                using (var gfx = XGraphics.FromPdfPage(pg))
                {
                    var tf = new XTextFormatter(gfx);
                    foreach (var it in p.Items)
                    {
                        var r = new XRect(it.Rect.X / 20.0, it.Rect.Y / 20.0, it.Rect.Width / 20.0, it.Rect.Height / 20.0);
                        if (it.Back.A > 0) gfx.DrawRectangle(new XSolidBrush(XColor.FromArgb(it.Back.ToArgb())), r);
                        if (it.Image != null)
                        {
                            var ms = new MemoryStream();
                            it.Image.Save(ms, ImageFormat.Png); ms.Position = 0;
                            var xi = XImage.FromStream(ms);
                            double f = Math.Min(r.Width / it.Image.Width, r.Height / it.Image.Height);
                            gfx.DrawImage(xi, r.X, r.Y, it.Image.Width * f, it.Image.Height * f);
                        }
                        if (!string.IsNullOrEmpty(it.Text))
                        {
                            string key = it.Font.Name + "|" + it.Font.SizeInPoints + "|" + (int)it.Font.Style;
                            XFont xf;
                            if (!fonts.TryGetValue(key, out xf))
                            {
                                var st = XFontStyleEx.Regular;
                                if (it.Font.Bold) st |= XFontStyleEx.Bold;
                                if (it.Font.Italic) st |= XFontStyleEx.Italic;
                                fonts[key] = xf = new XFont(it.Font.Name, it.Font.SizeInPoints, st);
                            }
                            var brush = new XSolidBrush(XColor.FromArgb(it.Fore.ToArgb()));
                            string a = it.Align.ToString();
                            if (it.Wrap && a.EndsWith("Top"))
                            {
                                tf.Alignment = a.StartsWith("Right") ? XParagraphAlignment.Right : a.StartsWith("Center") ? XParagraphAlignment.Center : XParagraphAlignment.Left;
                                gfx.Save();
                                gfx.IntersectClip(r);
                                tf.DrawString(it.Text, xf, brush, r, XStringFormats.TopLeft);
                                gfx.Restore();
                            }
                            else
                            {
                                var fmt = new XStringFormat
                                {
                                    Alignment = a.StartsWith("Right") ? XStringAlignment.Far : a.StartsWith("Center") ? XStringAlignment.Center : XStringAlignment.Near,
                                    LineAlignment = a.EndsWith("Bottom") ? XLineAlignment.Far : a.EndsWith("Middle") ? XLineAlignment.Center : XLineAlignment.Near
                                };
                                // Only the first line of the text is drawn here, with its carriage
                                // returns removed, for any field that is not both word-wrapped and
                                // top-aligned; ComponentOne's PDF export draws the field's whole
                                // text.
                                gfx.DrawString(it.Text.Replace("\r", "").Split('\n')[0], xf, brush, r, fmt);
                            }
                        }
                        if (it.Border) gfx.DrawRectangle(new XPen(XColors.Black, 0.5), r);
                    }
                }
            }
            doc.Save(stream, false);
        }
    }

    /// <summary>Hands PDFsharp the machine's TrueType fonts: Arial where there is one, else Liberation Sans or DejaVu Sans.</summary>
    internal class SystemFonts : IFontResolver
    {
        static bool installed;
        static readonly object gate = new object();
        readonly Dictionary<string, string> files = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);

        internal static void Install()
        {
            lock (gate)
            {
                if (installed) return;
                installed = true;
                if (GlobalFontSettings.FontResolver == null) GlobalFontSettings.FontResolver = new SystemFonts();
            }
        }

        SystemFonts()
        {
            var dirs = new[] { Environment.GetFolderPath(Environment.SpecialFolder.Fonts), "/usr/share/fonts", "/usr/local/share/fonts", "/Library/Fonts" };
            foreach (var d in dirs.Where(x => !string.IsNullOrEmpty(x) && Directory.Exists(x)))
                foreach (var f in Directory.EnumerateFiles(d, "*.ttf", SearchOption.AllDirectories))
                    if (!files.ContainsKey(Path.GetFileName(f))) files[Path.GetFileName(f)] = f;
        }

        static readonly string[][] Faces =
        {
            new[] { "arial.ttf", "LiberationSans-Regular.ttf", "DejaVuSans.ttf" },
            new[] { "arialbd.ttf", "LiberationSans-Bold.ttf", "DejaVuSans-Bold.ttf" },
            new[] { "ariali.ttf", "LiberationSans-Italic.ttf", "DejaVuSans-Oblique.ttf" },
            new[] { "arialbi.ttf", "LiberationSans-BoldItalic.ttf", "DejaVuSans-BoldOblique.ttf" },
        };

        /// <summary>
        /// familyName is ignored. Every family resolves to one Arial, Liberation Sans or DejaVu
        /// Sans face, picked only by bold and italic, so PDF text keeps each field's size and style
        /// but not its typeface. ComponentOne's export draws it in the field's own font.
        /// </summary>
        public FontResolverInfo ResolveTypeface(string familyName, bool isBold, bool isItalic)
        {
            int i = (isBold ? 1 : 0) + (isItalic ? 2 : 0);
            string file = Faces[i].Concat(Faces[0]).FirstOrDefault(files.ContainsKey) ?? files.Keys.FirstOrDefault();
            if (file == null) throw new InvalidOperationException("No TrueType font file was found for the PDF export.");
            return new FontResolverInfo(file);
        }

        public byte[] GetFont(string faceName) { return File.ReadAllBytes(files[faceName]); }
    }

    internal static class ExcelExport
    {
        public static void Write(C1Report report, List<ReportPage> pages, Stream stream)
        {
            var sheet = new C1.C1Excel.C1XLBook().Sheets[0];
            sheet.Name = string.IsNullOrEmpty(report.ReportInfo.Title) ? report.ReportName : report.ReportInfo.Title;
            int row = 0;
            foreach (var bandItems in pages.SelectMany(p => p.Items).Where(i => !string.IsNullOrEmpty(i.Text)).GroupBy(i => i.Band).OrderBy(g => g.Key))
            {
                int col = 0;
                foreach (var it in bandItems.OrderBy(i => i.Rect.Top).ThenBy(i => i.Rect.Left))
                {
                    double d;
                    sheet[row, col++].Value = double.TryParse(it.Text, out d) ? (object)d : it.Text;
                }
                row++;
            }
            C1.C1Excel.XlsxWriter.Write(stream, new[] { sheet });
        }
    }
}
