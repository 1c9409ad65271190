//------------------------------------------------------------------------------
// Strongly typed access to Resources.resx (en-US) and Resources.ja-JP.resx.
//------------------------------------------------------------------------------

namespace MelbeFen.Properties
{
    using System.Globalization;
    using System.Resources;

    /// <summary>
    /// Localized strings and icons of the tool.
    /// </summary>
    internal class Resources
    {
        private static ResourceManager resourceMan;

        internal static ResourceManager ResourceManager
        {
            get
            {
                if (resourceMan == null)
                {
                    resourceMan = new ResourceManager("MelbeFen.Properties.Resources", typeof(Resources).Assembly);
                }
                return resourceMan;
            }
        }

        internal static CultureInfo Culture { get; set; }

        internal static string AccessDenied => ResourceManager.GetString("AccessDenied", Culture);

        internal static string ApplicationExitInfoMsgForAutoMode => ResourceManager.GetString("ApplicationExitInfoMsgForAutoMode", Culture);

        internal static string ApplicationStartedMsg => ResourceManager.GetString("ApplicationStartedMsg", Culture);

        internal static string AutoModeDefaultValueInfoMsg => ResourceManager.GetString("AutoModeDefaultValueInfoMsg", Culture);

        internal static string AutoModeFeverDaySelectedInfoMsg => ResourceManager.GetString("AutoModeFeverDaySelectedInfoMsg", Culture);

        internal static System.Drawing.Icon AutoModeOFF => (System.Drawing.Icon)ResourceManager.GetObject("AutoModeOFF", Culture);

        internal static System.Drawing.Icon AutoModeON => (System.Drawing.Icon)ResourceManager.GetObject("AutoModeON", Culture);

        internal static string AutoModeServiceNotRunning_ErrMsg => ResourceManager.GetString("AutoModeServiceNotRunning_ErrMsg", Culture);

        internal static string AutoModeSelected => ResourceManager.GetString("AutoModeSelected", Culture);

        internal static string BottomCenter => ResourceManager.GetString("BottomCenter", Culture);

        internal static string BottomLeft => ResourceManager.GetString("BottomLeft", Culture);

        internal static string BottomRight => ResourceManager.GetString("BottomRight", Culture);

        internal static string CWGCMDAbsenceErrMsg => ResourceManager.GetString("CWGCMDAbsenceErrMsg", Culture);

        internal static string CWGCommSettingSaveSuccessMsg => ResourceManager.GetString("CWGCommSettingSaveSuccessMsg", Culture);

        internal static string CWGCommTestSuccessfulMsg => ResourceManager.GetString("CWGCommTestSuccessfulMsg", Culture);

        internal static string CWGCommunicateWithGOTSelected => ResourceManager.GetString("CWGCommunicateWithGOTSelected", Culture);

        internal static string CWGDataTransferToolAbsenceErrMsg => ResourceManager.GetString("CWGDataTransferToolAbsenceErrMsg", Culture);

        internal static string CWGDuplicateResourceFileErrMsg => ResourceManager.GetString("CWGDuplicateResourceFileErrMsg", Culture);

        internal static string CWGIPAddressErrMsg => ResourceManager.GetString("CWGIPAddressErrMsg", Culture);

        internal static string CWGNoResourceFileSelectedErrMsg => ResourceManager.GetString("CWGNoResourceFileSelectedErrMsg", Culture);

        internal static string CWGOperationNotSuccessfulErrMsg => ResourceManager.GetString("CWGOperationNotSuccessfulErrMsg", Culture);

        internal static string CWGReadSuccessMsg => ResourceManager.GetString("CWGReadSuccessMsg", Culture);

        internal static string CWGTreeViewItemsDiscardWarMsg => ResourceManager.GetString("CWGTreeViewItemsDiscardWarMsg", Culture);

        internal static string CannotFindPath => ResourceManager.GetString("CannotFindPath", Culture);

        internal static string CenterFooterM => ResourceManager.GetString("CenterFooterM", Culture);

        internal static string CenterHeaderM => ResourceManager.GetString("CenterHeaderM", Culture);

        internal static string CompanyName => ResourceManager.GetString("CompanyName", Culture);

        internal static string CopiedMoreThan200CharsInfoMsg => ResourceManager.GetString("CopiedMoreThan200CharsInfoMsg", Culture);

        internal static string CopiedNotSupportedCharsInfoMsg => ResourceManager.GetString("CopiedNotSupportedCharsInfoMsg", Culture);

