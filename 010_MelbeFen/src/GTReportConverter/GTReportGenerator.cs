using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using GalaSoft.MvvmLight.Messaging;
using GTExternalFileParser;
using Model;
using Model.Configuration;
using PdfSharp.Drawing;
using PdfSharp.Fonts;
using PdfSharp.Pdf;
using PdfSharp.Pdf.Signatures;
using PdfSharp.Snippets.Font;
using Utiities;
using Utilities;

namespace GTReportConverter
{
    /// <summary>
    /// Report engine: turns an input file into a PDF report. G2R files are read as they are; G2L,
    /// G2A and G2O files are turned into Unicode text by the converter
    /// (CommonUtilityData.RcConverterToolPath) first. The text holds the report file type, the column
    /// names and one record a line, tab-separated. The report shows the columns chosen under report
    /// formatting with the logos, header, footer and user name of the settings, and carries their
    /// security password and digital signature.
    /// </summary>
    public class GTReportGenerator
    {
        /// <summary>
        /// Pages a preview holds at most; the records after them are left out.
        /// </summary>
        public const int PreviewMaxPages = 50;

        /// <summary>
        /// Sets PDFsharp's font lookup: the report engine's own, then PDFsharp's failsafe face where
        /// the asked font is missing (MS Gothic under Mono). PDFsharp takes none after its first font,
        /// so the program sets it where it starts, before any PDF is drawn: the status log (C1Pdf
        /// stand-in, which then sets no lookup of its own) finds MS Gothic through it too, and the
        /// reports after it keep their face. A lookup already in place stays.
        /// </summary>
        public static void SetFontResolvers()
        {
            if (GlobalFontSettings.FontResolver == null && GlobalFontSettings.FallbackFontResolver == null)
            {
                GlobalFontSettings.FontResolver = new ReportFontResolver();
                GlobalFontSettings.FallbackFontResolver = new FailsafeFontResolver();
            }
        }

        /// <summary>
        /// Report of the first selected file as a temporary PDF for the preview; empty when none
        /// could be made. status receives the converter's output, or PDFPreviewMaxPagesExceeded
        /// when records were left out.
        /// </summary>
        public string GetReport(ExplorerModel explorerModel, out string status)
        {
            GTOutputData outputData = explorerModel.getSelectedOutputDataList()[0];
            string pdfPath = CommonUtilityData.TempReportsFolderPath + Path.GetFileNameWithoutExtension(outputData.FileName) + CommonUtilityData.PdfExtension;
            return this.Generate(outputData, pdfPath, PreviewMaxPages, out status) ? pdfPath : string.Empty;
        }

        /// <summary>
        /// Writes the report of one input file as &lt;name&gt;.pdf into the folder of its file type
        /// under destinationPath and tells the status view which PDF was made or why none was;
        /// status receives the converter's output.
        /// </summary>
        public bool ConvertToPDF(GTOutputData outputData, string destinationPath, out string status)
        {
            string folder = CommonUtilityFunctions.GetPDFSavePathBasedOnFileExtension(destinationPath, outputData.FileName);
            string pdfPath = Path.Combine(folder, Path.GetFileNameWithoutExtension(outputData.FileName) + CommonUtilityData.PdfExtension);
            bool converted = false;
            try
            {
                Directory.CreateDirectory(folder);
                converted = this.Generate(outputData, pdfPath, int.MaxValue, out status);
            }
            catch (Exception ex) when (ex is IOException || ex is UnauthorizedAccessException)
            {
                Logger.Logger.Log(ex);
                status = ex.Message;
            }

            if (converted)
            {
                Messenger.Default.Send(new NotificationMessage<string>(pdfPath, string.Empty), CommonUtilityData.TokenUpdatePDFStatus);
            }
            else
            {
                string message = Path.GetFileName(outputData.FileName) + " : " + CommonUtilityFunctions.GetErrorMessageFromRCConverterOuputputProcess(status);
                Messenger.Default.Send(new NotificationMessage<string>(message, string.Empty), CommonUtilityData.TokenUpdateErrorStatus);
            }

            return converted;
        }

        /// <summary>
        /// Reads the records of the file and writes their report of at most maxPages pages to
        /// pdfPath.
        /// </summary>
        private bool Generate(GTOutputData outputData, string pdfPath, int maxPages, out string status)
        {
            AppSettings settings = ToolSettingsData.Instance.ConfigData.AppSettings;
            ReportTable table = ReadTable(outputData.FileName, settings.ProjectSetting, out status);
            if (table == null)
            {
                return false;
            }

            try
            {
                using (var document = new PdfDocument())
                {
                    var layout = new ReportLayout(document, settings, outputData.FileName, table);
                    if (layout.Draw(maxPages))
                    {
                        status += Environment.NewLine + CommonUtilityData.PDFPreviewMaxPagesExceeded;
                    }

                    Secure(document, settings.PDFSecurity, layout.SignatureRectangle(settings.PDFSecurity.SignatureAlignment));
                    document.Save(pdfPath);
                }
            }
            catch (Exception ex) when (ex is IOException || ex is UnauthorizedAccessException || ex is CryptographicException || ex is InvalidOperationException)
            {
                // A logo or the signature file that can't be read, a missing font, a locked PDF.
                Logger.Logger.Log(ex);
                status += Environment.NewLine + ex.Message;
                return false;
            }

            return true;
        }

