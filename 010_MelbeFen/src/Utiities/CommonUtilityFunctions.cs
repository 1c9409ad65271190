using System;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using Microsoft.Win32;
using Utilities;

namespace Utiities
{
    /// <summary>
    /// Checks and conversions shared by the views: logo and signature files, password cipher,
    /// date formats, file and folder access.
    /// </summary>
    public static class CommonUtilityFunctions
    {
        private static readonly string[] LogoExtensions = { ".bmp", ".jpg", ".jpeg", ".png" };

        /// <summary>
        /// 0 when the logo has an image extension and loads as an image; 1
        /// (ErrMessageTypes.ImageFileCorrupted) when the extension is wrong or the file is missing
        /// or no image.
        /// </summary>
        public static int IsLogoExtentionCorrect(string extension, string path)
        {
            if (string.IsNullOrEmpty(extension) || !LogoExtensions.Contains(extension.ToLowerInvariant()))
            {
                return (int)ErrMessageTypes.ImageFileCorrupted;
            }

            try
            {
                using (Image image = Image.FromFile(path))
                {
                    return (int)ErrMessageTypes.None;
                }
            }
            catch (Exception ex) when (ex is OutOfMemoryException || ex is FileNotFoundException || ex is ArgumentException || ex is System.Runtime.InteropServices.ExternalException || ex is IOException)
            {
                return (int)ErrMessageTypes.ImageFileCorrupted;
            }
        }

        /// <summary>
        /// 1 when the PFX file opens with the password; else CommonUtilityData.InvalidFile (not a
        /// .pfx file or missing), CurruptedFile (no PKCS#12 data) or WrongPassword.
        /// </summary>
        public static int IsSignatureCorrect(string pfxPath, string password)
        {
            if (!string.Equals(Path.GetExtension(pfxPath), ".pfx", StringComparison.OrdinalIgnoreCase) || !File.Exists(pfxPath))
            {
                return CommonUtilityData.InvalidFile;
            }

            byte[] data = File.ReadAllBytes(pfxPath);
            if (data.Length == 0 || X509Certificate2.GetCertContentType(data) != X509ContentType.Pkcs12)
            {
                return CommonUtilityData.CurruptedFile;
            }

            try
            {
                using (new X509Certificate2(data, password))
                {
                    return 1;
                }
            }
            catch (CryptographicException)
            {
                return CommonUtilityData.WrongPassword;
            }
        }

        /// <summary>
        /// True when the certificate of the PFX file is past its end date.
        /// </summary>
        public static bool IsSignatureExpired(string pfxPath, string password)
        {
            using (var certificate = new X509Certificate2(pfxPath, password))
            {
                return certificate.NotAfter < DateTime.Now;
            }
        }

        public static byte[] EncryptStringToBytes(string plainText, byte[] key, byte[] iv)
        {
            using (Aes aes = Aes.Create())
            using (ICryptoTransform encryptor = aes.CreateEncryptor(key, iv))
            {
                byte[] plain = Encoding.UTF8.GetBytes(plainText);
                return encryptor.TransformFinalBlock(plain, 0, plain.Length);
            }
        }

        public static string DecryptStringFromBytes(byte[] cipherText, byte[] key, byte[] iv)
        {
            using (Aes aes = Aes.Create())
            using (ICryptoTransform decryptor = aes.CreateDecryptor(key, iv))
            {
                return Encoding.UTF8.GetString(decryptor.TransformFinalBlock(cipherText, 0, cipherText.Length));
            }
        }

        /// <summary>
        /// The password encrypted with the tool's key; an empty password gives no bytes.
        /// </summary>
        public static byte[] GetEncryptedPassword(string password)
        {
            if (string.IsNullOrEmpty(password))
            {
                return new byte[0];
            }

            return EncryptStringToBytes(password, Encoding.UTF8.GetBytes(MelbeFen.Properties.Resources.PasswordKEY), Encoding.UTF8.GetBytes(MelbeFen.Properties.Resources.PasswordIV));
        }

        public static string GetDecryptedPassword(byte[] password)
        {
            if (password == null || password.Length == 0)
            {
                return string.Empty;
            }

            return DecryptStringFromBytes(password, Encoding.UTF8.GetBytes(MelbeFen.Properties.Resources.PasswordKEY), Encoding.UTF8.GetBytes(MelbeFen.Properties.Resources.PasswordIV));
        }

