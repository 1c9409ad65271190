using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using Model;
using Model.Configuration;
using PdfSharp;
using PdfSharp.Drawing;
using PdfSharp.Pdf;
using Utiities;
using Utilities;

namespace GTReportConverter
{
    /// <summary>
    /// Lays out the pages of a report on A4 landscape: on each page the logos, the header texts,
    /// the file name, the user name and the file's information, then the table of the chosen
    /// columns (rows wrapped to the column widths) and the footer texts at the bottom, leaving room
    /// for the signature.
    /// </summary>
    internal class ReportLayout
    {
        private const double Margin = 36;
        private const double Padding = 2;
        private const double LogoHeight = 40;
        private const double SignatureHeight = 50;
        private const double SignatureWidth = 200;
        private const string FontName = "MS Gothic";
        private const string ConverterDateFormat = "yyyy-MM-dd HH:mm:ss";

        private static readonly XPdfFontOptions FontOptions = new XPdfFontOptions(PdfFontEncoding.Unicode);
        private readonly XFont font = new XFont(FontName, 8, XFontStyleEx.Regular, FontOptions);
        private readonly XFont boldFont = new XFont(FontName, 8, XFontStyleEx.Bold, FontOptions);
        private readonly XFont titleFont = new XFont(FontName, 12, XFontStyleEx.Bold, FontOptions);

        private readonly PdfDocument document;
        private readonly AppSettings settings;
        private readonly string fileName;
        private readonly string[] headerCells;
        private readonly List<string[]> rows;
        private readonly double[] widths;
        private XGraphics graphics;
        private double pageWidth;
        private double pageHeight;
        private double y;

        /// <summary>
        /// The report engine's font lookup before the first font, where the program's start has not
        /// set it already (GTReportGenerator.SetFontResolvers).
        /// </summary>
        static ReportLayout()
        {
            GTReportGenerator.SetFontResolvers();
        }

        public ReportLayout(PdfDocument document, AppSettings settings, string fileName, ReportTable table)
        {
            this.document = document;
            this.settings = settings;
            this.fileName = fileName;
            int[] chosen = ChosenColumns(table, settings.ReportFormatting);
            this.headerCells = chosen.Select(i => table.Columns[i]).ToArray();
            this.rows = table.Rows.Select(row => chosen.Select(i => this.FormatCell(row[i])).ToArray()).ToList();

            // Each column as wide as its widest text; all narrowed alike when they don't fit.
            using (XGraphics measure = XGraphics.CreateMeasureContext(new XSize(PageSizeConverter.ToSize(PageSize.A4).Height, PageSizeConverter.ToSize(PageSize.A4).Width), XGraphicsUnit.Point, XPageDirection.Downwards))
            {
                this.widths = this.headerCells.Select((name, c) => this.rows.Select(r => measure.MeasureString(r[c], this.font).Width)
                    .Concat(new[] { measure.MeasureString(name, this.boldFont).Width }).Max() + 2 * Padding).ToArray();
            }

            double available = PageSizeConverter.ToSize(PageSize.A4).Height - 2 * Margin;
            double total = this.widths.Sum();
            if (total > available)
            {
                this.widths = this.widths.Select(w => w * available / total).ToArray();
            }
        }

        /// <summary>
        /// Draws all rows on at most maxPages pages; true when rows were left out.
        /// </summary>
        public bool Draw(int maxPages)
        {
            this.NewPage();
            bool leftOut = false;
            foreach (string[] row in this.rows)
            {
                List<string>[] cells = row.Select((text, c) => this.Wrap(text, this.widths[c], this.font)).ToArray();
                if (this.y + this.RowHeight(cells) > this.TableBottom)
                {
                    if (this.document.PageCount >= maxPages)
                    {
                        leftOut = true;
                        break;
                    }

                    this.NewPage();
                }

                this.DrawRow(cells, this.font, false);
            }

            this.graphics.Dispose();
            return leftOut;
        }

        /// <summary>
        /// Where the signature shows on the pages (PDF coordinates, origin bottom left): above the
        /// footer at the bottom left, center or right.
        /// </summary>
        public XRect SignatureRectangle(string alignment)
        {
            double x = alignment == CommonUtilityData.BottomRightAlignment ? this.pageWidth - Margin - SignatureWidth
                : alignment == CommonUtilityData.BottomCenterAlignment ? (this.pageWidth - SignatureWidth) / 2 : Margin;
            return new XRect(x, Margin + this.FooterHeight, SignatureWidth, SignatureHeight);
        }

