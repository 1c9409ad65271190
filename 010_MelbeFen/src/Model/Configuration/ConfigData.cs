/*
 * Settings classes for the user data file and the device communication file, and one static holder
 * that the tool's views read. ConfigData wraps AppSettings, which gathers one section per dialog.
 * Property initializers create each section and start strings and byte arrays empty, so a new
 * ConfigData can be read at any depth; the two ProjectSetting language strings are the exception.
 * ToolSettingsData.Instance keeps the loaded ConfigData, which is null until assigned. The
 * language view model writes LanguageSetting back through this instance and then saves.
 */
using System.Collections.Generic;
using Model;
using Utilities;

namespace Model.Configuration
{
    /// <summary>
    /// The user data file (CommonUtilityData.UserDataFile).
    /// </summary>
    public class ConfigData
    {
        /// <summary>
        /// Created by the initializer, so AppSettings.LanguageSetting is reachable on any new
        /// ConfigData without a null check.
        /// </summary>
        public AppSettings AppSettings { get; set; } = new AppSettings();
    }

    /// <summary>
    /// All settings of the tool's dialogs.
    /// </summary>
    public class AppSettings
    {
        public FolderDialogData FolderDialogData { get; set; } = new FolderDialogData();
        public FooterData FooterData { get; set; } = new FooterData();
        public HeaderData HeaderData { get; set; } = new HeaderData();
        public LanguageSetting LanguageSetting { get; set; } = new LanguageSetting();
        public LogoData LogoData { get; set; } = new LogoData();
        public PDFSecurity PDFSecurity { get; set; } = new PDFSecurity();
        public ProjectSetting ProjectSetting { get; set; } = new ProjectSetting();
        public ReportFormatting ReportFormatting { get; set; } = new ReportFormatting();
        public StatusLog StatusLog { get; set; } = new StatusLog();
    }

    public class LogoData
    {
        /// <summary>
        /// InsertLogo and the three position flags are independent booleans; nothing here ties them
        /// together or clears a path.
        /// </summary>
        public bool InsertLogo { get; set; }
        public bool LeftLogo { get; set; }
        public bool CenterLogo { get; set; }
        public bool RightLogo { get; set; }
        public string LeftLogoPath { get; set; } = string.Empty;
        public string CenterLogoPath { get; set; } = string.Empty;
        public string RightLogoPath { get; set; } = string.Empty;
    }

    public class LanguageSetting
    {
        /// <summary>"en-US" or "ja-JP"; empty takes the installed UI culture.</summary>
        public string SelectedLanguage { get; set; } = string.Empty;
        /// <summary>
        /// Holds a key of the language view model's format list, "en-US" or "en-GB"; that view
        /// model treats empty as "en-US".
        /// </summary>
        public string DateTimeFormat { get; set; } = string.Empty;
    }

    public class FolderDialogData
    {
        public string InputFolderPath { get; set; } = string.Empty;
        public OutputFolderPath OutputFolderPath { get; set; } = new OutputFolderPath();
        public string StatusFolderPath { get; set; } = string.Empty;
    }

    /// <summary>
    /// Linked: the reports go beside the input files; Custom: into Path.
    /// </summary>
    public enum OutputPathType
    {
        Linked,
        Custom
    }

    public class OutputFolderPath
    {
        public string Path { get; set; } = string.Empty;
        /// <summary>
        /// Linked is the enum's first member, value 0, so a new OutputFolderPath starts as Linked
        /// with an empty Path.
        /// </summary>
        public OutputPathType PathType { get; set; }
    }

    public class StatusLog
    {
        /// <summary>CommonUtilityData.StatusLogFiletypeText or StatusLogFiletypePDF.</summary>
        public string StatusLogFileType { get; set; } = "PDF";
        public bool SaveLogFile { get; set; }
    }

