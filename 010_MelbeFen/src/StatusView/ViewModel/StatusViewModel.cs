/*
 * Collects timestamped status lines for a WPF status view in three observable lists (information,
 * errors and PDF-report events) and writes them out as text or PDF files. Other view models add
 * entries by sending string notification messages on the update tokens; the constructor registers
 * those handlers, plus handlers for clearing, saving and auto-mode saving. A manual save goes
 * through a save dialog, whose chosen file type and extension decide between the text builder and
 * the PDF builder; auto mode writes a text file named after the configured end time. Display
 * language and date format come from the shared settings singleton, and the messenger can update
 * them.
 */
using GalaSoft.MvvmLight;
using GalaSoft.MvvmLight.CommandWpf;
using GalaSoft.MvvmLight.Messaging;
using System.Collections.ObjectModel;
using Model;
using Utilities;
using Logger;
using System.Text;
using System.Windows.Forms;
using System;
using System.IO;
using Model.Configuration;
using Utiities;
using MelbeFen.Service;
using C1.C1Pdf;
using System.Threading;
using System.Globalization;
using System.Drawing.Printing;
using System.Drawing;

namespace MelbeFen.StatusView.ViewModel
{
    public class StatusViewModel : ViewModelBase
    {
        #region Private Attributes

        /// <summary>
        /// Each of the three lists keeps its newest entry at index 0, because the add handlers
        /// insert at the front; the save builders enumerate them in that order, so files list the
        /// newest entries first.
        /// </summary>
        private readonly ObservableCollection<StatusModel> _infoList;
        private readonly ObservableCollection<StatusModel> _errorList;
        private readonly ObservableCollection<StatusModel> _pdfReportList;
        private RelayCommand _saveStatus;
        /// <summary>
        /// Static, so the flag is shared across all instances; each add handler sets it to true and
        /// nothing in this class sets it back to false.
        /// </summary>
        public static bool IsNewRowAdded = false;
        /// <summary>
        /// Static flag recording the outcome of the last save dialog: true when the user dismissed
        /// it, false once a file name was accepted.
        /// </summary>
        public static bool IsSaveCancelled = false;

        /// <summary>
        /// Used to show modal error boxes when a save fails or the chosen file name has the wrong
        /// extension.
        /// </summary>
        public readonly ICustomDialogService dialogService = new DialogService();

        /// <summary>
        /// Backing fields for the bindable language and date-format properties, which start from
        /// settings and are updated by the "LanguageChanged" message.
        /// </summary>
        private string selectedLanguage;
        private string dateTimeFormat;

        #endregion

