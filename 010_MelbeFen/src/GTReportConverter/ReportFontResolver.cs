using System;
using System.IO;
using System.Linq;
using System.Text;
using PdfSharp.Fonts;

namespace GTReportConverter
{
    /// <summary>
    /// The report engine's font lookup for PDFsharp, which finds no font by itself: the font file of
    /// the system's font folders (%WINDIR%\Fonts, /usr/share/fonts) named as the asked family
    /// without spaces (MS Gothic: msgothic.ttc), bold and italic simulated; none when there is no
    /// such file.
    /// </summary>
    internal class ReportFontResolver : IFontResolver
    {
        private static readonly string[] Folders = { Environment.GetFolderPath(Environment.SpecialFolder.Fonts), "/usr/share/fonts" };

        public FontResolverInfo ResolveTypeface(string familyName, bool isBold, bool isItalic)
        {
            string file = Folders.Where(Directory.Exists)
                .SelectMany(folder => Directory.EnumerateFiles(folder, "*.tt?", SearchOption.AllDirectories))
                .FirstOrDefault(path => string.Equals(Path.GetFileNameWithoutExtension(path), familyName.Replace(" ", string.Empty), StringComparison.OrdinalIgnoreCase));
            return file == null ? null : new FontResolverInfo(file, isBold, isItalic);
        }

        /// <summary>
        /// The font file. Of a font collection (.ttc), which PDFsharp doesn't read, the first face:
        /// its table directory is moved to the start over the collection's header, its tables keep
        /// their places.
        /// </summary>
        public byte[] GetFont(string faceName)
        {
            byte[] data = File.ReadAllBytes(faceName);
            if (Encoding.ASCII.GetString(data, 0, 4) == "ttcf")
            {
                int face = data[12] << 24 | data[13] << 16 | data[14] << 8 | data[15];
                Array.Copy(data, face, data, 0, 12 + 16 * (data[face + 4] << 8 | data[face + 5]));
            }

            return data;
        }
    }
}