        internal static string Copyright => ResourceManager.GetString("Copyright", Culture);

        internal static string CopyrightDetails => ResourceManager.GetString("CopyrightDetails", Culture);

        internal static string CopyrightNotice => ResourceManager.GetString("CopyrightNotice", Culture);

        internal static string DateModified => ResourceManager.GetString("DateModified", Culture);

        internal static string DeleteuserConfirmationMessage => ResourceManager.GetString("DeleteuserConfirmationMessage", Culture);

        internal static string DigitalSignature_ErrMsg => ResourceManager.GetString("DigitalSignature_ErrMsg", Culture);

        internal static string DuplicateUserName => ResourceManager.GetString("DuplicateUserName", Culture);

        internal static string EmptyCenterFooterInfoMsg => ResourceManager.GetString("EmptyCenterFooterInfoMsg", Culture);

        internal static string EmptyCenterHeaderInfoMsg => ResourceManager.GetString("EmptyCenterHeaderInfoMsg", Culture);

        internal static string EmptyLeftFooterInfoMsg => ResourceManager.GetString("EmptyLeftFooterInfoMsg", Culture);

        internal static string EmptyLeftHeaderInfoMsg => ResourceManager.GetString("EmptyLeftHeaderInfoMsg", Culture);

        internal static string EmptyRightFooterInfoMsg => ResourceManager.GetString("EmptyRightFooterInfoMsg", Culture);

        internal static string EmptyRightHeaderInfoMsg => ResourceManager.GetString("EmptyRightHeaderInfoMsg", Culture);

        internal static string EnableUserLoginMsg => ResourceManager.GetString("EnableUserLoginMsg", Culture);

        internal static string EndDateLessThemStartDateErrMsg => ResourceManager.GetString("EndDateLessThemStartDateErrMsg", Culture);

        internal static string EnumUserGroupAdmin => ResourceManager.GetString("EnumUserGroupAdmin", Culture);

        internal static string EnumuserGroupUser => ResourceManager.GetString("EnumuserGroupUser", Culture);

        internal static string ErrorMsg => ResourceManager.GetString("ErrorMsg", Culture);

        internal static string ExitContextMenuString => ResourceManager.GetString("ExitContextMenuString", Culture);

        internal static string FileFolder => ResourceManager.GetString("FileFolder", Culture);

        internal static string FindNextTooltip => ResourceManager.GetString("FindNextTooltip", Culture);

        internal static string FindPreviousTooltip => ResourceManager.GetString("FindPreviousTooltip", Culture);

        internal static string FirstPageTooltip => ResourceManager.GetString("FirstPageTooltip", Culture);

        internal static string FitWidthTooltip => ResourceManager.GetString("FitWidthTooltip", Culture);

        internal static string FolderBrowserDescription => ResourceManager.GetString("FolderBrowserDescription", Culture);

        internal static string FolderBrowserSaveDialogDesc => ResourceManager.GetString("FolderBrowserSaveDialogDesc", Culture);

        internal static string G2ASettingsDefaultSettingsClickWarningMsg => ResourceManager.GetString("G2ASettingsDefaultSettingsClickWarningMsg", Culture);

        internal static string G2ASettingsInvalidProjectCredentialsErrorMsg => ResourceManager.GetString("G2ASettingsInvalidProjectCredentialsErrorMsg", Culture);

        internal static string G2ASettingsInvalidProjectPathErrorMsg => ResourceManager.GetString("G2ASettingsInvalidProjectPathErrorMsg", Culture);

        internal static string G2ASettingsInvalidProjectSettingsErrorMsg => ResourceManager.GetString("G2ASettingsInvalidProjectSettingsErrorMsg", Culture);

        internal static string G2ASettingsProjectFileEmptyErrorMsg => ResourceManager.GetString("G2ASettingsProjectFileEmptyErrorMsg", Culture);

        internal static string G2ASettingsProjectFileReadAccessErrorMsg => ResourceManager.GetString("G2ASettingsProjectFileReadAccessErrorMsg", Culture);

        internal static string G2ASystemAlarmFile => ResourceManager.GetString("G2ASystemAlarmFile", Culture);

        internal static string G2AUserAlarmFile => ResourceManager.GetString("G2AUserAlarmFile", Culture);

        internal static string G2O => ResourceManager.GetString("G2O", Culture);

        internal static string GRTSwitchmanuleModefromAutomode => ResourceManager.GetString("GRTSwitchmanuleModefromAutomode", Culture);

        internal static string GTReportingSwithAutoModeInfoMsg => ResourceManager.GetString("GTReportingSwithAutoModeInfoMsg", Culture);