        /// <summary>
        /// Handlers are registered before the startup messages are sent, so this instance receives
        /// its own "application started" and profile lines and they become the first information
        /// entries.
        /// </summary>
        public StatusViewModel()
        {
            _infoList = new ObservableCollection<StatusModel>();
            _errorList = new ObservableCollection<StatusModel>();
            _pdfReportList = new ObservableCollection<StatusModel>();
            // Each update token goes to its own list; the message Content is the status text and
            // Notification is an optional, already formatted time string.
            MessengerInstance.Register<NotificationMessage<string>>(this, CommonUtilityData.TokenUpdateInfoStatus, AddNewInfoMessage);
            MessengerInstance.Register<NotificationMessage<string>>(this, CommonUtilityData.TokenUpdateErrorStatus, AddNewErrorMessage);
            MessengerInstance.Register<NotificationMessage<string>>(this, CommonUtilityData.TokenUpdatePDFStatus, AddNewPDFMessage);

            // The auto-mode and clear tokens are registered through MessengerInstance, and the
            // others through Messenger.Default; with the parameterless base constructor both use
            // the default messenger.
            MessengerInstance.Register<NotificationMessage<string>>(this, "Token_SaveStatusLoogInAutoMode", SaveStatusLogInAutoMode);
            MessengerInstance.Register<NotificationMessage<string>>(this, "Token_ClearStatusLog", ClearStatusLog);

            //Token used in Status Page Save Status button
            Messenger.Default.Register<NotificationMessage<string>>(this, "Token_SaveStatusLog", OpenSaveFileDialog);

            //Token used in MainWindow saving status event on exit
            Messenger.Default.Register<NotificationMessage<string>>(this, "Token_SaveStatusLogOnExit", SaveStatusLogOnExit);

            // An empty Notification makes AddNewInfoMessage stamp the entry with the current time.
            Messenger.Default.Send<NotificationMessage<string>>(new NotificationMessage<string>(Properties.Resources.ApplicationStartedMsg, string.Empty), Utilities.CommonUtilityData.TokenUpdateInfoStatus);
            // The profile line is logged only when user login is enabled, and any role other than
            // Admin gets the user text.
            if (ToolUserSettingData.UserMgt.EnableUserLogin == true)
            {
                if (Model.Configuration.ToolUserSettingData.LoggedInuserrole == UserGroup.Admin)
                {
                    Messenger.Default.Send<NotificationMessage<string>>(new NotificationMessage<string>(Properties.Resources.LogProfileAdmin, string.Empty), Utilities.CommonUtilityData.TokenUpdateInfoStatus);
                }
                else
                {
                    Messenger.Default.Send<NotificationMessage<string>>(new NotificationMessage<string>(Properties.Resources.LogProfileUser, string.Empty), Utilities.CommonUtilityData.TokenUpdateInfoStatus);
                }
            }
            // These initial values and later "LanguageChanged" updates feed only the bindable
            // properties; the add handlers read the settings singleton again on every call.
            SelectedLanguage = ToolSettingsData.Instance.ConfigData.AppSettings.LanguageSetting.SelectedLanguage;
            DateTimeFormat = ToolSettingsData.Instance.ConfigData.AppSettings.LanguageSetting.DateTimeFormat;

            // The tuple carries the language in Item1 and the date-time format in Item2.
            Messenger.Default.Register<Tuple<string, string>>(this, "LanguageChanged", param =>
            {
                SelectedLanguage = param.Item1;
                DateTimeFormat = param.Item2;
            });
        }

        #region Commands

        public string SelectedLanguage
        {
            get { return selectedLanguage; }
            set
            {
                selectedLanguage = value;
                RaisePropertyChanged("SelectedLanguage");
            }
        }

        public string DateTimeFormat
        {
            get { return dateTimeFormat; }
            set
            {
                dateTimeFormat = value;
                RaisePropertyChanged("DateTimeFormat");
            }
        }

        /// <summary>
        /// Saves Status log for auto mode
        /// </summary>
        /// <param name="obj"></param>
        private void SaveStatusLogInAutoMode(NotificationMessage<string> obj)
        {
            // The message content is ignored; any message on the auto-mode token triggers a full
            // save.
            SaveStatusLogForAutoMode();
        }

        /// <summary>
        /// Starts saving the Status log at application exit
        /// </summary>
        /// <param name="obj"></param>
        private void SaveStatusLogOnExit(NotificationMessage<string> obj)
        {
            // Only the exact content "SaveStatusOnExit" starts a save, and other content on this
            // token is ignored.
            if (obj.Content == "SaveStatusOnExit")
            {
                this.onSaveStatusCommand();
            }
        }

        /// <summary>
        /// Gets the Information collection
        /// </summary>
        public ObservableCollection<StatusModel> InformationList
        {
            get
            {
                return _infoList;
            }
        }

        /// <summary>
        /// Bound list of error entries, filled by AddNewErrorMessage and cleared by ClearStatusLog.
        /// </summary>
        public ObservableCollection<StatusModel> ErrorList
        {
            get
            {
                return _errorList;
            }
        }

        public ObservableCollection<StatusModel> PDFReportList
        {
            get
            {
                return _pdfReportList;
            }
        }

        /// <summary>
        /// Every read of this property builds a new RelayCommand wrapping onSaveStatusCommand, and
        /// the previous one is replaced in the field.
        /// </summary>
        public RelayCommand SaveStatus
        {
            get
            {
                _saveStatus = new RelayCommand(() => onSaveStatusCommand());
                return _saveStatus;
            }
        }

