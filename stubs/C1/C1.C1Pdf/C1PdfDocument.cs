// Stand-in for the ComponentOne PDF writer C1PdfDocument (not served): the members 010_MelbeFen
// calls, handing the work to PDFsharp.
using System;
using System.Drawing;
using System.Drawing.Printing;
using System.IO;
using System.Linq;
using PdfSharp;
using PdfSharp.Drawing;
using PdfSharp.Fonts;
using PdfSharp.Pdf;

namespace C1.C1Pdf
{
    /// <summary>How fonts are written into the document.</summary>
    public enum FontTypeEnum
    {
        Standard,
        TrueType,
        Embedded
    }

    /// <summary>Permissions of the written document.</summary>
    public class PdfSecurity
    {
        public bool AllowCopyContent { get; set; } = true;
        public bool AllowEditContent { get; set; } = true;
        public bool AllowEditAnnotations { get; set; } = true;
        public bool AllowPrint { get; set; } = true;
    }

    /// <summary>A PDF document drawn page by page.</summary>
    public class C1PdfDocument : IDisposable
    {
        private PdfDocument document = new PdfDocument();
        private XGraphics graphics;

        static C1PdfDocument()
        {
            if (GlobalFontSettings.FontResolver == null)
            {
                GlobalFontSettings.FallbackFontResolver = new FontFileResolver();
            }
        }

        public PaperKind PaperKind { get; set; } = PaperKind.Letter;
        public FontTypeEnum FontType { get; set; } = FontTypeEnum.TrueType;
        public PdfSecurity Security { get; } = new PdfSecurity();

        /// <summary>The page in points.</summary>
        public RectangleF PageRectangle
        {
            get
            {
                XSize size = PageSizeConverter.ToSize(PaperKind == PaperKind.A4 ? PageSize.A4 : PageSize.Letter);
                return new RectangleF(0, 0, (float)size.Width, (float)size.Height);
            }
        }

        /// <summary>Draws as much of text as fits into rect on the current page, wrapping at words;
        /// returns how many characters were drawn.</summary>
        public int DrawString(string text, Font font, Brush brush, RectangleF rect)
        {
            // A tab separates as a space: PDFsharp would draw it as the missing glyph. One character
            // for one, so the count drawn is that of the caller's text.
            text = text.Replace('\t', ' ');
            XGraphics gfx = CurrentGraphics();
            // Only Bold is carried over from the font in this stub, so italic and underlined text
            // is drawn upright and plain, unlike C1PdfDocument, which draws the font's full style.
            var style = font.Bold ? XFontStyleEx.Bold : XFontStyleEx.Regular;
            // FontTypeEnum.Standard and TrueType both embed a font subset in this stub, unlike
            // C1PdfDocument, where Standard uses only the standard PDF base fonts and TrueType
            // references the font without embedding it.
            var options = new XPdfFontOptions(PdfFontEncoding.Unicode, FontType == FontTypeEnum.Embedded ? PdfFontEmbedding.EmbedCompleteFontFile : PdfFontEmbedding.TryComputeSubset);
            var xfont = new XFont(font.Name, font.SizeInPoints, style, options);
            Color color = brush is SolidBrush solid ? solid.Color : Color.Black;
            var xbrush = new XSolidBrush(XColor.FromArgb(color.A, color.R, color.G, color.B));
            double lineHeight = xfont.GetHeight();
            double y = rect.Top;
            int pos = 0;
            while (pos < text.Length && y + lineHeight <= rect.Bottom)
            {
                int end = text.IndexOf('\n', pos);
                int lineEnd = end < 0 ? text.Length : end;
                int take = FittingLength(gfx, text, pos, lineEnd, xfont, rect.Width);
                string line = text.Substring(pos, take).TrimEnd('\r');
                gfx.DrawString(line, xfont, xbrush, new XRect(rect.Left, y, rect.Width, lineHeight), XStringFormats.TopLeft);
                pos += take;
                if (pos == lineEnd && end >= 0)
                {
                    pos++;
                }
                y += lineHeight;
            }
            return pos;
        }

        private static int FittingLength(XGraphics gfx, string text, int start, int end, XFont font, double width)
        {
            int take = end - start;
            while (take > 1 && gfx.MeasureString(text.Substring(start, take), font).Width > width)
            {
                int space = text.LastIndexOf(' ', start + take - 1, take - 1);
                take = space > start ? space - start + 1 : take - 1;
            }
            return Math.Max(take, Math.Min(1, end - start));
        }

        /// <summary>Starts a new page.</summary>
        public void NewPage()
        {
            graphics?.Dispose();
            graphics = null;
            AddPage();
        }

        /// <summary>Writes the document to a file.</summary>
        public void Save(string fileName)
        {
            graphics?.Dispose();
            graphics = null;
            if (document.PageCount == 0)
            {
                AddPage();
            }
            if (!Security.AllowCopyContent || !Security.AllowEditContent || !Security.AllowEditAnnotations || !Security.AllowPrint)
            {
                var settings = document.SecuritySettings;
                settings.OwnerPassword = Guid.NewGuid().ToString("N");
                settings.PermitExtractContent = Security.AllowCopyContent;
                settings.PermitModifyDocument = Security.AllowEditContent;
                settings.PermitAnnotations = Security.AllowEditAnnotations;
                settings.PermitPrint = Security.AllowPrint;
            }
            document.Save(fileName);
        }

        /// <summary>Drops all pages.</summary>
        public void Clear()
        {
            graphics?.Dispose();
            graphics = null;
            document.Dispose();
            document = new PdfDocument();
        }

        public void Dispose()
        {
            graphics?.Dispose();
            document.Dispose();
        }

        private XGraphics CurrentGraphics()
        {
            if (graphics == null)
            {
                PdfPage page = document.PageCount == 0 ? AddPage() : document.Pages[document.PageCount - 1];
                graphics = XGraphics.FromPdfPage(page);
            }
            return graphics;
        }

        private PdfPage AddPage()
        {
            PdfPage page = document.AddPage();
            page.Size = PaperKind == PaperKind.A4 ? PageSize.A4 : PageSize.Letter;
            return page;
        }

        /// <summary>Takes a font file of this machine when PDFsharp finds none for a family.</summary>
        private class FontFileResolver : IFontResolver
        {
            private static readonly string[] Folders =
            {
                Environment.GetFolderPath(Environment.SpecialFolder.Fonts), "/usr/share/fonts", "/usr/local/share/fonts"
            };

            public FontResolverInfo ResolveTypeface(string familyName, bool bold, bool italic)
            {
                string file = Folders.Where(f => !string.IsNullOrEmpty(f) && Directory.Exists(f))
                    .SelectMany(f => Directory.EnumerateFiles(f, "*.ttf", SearchOption.AllDirectories))
                    .OrderBy(f => Path.GetFileNameWithoutExtension(f).Replace(" ", "").StartsWith(familyName.Replace(" ", ""), StringComparison.OrdinalIgnoreCase) ? 0 : 1)
                    .FirstOrDefault();
                return file == null ? null : new FontResolverInfo(file, bold, italic);
            }

            public byte[] GetFont(string faceName)
            {
                return File.ReadAllBytes(faceName);
            }
        }
    }
}