        internal static string GTToolConversionWarMsg => ResourceManager.GetString("GTToolConversionWarMsg", Culture);

        internal static string GTToolSwitchFromToManualMode => ResourceManager.GetString("GTToolSwitchFromToManualMode", Culture);

        internal static string GTXSFile => ResourceManager.GetString("GTXSFile", Culture);

        internal static string GTXSFilePathLong_ErrMsg => ResourceManager.GetString("GTXSFilePathLong_ErrMsg", Culture);

        internal static string HeaderFooterDefaultSettingsInfoMsg => ResourceManager.GetString("HeaderFooterDefaultSettingsInfoMsg", Culture);

        internal static string HeaderFooterSettingsSelected => ResourceManager.GetString("HeaderFooterSettingsSelected", Culture);

        internal static string ImageFile => ResourceManager.GetString("ImageFile", Culture);

        internal static string ImageSelField1 => ResourceManager.GetString("ImageSelField1", Culture);

        internal static string ImageSelField2 => ResourceManager.GetString("ImageSelField2", Culture);

        internal static string ImageSelField3 => ResourceManager.GetString("ImageSelField3", Culture);

        internal static string ImageSelection => ResourceManager.GetString("ImageSelection", Culture);

        internal static string InformationMsg => ResourceManager.GetString("InformationMsg", Culture);

        internal static string InitialLogoCheck1 => ResourceManager.GetString("InitialLogoCheck1", Culture);

        internal static string InitialLogoCheck2 => ResourceManager.GetString("InitialLogoCheck2", Culture);

        internal static string InitialLogoCheck3 => ResourceManager.GetString("InitialLogoCheck3", Culture);

        internal static string InputPathLong_ErrMsg => ResourceManager.GetString("InputPathLong_ErrMsg", Culture);

        internal static string InputPath_ErrMsg => ResourceManager.GetString("InputPath_ErrMsg", Culture);

        internal static string IntervalRangeForEveryHoursInfoMsg => ResourceManager.GetString("IntervalRangeForEveryHoursInfoMsg", Culture);

        internal static string IntervalRangeForEveryHoursNMinsInfoMsg => ResourceManager.GetString("IntervalRangeForEveryHoursNMinsInfoMsg", Culture);

        internal static string IntervalRangeForRecurDayInfoMsg => ResourceManager.GetString("IntervalRangeForRecurDayInfoMsg", Culture);

        internal static string IntervalRangeForRecurNoOfDayInMonthInfoMsg => ResourceManager.GetString("IntervalRangeForRecurNoOfDayInMonthInfoMsg", Culture);

        internal static string IntervalRangeForRecurNoOfMonthInfoMsg => ResourceManager.GetString("IntervalRangeForRecurNoOfMonthInfoMsg", Culture);

        internal static string IntervalRangeForRecurNoOfWeekInfoMsg => ResourceManager.GetString("IntervalRangeForRecurNoOfWeekInfoMsg", Culture);

        internal static string InvalidCorruptedLogo => ResourceManager.GetString("InvalidCorruptedLogo", Culture);

        internal static string InvalidCorruptedLogoFile1 => ResourceManager.GetString("InvalidCorruptedLogoFile1", Culture);

        internal static string InvalidCorruptedLogoFile2 => ResourceManager.GetString("InvalidCorruptedLogoFile2", Culture);

        internal static string InvalidCorruptedLogoFile3 => ResourceManager.GetString("InvalidCorruptedLogoFile3", Culture);

        internal static string InvalidFooterTextInfoMsg => ResourceManager.GetString("InvalidFooterTextInfoMsg", Culture);

        internal static string InvalidHeaderTextInfoMsg => ResourceManager.GetString("InvalidHeaderTextInfoMsg", Culture);

        internal static string InvalidTextInfoMsg => ResourceManager.GetString("InvalidTextInfoMsg", Culture);

        internal static string LangSettingsSelected => ResourceManager.GetString("LangSettingsSelected", Culture);

        internal static string LastPageTooltip => ResourceManager.GetString("LastPageTooltip", Culture);

        internal static string LeftFooterM => ResourceManager.GetString("LeftFooterM", Culture);

        internal static string LeftHeaderM => ResourceManager.GetString("LeftHeaderM", Culture);

        internal static string LogProfileAdmin => ResourceManager.GetString("LogProfileAdmin", Culture);

        internal static string LogProfileUser => ResourceManager.GetString("LogProfileUser", Culture);