        /// <summary>
        /// Add new info message.
        /// </summary>
        /// <param name="args">message.</param>
        public void AddNewInfoMessage(NotificationMessage<string> args)
        {
            // Content becomes the status text; Notification, when it is not empty, is used
            // verbatim as the log time instead of the current time.
            string arg = args.Content;
            string dateTimeNotification = args.Notification;
            
            // Language and format are read from settings at call time, so an entry is formatted
            // with whatever settings apply when the message arrives.
            string strselectedlanguage = ToolSettingsData.Instance.ConfigData.AppSettings.LanguageSetting.SelectedLanguage;
            string dateTimeFormat = ToolSettingsData.Instance.ConfigData.AppSettings.LanguageSetting.DateTimeFormat;

            if (_infoList == null)
            {
                return;
            }            
            
            // A sender can pass its own time string, for example to keep the time of an earlier
            // event; otherwise the current time is formatted for the language.
            if (!string.IsNullOrEmpty(dateTimeNotification))
            {
                _infoList.Insert(0, new StatusModel()
                {
                    StatusText = arg,
                    LogTime = dateTimeNotification
                });
            }
            else
            {
                _infoList.Insert(0, new StatusModel()
                {
                    StatusText = arg,
                    LogTime = Utiities.CommonUtilityFunctions.GetFormattedDateTime(strselectedlanguage, dateTimeFormat, DateTime.Now)
                });
            }            
            // Raised for every insertion, whichever branch ran.
            IsNewRowAdded = true;

        }

        /// <summary>
        /// Add new error message.
        /// </summary>
        /// <param name="args">message.</param>
        public void AddNewErrorMessage(NotificationMessage<string> args)
        {
            // Same flow as AddNewInfoMessage, but it writes to the error list.
            string arg = args.Content;
            string dateTimeNotification = args.Notification;
            string strselectedlanguage = ToolSettingsData.Instance.ConfigData.AppSettings.LanguageSetting.SelectedLanguage;
            string dateTimeFormat = ToolSettingsData.Instance.ConfigData.AppSettings.LanguageSetting.DateTimeFormat;

            if (_errorList == null)
            {
                return;
            }
            if (!string.IsNullOrEmpty(dateTimeNotification))
            {
                _errorList.Insert(0, new StatusModel()
                {
                    StatusText = arg,
                    LogTime = dateTimeNotification
                });
            }
            else
            {
                _errorList.Insert(0, new StatusModel()
                {
                    StatusText = arg,
                    LogTime = Utiities.CommonUtilityFunctions.GetFormattedDateTime(strselectedlanguage, dateTimeFormat, DateTime.Now)
                });
            }
            IsNewRowAdded = true;

        }
        /// <summary>
        /// Add new PDF report message.
        /// </summary>
        /// <param name="args">message.</param>
        public void AddNewPDFMessage(NotificationMessage<string> args)
        {
            // Same flow as AddNewInfoMessage, but it writes to the PDF-report list.
            string arg = args.Content;
            string dateTimeNotification = args.Notification;
            string strselectedlanguage = ToolSettingsData.Instance.ConfigData.AppSettings.LanguageSetting.SelectedLanguage;
            string dateTimeFormat = ToolSettingsData.Instance.ConfigData.AppSettings.LanguageSetting.DateTimeFormat;

            if (_pdfReportList == null)
            {
                return;
            }
            if (!string.IsNullOrEmpty(dateTimeNotification))
            {
                _pdfReportList.Insert(0, new StatusModel()
                {
                    StatusText = arg,
                    LogTime = dateTimeNotification
                });
            }
            else
            {
                _pdfReportList.Insert(0, new StatusModel()
                {
                    StatusText = arg,
                    LogTime = Utiities.CommonUtilityFunctions.GetFormattedDateTime(strselectedlanguage, dateTimeFormat, DateTime.Now)
                });
            }
            IsNewRowAdded = true;
        }

        /// <summary>
        /// Clear all status messages.
        /// </summary>
        /// <param name="args">message.</param>
        public void ClearStatusLog(NotificationMessage<string> args)
        {
            // Empties all three lists without saving them first; IsNewRowAdded is left unchanged.
            this.InformationList.Clear();
            this.ErrorList.Clear();
            this.PDFReportList.Clear();
        }
        #endregion