        private double FooterHeight => FooterLines(this.settings.FooterData) * this.font.GetHeight();

        private double TableBottom => this.pageHeight - Margin - this.FooterHeight
            - (this.settings.PDFSecurity.InsertDigitalSignature ? SignatureHeight : 0);

        /// <summary>
        /// The columns of the report file type that report formatting leaves in; every column when
        /// the type has no choice stored, or the choice does not name the column.
        /// </summary>
        private static int[] ChosenColumns(ReportTable table, ReportFormatting formatting)
        {
            ColumnData choice = formatting.ColumnDataList.FirstOrDefault(c => string.Equals(c.FileType, table.FileType, StringComparison.OrdinalIgnoreCase));
            return Enumerable.Range(0, table.Columns.Length)
                .Where(i => choice?.ColumnList.FirstOrDefault(c => string.Equals(c.Name, table.Columns[i], StringComparison.OrdinalIgnoreCase))?.Include != false)
                .ToArray();
        }

        private static int FooterLines(FooterData footer)
        {
            if (!footer.InsertFooter)
            {
                return 0;
            }

            return new[] { footer.LeftFooter ? footer.LeftFooterData : null, footer.CenterFooter ? footer.CenterFooterData : null, footer.RightFooter ? footer.RightFooterData : null }
                .Select(text => Lines(text).Length).Max();
        }

        private static string[] Lines(string text)
        {
            return string.IsNullOrEmpty(text) ? new string[0] : text.Replace("\r\n", "\n").Split('\n');
        }

        /// <summary>
        /// A date and time of the converter in the date format of the language setting.
        /// </summary>
        private string FormatCell(string text)
        {
            LanguageSetting language = this.settings.LanguageSetting;
            return DateTime.TryParseExact(text, ConverterDateFormat, CultureInfo.InvariantCulture, DateTimeStyles.None, out DateTime time)
                ? CommonUtilityFunctions.GetFormattedDateTime(language.SelectedLanguage, language.DateTimeFormat, time) : text;
        }

        private void NewPage()
        {
            this.graphics?.Dispose();
            PdfPage page = this.document.AddPage();
            page.Size = PageSize.A4;
            page.Orientation = PageOrientation.Landscape;
            this.pageWidth = page.Width.Point;
            this.pageHeight = page.Height.Point;
            this.graphics = XGraphics.FromPdfPage(page);
            this.y = Margin;
            this.DrawLogos();

            HeaderData header = this.settings.HeaderData;
            if (header.InsertHeader)
            {
                this.DrawTexts(this.y, header.LeftHeader ? header.LeftHeaderData : null, header.CenterHeader ? header.CenterHeaderData : null, header.RightHeader ? header.RightHeaderData : null);
            }

            this.DrawLine(Path.GetFileName(this.fileName), this.titleFont);
            if (ToolUserSettingData.UserMgt.InsertUsernameonPDFReport && !string.IsNullOrEmpty(ToolUserSettingData.LoggedInUsername))
            {
                this.DrawLine(string.Format(MelbeFen.Properties.Resources.ReportUserName, ToolUserSettingData.LoggedInUsername), this.font);
            }

            if (this.settings.ReportFormatting.IncludeResourceFileInfo && File.Exists(this.fileName))
            {
                var info = new FileInfo(this.fileName);
                this.DrawLine(MelbeFen.Properties.Resources.Name + ": " + info.FullName + "    " + MelbeFen.Properties.Resources.DateModified + ": "
                    + CommonUtilityFunctions.GetFormattedDateTime(this.settings.LanguageSetting.SelectedLanguage, this.settings.LanguageSetting.DateTimeFormat, info.LastWriteTime) + "    " + MelbeFen.Properties.Resources.Size + ": " + info.Length, this.font);
            }

            this.y += Padding;
            FooterData footer = this.settings.FooterData;
            if (footer.InsertFooter)
            {
                double top = this.y;
                this.DrawTexts(this.pageHeight - Margin - this.FooterHeight, footer.LeftFooter ? footer.LeftFooterData : null, footer.CenterFooter ? footer.CenterFooterData : null, footer.RightFooter ? footer.RightFooterData : null);
                this.y = top;
            }

            this.DrawRow(this.headerCells.Select((name, c) => this.Wrap(name, this.widths[c], this.boldFont)).ToArray(), this.boldFont, true);
        }

