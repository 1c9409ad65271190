/*
 * Runs the checks that must pass before selected files are converted, and reports each failure
 * through the injected dialog service. CheckAuthorizedAccess and HasFolderPermission both probe a
 * folder by listing its files. The first reports failures to the user; the second only returns the
 * result. PreconditionCheck reads and sometimes rewrites the shared ToolSettingsData.Instance
 * settings. Its return value is inverted: true means stop, false means go ahead.
 * IsOtherGTFileTypesSelected and IsG2AFileSelected inspect the current selection of an
 * ExplorerModel by file-name suffix.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using GalaSoft.MvvmLight.Messaging;
using Logger;
using Model;
using Model.Configuration;
using Utilities;

namespace MelbeFen.IOView.ViewModel
{
    /// <summary>
    /// Defines the <see cref="IOViewModelHelper" />.
    /// </summary>
    internal class IOViewModelHelper
    {
        /// <summary>
        /// Defines the dialogService.
        /// </summary>
        private ICustomDialogService dialogService;

        /// <summary>
        /// Initializes a new instance of the <see cref="IOViewModelHelper"/> class.
        /// </summary>
        /// <param name="dialogService">The dialogService<see cref="ICustomDialogService"/>.</param>
        public IOViewModelHelper(ICustomDialogService dialogService)
        {
            // Every message box in this class goes through this service. There is no null check,
            // so a null service only fails at the first message it must show.
            this.dialogService = dialogService;
        }

        /// <summary>
        /// Checks If User Has Access To Directory.
        /// </summary>
        /// <param name="folderPath">The folderPath<see cref="string"/>.</param>
        /// <returns>The <see cref="bool"/>.</returns>
        internal bool CheckAuthorizedAccess(string folderPath)
        {
            // Returns true when the folder can be listed. Otherwise it shows an error, asks any
            // recipient registered for the "DoFocus" token to take focus, and returns false.
            try
            {
                // Only top-level files are listed and the array is never read; the call serves
                // purely as a readability probe. An empty or null path throws an argument
                // exception, which neither handler catches.
                string[] files = Directory.GetFiles(folderPath);
                return true;
            }
            catch (UnauthorizedAccessException)
            {
                this.dialogService.ShowMessageBox(string.Format(MelbeFen.Properties.Resources.AccessDenied, folderPath), MessageTypes.Critical);
                // Sent after the dialog closes, so whichever view listens on "DoFocus" can put the
                // cursor back on the path input.
                Messenger.Default.Send("focus", "DoFocus");
                return false;
            }
            catch (IOException exp)
            {
                // DirectoryNotFoundException derives from IOException, so a missing folder lands
                // here as well. It is logged and reported with the input-path message rather than
                // the access-denied one.
                Logger.Logger.Log(exp);
                this.dialogService.ShowMessageBox(string.Format(MelbeFen.Properties.Resources.InputPath_ErrMsg, folderPath), MessageTypes.Critical);
                Messenger.Default.Send("focus", "DoFocus");
                return false;
            }
        }

        /// <summary>
        /// Checks the folder access.
        /// </summary>
        /// <param name="folderPath">The path.</param>
        /// <returns>True if has folder permission.</returns>
        internal bool HasFolderPermission(string folderPath)
        {
            // Same probe as CheckAuthorizedAccess, but silent: no dialog, no log, no focus
            // message. PreconditionCheck calls it and shows its own modal message on failure.
            try
            {
                //// Attempt to list the files of the folder.
                //// This will raise an exception if the folder cannot be read.
                string[] files = Directory.GetFiles(folderPath);
                return true;
            }
            catch (UnauthorizedAccessException)
            {
                return false;
            }
            catch (IOException)
            {
                return false;
            }
        }

        /// <summary>
        /// Check if IOPair file already exists.
        /// </summary>
        /// <param name="destinationPath">The destination folder path.</param>
        /// <param name="output">The list of gt output data.</param>
        /// <returns>True if io pair file exists.</returns>
        internal bool CheckIfAnyFileExist(string destinationPath, List<GTOutputData> output)
        {
            // Stops at the first selected entry whose PDF already exists. An empty list returns
            // false, and a null list throws.
            foreach (GTOutputData opd in output)
            {
                // The target name keeps the base name and swaps the extension. For example,
                // "report.g2a" becomes "report" followed by CommonUtilityData.PdfExtension.
                string outputFileName = Path.GetFileNameWithoutExtension(opd.FileName) + CommonUtilityData.PdfExtension;
                // The destination subfolder depends on the source file's extension, so entries of
                // different types are looked up in different folders.
                string tempDestPath = Utiities.CommonUtilityFunctions.GetPDFSavePathBasedOnFileExtension(destinationPath, opd.FileName);

                if (Directory.Exists(tempDestPath) && File.Exists(Path.Combine(tempDestPath, outputFileName)))
                {
                    return true;
                }
            }

            // No selected entry has an existing PDF, so the caller can write without overwriting.
            return false;
        }

        /// <summary>
        /// The PreconditionCheck.
        /// </summary>
        /// <param name="explorerModel">The explorerModel<see cref="ExplorerModel"/>.</param>
        /// <returns>The <see cref="bool"/>.</returns>
        internal bool PreconditionCheck(ExplorerModel explorerModel)
        {
            // These flags start true and are cleared only for an enabled logo whose image check
            // reports ImageFileCorrupted. A disabled logo therefore never counts as corrupted.
            bool leftLogoExtCorrect = true;
            bool centerLogoExtCorrect = true;
            bool rightLogoExtCorrect = true;

            // The limit is strict: 100 selected entries pass, 101 show the error and stop.
            if (explorerModel.getSelectedOutputDataList().Count > 100)
            {
                this.dialogService.ShowMessageBox(MelbeFen.Properties.Resources.MaxFileLimit_ErrMsg, MessageTypes.Critical);
                return true;
            }

            // An empty selection stops the run without any message.
            if (explorerModel.getSelectedOutputDataList().Count == 0)
            {
                return true;
            }

            // A missing signature file is caught here, before the logo checks. The deeper validity
            // and expiry checks come later and run only if the logo section falls through.
            if (ToolSettingsData.Instance.ConfigData.AppSettings.PDFSecurity.InsertDigitalSignature && File.Exists(ToolSettingsData.Instance.ConfigData.AppSettings.PDFSecurity.SignaturePath) == false)
            {
                this.dialogService.ShowMessageBox(MelbeFen.Properties.Resources.NoSignatureFile_ErrMsg, MessageTypes.Critical);
                return true;
            }

            // Only the first matching branch below runs, and each branch returns. If the user
            // accepts the warning, the method returns false at once, which also skips the
            // signature validation and converter checks that follow the logo section. If no branch
            // matches, control falls through to those checks.
            if (ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.InsertLogo)
            {
                if (ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogo &&
                    Utiities.CommonUtilityFunctions.IsLogoExtentionCorrect(Path.GetExtension(Path.GetFileName(ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogoPath)), ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogoPath) == (int)ErrMessageTypes.ImageFileCorrupted)
                {
                    // Any result from IsLogoExtentionCorrect other than ImageFileCorrupted leaves
                    // the flag true. The extension passed in comes from the file name and includes
                    // the leading dot.
                    leftLogoExtCorrect = false;
                }

                if (ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogo &&
                        Utiities.CommonUtilityFunctions.IsLogoExtentionCorrect(Path.GetExtension(Path.GetFileName(ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogoPath)), ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogoPath) == (int)ErrMessageTypes.ImageFileCorrupted)
                {
                    centerLogoExtCorrect = false;
                }

                if (ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogo &&
                        Utiities.CommonUtilityFunctions.IsLogoExtentionCorrect(Path.GetExtension(Path.GetFileName(ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogoPath)), ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogoPath) == (int)ErrMessageTypes.ImageFileCorrupted)
                {
                    rightLogoExtCorrect = false;
                }

                // Branches are tried from largest group to smallest: all three, then left+center,
                // center+right, left+right, then each logo alone. A group matches when every logo
                // in it is enabled and missing, or when every logo in it is flagged corrupted.
                // Example: left and right are enabled and missing while center exists and is
                // valid. The three-way test and both center pairs fail, so the left+right branch
                // handles it.
                if (((ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogo &&
                        !File.Exists(ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogoPath)) &&
                        (ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogo &&
                        !File.Exists(ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogoPath)) &&
                        (ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogo &&
                        !File.Exists(ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogoPath))) ||
                        !leftLogoExtCorrect && !centerLogoExtCorrect && !rightLogoExtCorrect)
                {
                    // Clicking Yes turns logos off entirely and empties all three paths. Clicking
                    // No stops the run. Either way the change is written to the shared singleton,
                    // so later readers see it.
                    if (this.dialogService.ShowYesNoMessag(string.Format(MelbeFen.Properties.Resources.LogoFileNotPresentWarning3,
                                                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogoPath,
                                                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogoPath,
                                                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogoPath), MessageTypes.Warning))
                    {
                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.InsertLogo = false;
                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogo = false;
                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogoPath = string.Empty;
                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogo = false;
                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogoPath = string.Empty;
                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogo = false;
                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogoPath = string.Empty;
                        return false;
                    }
                    else
                    {
                        // The user chose not to continue without the logos.
                        return true;
                    }
                }
                else if (((ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogo &&
                        !File.Exists(ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogoPath)) &&
                        (ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogo &&
                        !File.Exists(ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogoPath))) ||
                        !leftLogoExtCorrect && !centerLogoExtCorrect)
                {
                    // Only the two failing logos are cleared, and InsertLogo stays on. The third
                    // logo is not examined again in this call.
                    if (this.dialogService.ShowYesNoMessag(string.Format(MelbeFen.Properties.Resources.LogoFileNotPresentWarning2,
                                                    ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogoPath,
                                                    ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogoPath), MessageTypes.Warning))
                    {
                        // Same Yes/No handling as the three-logo case, restricted to this pair.
                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogo = false;
                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogoPath = string.Empty;
                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogo = false;
                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogoPath = string.Empty;
                        return false;
                    }
                    else
                    {
                        return true;
                    }
                }
                else if (((ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogo &&
                        !File.Exists(ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogoPath)) &&
                        (ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogo &&
                        !File.Exists(ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogoPath))) ||
                        !centerLogoExtCorrect && !rightLogoExtCorrect)
                {
                    // Uses the same two-path message template as the other pairs, filled with the
                    // center and right paths.
                    if (this.dialogService.ShowYesNoMessag(string.Format(MelbeFen.Properties.Resources.LogoFileNotPresentWarning2,
                                                ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogoPath,
                                                ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogoPath), MessageTypes.Warning))
                    {
                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogo = false;
                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogoPath = string.Empty;
                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogo = false;
                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogoPath = string.Empty;
                        return false;
                    }
                    else
                    {
                        return true;
                    }
                }
                else if (((ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogo &&
                        !File.Exists(ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogoPath)) &&
                        (ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogo &&
                        !File.Exists(ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogoPath)))
                        || !leftLogoExtCorrect && !rightLogoExtCorrect)
                {
                    // The left+right pair is tried last among the pairs, so it is reached only
                    // when neither center pair matched.
                    if (this.dialogService.ShowYesNoMessag(string.Format(MelbeFen.Properties.Resources.LogoFileNotPresentWarning2,
                                                ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogoPath,
                                                ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogoPath), MessageTypes.Warning))
                    {
                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogo = false;
                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogoPath = string.Empty;
                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogo = false;
                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogoPath = string.Empty;
                        return false;
                    }
                    else
                    {
                        return true;
                    }
                }
                else if ((ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogo &&
                        !File.Exists(ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogoPath)) ||
                        !leftLogoExtCorrect)
                {
                    if (this.dialogService.ShowYesNoMessag(string.Format(MelbeFen.Properties.Resources.LogoFileNotPresentWarning1,
                                                ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogoPath), MessageTypes.Warning))
                    {
                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogo = false;
                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogoPath = string.Empty;
                        return false;
                    }
                    else
                    {
                        return true;
                    }
                }
                else if ((ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogo &&
                        !File.Exists(ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogoPath)) ||
                        !centerLogoExtCorrect)
                {
                    // Reached only when left is fine, or has already been matched by an earlier
                    // branch.
                    if (this.dialogService.ShowYesNoMessag(string.Format(MelbeFen.Properties.Resources.LogoFileNotPresentWarning1,
                                                ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogoPath), MessageTypes.Warning))
                    {
                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogo = false;
                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogoPath = string.Empty;
                        return false;
                    }
                    else
                    {
                        return true;
                    }
                }
                else if ((ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogo &&
                        !File.Exists(ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogoPath)) ||
                        !rightLogoExtCorrect)
                {
                    // Last logo branch. If this one does not match either, the method continues to
                    // the signature checks.
                    if (this.dialogService.ShowYesNoMessag(string.Format(MelbeFen.Properties.Resources.LogoFileNotPresentWarning1,
                                                ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogoPath), MessageTypes.Warning))
                    {
                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogo = false;
                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogoPath = string.Empty;
                        return false;
                    }
                    else
                    {
                        return true;
                    }
                }
            }

            // The stored password is decrypted separately for each call below. IsSignatureCorrect
            // must return exactly 1; any other value is reported as a corrupted signature file.
            if (ToolSettingsData.Instance.ConfigData.AppSettings.PDFSecurity.InsertDigitalSignature)
            {
                if (Utiities.CommonUtilityFunctions.IsSignatureCorrect(
                                                        ToolSettingsData.Instance.ConfigData.AppSettings.PDFSecurity.SignaturePath,
                                                        Utiities.CommonUtilityFunctions.GetDecryptedPassword(ToolSettingsData.Instance.ConfigData.AppSettings.PDFSecurity.SignaturePassword)) != 1)
                {
                    this.dialogService.ShowMessageBox(MelbeFen.Properties.Resources.PfxFileCurrupedError, MessageTypes.Critical);
                    return true;
                }
                // Runs only after the file has been accepted as a valid signature. An expired
                // signature stops the run with its own message.
                if (Utiities.CommonUtilityFunctions.IsSignatureExpired(
                                    ToolSettingsData.Instance.ConfigData.AppSettings.PDFSecurity.SignaturePath,
                                    Utiities.CommonUtilityFunctions.GetDecryptedPassword(ToolSettingsData.Instance.ConfigData.AppSettings.PDFSecurity.SignaturePassword)) == true)
                {
                    this.dialogService.ShowMessageBox(MelbeFen.Properties.Resources.SignatureFileExpiredConvertErrMsg, MessageTypes.Critical);
                    return true;
                }
            }
            // When any G2L, G2A or G2O file is selected, the external converter tool must be
            // present. Otherwise the run stops at this point.
            if (IsOtherGTFileTypesSelected(explorerModel))
            {
                if (Utiities.CommonUtilityFunctions.IsRcConverterToolExists() == false)
                {
                    this.dialogService.ShowMessageBox(MelbeFen.Properties.Resources.RCConvertorNotFound, MessageTypes.Critical);
                    return true;
                }

                // Stays true only if every selected entry that is not G2R has non-empty
                // FileContents.
                bool InputFileContentsNotEmpty = true;

                foreach (GTOutputData data in explorerModel.getSelectedOutputDataList())
                {
                    // The comparison uses the upper-cased file name. G2R entries are exempt from
                    // the content check.
                    if (!data.FileName.ToUpper().EndsWith(CommonUtilityData.G2RExtension))
                    {
                        // A null or empty content sequence marks the selection as incomplete, and
                        // the loop breaks at the first such entry.
                        if (data.FileContents == null || data.FileContents.Any() == false)
                        {
                            InputFileContentsNotEmpty = false;
                            break;
                        }
                    }
                }

                // When some content is missing, the configured input folder must exist and be
                // readable, or the run stops.
                if (!InputFileContentsNotEmpty)
                {
                    // A missing folder shows the input-path error and sends the "DoFocus" message.
                    // The permission failure below uses a modal box and sends no focus message.
                    if (!Directory.Exists(ToolSettingsData.Instance.ConfigData.AppSettings.FolderDialogData.InputFolderPath))
                    {
                        this.dialogService.ShowMessageBox(string.Format(MelbeFen.Properties.Resources.InputPath_ErrMsg, ToolSettingsData.Instance.ConfigData.AppSettings.FolderDialogData.InputFolderPath), MessageTypes.Critical);
                        Messenger.Default.Send("focus", "DoFocus");
                        return true;
                    }

                    if (!HasFolderPermission(ToolSettingsData.Instance.ConfigData.AppSettings.FolderDialogData.InputFolderPath))
                    {
                        this.dialogService.ShowMessageBoxModal(string.Format(MelbeFen.Properties.Resources.AccessDenied, ToolSettingsData.Instance.ConfigData.AppSettings.FolderDialogData.InputFolderPath), MessageTypes.Critical);
                        return true;
                    }
                }
            }
            // Every check passed, or none applied, so the caller may proceed.
            return false;
        }

        /// <summary>
        /// Check if any file of type G2L, G2A or G2O selected
        /// </summary>
        /// <param name="explorerModel"></param>
        /// <returns></returns>
        public bool IsOtherGTFileTypesSelected(ExplorerModel explorerModel)
        {
            // A null model or a null selection list yields false rather than an exception.
            bool IsFileSelected = false;

            if (explorerModel != null)
            {
                List<GTOutputData> list = explorerModel.getSelectedOutputDataList();

                if (list != null)
                {
                    // Suffix matching is ordinal and ignores case, so upper- and lower-case
                    // spellings of each extension both count.
                    IsFileSelected = list.Any(x => x.FileName.EndsWith(CommonUtilityData.G2LExtension, StringComparison.OrdinalIgnoreCase) || x.FileName.EndsWith(CommonUtilityData.G2AExtension, StringComparison.OrdinalIgnoreCase)  || x.FileName.EndsWith(CommonUtilityData.G2OExtension, StringComparison.OrdinalIgnoreCase));
                }
            }

            return IsFileSelected;
        }

        /// <summary>
        /// Check if any file of type g2a selected
        /// </summary>
        /// <param name="explorerModel"></param>
        /// <returns></returns>
        public bool IsG2AFileSelected(ExplorerModel explorerModel)
        {
            // Same null handling as IsOtherGTFileTypesSelected, but only the G2A suffix is tested.
            bool IsFileSelected = false;

            if (explorerModel != null)
            {
                List<GTOutputData> list = explorerModel.getSelectedOutputDataList();

                if (list != null)
                {
                    // Ordinal, case-insensitive suffix match. The result is true as soon as one
                    // entry matches.
                    IsFileSelected = list.Any(x => x.FileName.EndsWith(CommonUtilityData.G2AExtension, StringComparison.OrdinalIgnoreCase));
                }
            }

            return IsFileSelected;
        }
    }
}