        /// <summary>
        /// On Save Status Command.
        /// </summary>
        private void onSaveStatusCommand()
        {
            // Any exception from the save request is logged and not rethrown, so a failing save
            // does not interrupt a caller such as the exit path.
            try {   
                SaveStatusMessages();
            }
            catch(Exception ex)
            {
                Logger.Logger.Log(ex);
            }

        }


        /// <summary>
        /// build a string containing status details
        /// </summary>
        /// <param name="path"></param>
        public void BuildStatusLogTxt(string path)
        {
            // Builds a plain text log in three headed sections and passes it to
            // SaveStatusLogToTXT; each line reads number, tab, log time, tab, status text.
            StringBuilder strbuildinformation = new StringBuilder();
            // The counter keeps running across sections instead of restarting: with 3 information
            // and 2 error entries, the errors are numbered 4 and 5 and the first PDF entry is 6.
            int count=0;
            // sending information related data to StringBuilder
            strbuildinformation.Append(Environment.NewLine + "***" + Properties.Resources.InformationMsg + "***" + Environment.NewLine);              
            // Empty lists still produce their section header, followed by no lines.
            foreach (StatusModel data in _infoList)
            {
                count = count + 1;
                strbuildinformation.Append(count);
                strbuildinformation.Append(Utilities.CommonUtilityData.TabCharacter);
                strbuildinformation.Append(data.LogTime);
                strbuildinformation.Append(Utilities.CommonUtilityData.TabCharacter);
                strbuildinformation.Append(data.StatusText);
                strbuildinformation.Append(Environment.NewLine);

            }
            // sending error related data to StringBuilder
            strbuildinformation.Append(Environment.NewLine + Environment.NewLine + "***" + Properties.Resources.ErrorMsg + "***" + Environment.NewLine);
            foreach (StatusModel data in _errorList)
            {
                count = count + 1;
                strbuildinformation.Append(count);
                strbuildinformation.Append(Utilities.CommonUtilityData.TabCharacter);
                strbuildinformation.Append(data.LogTime);
                strbuildinformation.Append(Utilities.CommonUtilityData.TabCharacter);
                strbuildinformation.Append(data.StatusText);
                strbuildinformation.Append(Environment.NewLine);
            }
            // sending PDF generation related data to StringBuilder
            strbuildinformation.Append(Environment.NewLine + Environment.NewLine + "***" + Properties.Resources.PDFReportsMsg + "***" + Environment.NewLine);
            foreach (StatusModel data in _pdfReportList)
            {
                count = count + 1;
                strbuildinformation.Append(count);
                strbuildinformation.Append(Utilities.CommonUtilityData.TabCharacter);
                strbuildinformation.Append(data.LogTime);
                strbuildinformation.Append(Utilities.CommonUtilityData.TabCharacter);
                strbuildinformation.Append(data.StatusText);
                strbuildinformation.Append(Environment.NewLine);
            }
            // Writing and error reporting are handled by SaveStatusLogToTXT, so this method does
            // not catch failures itself.
            SaveStatusLogToTXT(path, strbuildinformation.ToString());
        }

        /// <summary>
        /// save Status log to txt file.  
        /// </summary>       
        /// <param name="path">file path</param>
        /// <param name="data">string</param>
        public void SaveStatusLogToTXT(string path, string data)
        {
             
            try
            {
               
                // File.WriteAllText creates the file or overwrites an existing one.
                File.WriteAllText(path, data);
            }
            catch (Exception ex)
            {
                // The UI culture is set to the configured language before the resource strings are
                // read, so the error box and warning text appear in that language.
                Thread.CurrentThread.CurrentUICulture = new CultureInfo(ToolSettingsData.Instance.ConfigData.AppSettings.LanguageSetting.SelectedLanguage, true);
                Logger.Logger.Log(ex);

                string filename = Path.GetFileName(path);
                dialogService.ShowMessageBoxModal(string.Format(Properties.Resources.StatusLogPDFError, filename), MessageTypes.Error);
                // After the error box, a warning carrying the file name is sent on the save-status
                // token, for whatever handlers are registered on it.
                Messenger.Default.Send(new NotificationMessage<string>(Properties.Resources.WarningMsg, filename), Properties.Resources.TokenSaveStatusLog);
            }
        }
        