        /// <summary>
        /// The records of a G2R file, or of the converter's text of the other kinds; null when
        /// there are none, with the reason in status.
        /// </summary>
        private static ReportTable ReadTable(string fileName, ProjectSetting project, out string status)
        {
            status = string.Empty;
            string extension = Path.GetExtension(fileName);
            if (extension.Equals(CommonUtilityData.G2RExtension, StringComparison.OrdinalIgnoreCase))
            {
                if (!File.Exists(fileName))
                {
                    status = CommonUtilityData.FileDoesNotExist_EN;
                    return null;
                }

                return ReportTable.Parse(File.ReadAllLines(fileName), ref status);
            }

            if (!CommonUtilityFunctions.IsRcConverterToolExists())
            {
                status = MelbeFen.Properties.Resources.RCConvertorNotFound;
                return null;
            }

            // Alarm comments come from the project, so a G2A file needs a readable project file.
            bool isG2A = extension.Equals(CommonUtilityData.G2AExtension, StringComparison.OrdinalIgnoreCase);
            if (isG2A && !CommonUtilityFunctions.IsProjectFileExists(project.ProjectFilePath))
            {
                status = CommonUtilityData.GTXSFileIsInvalid;
                return null;
            }

            if (isG2A && !CommonUtilityFunctions.IsFileAccessible(project.ProjectFilePath))
            {
                status = CommonUtilityData.GTXSFileIsNotAccissble;
                return null;
            }

            string language = isG2A ? project.G2ASelectedLanguage
                : extension.Equals(CommonUtilityData.G2OExtension, StringComparison.OrdinalIgnoreCase) ? project.G2OSelectedLanguage : null;
            string command = string.Format(
                CommonUtilityData.CommandFormatForG2AFileConversion,
                fileName,
                project.ProjectFilePath,
                CommonUtilityFunctions.ParseStringToHandleEscapeCharacters(project.ProjectFileUserName),
                CommonUtilityFunctions.ParseStringToHandleEscapeCharacters(CommonUtilityFunctions.GetDecryptedPassword(project.ProjectFilePassword)),
                project.CommentColumnNumber,
                string.IsNullOrEmpty(language) ? CommonUtilityData.EnglishConversionLanguage : language);
            new CLIHelper(CommonUtilityData.RcConverterToolPath).ExecuteCommmand(command, ref status);
            if (!status.Contains(CommonUtilityData.ConversionCompleted_EN) && !status.Contains(CommonUtilityData.ConversionCompleted_JP))
            {
                return null;
            }

            // The converter writes the text into the temporary folder, named after the input file.
            string textFile = CommonUtilityData.TempReportsFolderPath + Path.GetFileName(fileName) + ".txt";
            try
            {
                return ReportTable.Parse(File.ReadAllLines(textFile), ref status);
            }
            finally
            {
                File.Delete(textFile);
            }
        }

        /// <summary>
        /// The user password with its permissions (no copying or editing) and the digital
        /// signature of the settings.
        /// </summary>
        private static void Secure(PdfDocument document, PDFSecurity security, XRect signatureRectangle)
        {
            if (security.SetSecurityPassword)
            {
                document.SecuritySettings.UserPassword = CommonUtilityFunctions.GetDecryptedPassword(security.SecurityPassword);
                document.SecuritySettings.OwnerPassword = Guid.NewGuid().ToString("N");
                document.SecuritySettings.PermitExtractContent = false;
                document.SecuritySettings.PermitModifyDocument = false;
                document.SecuritySettings.PermitAnnotations = false;
            }

            if (security.InsertDigitalSignature)
            {
                var certificate = new X509Certificate2(security.SignaturePath, CommonUtilityFunctions.GetDecryptedPassword(security.SignaturePassword), X509KeyStorageFlags.Exportable);
                var options = new DigitalSignatureOptions
                {
                    PageIndex = document.PageCount - 1,
                    Rectangle = signatureRectangle,
                    AppName = MelbeFen.Properties.Resources.ToolName
                };
                DigitalSignatureHandler.ForDocument(document, new PdfSharpDefaultSigner(certificate, PdfMessageDigestType.SHA256), options);
            }
        }
    }

    /// <summary>
    /// The records of a report: its file type (G2ASystemAlarm, G2AUserAlarm, G2O, G2L, ...), the
    /// column names and the rows, as the converter's Unicode text or a G2R file holds them.
    /// </summary>
    internal class ReportTable
    {
        public string FileType { get; private set; }

        public string[] Columns { get; private set; }

        public List<string[]> Rows { get; } = new List<string[]>();

        /// <summary>
        /// Line 1 the file type, line 2 the column names, then the rows; null when the column line
        /// is missing, with InvalidProjectData in status.
        /// </summary>
        public static ReportTable Parse(string[] lines, ref string status)
        {
            if (lines.Length < 2 || lines[1].Length == 0)
            {
                status += Environment.NewLine + CommonUtilityData.InvalidProjectData_EN;
                return null;
            }

            var table = new ReportTable { FileType = lines[0].Trim(), Columns = lines[1].Split('\t') };
            foreach (string line in lines.Skip(2).Where(l => l.Length > 0))
            {
                string[] cells = line.Split('\t');
                Array.Resize(ref cells, table.Columns.Length);
                table.Rows.Add(cells.Select(c => c ?? string.Empty).ToArray());
            }

            return table;
        }
    }
}
