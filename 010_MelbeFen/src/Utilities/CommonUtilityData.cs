/*
 * Holds the fixed values the tool shares: where settings files and helper programs live, messenger
 * tokens, input file types and their search patterns, limits, converter output markers, the
 * converter command format, signature result codes and texts in both languages. Most members are
 * constants or read-only fields set when the class is first used; ProgramDataPath and
 * ToolversionReadFromRegistry are the only settable ones. Paths are joined by plain string
 * concatenation, so folder parts end with the separator and file names start without one.
 * CommonUtilityFunctions and CommonUtilityFunctionsForCWG read these values to find files, build
 * commands and classify results.
 */
using System;
using System.IO;

namespace Utilities
{
    /// <summary>
    /// Paths, file names, messenger tokens, limits and fixed strings shared by the tool.
    /// </summary>
    public static class CommonUtilityData
    {
        // Paths and files. ProgramDataPath + UserSettingFolderPath + file name is the full path of
        // a settings file.
        public static readonly string FolderSeparator = Path.DirectorySeparatorChar.ToString();
        /// <summary>
        /// Ends with the separator, so appending UserSettingFolderPath and a file name gives a full
        /// path, as CheckCommunicateWithGOTXMLPresence does. It has a setter, so the settings
        /// folder can be moved before files are looked up.
        /// </summary>
        public static string ProgramDataPath { get; set; } = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + FolderSeparator;
        /// <summary>
        /// Relative to ProgramDataPath and ending with a separator, so a file name can follow it
        /// directly.
        /// </summary>
        public static readonly string UserSettingFolderPath = "GTReportingTool" + FolderSeparator + "UserSettings" + FolderSeparator;
        public const string UserDataFile = "UserData.xml";
        public const string AutoModeSettingFile = "AutoModeSetting.xml";
        public const string UserManagementFile = "UserManagement.xml";
        public const string CommunicateWithGOTFile = "CommunicateWithGOT.xml";
        /// <summary>
        /// BaseDirectory usually ends with a separator; trimming it lets the tool paths below add
        /// exactly one. For example "C:\Tool\" becomes "C:\Tool", then
        /// "C:\Tool\GTDataTransfer.exe".
        /// </summary>
        public static readonly string AppDataPath = AppDomain.CurrentDomain.BaseDirectory.TrimEnd(Path.DirectorySeparatorChar);
        public static readonly string MyDocumentPath = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments);
        public static readonly string TempReportsFolderPath = Path.GetTempPath();
        /// <summary>
        /// CheckDataTransfersPresence tests this file, and Execute runs it through CLIHelper for
        /// every GOT command.
        /// </summary>
        public static readonly string DataTransferToolPath = AppDataPath + FolderSeparator + "GTDataTransfer.exe";
        /// <summary>
        /// IsRcConverterToolExists checks this path before conversions depend on it.
        /// </summary>
        public static readonly string RcConverterToolPath = AppDataPath + FolderSeparator + "RcConverter.exe";
        public const string EnglishManual = "GTReportingTool_Manual_en.pdf";
        public const string JapaneseManual = "GTReportingTool_Manual_ja.pdf";

        // Messenger tokens.
        public const string TokenUpdateInfoStatus = "TokenUpdateInfoStatus";
        public const string TokenUpdateErrorStatus = "TokenUpdateErrorStatus";
        public const string TokenUpdatePDFStatus = "TokenUpdatePDFStatus";
        public const string TokenUpdateConfigureButtonEnabledStatus = "TokenUpdateConfigureButtonEnabledStatus";
        public const string TokenLogManager = "TokenLogManager";
        public const string G2ASettingsProjectPathTextBoxFocus = "G2ASettingsProjectPathTextBoxFocus";
        public const string G2ASettingsBrowseButtonFocus = "G2ASettingsBrowseButtonFocus";
        public const string G2ASettingsConfigButtonFocus = "G2ASettingsConfigButtonFocus";

        // Input file types.
        public const string G2RExtension = ".G2R";
        public const string G2LExtension = ".G2L";
        public const string G2AExtension = ".G2A";
        public const string G2OExtension = ".G2O";
        public const string G2RFileExtension = ".G2R";
        public const string G2LFileExtension = ".G2L";
        public const string G2AFileExtension = ".G2A";
        public const string G2OFileExtension = ".G2O";
        /// <summary>
        /// GetReportInputFiles searches a folder with these four patterns in this order and
        /// concatenates the matches.
        /// </summary>
        public const string AllG2RFiles = "*.G2R";
        public const string AllG2LFiles = "*.G2L";
        public const string AllG2AFiles = "*.G2A";
        public const string AllG2OFiles = "*.G2O";
        /// <summary>
        /// Equals the extension without its dot in upper case, which is also the subfolder name
        /// GetPDFSavePathBasedOnFileExtension makes, e.g. "G2A" for "run1.g2a".
        /// </summary>
        public const string G2AKey = "G2A";
        public const string G2OKey = "G2O";
        public const string PdfExtension = ".pdf";

        // Limits.
        public const int MaxFilePathLength = 259;
        public const int MaxFolderPathLength = 247;
        /// <summary>
        /// The allowed comment column range, which fills the {4} argument of
        /// CommandFormatForG2AFileConversion.
        /// </summary>
        public const uint ColumnNumberMin = 1;
        public const uint ColumnNumberMax = 99;
        public const int ZeroConstant = 0;

        // A user's password: a letter, a digit and one of @$!%*#+=, at least 8 of these characters.
        public const string PasswordPattern = @"^(?=.*[A-Za-z])(?=.*\d)(?=.*[@$!%*#+=])[A-Za-z\d@$!%*#+=]{8,}$";