        /// <summary>
        /// build a string containing status details
        /// </summary>
        /// <param name="path"></param>
        public void BuildStatusLogPDF(string path)
        {
            // Same layout as BuildStatusLogTxt, except that log times are left-padded so the time
            // column lines up in the PDF.
            StringBuilder strbuildinformation = new StringBuilder();
            int count = 0;
            int countLen;
            // countLen is the number of digits in the largest line number, for example 3 when the
            // lists hold 120 entries in total.
            int temp = _infoList.Count + _errorList.Count + _pdfReportList.Count;
            countLen = temp.ToString().Length;
            
            // sending information related data to StringBuilder
            strbuildinformation.Append(Environment.NewLine + "***" + Properties.Resources.InformationMsg+ "***" + Environment.NewLine);
            foreach (StatusModel data in _infoList)
            {
                count = count + 1;
                strbuildinformation.Append(count);
                strbuildinformation.Append(Utilities.CommonUtilityData.TabCharacter);
                strbuildinformation.Append(data.LogTime.PadLeft(19+countLen - count.ToString().Length));
                strbuildinformation.Append(Utilities.CommonUtilityData.TabCharacter);
                strbuildinformation.Append(data.StatusText);
                strbuildinformation.Append(Environment.NewLine);

            }
            // sending error related data to StringBuilder
            strbuildinformation.Append(Environment.NewLine + Environment.NewLine + "***" + Properties.Resources.ErrorMsg + "***" + Environment.NewLine);
            foreach (StatusModel data in _errorList)
            {
                count = count + 1;
                strbuildinformation.Append(count);
                strbuildinformation.Append(Utilities.CommonUtilityData.TabCharacter);
                strbuildinformation.Append(data.LogTime.PadLeft(19 + countLen - count.ToString().Length));
                strbuildinformation.Append(Utilities.CommonUtilityData.TabCharacter);
                strbuildinformation.Append(data.StatusText);
                strbuildinformation.Append(Environment.NewLine);
            }
            // sending PDF generation related data to StringBuilder
            strbuildinformation.Append(Environment.NewLine + Environment.NewLine + "***" + Properties.Resources.PDFReportsMsg + "***" + Environment.NewLine);
            foreach (StatusModel data in _pdfReportList)
            {
                count = count + 1;
                strbuildinformation.Append(count);
                strbuildinformation.Append(Utilities.CommonUtilityData.TabCharacter);
                strbuildinformation.Append(data.LogTime.PadLeft(19 + countLen - count.ToString().Length));
                strbuildinformation.Append(Utilities.CommonUtilityData.TabCharacter);
                strbuildinformation.Append(data.StatusText);
                strbuildinformation.Append(Environment.NewLine);
            }
            SaveStatusLogToPDF(path, strbuildinformation.ToString());
        }