    public class PDFSecurity
    {
        public bool SetSecurityPassword { get; set; }
        /// <summary>
        /// Kept as bytes and started as an empty array, not null, so a new section has no password.
        /// </summary>
        public byte[] SecurityPassword { get; set; } = new byte[0];
        public bool InsertDigitalSignature { get; set; }
        public string SignaturePath { get; set; } = string.Empty;
        public byte[] SignaturePassword { get; set; } = new byte[0];
        /// <summary>
        /// Starts as "BottomLeft" even while InsertDigitalSignature is false.
        /// </summary>
        public string SignatureAlignment { get; set; } = "BottomLeft";
    }

    public class HeaderData
    {
        public bool InsertHeader { get; set; }
        public bool LeftHeader { get; set; }
        public bool CenterHeader { get; set; }
        public bool RightHeader { get; set; }
        public string LeftHeaderData { get; set; } = string.Empty;
        public string CenterHeaderData { get; set; } = string.Empty;
        public string RightHeaderData { get; set; } = string.Empty;
    }

    public class FooterData
    {
        public bool InsertFooter { get; set; }
        public bool LeftFooter { get; set; }
        public bool CenterFooter { get; set; }
        public bool RightFooter { get; set; }
        public string LeftFooterData { get; set; } = string.Empty;
        public string CenterFooterData { get; set; } = string.Empty;
        public string RightFooterData { get; set; } = string.Empty;
    }

    public class ReportFormatting
    {
        /// <summary>
        /// Starts as an empty list; the entries are matched to report types by their FileType text.
        /// </summary>
        public List<ColumnData> ColumnDataList { get; set; } = new List<ColumnData>();
        public ReportFormattingFileTypes SelectedFileType { get; set; } = ReportFormattingFileTypes.G2ASystemAlarm;
        public bool IncludeResourceFileInfo { get; set; }
    }

    public class ProjectSetting
    {
        public string ProjectFilePath { get; set; } = string.Empty;
        public string ProjectFileUserName { get; set; } = string.Empty;
        public byte[] ProjectFilePassword { get; set; } = new byte[0];
        /// <summary>
        /// These two have no initializer, so they stay null in a new ConfigData, unlike the other
        /// strings in this file.
        /// </summary>
        public string G2ASelectedLanguage { get; set; }
        public string G2OSelectedLanguage { get; set; }
        /// <summary>
        /// Starts at 1, and because the type is unsigned a stored value cannot go below 0.
        /// </summary>
        public uint CommentColumnNumber { get; set; } = 1;
    }

    /// <summary>
    /// The settings file of the device communication (CommonUtilityData.CommunicateWithGOTFile).
    /// </summary>
    public class CommunicateWithGOT
    {
        /// <summary>0: serial/USB, 1: Ethernet.</summary>
        public int PCSideInterface { get; set; }
        /// <summary>
        /// A new instance starts with these device address, port, timeout and retry defaults; the
        /// unit of Timeout is not set here.
        /// </summary>
        public string GOTIPAddress { get; set; } = "192.168.3.18";
        public int PeripheralSWCommunicationPortNo { get; set; } = 5015;
        public int Timeout { get; set; } = 30;
        public int RetryTimes { get; set; } = 1;
        public int SourceDriveIndex { get; set; }
    }

    /// <summary>
    /// The settings loaded at start, shared by all views.
    /// </summary>
    public sealed class ToolSettingsData
    {
        /// <summary>
        /// Built once by the static initializer; the private constructor keeps every reader on this
        /// one instance.
        /// </summary>
        public static ToolSettingsData Instance { get; } = new ToolSettingsData();

        private ToolSettingsData()
        {
        }

        /// <summary>
        /// Null until the loaded user data is assigned, unlike CommunicateWithGOT below, which
        /// starts with defaults.
        /// </summary>
        public ConfigData ConfigData { get; set; }
        public CommunicateWithGOT CommunicateWithGOT { get; set; } = new CommunicateWithGOT();
        /// <summary>
        /// False until set; this class never sets it itself.
        /// </summary>
        public bool FileAttributeChanged { get; set; }
    }
}