        internal static string LoginFailed_ErrMsg => ResourceManager.GetString("LoginFailed_ErrMsg", Culture);

        internal static string LogoFileNotPresentError1 => ResourceManager.GetString("LogoFileNotPresentError1", Culture);

        internal static string LogoFileNotPresentError2 => ResourceManager.GetString("LogoFileNotPresentError2", Culture);

        internal static string LogoFileNotPresentError3 => ResourceManager.GetString("LogoFileNotPresentError3", Culture);

        internal static string LogoFileNotPresentWarning1 => ResourceManager.GetString("LogoFileNotPresentWarning1", Culture);

        internal static string LogoFileNotPresentWarning2 => ResourceManager.GetString("LogoFileNotPresentWarning2", Culture);

        internal static string LogoFileNotPresentWarning3 => ResourceManager.GetString("LogoFileNotPresentWarning3", Culture);

        internal static string LogoFilePathLong_ErrMsg => ResourceManager.GetString("LogoFilePathLong_ErrMsg", Culture);

        internal static string LogoSettingsSelected => ResourceManager.GetString("LogoSettingsSelected", Culture);

        internal static string LogoSettings_InfoMsg => ResourceManager.GetString("LogoSettings_InfoMsg", Culture);

        internal static string MaxFileLimit_ErrMsg => ResourceManager.GetString("MaxFileLimit_ErrMsg", Culture);

        internal static string MaxFooterTextInfoMsg => ResourceManager.GetString("MaxFooterTextInfoMsg", Culture);

        internal static string MaxFooterTextLinesInfoMsg => ResourceManager.GetString("MaxFooterTextLinesInfoMsg", Culture);

        internal static string MaxFooterTextPerLineInfoMsg => ResourceManager.GetString("MaxFooterTextPerLineInfoMsg", Culture);

        internal static string MaxHeaderTextInfoMsg => ResourceManager.GetString("MaxHeaderTextInfoMsg", Culture);

        internal static string MaxHeaderTextLinesInfoMsg => ResourceManager.GetString("MaxHeaderTextLinesInfoMsg", Culture);

        internal static string MaxHeaderTextPerLineInfoMsg => ResourceManager.GetString("MaxHeaderTextPerLineInfoMsg", Culture);

        internal static string MaxLinesReachedInfoMsg => ResourceManager.GetString("MaxLinesReachedInfoMsg", Culture);

        internal static string MaxTextReachedInfoMsg => ResourceManager.GetString("MaxTextReachedInfoMsg", Culture);

        internal static string MaxTextReachedPerLineInfoMsg => ResourceManager.GetString("MaxTextReachedPerLineInfoMsg", Culture);

        internal static string MultipleInstanceForAutomode_Error => ResourceManager.GetString("MultipleInstanceForAutomode_Error", Culture);

        internal static string MultipleInstance_Error => ResourceManager.GetString("MultipleInstance_Error", Culture);

        internal static string Name => ResourceManager.GetString("Name", Culture);

        internal static string NetworkDriveAccessError => ResourceManager.GetString("NetworkDriveAccessError", Culture);

        internal static string NetworkDriveCredentialsError => ResourceManager.GetString("NetworkDriveCredentialsError", Culture);

        internal static string NetworkDriveDisconnectError => ResourceManager.GetString("NetworkDriveDisconnectError", Culture);

        internal static string NetworkDriveNamePwdError => ResourceManager.GetString("NetworkDriveNamePwdError", Culture);

        internal static string NetworkDrivePwdError => ResourceManager.GetString("NetworkDrivePwdError", Culture);

        internal static string NextPageTooltip => ResourceManager.GetString("NextPageTooltip", Culture);

        internal static string NoFooterPositionsSelectedInfoMsg => ResourceManager.GetString("NoFooterPositionsSelectedInfoMsg", Culture);

        internal static string NoHeaderPositionsSelectedInfoMsg => ResourceManager.GetString("NoHeaderPositionsSelectedInfoMsg", Culture);

        internal static string NoSignatureFile_ErrMsg => ResourceManager.GetString("NoSignatureFile_ErrMsg", Culture);

        internal static string OldPasswordWrong_ErrMsg => ResourceManager.GetString("OldPasswordWrong_ErrMsg", Culture);

        internal static string OnePageTooltip => ResourceManager.GetString("OnePageTooltip", Culture);

        internal static string OpenContextMenuString => ResourceManager.GetString("OpenContextMenuString", Culture);

        internal static string OpenFileDialogTitle => ResourceManager.GetString("OpenFileDialogTitle", Culture);