        /// <summary>
        /// save Status log to PDF file.  
        /// </summary>       
        /// <param name="path">file path</param>
        /// <param name="data">string</param>
        public void SaveStatusLogToPDF(string path, string data)
        {
            try
            {
                // Renders the text onto A4 pages with a 48-point margin, turns off copying and
                // editing, saves the file, and reports failures the same way SaveStatusLogToTXT
                // does.
                C1PdfDocument pdfDoc = new C1PdfDocument();
                // Generation runs under en-US; both the success path and the catch block restore
                // the configured language afterwards.
                Thread.CurrentThread.CurrentUICulture = new CultureInfo("en-US", true);
                // A fixed 9-point regular font is used, and FontTypeEnum.Embedded embeds it in the
                // saved file.
                Font sfont = new Font("MS Gothic", 9, FontStyle.Regular);
                pdfDoc.PaperKind = PaperKind.A4;
                pdfDoc.FontType = FontTypeEnum.Embedded;

                // Page Rectangle
                RectangleF rect = pdfDoc.PageRectangle;
                // Inflating by a negative amount shrinks the page rectangle by 48 points on every
                // side, leaving the margin that text is drawn within.
                rect.Inflate(-48, -48);
                //Set security
                pdfDoc.Security.AllowCopyContent = false;
                pdfDoc.Security.AllowEditContent = false;
                pdfDoc.Security.AllowEditAnnotations = false;

                // Pagination loop: the code treats DrawString's return value as the number of
                // leading characters that fit in the rectangle, and it stops once that covers the
                // whole remaining text.
                while (true)
                {
                    int idx = pdfDoc.DrawString(data, sfont, Brushes.Black, rect);
                    if (idx >= data.Length) break;
                    // The undrawn remainder is carried onto a fresh page, so a log of any length
                    // spans as many pages as it needs.
                    data = data.Substring(idx);
                    pdfDoc.NewPage();
                }
                // Save runs only after every page is drawn, so nothing is written when drawing
                // throws.
                pdfDoc.Save(path);
               
                pdfDoc.Clear();
                pdfDoc.Dispose();
                Thread.CurrentThread.CurrentUICulture = new CultureInfo(ToolSettingsData.Instance.ConfigData.AppSettings.LanguageSetting.SelectedLanguage, true);
            }
            catch (Exception ex)
            {
                // The configured culture is restored here too, since the exception may have come
                // after the switch to en-US.
                Thread.CurrentThread.CurrentUICulture = new CultureInfo(ToolSettingsData.Instance.ConfigData.AppSettings.LanguageSetting.SelectedLanguage, true);
                Logger.Logger.Log(ex);

                string filename = Path.GetFileName(path);
                dialogService.ShowMessageBoxModal(string.Format(Properties.Resources.StatusLogPDFError, filename), MessageTypes.Error);
                Messenger.Default.Send(new NotificationMessage<string>(Properties.Resources.WarningMsg, filename), Properties.Resources.TokenSaveStatusLog);
            }
        }

        /// <summary>
        /// build a string containing status details and save it to a text file for auto mode
        /// </summary>
        public void SaveStatusLogForAutoMode()
        {
            // The auto-mode file name is built from the configured end date-time, formatted for
            // the selected language.
            string dateTimeFormatAutoMode = Utiities.CommonUtilityFunctions.GetEndDateFormatAsPerLanguageSelection(ToolSettingsData.Instance.ConfigData.AppSettings.LanguageSetting.SelectedLanguage, ToolAutoModeSettingData.Instance.AutoModeConfigData.AutoModeSettings.EndDateTime);

            // The file goes into the user-settings folder under program data, as "StatusLog_" +
            // formatted end time + ".txt"; a second save with the same end time overwrites the
            // first file.
            string fileName = CommonUtilityData.ProgramDataPath + CommonUtilityData.UserSettingFolderPath + "StatusLog_" + dateTimeFormatAutoMode + ".txt";

            StringBuilder strbuildinformation = new StringBuilder();

            // sending information related data to StringBuilder
            strbuildinformation.Append(Environment.NewLine + "***" + Properties.Resources.InformationMsg + "***" + Environment.NewLine);
            // Unlike the manual text save, auto-mode lines carry no running number, just time, tab
            // and text.
            if (_infoList != null)
            {
                foreach (StatusModel data in _infoList)
                {
                    strbuildinformation.Append(data.LogTime);
                    strbuildinformation.Append(Utilities.CommonUtilityData.TabCharacter);
                    strbuildinformation.Append(data.StatusText);
                    strbuildinformation.Append(Environment.NewLine);
                }
            }                

            // sending error related data to StringBuilder
            strbuildinformation.Append(Environment.NewLine + Environment.NewLine + "***" + Properties.Resources.ErrorMsg + "***" + Environment.NewLine);
            if (_errorList != null)
            {
                foreach (StatusModel data in _errorList)
                {
                    strbuildinformation.Append(data.LogTime);
                    strbuildinformation.Append(Utilities.CommonUtilityData.TabCharacter);
                    strbuildinformation.Append(data.StatusText);
                    strbuildinformation.Append(Environment.NewLine);
                }
            }

            // sending PDF generation related data to StringBuilder
            strbuildinformation.Append(Environment.NewLine + Environment.NewLine + "***" + Properties.Resources.PDFReportsMsg + "***" + Environment.NewLine);
            if (_pdfReportList != null)
            {
                foreach (StatusModel data in _pdfReportList)
                {
                    strbuildinformation.Append(data.LogTime);
                    strbuildinformation.Append(Utilities.CommonUtilityData.TabCharacter);
                    strbuildinformation.Append(data.StatusText);
                    strbuildinformation.Append(Environment.NewLine);
                }   
            }
                      
            // File errors are not caught here, so they reach whoever sent the auto-mode message.
            File.WriteAllText(fileName, strbuildinformation.ToString());

        }

