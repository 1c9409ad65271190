using System;
using System.Linq;
using System.Text;

namespace MelbeFen.Helper
{
    /// <summary>
    /// Limits of a header or footer text: at most 200 bytes, 5 lines and 40 bytes a line, in the
    /// Shift-JIS code page, and only characters that code page holds.
    /// </summary>
    public static class HeaderFooterSettings
    {
        public const int MaxBytes = 200;
        public const int MaxLines = 5;
        public const int MaxBytesPerLine = 40;

        private static readonly Encoding TextEncoding = Encoding.GetEncoding(932, EncoderFallback.ReplacementFallback, DecoderFallback.ReplacementFallback);

        /// <summary>
        /// Bytes of text in the Shift-JIS code page.
        /// </summary>
        public static int ByteSize(this string text)
        {
            return string.IsNullOrEmpty(text) ? 0 : TextEncoding.GetByteCount(text);
        }

        public static bool IsLessThanOrEqualTo200Bytes(this string text)
        {
            return text.ByteSize() <= MaxBytes;
        }

        public static bool IsLessThanOrEqualTo40Bytes(this string text)
        {
            return text.ByteSize() <= MaxBytesPerLine;
        }

        public static bool IsLessThanOrEqualTo5Lines(this string text)
        {
            return Lines(text).Length <= MaxLines;
        }

        /// <summary>
        /// True when a text box already has 5 lines or more.
        /// </summary>
        public static bool IsGreaterThanOrEqualTo5Lines(this int lineCount)
        {
            return lineCount >= MaxLines;
        }

        /// <summary>
        /// True when no line (line breaks not counted) has more than 40 bytes.
        /// </summary>
        public static bool DoesAllLinesContainsLessThan40Chars(this string text)
        {
            return Lines(text).All(line => line.IsLessThanOrEqualTo40Bytes());
        }

        /// <summary>
        /// True when every character is one of the code page and none is a control character
        /// other than a line break.
        /// </summary>
        public static bool IsValidText(this string text)
        {
            if (string.IsNullOrEmpty(text))
            {
                return true;
            }

            if (text.Any(c => char.IsControl(c) && c != '\r' && c != '\n'))
            {
                return false;
            }

            return TextEncoding.GetString(TextEncoding.GetBytes(text)) == text;
        }

        private static string[] Lines(string text)
        {
            return (text ?? string.Empty).Split(new[] { "\r\n", "\n" }, StringSplitOptions.None);
        }
    }
}