        internal static string OutPutPathLong_ErrMsg => ResourceManager.GetString("OutPutPathLong_ErrMsg", Culture);

        internal static string PDFOverwrite_InfoMsg => ResourceManager.GetString("PDFOverwrite_InfoMsg", Culture);

        internal static string PDFPassword_ErrMsg => ResourceManager.GetString("PDFPassword_ErrMsg", Culture);

        internal static string PDFPreview => ResourceManager.GetString("PDFPreview", Culture);

        internal static string PDFPreviewMaxPagesLimitError => ResourceManager.GetString("PDFPreviewMaxPagesLimitError", Culture);

        internal static string PDFPreviewMultiFile_InfoMsg => ResourceManager.GetString("PDFPreviewMultiFile_InfoMsg", Culture);

        internal static string PDFPreviewSelected => ResourceManager.GetString("PDFPreviewSelected", Culture);

        internal static string PDFPreview_ErrMsg => ResourceManager.GetString("PDFPreview_ErrMsg", Culture);

        internal static string PDFPreview_G2ASettingsErrMsg => ResourceManager.GetString("PDFPreview_G2ASettingsErrMsg", Culture);

        internal static string PDFPreview_InfoMsg => ResourceManager.GetString("PDFPreview_InfoMsg", Culture);

        internal static string PDFReportsMsg => ResourceManager.GetString("PDFReportsMsg", Culture);

        internal static string PDFSecuritySelected => ResourceManager.GetString("PDFSecuritySelected", Culture);

        internal static string PFXFilePathLong_ErrMsg => ResourceManager.GetString("PFXFilePathLong_ErrMsg", Culture);

        internal static string PFXfile => ResourceManager.GetString("PFXfile", Culture);

        internal static string PageNumber => ResourceManager.GetString("PageNumber", Culture);

        internal static string PasswordEmptyMessage => ResourceManager.GetString("PasswordEmptyMessage", Culture);

        internal static string PasswordIV => ResourceManager.GetString("PasswordIV", Culture);

        internal static string PasswordKEY => ResourceManager.GetString("PasswordKEY", Culture);

        internal static string PasswordMismatch_ErrMsg => ResourceManager.GetString("PasswordMismatch_ErrMsg", Culture);

        internal static string PasswordValidation_ErrMsg => ResourceManager.GetString("PasswordValidation_ErrMsg", Culture);

        internal static string PdfExtension => ResourceManager.GetString("PdfExtension", Culture);

        internal static string PfxFileCurrupedError => ResourceManager.GetString("PfxFileCurrupedError", Culture);

        internal static string PreviousPageTooltip => ResourceManager.GetString("PreviousPageTooltip", Culture);

        internal static string ProductDetails => ResourceManager.GetString("ProductDetails", Culture);

        internal static string ProductLicense => ResourceManager.GetString("ProductLicense", Culture);

        internal static string ProductName => ResourceManager.GetString("ProductName", Culture);

        internal static string ProjectLanguage_English => ResourceManager.GetString("ProjectLanguage_English", Culture);

        internal static string ProjectLanguage_Japanese => ResourceManager.GetString("ProjectLanguage_Japanese", Culture);

        internal static string PrvModifiedResourceFileMsg => ResourceManager.GetString("PrvModifiedResourceFileMsg", Culture);

        internal static string RCConvertorNotFound => ResourceManager.GetString("RCConvertorNotFound", Culture);

        internal static string ReportFormattingDefaultSettingsMsg => ResourceManager.GetString("ReportFormattingDefaultSettingsMsg", Culture);

        internal static string ReportFormattingSelected => ResourceManager.GetString("ReportFormattingSelected", Culture);

        internal static string ReportUserName => ResourceManager.GetString("ReportUserName", Culture);

        internal static string RightFooterM => ResourceManager.GetString("RightFooterM", Culture);

        internal static string RightHeaderM => ResourceManager.GetString("RightHeaderM", Culture);

        internal static string SaveDialogFileNamePdf => ResourceManager.GetString("SaveDialogFileNamePdf", Culture);

        internal static string SaveDialogFileNameTxt => ResourceManager.GetString("SaveDialogFileNameTxt", Culture);

        internal static string SaveDialogFilterPdf => ResourceManager.GetString("SaveDialogFilterPdf", Culture);

        internal static string SaveDialogFilterTxt => ResourceManager.GetString("SaveDialogFilterTxt", Culture);

        internal static string SaveDialogTitle => ResourceManager.GetString("SaveDialogTitle", Culture);