          /// <summary>
          ///   Open save file dialog and save status messages
          /// </summary>
        private void OpenSaveFileDialog(NotificationMessage<string> message)
        {
            // Handler for the Save Status button token: it chooses the file type, shows the
            // dialog, and sends the chosen path to the matching builder.
            if (message == null)
            {
                throw new ArgumentNullException("message");
            }

            string extension=string.Empty;
            string filter=string.Empty;
            string filename = string.Empty;

            // The configured file type picks the extension, filter and default name; a
            // Notification that is not empty overrides the default file name. Any type other than
            // text is handled as PDF.
            if (ToolSettingsData.Instance.ConfigData.AppSettings.StatusLog.StatusLogFileType != null)
            {
                if (ToolSettingsData.Instance.ConfigData.AppSettings.StatusLog.StatusLogFileType.Equals(CommonUtilityData.StatusLogFiletypeText, StringComparison.OrdinalIgnoreCase))
                {
                    // An empty Notification falls back to the default text file name in the
                    // resources.
                    if(message.Notification!=string.Empty)
                    {
                        filename = message.Notification;
                    }
                    else
                    {
                        filename = Properties.Resources.SaveDialogFileNameTxt;
                    }
                    extension = Properties.Resources.TxtExtension;
                    filter = Properties.Resources.SaveDialogFilterTxt;
                }
                else
                {
                    if (message.Notification != string.Empty)
                    {
                        filename = message.Notification;
                    }
                    else
                    {
                        filename = Properties.Resources.SaveDialogFileNamePdf;
                    }
                    extension = Properties.Resources.PdfExtension;
                    filter = Properties.Resources.SaveDialogFilterPdf;
                }                
            }
            else {
                // With no file type configured, PDF becomes the setting and is written back to the
                // shared settings, so later saves and the post-dialog check see PDF.
                ToolSettingsData.Instance.ConfigData.AppSettings.StatusLog.StatusLogFileType = CommonUtilityData.StatusLogFiletypePDF;
                extension = Properties.Resources.PdfExtension;
                filter = Properties.Resources.SaveDialogFilterPdf;
                if (message.Notification != string.Empty)
                {
                    filename = message.Notification;
                }
                else
                {
                    filename = Properties.Resources.SaveDialogFileNamePdf;
                }
            }
            // AddExtension is false, so the name the user types is used exactly; this is why the
            // extension is checked after the dialog closes.
            SaveFileDialog saveFile = new SaveFileDialog
            {
                Title = Properties.Resources.SaveDialogTitle,
                OverwritePrompt = true,
                InitialDirectory = getDictionaryLocation(),
                DefaultExt = extension,
                AddExtension = false,
                Filter = filter,
                ValidateNames = true,
                FileName = filename
            };

            try
            {
                // The OK branch clears IsSaveCancelled and any other result sets it, so callers
                // can tell whether a file name was accepted.
                if (saveFile.ShowDialog() == DialogResult.OK)
                {
                    IsSaveCancelled = false;
                    // The file type is read again from settings here; the dialog does not change
                    // it.
                    if (ToolSettingsData.Instance.ConfigData.AppSettings.StatusLog.StatusLogFileType.Equals(CommonUtilityData.StatusLogFiletypeText, StringComparison.OrdinalIgnoreCase))
                    {
                        // The check is case-sensitive: with a lower-case extension in the
                        // resources, "log.TXT" is rejected with an error box and a warning
                        // message, and no file is written.
                        if (!saveFile.FileName.EndsWith(Properties.Resources.TxtExtension))
                        {
                            var result = Path.GetFileName(saveFile.FileName);
                            dialogService.ShowMessageBoxModal(String.Format(Properties.Resources.StatusLogExtensionError, result), MessageTypes.Error);
                            Messenger.Default.Send(new NotificationMessage<string>(Properties.Resources.WarningMsg, result), Properties.Resources.TokenSaveStatusLog);
                        }
                        else
                        {
                            BuildStatusLogTxt(saveFile.FileName);
                        }
                    }
                    else
                    {
                        // The same extension check for PDF; only a matching name reaches
                        // BuildStatusLogPDF.
                        if (!saveFile.FileName.EndsWith(Properties.Resources.PdfExtension))
                        {
                            var result = Path.GetFileName(saveFile.FileName);
                            dialogService.ShowMessageBoxModal(string.Format(Properties.Resources.StatusLogExtensionError, result), MessageTypes.Error);
                            Messenger.Default.Send(new NotificationMessage<string>(Properties.Resources.WarningMsg, result), Properties.Resources.TokenSaveStatusLog);
                        }
                        else
                        {
                            BuildStatusLogPDF(saveFile.FileName);
                        }
                    }
                    // The folder is remembered even when the extension check rejected the name, so
                    // the next dialog opens in the folder just chosen.
                    ToolSettingsData.Instance.ConfigData.AppSettings.FolderDialogData.StatusFolderPath = System.IO.Path.GetDirectoryName(saveFile.FileName);
                }
                else
                {
                    // No file is written when the dialog is cancelled.
                    IsSaveCancelled = true;
                }
            }
            finally
            {
                // The dialog is disposed in finally, so it is released even if a builder throws.
                if (saveFile != null)
                {
                    ((IDisposable)saveFile).Dispose();
                }
            }
        }
        