        /// <summary>
        /// The chosen logos at the top left, center and right, 40 points high.
        /// </summary>
        private void DrawLogos()
        {
            LogoData logos = this.settings.LogoData;
            if (!logos.InsertLogo)
            {
                return;
            }

            var places = new[] { Tuple.Create(logos.LeftLogo, logos.LeftLogoPath, 0.0), Tuple.Create(logos.CenterLogo, logos.CenterLogoPath, 0.5), Tuple.Create(logos.RightLogo, logos.RightLogoPath, 1.0) };
            bool drawn = false;
            foreach (var place in places.Where(p => p.Item1 && File.Exists(p.Item2)))
            {
                using (XImage image = XImage.FromFile(place.Item2))
                {
                    double width = Math.Min(image.PointWidth * LogoHeight / image.PointHeight, (this.pageWidth - 2 * Margin) / 3);
                    this.graphics.DrawImage(image, Margin + (this.pageWidth - 2 * Margin - width) * place.Item3, this.y, width, LogoHeight);
                    drawn = true;
                }
            }

            if (drawn)
            {
                this.y += LogoHeight + Padding;
            }
        }

        /// <summary>
        /// Left, center and right texts of several lines from top; y moves below the longest.
        /// </summary>
        private void DrawTexts(double top, string left, string center, string right)
        {
            double lineHeight = this.font.GetHeight();
            var formats = new[] { XStringFormats.TopLeft, XStringFormats.TopCenter, XStringFormats.TopRight };
            string[][] texts = { Lines(left), Lines(center), Lines(right) };
            for (int i = 0; i < texts.Length; i++)
            {
                for (int line = 0; line < texts[i].Length; line++)
                {
                    this.graphics.DrawString(texts[i][line], this.font, XBrushes.Black, new XRect(Margin, top + line * lineHeight, this.pageWidth - 2 * Margin, lineHeight), formats[i]);
                }
            }

            this.y = top + texts.Max(t => t.Length) * lineHeight;
        }

        private void DrawLine(string text, XFont lineFont)
        {
            this.graphics.DrawString(text, lineFont, XBrushes.Black, new XRect(Margin, this.y, this.pageWidth - 2 * Margin, lineFont.GetHeight()), XStringFormats.TopLeft);
            this.y += lineFont.GetHeight();
        }

        private double RowHeight(List<string>[] cells)
        {
            return cells.Max(c => c.Count) * this.font.GetHeight() + 2 * Padding;
        }

        private void DrawRow(List<string>[] cells, XFont rowFont, bool shaded)
        {
            double height = this.RowHeight(cells);
            double x = Margin;
            for (int c = 0; c < cells.Length; c++)
            {
                var cell = new XRect(x, this.y, this.widths[c], height);
                if (shaded)
                {
                    this.graphics.DrawRectangle(XBrushes.LightGray, cell);
                }

                this.graphics.DrawRectangle(XPens.Black, cell);
                for (int line = 0; line < cells[c].Count; line++)
                {
                    this.graphics.DrawString(cells[c][line], rowFont, XBrushes.Black, new XRect(x + Padding, this.y + Padding + line * rowFont.GetHeight(), this.widths[c] - 2 * Padding, rowFont.GetHeight()), XStringFormats.TopLeft);
                }

                x += this.widths[c];
            }

            this.y += height;
        }

        /// <summary>
        /// The text cut into lines that fit the column. The text and its padding are compared with
        /// the width, summed as the width was: the column's widest text stays on one line (width -
        /// 2 * Padding can come out just below it).
        /// </summary>
        private List<string> Wrap(string text, double width, XFont cellFont)
        {
            var lines = new List<string>();
            foreach (string part in Lines(text).DefaultIfEmpty(string.Empty))
            {
                string rest = part;
                do
                {
                    int take = rest.Length;
                    while (take > 1 && this.Measure(rest.Substring(0, take), cellFont) + 2 * Padding > width)
                    {
                        take--;
                    }

                    lines.Add(rest.Substring(0, take));
                    rest = rest.Substring(take);
                }
                while (rest.Length > 0);
            }

            return lines;
        }

        private double Measure(string text, XFont cellFont)
        {
            return this.graphics.MeasureString(text, cellFont).Width;
        }
    }
}