        // Status log file types.
        public const string StatusLogFiletypeText = "TXT";
        public const string StatusLogFiletypePDF = "PDF";

        // Markers in the converter's output, English and Japanese.
        public const string ConversionCompleted_EN = "Conversion completed";
        /// <summary>
        /// Each outcome of the converter has one marker per language; a check for an outcome needs
        /// both, since either text may appear in the output.
        /// </summary>
        public const string ConversionCompleted_JP = "変換が完了しました";
        public const string InvalidProjectData_EN = "Invalid project data";
        public const string InvalidProjectData_JP = "プロジェクトデータが不正です";
        public const string FailedRetrieveProjectSettings_EN = "Failed to retrieve project settings";
        public const string FailedRetrieveProjectSettings_JP = "プロジェクト設定の取得に失敗しました";
        public const string ProjectCredentailsIncorrect_EN = "Project user name or password is incorrect";
        public const string ProjectCredentailsIncorrect_JP = "プロジェクトのユーザー名またはパスワードが正しくありません";
        public const string FileDoesNotExist_EN = "File does not exist";
        public const string FileDoesNotExist_JP = "ファイルが存在しません";
        public const string FailedToCreateUnicodeTxtFile_EN = "Failed to create Unicode text file";
        public const string FailedToCreateUnicodeTxtFile_JP = "Unicodeテキストファイルの作成に失敗しました";
        public const string GTXSFileIsInvalid = "GTXS file is invalid";
        public const string GTXSFileIsNotAccissble = "GTXS file is not accessible";
        public const string PDFPreviewMaxPagesExceeded = "Maximum number of preview pages exceeded";

        // Converter command: {0} input file, {1} project file, {2} user, {3} password, {4} comment
        // column, {5} language.
        public const string CommandFormatForG2AFileConversion = "\"{0}\" /project:\"{1}\" /user:\"{2}\" /password:\"{3}\" /column:{4} /lang:{5}";
        public const string G2AFileNameForGTXSProjectValidation = "GTXSProjectValidation.G2A";
        public const string EnglishConversionLanguage = "en";
        /// <summary>
        /// The project's language setting can be stored as display text in either language, so each
        /// language has both spellings.
        /// </summary>
        public const string ProjectSettingEnglishLanguage_en = "English";
        public const string ProjectSettingEnglishLanguage_jp = "英語";
        public const string ProjectSettingJapaneseLanguage_en = "Japanese";
        public const string ProjectSettingJapaneseLanguage_jp = "日本語";

        // Results of CommonUtilityFunctions.IsSignatureCorrect (1 is success).
        public const int WrongPassword = 2;
        public const int InvalidFile = 3;
        public const int CurruptedFile = 4;

        // Signature alignment.
        public const string BottomLeftAlignment = "BottomLeft";
        public const string BottomCenterAlignment = "BottomCenter";
        public const string BottomRightAlignment = "BottomRight";

        // The file filters of Resources.ImageFile and Resources.PFXfile in English and Japanese.
        public const string ImageSelectionEn = "Image Files (*.bmp;*.jpg;*.jpeg;*.png)|*.bmp;*.jpg;*.jpeg;*.png";
        /// <summary>
        /// Each filter is "description|patterns" as file dialogs expect; the pattern part matches
        /// the extensions IsLogoExtentionCorrect accepts and is the same in both languages.
        /// </summary>
        public const string ImageSelectionJp = "画像ファイル (*.bmp;*.jpg;*.jpeg;*.png)|*.bmp;*.jpg;*.jpeg;*.png";
        public const string PFXfileSelectionEn = "PFX Files (*.pfx)|*.pfx";
        public const string PFXfileSelectionJp = "PFXファイル (*.pfx)|*.pfx";

        // Messages shown before the settings (and so the language) are known.
        public const string OperatingEnvironEn = "The operating environment of GT Reporting Tool is not correct. Reinstall the tool.";
        public const string OperatingEnvironJp = "GT Reporting Toolの動作環境が正しくありません。ツールを再インストールしてください。";
        public const string AppRunningEn = "GT Reporting Tool is already running in manual mode.";
        public const string AppRunningJp = "GT Reporting Toolは手動モードで既に起動しています。";
        public const string AppRunningAutoModeEn = "GT Reporting Tool is already running in automatic mode.";
        public const string AppRunningAutoModeJp = "GT Reporting Toolは自動モードで既に起動しています。";

        // Registry key of the installed tool.
        public const string RegisteryKeyPath = @"HKEY_LOCAL_MACHINE\SOFTWARE\GTReportingTool";
        /// <summary>
        /// Empty until ReadToolVersion stores the registry version or, without one, the program's
        /// assembly version.
        /// </summary>
        public static string ToolversionReadFromRegistry { get; set; } = string.Empty;

        // Characters.
        public const string IPAddressRegularExpression = @"^((25[0-5]|2[0-4]\d|1\d\d|[1-9]?\d)\.){3}(25[0-5]|2[0-4]\d|1\d\d|[1-9]?\d)$";
        public const string TabCharacter = "\t";
        /// <summary>
        /// EmptySpace and OneSpace both hold one space character.
        /// </summary>
        public const string EmptySpace = " ";
        public const string OneSpace = " ";
        public const string Colon = ":";
        public const string FullStopConstant = ".";
        public const string OpenSquareBracketConstant = "[";
        public const string CloseSquareBracketConstant = "]";
    }
}