        /// <summary>
        /// Get Dictionary Location .
        /// </summary>
        private string getDictionaryLocation()
        {
            // Uses the last save folder only when it is set and still exists on disk; otherwise
            // the dialog opens in the My Documents path.
            if (!string.IsNullOrEmpty(ToolSettingsData.Instance.ConfigData.AppSettings.FolderDialogData.StatusFolderPath) & Directory.Exists(ToolSettingsData.Instance.ConfigData.AppSettings.FolderDialogData.StatusFolderPath))
            {
                return ToolSettingsData.Instance.ConfigData.AppSettings.FolderDialogData.StatusFolderPath;
            }
            return CommonUtilityData.MyDocumentPath;
        }        
        /// <summary>
        /// Save Status Messages
        /// </summary>
        public void SaveStatusMessages()
        {
            // This does not write anything; it sends a warning notification with an empty file
            // name on the save-status token, and whichever handlers are registered on that token
            // do the actual save.
            Messenger.Default.Send(new NotificationMessage<string>(Properties.Resources.WarningMsg, string.Empty), Properties.Resources.TokenSaveStatusLog);
        }

        /// <summary>
        /// Get user friendly date time format.
        /// </summary>
        /// <param name="dateTime">DateTime.</param>       
        private string GetFormattedDateTime(DateTime dateTime)
        {
            // The configured DateTimeFormat value is compared against culture names, and null is
            // treated as "en-US".
            var language = ToolSettingsData.Instance.ConfigData.AppSettings.LanguageSetting.DateTimeFormat;
            // Set Selected Culture and Language
            if (language == null)
            {
                language = "en-US";
            }

            string endDate = null;
            // Matching is case-insensitive. en-GB puts the day first, ja-JP the year first, and
            // en-US or any other value the month first, all with a 24-hour clock. The "/" in each
            // pattern is replaced by the current culture's date separator.
            switch (language.ToLower())
            {
                case "en-us":
                    endDate = dateTime.ToString("MM/dd/yyyy HH:mm:ss");
                    break;
                case "en-gb":
                    endDate = dateTime.ToString("dd/MM/yyyy HH:mm:ss");
                    break;
                case "ja-jp":
                    endDate = dateTime.ToString("yyyy/MM/dd HH:mm:ss");
                    break;
                default:
                    endDate = dateTime.ToString("MM/dd/yyyy HH:mm:ss");
                    break;
            }

            return endDate;
        }
    }
}