        /// <summary>
        /// Date and time of a status line: ja-JP yyyy/MM/dd, en-US with the "en-GB" date format
        /// dd/MM/yyyy, otherwise MM/dd/yyyy; always 19 characters.
        /// </summary>
        public static string GetFormattedDateTime(string language, string dateTimeFormat, DateTime dateTime)
        {
            string datePattern;
            if (string.Equals(language, "ja-JP", StringComparison.OrdinalIgnoreCase))
            {
                datePattern = "yyyy/MM/dd";
            }
            else if (string.Equals(dateTimeFormat, "en-GB", StringComparison.OrdinalIgnoreCase))
            {
                datePattern = "dd/MM/yyyy";
            }
            else
            {
                datePattern = "MM/dd/yyyy";
            }

            return dateTime.ToString(datePattern + " HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture);
        }

        /// <summary>
        /// The auto-mode end time as a part of a file name.
        /// </summary>
        public static string GetEndDateFormatAsPerLanguageSelection(string language, DateTime endDateTime)
        {
            string pattern = string.Equals(language, "ja-JP", StringComparison.OrdinalIgnoreCase) ? "yyyyMMdd_HHmm" : "MMddyyyy_HHmm";
            return endDateTime.ToString(pattern, System.Globalization.CultureInfo.InvariantCulture);
        }

        /// <summary>
        /// Escapes backslashes before quotes and the quotes themselves, so the text passes as one
        /// quoted command-line argument.
        /// </summary>
        public static string ParseStringToHandleEscapeCharacters(string text)
        {
            if (string.IsNullOrEmpty(text))
            {
                return string.Empty;
            }

            var builder = new StringBuilder();
            int backslashes = 0;
            foreach (char c in text)
            {
                if (c == '\\')
                {
                    backslashes++;
                    continue;
                }

                builder.Append('\\', c == '"' ? backslashes * 2 + 1 : backslashes);
                backslashes = 0;
                builder.Append(c);
            }

            builder.Append('\\', backslashes * 2);
            return builder.ToString();
        }

        public static bool IsRcConverterToolExists()
        {
            return File.Exists(CommonUtilityData.RcConverterToolPath);
        }

        /// <summary>
        /// The converter's own message: the last non-empty line of its output.
        /// </summary>
        public static string GetErrorMessageFromRCConverterOuputputProcess(string output)
        {
            return (output ?? string.Empty).Split(new[] { '\r', '\n' }, StringSplitOptions.RemoveEmptyEntries)
                .Select(line => line.Trim()).LastOrDefault(line => line.Length > 0) ?? string.Empty;
        }

        /// <summary>
        /// Reads the installed version of the tool from the registry into
        /// CommonUtilityData.ToolversionReadFromRegistry; without an entry, the program's version.
        /// </summary>
        public static void ReadToolVersion(string toolName)
        {
            string version = null;
            try
            {
                version = Registry.GetValue(CommonUtilityData.RegisteryKeyPath, "Version", null) as string;
            }
            catch (Exception ex) when (ex is System.Security.SecurityException || ex is IOException || ex is ArgumentException)
            {
                Logger.Logger.Log(ex);
            }

            CommonUtilityData.ToolversionReadFromRegistry = version ?? typeof(CommonUtilityFunctions).Assembly.GetName().Version.ToString();
        }

        public static bool IsProjectFileExists(string path)
        {
            return File.Exists(path);
        }

        public static bool IsFileAccessible(string path)
        {
            try
            {
                using (File.OpenRead(path))
                {
                    return true;
                }
            }
            catch (Exception ex) when (ex is IOException || ex is UnauthorizedAccessException || ex is ArgumentException || ex is NotSupportedException)
            {
                return false;
            }
        }

        /// <summary>
        /// True when the folder of the file path exists.
        /// </summary>
        public static bool IsDirectoryExist(string path)
        {
            try
            {
                return Directory.Exists(Path.GetDirectoryName(path));
            }
            catch (Exception ex) when (ex is ArgumentException || ex is PathTooLongException)
            {
                return false;
            }
        }

        /// <summary>
        /// True when the path is the root of a drive, such as "C:\".
        /// </summary>
        public static bool IsLogicalDrive(string path)
        {
            if (string.IsNullOrEmpty(path))
            {
                return false;
            }

            string root = Path.GetPathRoot(path);
            return !string.IsNullOrEmpty(root) && string.Equals(root.TrimEnd('\\', '/'), path.TrimEnd('\\', '/'), StringComparison.OrdinalIgnoreCase);
        }

        public static bool HasReadAccessToFolder(string folderPath)
        {
            try
            {
                Directory.GetFileSystemEntries(folderPath);
                return true;
            }
            catch (Exception ex) when (ex is IOException || ex is UnauthorizedAccessException || ex is ArgumentException)
            {
                return false;
            }
        }

        public static bool HasWriteAccessToFolder(string folderPath)
        {
            try
            {
                string probe = Path.Combine(folderPath, Path.GetRandomFileName());
                using (File.Create(probe, 1, FileOptions.DeleteOnClose))
                {
                    return true;
                }
            }
            catch (Exception ex) when (ex is IOException || ex is UnauthorizedAccessException || ex is ArgumentException)
            {
                return false;
            }
        }

        /// <summary>
        /// The output folder of a report: a subfolder named after the input's file type, e.g.
        /// destination\G2A for "run1.G2A".
        /// </summary>
        public static string GetPDFSavePathBasedOnFileExtension(string destinationPath, string fileName)
        {
            return Path.Combine(destinationPath, Path.GetExtension(fileName).TrimStart('.').ToUpperInvariant());
        }

        /// <summary>
        /// The files of a folder that are converted into reports: its G2R, G2L, G2A and G2O files.
        /// </summary>
        public static FileInfo[] GetReportInputFiles(string folderPath)
        {
            var folder = new DirectoryInfo(folderPath);
            return new[] { CommonUtilityData.AllG2RFiles, CommonUtilityData.AllG2LFiles, CommonUtilityData.AllG2AFiles, CommonUtilityData.AllG2OFiles }
                .SelectMany(pattern => folder.GetFiles(pattern)).ToArray();
        }
    }
}
