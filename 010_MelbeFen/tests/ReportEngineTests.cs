/*
 * Tests of the report engine, the font lookup and the auto mode timer. ReportRunFixture makes a
 * fresh AppSettings the tool's settings and records the report paths and errors that the engine
 * sends through the messenger, which the tests check after ConvertToPDF or GetReport.
 * FontLookupTests runs each drawing in a new application domain and passes paths and results
 * through the domain's data. AutoModeTimerTests advances schedules with given clock times and runs
 * a due schedule both by a direct call and through the started timer.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Globalization;
using System.Reflection;
using System.Text;
using System.Threading;
using GalaSoft.MvvmLight.Messaging;
using GTReportConverter;
using MelbeFen.Helper;
using MelbeFen.StatusView.ViewModel;
using Model;
using Model.Configuration;
using PdfSharp.Fonts;
using PdfSharp.Pdf.IO;
using PdfSharp.Snippets.Font;
using UglyToad.PdfPig;
using Utiities;
using Utilities;
using Xunit;

// The tool's settings, messenger and CommonUtilityData.ProgramDataPath are static: test classes that set them
// must not run at once.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace MelbeFen.Tests
{
    /// <summary>
    /// Files, settings and messages of a report run, in a folder of their own.
    /// </summary>
    public abstract class ReportRunFixture : SettingsFolderFixture
    {
        /// <summary>
        /// This object becomes the tool's settings, so a test changes a setting here before it
        /// converts.
        /// </summary>
        protected readonly AppSettings settings = new AppSettings();
        /// <summary>
        /// Contents of messages on the PDF status token, in order; in these tests each is a
        /// finished report's path.
        /// </summary>
        protected readonly List<string> pdfMessages = new List<string>();
        protected readonly List<string> errorMessages = new List<string>();

        protected ReportRunFixture()
        {
            Directory.CreateDirectory(this.Root);
            // Replaces the static config, so no settings of an earlier test carry over.
            ToolSettingsData.Instance.ConfigData = new ConfigData { AppSettings = this.settings };
            // Registered with this as recipient: Unregister(this) in Dispose drops these and any
            // other handler a test registers the same way.
            Messenger.Default.Register<NotificationMessage<string>>(this, CommonUtilityData.TokenUpdatePDFStatus, m => this.pdfMessages.Add(m.Content));
            Messenger.Default.Register<NotificationMessage<string>>(this, CommonUtilityData.TokenUpdateErrorStatus, m => this.errorMessages.Add(m.Content));
        }

        /// <summary>
        /// Reports land in a folder per file type below this, such as out/G2A.
        /// </summary>
        protected string Output => Path.Combine(this.Root, "out");

        public override void Dispose()
        {
            Messenger.Default.Unregister(this);
            base.Dispose();
        }

        /// <summary>
        /// Writes text under Root with each | turned into a tab, so the test data stays readable:
        /// NO|VALUE is written as NO, a tab, VALUE. A literal | can't be written this way.
        /// </summary>
        protected string Write(string name, string text)
        {
            string path = Path.Combine(this.Root, name);
            File.WriteAllText(path, text.Replace("|", "\t"));
            return path;
        }

        /// <summary>
        /// Filters the model's own output data list down to the given file in its folder; GetReport
        /// takes the model.
        /// </summary>
        protected static ExplorerModel Select(string file)
        {
            var model = new ExplorerModel();
            model.FilterSelectedFiles(file, model.getOutputDataList(), Path.GetDirectoryName(file));
            return model;
        }

        /// <summary>
        /// The words of all pages of the PDF.
        /// </summary>
        internal static string Text(string pdf, string password)
        {
            // A null password opens an unprotected PDF; words are joined with single spaces, so a
            // phrase such as Plant A is found only when its words are adjacent.
            using (var document = UglyToad.PdfPig.PdfDocument.Open(pdf, new ParsingOptions { Password = password }))
            {
                return string.Join(" ", document.GetPages().SelectMany(page => page.GetWords()).Select(word => word.Text));
            }
        }
    }

    /// <summary>
    /// Conversion, preview and refusals of GTReportGenerator, on files written under Root.
    /// </summary>
    public class ReportEngineTests : ReportRunFixture
    {
        /// <summary>
        /// One alarm row: COMMENT refers to comment 3 of the project file, STATUS carries a value
        /// the tests expect hidden, and OCCURRED is written year first.
        /// </summary>
        private const string Alarms = "GT-DATA G2A SystemAlarm\nERROR_NO|COMMENT|STATUS|OCCURRED\n101|#3|StatusHidden|2024-01-05 10:00:00\n";

        [Fact]
        public void ConvertWritesEachFileAsAPasswordProtectedReportOfTheChosenColumns()
        {
            // The project file lists a user, a password holding a quote character, and comment 3,
            // whose text the report must show for #3.
            this.settings.ProjectSetting.ProjectFilePath = this.Write("plant.gtxs", "GTXS\nUSER|admin\nPASSWORD|pw\"1\nCOMMENT|3|P-OVL|Pump overload\n");
            this.settings.ProjectSetting.ProjectFileUserName = "admin";
            this.settings.ProjectSetting.ProjectFilePassword = CommonUtilityFunctions.GetEncryptedPassword("pw\"1");
            this.settings.ProjectSetting.CommentColumnNumber = 2;
            // The flag shows or hides a column: STATUS is hidden, while ERROR_NO and OCCURRED, not
            // listed at all, still appear in the report.
            this.settings.ReportFormatting.ColumnDataList.Add(new ColumnData { FileType = "G2ASystemAlarm", ColumnList = { new Column("STATUS", false), new Column("COMMENT", true) } });
            this.settings.ReportFormatting.ColumnDataList.Add(new ColumnData { FileType = "G2O", ColumnList = { new Column("OPERATOR", false) } });
            // The CRLF splits the header into two lines, both found in the text.
            this.settings.HeaderData = new HeaderData { InsertHeader = true, LeftHeader = true, LeftHeaderData = "Plant A\r\nLine 2" };
            this.settings.FooterData = new FooterData { InsertFooter = true, RightFooter = true, RightFooterData = "Confidential" };
            // With a security password set, the report opens only with that password, as the next
            // lines check.
            this.settings.PDFSecurity.SetSecurityPassword = true;
            this.settings.PDFSecurity.SecurityPassword = CommonUtilityFunctions.GetEncryptedPassword("report-pw");
            string alarms = this.Write("run1.G2A", Alarms);
            string operations = this.Write("ops.G2O", "GT-DATA G2O\nNO|ACTION|OPERATOR\n1|StartPump|OperatorHidden\n");

            var generator = new GTReportGenerator();
            foreach (string file in new[] { alarms, operations })
            {
                // The status text is the failure message if a conversion is refused.
                Assert.True(generator.ConvertToPDF(new GTOutputData { FileName = file, FileContents = File.ReadAllText(file) }, this.Output, out string status), status);
            }

            string alarmReport = Path.Combine(this.Output, "G2A", "run1.pdf");
            string operationReport = Path.Combine(this.Output, "G2O", "ops.pdf");
            // One PDF message per report, in conversion order: the G2A file goes to out/G2A and
            // the G2O file to out/G2O, each named after its file.
            Assert.Equal(new[] { alarmReport, operationReport }, this.pdfMessages);
            // PDFsharp refuses to open the report without its password.
            Assert.Throws<PdfReaderException>(() => PdfReader.Open(alarmReport, PdfDocumentOpenMode.Import));
            Assert.Equal(1, PdfReader.Open(alarmReport, "report-pw", PdfDocumentOpenMode.Import).PageCount);

            string alarmText = Text(alarmReport, "report-pw");
            // The report carries the file name, the comment text for #3 and the time rewritten
            // month first with slashes.
            foreach (string expected in new[] { "Plant A", "Line 2", "Confidential", "run1.G2A", "ERROR_NO", "101", "Pump overload", "01/05/2024 10:00:00" })
            {
                Assert.Contains(expected, alarmText);
            }

            Assert.DoesNotContain("StatusHidden", alarmText);
            string operationText = Text(operationReport, "report-pw");
            Assert.Contains("StartPump", operationText);
            Assert.DoesNotContain("OperatorHidden", operationText);
        }

        [Fact]
        public void PreviewOfAFileIsATemporaryPdf()
        {
            // Preview goes through GetReport on a file selected in the explorer model.
            string pdf = new GTReportGenerator().GetReport(Select(this.Write("daily.G2R", "G2R\nNO|VALUE\n1|PreviewRow\n")), out string status);
            try
            {
                // The preview is written to the temp reports folder as the file name with .pdf,
                // not under Root, so finally removes it.
                Assert.Equal(CommonUtilityData.TempReportsFolderPath + "daily.pdf", pdf);
                // No password here: these fresh settings set none.
                Assert.Contains("PreviewRow", Text(pdf, null));
                // A short file gives no page-limit note.
                Assert.DoesNotContain(CommonUtilityData.PDFPreviewMaxPagesExceeded, status);
            }
            finally
            {
                File.Delete(pdf);
            }
        }

        [Fact]
        public void PreviewPastThePageLimitKeepsTheFirstPagesAndSaysSo()
        {
            var rows = new StringBuilder("G2R\nNO|VALUE\n");
            // Enough rows to run past the preview's page limit.
            for (int i = 0; i < 3000; i++)
            {
                rows.Append(i).Append("|row ").Append(i).Append('\n');
            }

            string pdf = new GTReportGenerator().GetReport(Select(this.Write("long.G2R", rows.ToString())), out string status);
            try
            {
                Assert.Contains(CommonUtilityData.PDFPreviewMaxPagesExceeded, status);
                // The preview stops at exactly PreviewMaxPages pages.
                Assert.Equal(GTReportGenerator.PreviewMaxPages, PdfReader.Open(pdf, PdfDocumentOpenMode.Import).PageCount);
            }
            finally
            {
                File.Delete(pdf);
            }
        }

        [Fact]
        public void ProjectAndConverterRefusalsGiveTheTextsTheCallersTest()
        {
            string alarms = this.Write("run2.G2A", Alarms);
            var generator = new GTReportGenerator();

            // A project path naming no file: GetReport returns an empty path and the
            // invalid-project text.
            this.settings.ProjectSetting.ProjectFilePath = Path.Combine(this.Root, "missing.gtxs");
            Assert.Equal(string.Empty, generator.GetReport(Select(alarms), out string status));
            Assert.Contains(CommonUtilityData.GTXSFileIsInvalid, status);

            this.settings.ProjectSetting.ProjectFilePath = this.Write("locked.gtxs", "GTXS\nUSER|admin\nPASSWORD|right\n");
            this.settings.ProjectSetting.ProjectFileUserName = "admin";
            // The file's password is right; the one in the settings is wrong.
            this.settings.ProjectSetting.ProjectFilePassword = CommonUtilityFunctions.GetEncryptedPassword("wrong");
            Assert.False(generator.ConvertToPDF(new GTOutputData { FileName = alarms, FileContents = Alarms }, this.Output, out status));
            Assert.Contains(CommonUtilityData.ProjectCredentailsIncorrect_EN, status);
            // The engine also sends exactly one error message: the file name, " : ", then the
            // text.
            Assert.StartsWith("run2.G2A : " + CommonUtilityData.ProjectCredentailsIncorrect_EN, Assert.Single(this.errorMessages));
            // No PDF is left for the refused file.
            Assert.False(File.Exists(Path.Combine(this.Output, "G2A", "run2.pdf")));

            // With Japanese chosen for G2A files, the same wrong credentials are refused with the
            // Japanese text.
            this.settings.ProjectSetting.G2ASelectedLanguage = CommonUtilityData.ProjectSettingJapaneseLanguage_en;
            Assert.Equal(string.Empty, generator.GetReport(Select(alarms), out status));
            Assert.Contains(CommonUtilityData.ProjectCredentailsIncorrect_JP, status);
        }
    }

    /// <summary>
    /// PDFsharp takes one font lookup an application domain, before its first font: these tests draw
    /// their PDFs in domains of their own, which have none yet, as a fresh start of the program.
    /// </summary>
    public class FontLookupTests : IDisposable
    {
        /// <summary>
        /// A folder of its own for each test; xUnit makes a new instance per test, and Dispose
        /// removes the folder with all it holds.
        /// </summary>
        private readonly string root = Path.Combine(Path.GetTempPath(), "MelbeFenTests_" + Guid.NewGuid().ToString("N"));

        public FontLookupTests()
        {
            Directory.CreateDirectory(this.root);
        }

        public void Dispose()
        {
            Directory.Delete(this.root, true);
        }

        [Fact]
        public void AReportDrawnAfterAStatusLogPdfIsSetInTheEnginesFace()
        {
            // The faces of a report drawn first in a fresh domain serve as the reference.
            string enginesFace = Faces(this.InFreshDomain(ReportFirst));
            // The program's start steps and a status log PDF drawn before the report must not
            // change its faces.
            Assert.Equal(enginesFace, Faces(this.InFreshDomain(StartThenStatusLogThenReport)));
        }

        [Fact]
        public void AColumnsWidestTextStaysOnOneLine()
        {
            // The page text is split at spaces, and the check needs closed as a word of its own.
            Assert.Contains("closed", ReportRunFixture.Text(this.InFreshDomain(ReportInAFaceOf1000UnitsPerEm), null).Split(' '));
        }

        private static void ReportInAFaceOf1000UnitsPerEm()
        {
            // A face of 1000 units per em, set before the engine, which keeps a lookup in place (its
            // failsafe face of 2048 measures in 1/256 points, which the sums keep exact). "Motor
            // closed" is 61.368 points wide in it, and (61.368 + 4) - 4 comes out below 61.368.
            GlobalFontSettings.FontResolver = new ObliviousFontResolver();
            // The report's path goes back through the domain's data, where InFreshDomain reads it.
            AppDomain.CurrentDomain.SetData("result", Report("wide.G2R", "Motor closed"));
        }

        /// <summary>
        /// These callbacks are static, so the delegate carries no object into the other domain.
        /// </summary>
        private static void ReportFirst()
        {
            AppDomain.CurrentDomain.SetData("result", Report("first.G2R", "FirstRow"));
        }

        private static void StartThenStatusLogThenReport()
        {
            // What App does where the program starts.
            GTReportGenerator.SetFontResolvers();
            // root is the test's folder, set by InFreshDomain before the callback.
            string statusLog = Path.Combine((string)AppDomain.CurrentDomain.GetData("root"), "status.pdf");
            Settings();
            // A status log PDF is drawn before any report, so the report meets the font state that
            // the status log leaves.
            new StatusViewModel().BuildStatusLogPDF(statusLog);
            Assert.True(File.Exists(statusLog));
            AppDomain.CurrentDomain.SetData("result", Report("after.G2R", "AfterRow"));
        }

        /// <summary>
        /// Runs action in a new application domain that finds this test's folder as its data
        /// "root"; answers the domain's data "result".
        /// </summary>
        private string InFreshDomain(CrossAppDomainDelegate action)
        {
            // DoCallBack runs the action on this thread, so any UI culture it sets would stay; the
            // culture is put back after the domain unloads.
            CultureInfo culture = Thread.CurrentThread.CurrentUICulture;
            // The same setup as the test domain, so it loads the same assemblies while its statics
            // start unset.
            AppDomain domain = AppDomain.CreateDomain("fresh start", null, AppDomain.CurrentDomain.SetupInformation);
            try
            {
                domain.SetData("root", this.root);
                domain.DoCallBack(action);
                // Null if the action set no result.
                return (string)domain.GetData("result");
            }
            finally
            {
                // Unloaded even when the action throws, so no domain outlives the test.
                AppDomain.Unload(domain);
                Thread.CurrentThread.CurrentUICulture = culture;
            }
        }

        /// <summary>
        /// The shipped settings, in the domain's folder.
        /// </summary>
        private static void Settings()
        {
            // Statics belong to a domain, so this changes ProgramDataPath only here; the separator
            // is added because paths are built by concatenation.
            CommonUtilityData.ProgramDataPath = (string)AppDomain.CurrentDomain.GetData("root") + Path.DirectorySeparatorChar;
            ConfigFileIo.InstallDefaultSettingsFiles();
            // The installed user file becomes the tool's settings in this domain.
            ToolSettingsData.Instance.ConfigData = ConfigFileIo.ReadUserFile();
        }

        /// <summary>
        /// Converts a G2R file of one row into the domain's folder; answers the report's path.
        /// </summary>
        private static string Report(string name, string row)
        {
            // Called for each report, so the settings are installed again even after
            // StartThenStatusLogThenReport installed them.
            Settings();
            string root = (string)AppDomain.CurrentDomain.GetData("root");
            string file = Path.Combine(root, name);
            // Tab separated: a header row NO, TEXT and one row numbered 1.
            File.WriteAllText(file, "G2R\nNO\tTEXT\n1\t" + row + "\n");
            Assert.True(new GTReportGenerator().ConvertToPDF(new GTOutputData { FileName = file, FileContents = File.ReadAllText(file) }, root, out string status), status);
            // The engine writes into a G2R folder under the output root, so first.G2R becomes
            // root/G2R/first.pdf.
            return Path.Combine(root, "G2R", Path.GetFileNameWithoutExtension(name) + ".pdf");
        }

        /// <summary>
        /// The faces the PDF's text is set in, without their subset tags.
        /// </summary>
        private static string Faces(string pdf)
        {
            using (var document = UglyToad.PdfPig.PdfDocument.Open(pdf))
            {
                // A subset face is named with a tag and a plus sign, as TAG+Face; the name from
                // one past the plus is kept, and a name without one stays whole since IndexOf
                // gives -1. Faces come distinct and sorted, joined with commas.
                return string.Join(", ", document.GetPages().SelectMany(page => page.Letters).Select(letter => letter.FontName.Substring(letter.FontName.IndexOf('+') + 1)).Distinct().OrderBy(face => face));
            }
        }
    }

    /// <summary>
    /// Every face is PDFsharp's Oblivious (1000 units per em), which its snippets carry.
    /// </summary>
    internal class ObliviousFontResolver : IFontResolver
    {
        public FontResolverInfo ResolveTypeface(string familyName, bool isBold, bool isItalic)
        {
            // Every family and style resolves to the face Oblivious, with bold and italic passed
            // through as asked.
            return new FontResolverInfo("Oblivious", isBold, isItalic);
        }

        public byte[] GetFont(string faceName)
        {
            // The font is a manifest resource in the assembly that holds FailsafeFontResolver.
            using (Stream font = typeof(FailsafeFontResolver).Assembly.GetManifestResourceStream("PdfSharp.Snippets.assets.fonts.Oblivious.ttf"))
            using (var data = new MemoryStream())
            {
                font.CopyTo(data);
                // A new array for each call.
                return data.ToArray();
            }
        }
    }

    /// <summary>
    /// Schedules are advanced with given clock times, and due runs go through RunIfDue and the
    /// started timer.
    /// </summary>
    public class AutoModeTimerTests : ReportRunFixture
    {
        public override void Dispose()
        {
            // The auto mode config is static; clearing it keeps this test's schedule from later
            // tests.
            ToolAutoModeSettingData.Instance.AutoModeConfigData = null;
            base.Dispose();
        }

        /// <summary>
        /// A config due at next in the given interval mode; everything else keeps the class's
        /// defaults.
        /// </summary>
        private static AutoModeConfig Schedule(IntervalMode mode, DateTime next)
        {
            var config = new AutoModeConfig { NextExecutionTime = next };
            config.AutoModeSettings.SelectedIntervalMode = mode;
            return config;
        }

        [Fact]
        public void DailyAndMonthlySchedulesAreNextDueAfterTheirInterval()
        {
            AutoModeConfig everyTwoDays = Schedule(IntervalMode.Daily, new DateTime(2024, 1, 1, 9, 0, 0));
            everyTwoDays.AutoModeSettings.RecurNoOfDays = 2;
            // Every two days: a run due at 9:00 and advanced 30 seconds later is next due two days
            // on at 9:00.
            AutoModeTimer.AdvanceSchedule(everyTwoDays, new DateTime(2024, 1, 1, 9, 0, 30));
            Assert.Equal(new DateTime(2024, 1, 3, 9, 0, 0), AutoModeTimer.GetDueTime(everyTwoDays));

            AutoModeConfig everyFiveAndAHalfHours = Schedule(IntervalMode.Daily, new DateTime(2024, 1, 1, 20, 0, 0));
            everyFiveAndAHalfHours.AutoModeSettings.DailyIntervalMode = DailyIntervalMode.EveryXHours;
            everyFiveAndAHalfHours.AutoModeSettings.EveryXHours = 5;
            everyFiveAndAHalfHours.AutoModeSettings.EveryXMinutes = 30;
            everyFiveAndAHalfHours.AutoModeSettings.RecurNoOfDays = 2;
            // Every 5 h 30 min on every second day: from a run due at 20:00, the next is due a day
            // and 5 h 30 min later, at 1:30.
            AutoModeTimer.AdvanceSchedule(everyFiveAndAHalfHours, new DateTime(2024, 1, 1, 20, 0, 5));
            Assert.Equal(new DateTime(2024, 1, 3, 1, 30, 0), AutoModeTimer.GetDueTime(everyFiveAndAHalfHours));

            AutoModeConfig monthlyOn31st = Schedule(IntervalMode.Monthly, new DateTime(2024, 1, 31, 9, 0, 0));
            monthlyOn31st.AutoModeSettings.DayOfMonth = 31;
            monthlyOn31st.AutoModeSettings.RunAtTime = new TimeSpan(9, 0, 0);
            // Monthly on the 31st: after the January run the next comes on February's last day,
            // the 29th in this year, and after that on March 31st again, so the day of the month
            // comes from the setting, not from the last run.
            AutoModeTimer.AdvanceSchedule(monthlyOn31st, new DateTime(2024, 1, 31, 9, 1, 0));
            Assert.Equal(new DateTime(2024, 2, 29, 9, 0, 0), AutoModeTimer.GetDueTime(monthlyOn31st));
            AutoModeTimer.AdvanceSchedule(monthlyOn31st, new DateTime(2024, 2, 29, 9, 1, 0));
            Assert.Equal(new DateTime(2024, 3, 31, 9, 0, 0), AutoModeTimer.GetDueTime(monthlyOn31st));
        }

        [Fact]
        public void AWeeklyScheduleIsNextDueOnTheEarliestOfItsDays()
        {
            // With NextExecutionTime at MinValue, the weekly due time comes from the per-day
            // times.
            AutoModeConfig config = Schedule(IntervalMode.Weekly, DateTime.MinValue);
            config.AutoModeSettings.RecurNoOfWeek = 2;
            config.AutoModeSettings.Weeks.Monday = true;
            config.AutoModeSettings.Weeks.Thursday = true;
            config.NextExecutionTimeMonday = new DateTime(2024, 1, 1, 9, 0, 0);
            config.NextExecutionTimeThursday = new DateTime(2024, 1, 4, 9, 0, 0);
            // Friday is not a chosen day: after Monday's run its earlier time is passed over for
            // Thursday's.
            config.NextExecutionTimeFriday = new DateTime(2024, 1, 2, 9, 0, 0);
            Assert.Equal(new DateTime(2024, 1, 1, 9, 0, 0), AutoModeTimer.GetDueTime(config));

            AutoModeTimer.AdvanceSchedule(config, new DateTime(2024, 1, 1, 9, 0, 10));
            Assert.Equal(new DateTime(2024, 1, 4, 9, 0, 0), AutoModeTimer.GetDueTime(config));
            AutoModeTimer.AdvanceSchedule(config, new DateTime(2024, 1, 4, 9, 0, 10));
            // Each chosen day recurs every second week: Monday has moved 14 days on, and after
            // Thursday's run Thursday has too.
            Assert.Equal(new DateTime(2024, 1, 15, 9, 0, 0), AutoModeTimer.GetDueTime(config));
            Assert.Equal(new DateTime(2024, 1, 18, 9, 0, 0), config.NextExecutionTimeThursday);
        }

        [Fact]
        public void ADueScheduleConvertsTheInputFolderAndMarksTheRunInTheAutoModeFile()
        {
            // Installs the shipped settings, the auto mode file included.
            ConfigFileIo.InstallDefaultSettingsFiles();
            DateTime now = new DateTime(2024, 6, 3, 9, 0, 20);
            AutoModeConfig config = AutoModeSettingFileIO.ReadUserFile();
            config.AutoModeSettings.AutoModeEnable = true;
            config.AutoModeSettings.EndDateTime = now.AddDays(1);
            // Due 20 seconds before now, with the end a day after it.
            config.NextExecutionTime = new DateTime(2024, 6, 3, 9, 0, 0);
            ToolAutoModeSettingData.Instance.AutoModeConfigData = config;
            this.settings.FolderDialogData.InputFolderPath = this.Root;
            this.settings.FolderDialogData.OutputFolderPath = new OutputFolderPath { Path = this.Output, PathType = OutputPathType.Custom };
            this.Write("shift.G2R", "G2R\nNO|VALUE\n1|AutoRow\n");
            bool markedWhileConverting = false;
            bool statusLogAsked = false;
            // Reads the flag from the file at the moment a PDF is reported, so the mark is checked
            // on disk during the conversion.
            Messenger.Default.Register<NotificationMessage<string>>(this, CommonUtilityData.TokenUpdatePDFStatus, m => markedWhileConverting = AutoModeSettingFileIO.ReadUserFile().IsConversionRunninginAutoMode);
            Messenger.Default.Register<NotificationMessage<string>>(this, "Token_SaveStatusLoogInAutoMode", m => statusLogAsked = true);

            // True: the schedule was due and ran.
            Assert.True(AutoModeTimer.RunIfDue(now));

            Assert.Contains("AutoRow", Text(Path.Combine(this.Output, "G2R", "shift.pdf"), null));
            Assert.True(markedWhileConverting);
            Assert.True(statusLogAsked);
            AutoModeConfig saved = AutoModeSettingFileIO.ReadUserFile();
            Assert.False(saved.IsConversionRunninginAutoMode);
            // The recorded start is the now passed in, not the clock.
            Assert.Equal(now, saved.LastExecutionStartedOn);
            // Next due a day after the due time, at 9:00.
            Assert.Equal(new DateTime(2024, 6, 4, 9, 0, 0), saved.NextExecutionTime);
            // An hour later nothing is due, so nothing runs.
            Assert.False(AutoModeTimer.RunIfDue(now.AddHours(1)));
        }

        [Fact]
        public void AnAutoStartWithAnEnabledDueScheduleConvertsTheInputFolder()
        {
            // App's auto start needs WPF; this takes it from the schedule it loads and the timer it starts.
            ConfigFileIo.InstallDefaultSettingsFiles();
            AutoModeConfig config = AutoModeSettingFileIO.ReadUserFile();
            config.AutoModeSettings.AutoModeEnable = true;
            config.AutoModeSettings.EndDateTime = DateTime.Now.AddDays(1);
            // Due a minute ago by the real clock, so it is already due when the timer starts.
            config.NextExecutionTime = DateTime.Now.AddMinutes(-1);
            // Saved to the auto mode file, then read back into the static config before the timer
            // starts.
            AutoModeSettingFileIO.UpdateAutoConfigFile(config);
            this.settings.FolderDialogData.InputFolderPath = this.Root;
            this.settings.FolderDialogData.OutputFolderPath = new OutputFolderPath { Path = this.Output, PathType = OutputPathType.Custom };
            this.Write("night.G2R", "G2R\nNO|VALUE\n1|NightRow\n");
            var finished = new ManualResetEventSlim();
            // The test waits for the status log request that an auto mode run sends.
            Messenger.Default.Register<NotificationMessage<string>>(this, "Token_SaveStatusLoogInAutoMode", m => finished.Set());

            ToolAutoModeSettingData.Instance.AutoModeConfigData = AutoModeSettingFileIO.ReadUserFile();
            AutoModeTimer.start();
            try
            {
                // Up to a minute for the timer to run the schedule.
                Assert.True(finished.Wait(TimeSpan.FromMinutes(1)));
            }
            finally
            {
                // The timer has no stop in the tool: the test's own ends so that it runs no later test's schedule.
                ((Timer)typeof(AutoModeTimer).GetField("timer", BindingFlags.NonPublic | BindingFlags.Static).GetValue(null)).Dispose();
                AutoModeTimer.timerStarted = false;
            }

            // The run wrote the G2R report into the custom output folder.
            Assert.Contains("NightRow", Text(Path.Combine(this.Output, "G2R", "night.pdf"), null));
        }
    }
}