        internal static string SearchTooltip => ResourceManager.GetString("SearchTooltip", Culture);

        internal static string SecuritySettings_InfoMsg => ResourceManager.GetString("SecuritySettings_InfoMsg", Culture);

        internal static string SelectGTXSFile => ResourceManager.GetString("SelectGTXSFile", Culture);

        internal static string SelectOneOrMoreRecordsToDelete => ResourceManager.GetString("SelectOneOrMoreRecordsToDelete", Culture);

        internal static string ServiceUserChangeAdmin => ResourceManager.GetString("ServiceUserChangeAdmin", Culture);

        internal static string ServiceUserPasswordWrong => ResourceManager.GetString("ServiceUserPasswordWrong", Culture);

        internal static string SignatureFileCurrupted_ErrMsg => ResourceManager.GetString("SignatureFileCurrupted_ErrMsg", Culture);

        internal static string SignatureFileExpiredConvertErrMsg => ResourceManager.GetString("SignatureFileExpiredConvertErrMsg", Culture);

        internal static string SignatureFileExpiredSelectErrMsg => ResourceManager.GetString("SignatureFileExpiredSelectErrMsg", Culture);

        internal static string SignatureFileWrongPassword_ErrMsg => ResourceManager.GetString("SignatureFileWrongPassword_ErrMsg", Culture);

        internal static string SingleRecurrenceNotExecuteErrMsg => ResourceManager.GetString("SingleRecurrenceNotExecuteErrMsg", Culture);

        internal static string SingleUserSelectionMessage => ResourceManager.GetString("SingleUserSelectionMessage", Culture);

        internal static string Size => ResourceManager.GetString("Size", Culture);

        internal static string StaticTextServiceConfirmSettings => ResourceManager.GetString("StaticTextServiceConfirmSettings", Culture);

        internal static string StatusLogExtensionError => ResourceManager.GetString("StatusLogExtensionError", Culture);

        internal static string StatusLogPDFError => ResourceManager.GetString("StatusLogPDFError", Culture);

        internal static string StatusLogSave => ResourceManager.GetString("StatusLogSave", Culture);

        internal static string StatusLogSelected => ResourceManager.GetString("StatusLogSelected", Culture);

        internal static string StatuslogSettings_InfoMsg => ResourceManager.GetString("StatuslogSettings_InfoMsg", Culture);

        internal static string TokenSaveMessageLog => ResourceManager.GetString("TokenSaveMessageLog", Culture);

        internal static string TokenSaveStatusLog => ResourceManager.GetString("TokenSaveStatusLog", Culture);

        internal static string ToolName => ResourceManager.GetString("ToolName", Culture);

        internal static string ToolSettingFileErrMsg => ResourceManager.GetString("ToolSettingFileErrMsg", Culture);

        internal static string TopCenterTxt => ResourceManager.GetString("TopCenterTxt", Culture);

        internal static string TopLeftTxt => ResourceManager.GetString("TopLeftTxt", Culture);

        internal static string TopRightTxt => ResourceManager.GetString("TopRightTxt", Culture);

        internal static string TxtExtension => ResourceManager.GetString("TxtExtension", Culture);

        internal static string Type => ResourceManager.GetString("Type", Culture);

        internal static string UserGroupSelectionMessage => ResourceManager.GetString("UserGroupSelectionMessage", Culture);

        internal static string UserManagementSelected => ResourceManager.GetString("UserManagementSelected", Culture);

        internal static string UserManagementSettings_InfoMsg => ResourceManager.GetString("UserManagementSettings_InfoMsg", Culture);

        internal static string UserManualFile_ErrMsg => ResourceManager.GetString("UserManualFile_ErrMsg", Culture);

        internal static string UserNameEmptyMessage => ResourceManager.GetString("UserNameEmptyMessage", Culture);

        internal static string UserNameMinMaxLength => ResourceManager.GetString("UserNameMinMaxLength", Culture);

        internal static string WarningMsg => ResourceManager.GetString("WarningMsg", Culture);

        internal static string WeekDaySelectionErrMsg => ResourceManager.GetString("WeekDaySelectionErrMsg", Culture);

        internal static string ZoomInOutTooltip => ResourceManager.GetString("ZoomInOutTooltip", Culture);

        internal static string ZoomInTooltip => ResourceManager.GetString("ZoomInTooltip", Culture);

        internal static string ZoomOutTooltip => ResourceManager.GetString("ZoomOutTooltip", Culture);
    }
}
