using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.IO;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

namespace MelbeFen.G2ASettingsDialog.ViewModel
{
    using GalaSoft.MvvmLight.Command;
    using GalaSoft.MvvmLight.Messaging;
    using GTExternalFileParser;
    using Helper;
    using Logger;
    using Model;
    using Model.Configuration;
    using Utiities;
    using Utilities;
    using CommonUtilityData = Utilities.CommonUtilityData;
    using CommonUtilityFunctions = Utiities.CommonUtilityFunctions;

    /// <summary>
    /// Class Interaction logic for G2ASettingsDialogViewModel.
    /// </summary>
    public class G2ASettingsDialogViewModel : GalaSoft.MvvmLight.ViewModelBase
    {
        #region Private Fields

        private ExplorerModel explorerModel;

        /// <summary>
        /// The _dialog service
        /// </summary>
        private ICustomDialogService _dialogService = new Service.DialogService();

        /// <summary>
        /// The _project user name
        /// </summary>
        private string _projectUserName;

        /// <summary>
        /// The _project password
        /// </summary>
        private string _projectPassword;

        /// <summary>
        /// The _password TXT visibility
        /// </summary>
        private Visibility _passwordTxtVisibility;

        /// <summary>
        /// The _password box visibility
        /// </summary>
        private Visibility _passwordBoxVisibility;

        /// <summary>
        /// The _project file path
        /// </summary>
        private string _projectFilePath;

        /// <summary>
        /// The _project file path backup
        /// </summary>
        private string _projectPathBackup = string.Empty;

        /// <summary>
        /// The selected project language
        /// </summary>
        private string _selectedLanguageG2A;

        private string _selectedLanguageG2O;

        /// <summary>
        /// The _column number
        /// </summary>
        private uint _columnNumber;

        /// <summary>
        /// The _language collection
        /// </summary>
        private ObservableCollection<string> _languageCollection;

        /// <summary>
        /// The _open folder path
        /// </summary>
        private string _openFolderPath;

        /// <summary>
        /// The _project user name backup
        /// </summary>
        private string _projectUserNameBackup;

        /// <summary>
        /// The _project password backup
        /// </summary>
        private string _projectPasswordBackup;

        /// <summary>
        /// The canExecuteProjectPathLostFocus.
        /// </summary>
        private bool _canExecuteProjectPathLostFocus = true;

        /// <summary>
        /// The _is project lost focus event under execution
        /// </summary>
        private bool _isProjectLostFocusEventUnderExecution;

        /// <summary>
        /// The _ok command.
        /// </summary>
        private RelayCommand _okCommand;

        private bool _isG2ASelected;
        private bool _isG2OSelected;

        #endregion Private Fields

        #region Constructor

        /// <summary>
        /// Initializes a new instance of the <see cref="G2ASettingsDialogViewModel" /> class.
        /// </summary>
        /// <param name="dialogService">Dialog Service</param>
        public G2ASettingsDialogViewModel(ICustomDialogService dialogService, ExplorerModel _explorerModel)
        {
            this.explorerModel = _explorerModel;
            this._dialogService = dialogService;
            this.InitializeFields();
            this.InitializeICommands();
            this.MessageRegistration();
            // This runs last, so both selection flags are still false while the fields are
            // initialised.
            this.GetG2AG2OSelectionStatus();
        }

        /// <summary>
        /// Gets or sets the password changed command.
        /// </summary>
        /// <value>
        /// The password changed command.
        /// </value>
        public ICommand PasswordChangedCommand { get; set; }

        /// <summary>
        /// Gets or sets the show password command.
        /// </summary>
        /// <value>
        /// The show password command.
        /// </value>
        public ICommand ShowPasswordCommand { get; set; }

        /// <summary>
        /// Gets or sets the show password BX command.
        /// </summary>
        /// <value>
        /// The show password BX command.
        /// </value>
        public ICommand ShowPasswordBxCommand { get; set; }

        /// <summary>
        /// Gets or sets the column number up button click command.
        /// </summary>
        /// <value>
        /// The column number up button click command.
        /// </value>
        public ICommand ColumnNumberUpButtonClickCommand { get; set; }

        /// <summary>
        /// Gets or sets the column number down button click command.
        /// </summary>
        /// <value>
        /// The column number down button click command.
        /// </value>
        public ICommand ColumnNumberDownButtonClickCommand { get; set; }

        /// <summary>
        /// Gets or sets the cancel button command.
        /// </summary>
        /// <value>
        /// The cancel button command.
        /// </value>
        public ICommand CancelButtonCommand { get; set; }

        /// <summary>
        /// Gets or sets the cancel button preview mouse command.
        /// </summary>
        /// <value>
        /// The cancel button preview mouse command.
        /// </value>
        public ICommand CancelButtonPreviewMouseCommand { get; set; }

        /// <summary>
        /// Gets the ok button command.
        /// </summary>
        /// <value>
        /// The ok button command.
        /// </value>
        public RelayCommand OkButtonCommand
        {
            get
            {
                // A new command is built on every get, and it is created with its second argument
                // set to false.
                this._okCommand = new RelayCommand(this.OnOK, false);
                return this._okCommand;
            }
        }

        /// <summary>
        /// Gets or sets the default button command.
        /// </summary>
        /// <value>
        /// The default button command.
        /// </value>
        public ICommand DefaultButtonCommand { get; set; }

        /// <summary>
        /// Gets or sets the comment column number mouse wheel command.
        /// </summary>
        /// <value>
        /// The comment column number mouse wheel command.
        /// </value>
        public ICommand CommentColumnNumberMouseWheelCommand { get; set; }

        /// <summary>
        /// Gets or sets the on lost focus comment column number command.
        /// </summary>
        /// <value>
        /// The on lost focus comment column number command.
        /// </value>
        public ICommand OnLostFocusCommentColumnNumberCommand { get; set; }

        /// <summary>
        /// Gets or sets the on key down in project path command.
        /// </summary>
        /// <value>
        /// The on key down in project path command.
        /// </value>
        public ICommand OnKeyDownInProjectPathCommand { get; set; }

        /// <summary>
        /// Gets or sets the on key down in ColumnNumber command.
        /// </summary>
        /// <value>
        /// The on key down in ColumnNumber command.
        /// </value>
        public ICommand OnKeyDownInColumnNumberCommand { get; set; }

        /// <summary>
        /// Gets or sets the password TXT visibility.
        /// </summary>
        /// <value>
        /// The password TXT visibility.
        /// </value>
        public Visibility PasswordTxtVisibility
        {
            get
            {
                return this._passwordTxtVisibility;
            }

            set
            {
                this._passwordTxtVisibility = value;
                this.RaisePropertyChanged("PasswordTxtVisibility");
            }
        }

        /// <summary>
        /// Gets or sets the password box visibility.
        /// </summary>
        /// <value>
        /// The password box visibility.
        /// </value>
        public Visibility PasswordBoxVisibility
        {
            get
            {
                return this._passwordBoxVisibility;
            }

            set
            {
                this._passwordBoxVisibility = value;
                this.RaisePropertyChanged("PasswordBoxVisibility");
            }
        }

        /// <summary>
        /// Gets or sets the project password.
        /// </summary>
        /// <value>
        /// The project password.
        /// </value>
        public string ProjectPassword
        {
            get
            {
                return this._projectPassword;
            }

            set
            {
                this._projectPassword = value;
                this.RaisePropertyChanged("ProjectPassword");
            }
        }

        /// <summary>
        /// Gets or sets the name of the project user.
        /// </summary>
        /// <value>
        /// The name of the project user.
        /// </value>
        public string ProjectUserName
        {
            get
            {
                return this._projectUserName;
            }

            set
            {
                this._projectUserName = value;
                this.RaisePropertyChanged("ProjectUserName");
            }
        }

        /// <summary>
        /// Gets or sets the project file path.
        /// </summary>
        /// <value>
        /// The project file path.
        /// </value>
        public string ProjectFilePath
        {
            get
            {
                return this._projectFilePath;
            }

            set
            {
                this._projectFilePath = value;
                this.RaisePropertyChanged("ProjectFilePath");
            }
        }

        /// <summary>
        /// Gets or sets the selected project language.
        /// </summary>
        /// <value>
        /// The selected project language.
        /// </value>
        public string SelectedLanguageG2A
        {
            get
            {
                return this._selectedLanguageG2A;
            }

            set
            {
                this._selectedLanguageG2A = value;
                this.RaisePropertyChanged(nameof(this.SelectedLanguageG2A));
            }
        }

        public string SelectedLanguageG2O
        {
            get
            {
                return this._selectedLanguageG2O;
            }

            set
            {
                this._selectedLanguageG2O = value;
                this.RaisePropertyChanged(nameof(this.SelectedLanguageG2O));
            }
        }

        /// <summary>
        /// Gets or sets the column number.
        /// </summary>
        /// <value>
        /// The ColumnNumber.
        /// </value>
        public uint ColumnNumber
        {
            get
            {
                return this._columnNumber;
            }

            set
            {
                this._columnNumber = value;
                this.RaisePropertyChanged("ColumnNumber");
            }
        }

        /// <summary>
        /// Gets or sets the language collection.
        /// </summary>
        /// <value>
        /// The language collection.
        /// </value>
        public ObservableCollection<string> LanguageCollection
        {
            get
            {
                return this._languageCollection;
            }

            set
            {
                this._languageCollection = value;
                this.RaisePropertyChanged("LanguageCollection");
            }
        }

        /// <summary>
        /// Gets or sets the open folder path.
        /// </summary>
        /// <value>
        /// The open folder path.
        /// </value>
        public string OpenFolderPath
        {
            get
            {
                return this._openFolderPath;
            }

            set
            {
                this._openFolderPath = value;
                this.RaisePropertyChanged("OpenFolderPath");
            }
        }

        public bool IsG2ASelected
        {
            get
            {
                return this._isG2ASelected;
            }

            set
            {
                this._isG2ASelected = value;
                this.RaisePropertyChanged(nameof(this.IsG2ASelected));
            }
        }

        public bool IsG2OSelected
        {
            get
            {
                return this._isG2OSelected;
            }

            set
            {
                this._isG2OSelected = value;
                this.RaisePropertyChanged(nameof(this.IsG2OSelected));
            }
        }
        #endregion Constructor

        #region Private Methods

        /// <summary>
        /// Initializes the fields.
        /// </summary>
        private void InitializeFields()
        {
            {
                // Only the English and Japanese entries are offered. GetLanguage always returns
                // one of these two resources.
                this.LanguageCollection =
                    new ObservableCollection<string>
                    {
                        Properties.Resources.ProjectLanguage_English,
                        Properties.Resources.ProjectLanguage_Japanese
                    };
                this.GetProjectSettings();
                // The dialog always opens with the password masked.
                this.ShowPasswordBx();
                this.UpdateOpenFolderPath();
            }
        }

        /// <summary>
        /// Initializes the commands.
        /// </summary>
        private void InitializeICommands()
        {
            this.ShowPasswordBxCommand = new RelayCommand(this.ShowPasswordBx);
            this.ShowPasswordCommand = new RelayCommand(this.ShowPassword);
            this.PasswordChangedCommand = new RelayCommand<PasswordBox>(this.PasswordChanged);
            this.ColumnNumberUpButtonClickCommand = new RelayCommand<RoutedEventArgs>(this.ColumnNumberUpClick);
            this.ColumnNumberDownButtonClickCommand = new RelayCommand<RoutedEventArgs>(this.ColumnNumberDownClick);
            this.CancelButtonCommand = new RelayCommand(this.OnCancelButtonClick);
            this.DefaultButtonCommand = new RelayCommand(this.OnDefaultButtonClick);
            this.CommentColumnNumberMouseWheelCommand = new RelayCommand<MouseWheelEventArgs>(this.OnMouseWheelCommentColumnNumberCommand);
            this.OnLostFocusCommentColumnNumberCommand = new RelayCommand<RoutedEventArgs>(this.OnLostFocusCommentColumnNumberTextBox);
            this.OnKeyDownInColumnNumberCommand = new RelayCommand<KeyEventArgs>(this.OnKeyDownColumnNumber);
        }

        /// <summary>
        /// Messages the registration.
        /// </summary>
        private void MessageRegistration()
        {
            // The file picker reports the chosen project file through this token. Only messages
            // sent with "OpenGTXSFile" reach the callback.
            this.MessengerInstance.Register<NotificationMessage<OpenFolderMessage>>(
               this,
               "OpenGTXSFile",
               this.SelectGTXSProjectFileCallBack,
               false);
        }

        /// <summary>
        /// Columns the number down click.
        /// </summary>
        /// <param name="args">The <see cref="RoutedEventArgs"/> instance containing the event data.</param>
        private void ColumnNumberDownClick(RoutedEventArgs args)
        {
            // Button clicks are ignored unless the clicked control has focus. The mouse wheel
            // passes null to skip this test.
            if (args != null)
            {
                Control controlWhoseButtonIsClicked = args.OriginalSource as Control;
                if (controlWhoseButtonIsClicked != null && !controlWhoseButtonIsClicked.IsFocused)
                {
                    return;
                }
            }

            // Inside (min, max] the value drops by one. Above max it snaps to max. At or below min
            // it stays at min, so the unsigned value never wraps below zero. For example, max plus
            // 5 becomes max, and min stays min.
            if (this._columnNumber > Utilities.CommonUtilityData.ColumnNumberMin &&
                this._columnNumber <= Utilities.CommonUtilityData.ColumnNumberMax)
            {
                this.ColumnNumber = this._columnNumber - 1;
            }
            else if (this._columnNumber > Utilities.CommonUtilityData.ColumnNumberMax)
            {
                this.ColumnNumber = CommonUtilityData.ColumnNumberMax;
            }
            else
            {
                this.ColumnNumber = CommonUtilityData.ColumnNumberMin;
            }
        }

        /// <summary>
        /// Columns the number up click.
        /// </summary>
        /// <param name="args">The <see cref="RoutedEventArgs"/> instance containing the event data.</param>
        private void ColumnNumberUpClick(RoutedEventArgs args)
        {
            if (args != null)
            {
                Control controlWhoseButtonIsClicked = args.OriginalSource as Control;
                if (controlWhoseButtonIsClicked != null && !controlWhoseButtonIsClicked.IsFocused)
                {
                    return;
                }
            }

            // Below max the value rises by one, otherwise it is set to max. A value above max is
            // pulled down to max on an up click.
            if (this._columnNumber < Utilities.CommonUtilityData.ColumnNumberMax)
            {
                this.ColumnNumber = this._columnNumber + 1;
            }
            else
            {
                this.ColumnNumber = CommonUtilityData.ColumnNumberMax;
            }
        }

        /// <summary>
        /// Called when [mouse wheel comment column number command].
        /// </summary>
        /// <param name="args">The <see cref="MouseWheelEventArgs"/> instance containing the event data.</param>
        private void OnMouseWheelCommentColumnNumberCommand(MouseWheelEventArgs args)
        {
            if (null != args)
            {
                // A wheel delta of zero counts as a down step.
                if (args.Delta > 0)
                {
                    this.ColumnNumberUpClick(null);
                }
                else
                {
                    this.ColumnNumberDownClick(null);
                }
            }
        }

        /// <summary>
        /// Called when [lost focus comment column number text box].
        /// </summary>
        /// <param name="args">The <see cref="RoutedEventArgs"/> instance containing the event data.</param>
        private void OnLostFocusCommentColumnNumberTextBox(RoutedEventArgs args)
        {
            this.AdjustColumnNumber();
        }

        /// <summary>
        /// Shows the password.
        /// </summary>
        private void ShowPassword()
        {
            // Toggles between the plain text box and the masked box. Exactly one of the two is
            // visible after each call.
            if (this.PasswordTxtVisibility == Visibility.Visible)
            {
                this.PasswordTxtVisibility = Visibility.Hidden;
                this.PasswordBoxVisibility = Visibility.Visible;
            }
            else
            {
                this.PasswordTxtVisibility = Visibility.Visible;
                this.PasswordBoxVisibility = Visibility.Hidden;
            }
        }

        /// <summary>
        /// Shows the password box.
        /// </summary>
        private void ShowPasswordBx()
        {
            this.PasswordTxtVisibility = Visibility.Hidden;
            this.PasswordBoxVisibility = Visibility.Visible;
        }

        /// <summary>
        /// Passwords the changed.
        /// </summary>
        /// <param name="obj">The object.</param>
        private void PasswordChanged(PasswordBox obj)
        {
            if (obj != null)
            {
                // PasswordBox.Password cannot be bound, so the view passes the box in and its text
                // is copied across on every change.
                this.ProjectPassword = obj.Password;
            }
        }

        /// <summary>
        /// Called when [cancel button click].
        /// </summary>
        private void OnCancelButtonClick()
        {
            this._dialogService.CloseDialog();
        }

        /// <summary>
        /// Called when [default button click].
        /// </summary>
        private void OnDefaultButtonClick()
        {
            // The defaults fill the fields only after the user confirms the warning. Nothing is
            // written until OK passes validation.
            if (this._dialogService.ShowYesNoMessag(
                    Properties.Resources.G2ASettingsDefaultSettingsClickWarningMsg,
                    MessageTypes.Warning))
            {
                this.ProjectFilePath = string.Empty;
                // The path backup is cleared too, so a later failed check on OK falls back to an
                // empty path rather than the old one.
                this._projectPathBackup = string.Empty;
                this.OpenFolderPath = CommonUtilityData.MyDocumentPath;
                this.ProjectUserName = string.Empty;
                this.ProjectPassword = string.Empty;
                this.ColumnNumber = Utilities.CommonUtilityData.ColumnNumberMin;
                this.SelectedLanguageG2A = Properties.Resources.ProjectLanguage_English;
                this.SelectedLanguageG2O = Properties.Resources.ProjectLanguage_English;
            }
        }

        /// <summary>
        /// Command to execute when OK button is clicked
        /// </summary>
        private void OnOK()
        {
            // A null service passed to the constructor is replaced here, so OK can still show
            // messages and close the dialog.
            if (this._dialogService == null)
            {
                this._dialogService = new Service.DialogService();
            }

            // Validation starts the converter, so its absence stops OK before any field is
            // checked. The dialog stays open.
            if (!CommonUtilityFunctions.IsRcConverterToolExists())
            {
                this._dialogService.ShowMessageBox(Properties.Resources.RCConvertorNotFound, MessageTypes.Error);
                return;
            }

            bool containsError = false;

            // The project checks run only when a G2A file is selected. They run in order: empty,
            // too long, missing directory, missing project file, unreadable, then the converter
            // trial. The first failure stops the chain, so the converter is started only for a
            // path that passed every local check.
            if (this.IsG2ASelected && string.IsNullOrEmpty(this.ProjectFilePath))
            {
                this._dialogService.ShowMessageBox(Properties.Resources.G2ASettingsProjectFileEmptyErrorMsg, MessageTypes.Error);
                // Each local check that fails restores the last accepted path and sends a focus
                // request to the path text box.
                this.ProjectFilePath = this._projectPathBackup;
                Messenger.Default.Send(Utilities.CommonUtilityData.G2ASettingsProjectPathTextBoxFocus, Utilities.CommonUtilityData.G2ASettingsProjectPathTextBoxFocus);
                containsError = true;
            }
            else if (this.IsG2ASelected && this.ProjectFilePath.Length > Utilities.CommonUtilityData.MaxFilePathLength)
            {
                this._dialogService.ShowMessageBox(Properties.Resources.GTXSFilePathLong_ErrMsg, MessageTypes.Error);
                this.ProjectFilePath = this._projectPathBackup;
                Messenger.Default.Send(Utilities.CommonUtilityData.G2ASettingsProjectPathTextBoxFocus, Utilities.CommonUtilityData.G2ASettingsProjectPathTextBoxFocus);
                containsError = true;
            }
            else if (this.IsG2ASelected && !CommonUtilityFunctions.IsDirectoryExist(this.ProjectFilePath))
            {
                this._dialogService.ShowMessageBox(Properties.Resources.G2ASettingsInvalidProjectPathErrorMsg, MessageTypes.Error);
                this.ProjectFilePath = this._projectPathBackup;
                Messenger.Default.Send(Utilities.CommonUtilityData.G2ASettingsProjectPathTextBoxFocus, Utilities.CommonUtilityData.G2ASettingsProjectPathTextBoxFocus);
                containsError = true;
            }
            else if (this.IsG2ASelected && !CommonUtilityFunctions.IsProjectFileExists(this.ProjectFilePath))
            {
                this._dialogService.ShowMessageBox(Properties.Resources.G2ASettingsInvalidProjectSettingsErrorMsg, MessageTypes.Error);
                this.ProjectFilePath = this._projectPathBackup;
                Messenger.Default.Send(Utilities.CommonUtilityData.G2ASettingsProjectPathTextBoxFocus, Utilities.CommonUtilityData.G2ASettingsProjectPathTextBoxFocus);
                containsError = true;
            }
            else if (this.IsG2ASelected && !CommonUtilityFunctions.IsFileAccessible(this.ProjectFilePath))
            {
                string errorMsg = string.Format(
                    Properties.Resources.G2ASettingsProjectFileReadAccessErrorMsg,
                    this.ProjectFilePath);
                this._dialogService.ShowMessageBox(errorMsg, MessageTypes.Error);
                this.ProjectFilePath = this._projectPathBackup;
                Messenger.Default.Send(Utilities.CommonUtilityData.G2ASettingsProjectPathTextBoxFocus, Utilities.CommonUtilityData.G2ASettingsProjectPathTextBoxFocus);
                containsError = true;
            }
            else if (this.IsG2ASelected && this.AreProjectSettingsInvalid(this.ProjectFilePath))
            {
                containsError = true;
            }

            // Saving and closing happen together. SaveProjectSettings logs its own exceptions, so
            // the dialog closes even if writing the file failed.
            if (!containsError)
            {
                this.SaveProjectSettings();
                this._dialogService.CloseDialog();
            }
        }

        /// <summary>
        /// Called when [key down column number].
        /// </summary>
        /// <param name="args">The <see cref="KeyEventArgs"/> instance containing the event data.</param>
        private void OnKeyDownColumnNumber(KeyEventArgs args)
        {
            if (null != args)
            {
                // While Alt is held, WPF reports the pressed letter as Key.System and puts the
                // real key in SystemKey.
                Key key = args.Key == Key.System ? args.SystemKey : args.Key;
                if (this.IsAnyShortCutKeyPressed(key))
                {
                    this.AdjustColumnNumber();
                }
            }
        }

        /// <summary>
        /// Selects the GTXS project file call back.
        /// </summary>
        /// <param name="obj">The object.</param>
        private void SelectGTXSProjectFileCallBack(NotificationMessage<OpenFolderMessage> obj)
        {
            // A message with no content leaves the path and the open folder unchanged.
            if (null != obj && null != obj.Content)
            {
                this.ProjectFilePath = obj.Content.Content;
                this.UpdateOpenFolderPath();
            }
        }

        /// <summary>
        /// Opens the folder in which project is available.
        /// </summary>
        private void UpdateOpenFolderPath()
        {
            // Defaults to My Documents. Path.GetDirectoryName returns null for a null path, which
            // fails the existence test, and it throws for a malformed path, which is logged.
            // Either way the default folder stays.
            this.OpenFolderPath = CommonUtilityData.MyDocumentPath;
            try
            {
                string openFolderPath = Path.GetDirectoryName(this.ProjectFilePath);
                if (Directory.Exists(openFolderPath))
                {
                    this.OpenFolderPath = openFolderPath;
                }
            }
            catch (Exception e)
            {
                Logger.Log(e);
            }
        }

        /// <summary>
        /// This method will check if the project settings are valid for the given project file path.
        /// </summary>
        /// <param name="projectFilePath">File user has entered in setting window.</param>
        /// <returns>return</returns>
        private bool AreProjectSettingsInvalid(string projectFilePath)
        {
            // The wait cursor is shown while the converter runs twice synchronously. The previous
            // cursor is put back just before returning.
            System.Windows.Forms.Cursor currentCursor = System.Windows.Forms.Cursor.Current;
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
            CLIHelper cliHelper = new CLIHelper(CommonUtilityData.RcConverterToolPath);
            bool comtainsError = false;
            // A placeholder input file for the converter is created in the temporary reports
            // folder, so the trial conversion has something to process. Any failure to create it
            // is ignored, and the file is deleted again near the end of this method.
            string sampleFile = CommonUtilityData.TempReportsFolderPath + CommonUtilityData.G2AFileNameForGTXSProjectValidation;
            try
            {
                using (File.Create(sampleFile))
                {
                }
            }
            catch (Exception)
            {
            }

            string userName = string.Empty;
            string password = string.Empty;
            string conversionCommand = string.Format(
                CommonUtilityData.CommandFormatForG2AFileConversion,
                sampleFile,
                this.ProjectFilePath,
                userName,
                password,
                CommonUtilityData.ColumnNumberMin,
                CommonUtilityData.EnglishConversionLanguage);
            string result = string.Empty;
            // The first trial run always uses an empty user name and password. This tells apart a
            // project that needs no login from one whose login is wrong.
            cliHelper.ExecuteCommmand(conversionCommand, ref result);
            if (!string.IsNullOrEmpty(result))
            {
                if (result.Contains(CommonUtilityData.ProjectCredentailsIncorrect_EN) ||
                    result.Contains(CommonUtilityData.ProjectCredentailsIncorrect_JP))
                {
                    // The second run happens only when the dialog holds a user name or password
                    // different from the empty pair. Otherwise the first output is kept, so a
                    // project that needs a login with no login entered still ends in the
                    // credentials error below.
                    if (this.ProjectUserName != userName || this.ProjectPassword != password)
                    {
                        // Escape characters in the user name and password are handled before they
                        // go into the command line. This way the converter receives them as one
                        // argument each.
                        string projectUserName = CommonUtilityFunctions.ParseStringToHandleEscapeCharacters(ProjectUserName);
                        string projectPassword = CommonUtilityFunctions.ParseStringToHandleEscapeCharacters(ProjectPassword);
                        conversionCommand = string.Format(
                            CommonUtilityData.CommandFormatForG2AFileConversion,
                            sampleFile,
                            this.ProjectFilePath,
                            projectUserName,
                            projectPassword,
                            CommonUtilityData.ColumnNumberMin,
                            CommonUtilityData.EnglishConversionLanguage);
                        result = string.Empty;
                        cliHelper.ExecuteCommmand(conversionCommand, ref result);
                    }

                    // This result is either the retry output or, when no retry ran, the first
                    // output that already reported bad credentials.
                    if (!string.IsNullOrEmpty(result))
                    {
                        if (result.Contains(CommonUtilityData.ProjectCredentailsIncorrect_EN) ||
                        result.Contains(CommonUtilityData.ProjectCredentailsIncorrect_JP))
                        {
                            this._dialogService.ShowMessageBox(Properties.Resources.G2ASettingsInvalidProjectCredentialsErrorMsg, MessageTypes.Error);
                            // On a credentials failure, only the login is restored from the values
                            // loaded when the dialog opened. The project path is left as entered.
                            this.ProjectUserName = this._projectUserNameBackup;
                            this.ProjectPassword = this._projectPasswordBackup;
                            comtainsError = true;
                        }
                        else if (
                            !result.Contains(CommonUtilityData.ConversionCompleted_EN)
                            && !result.Contains(CommonUtilityData.ConversionCompleted_JP)
                            && !result.Contains(CommonUtilityData.FailedRetrieveProjectSettings_EN)
                            && !result.Contains(CommonUtilityData.FailedRetrieveProjectSettings_JP)
                            && !result.Contains(CommonUtilityData.InvalidProjectData_EN)
                            && !result.Contains(CommonUtilityData.InvalidProjectData_JP)
                            && !result.Contains(CommonUtilityData.FailedToCreateUnicodeTxtFile_EN)
                            && !result.Contains(CommonUtilityData.FailedToCreateUnicodeTxtFile_JP)
                            && !result.Contains(CommonUtilityData.FileDoesNotExist_EN)
                            && !result.Contains(CommonUtilityData.FileDoesNotExist_JP))
                        {
                            string error = CommonUtilityFunctions.GetErrorMessageFromRCConverterOuputputProcess(result);
                            this._dialogService.ShowMessageBox(error, MessageTypes.Error);
                            comtainsError = true;
                        }
                    }
                }
                else if (result.Contains(CommonUtilityData.FailedRetrieveProjectSettings_EN) ||
                    result.Contains(CommonUtilityData.FailedRetrieveProjectSettings_JP) ||
                    result.Contains(CommonUtilityData.FileDoesNotExist_EN) ||
                    result.Contains(CommonUtilityData.FileDoesNotExist_JP))
                {
                    this._dialogService.ShowMessageBox(Properties.Resources.G2ASettingsInvalidProjectSettingsErrorMsg, MessageTypes.Error);
                    this.ProjectFilePath = this._projectPathBackup;
                    Messenger.Default.Send(Utilities.CommonUtilityData.G2ASettingsProjectPathTextBoxFocus, Utilities.CommonUtilityData.G2ASettingsProjectPathTextBoxFocus);
                    comtainsError = true;
                }
                else if (
                    !result.Contains(CommonUtilityData.ConversionCompleted_EN)
                    && !result.Contains(CommonUtilityData.ConversionCompleted_JP)
                    && !result.Contains(CommonUtilityData.InvalidProjectData_EN)
                    && !result.Contains(CommonUtilityData.InvalidProjectData_JP)
                    && !result.Contains(CommonUtilityData.FailedToCreateUnicodeTxtFile_EN)
                    && !result.Contains(CommonUtilityData.FailedToCreateUnicodeTxtFile_JP))
                {
                    string error = CommonUtilityFunctions.GetErrorMessageFromRCConverterOuputputProcess(result);
                    this._dialogService.ShowMessageBox(error, MessageTypes.Error);
                    comtainsError = true;
                }
                else
                {
                    // The project opened with no login, so any stored user name and password are
                    // cleared and the empty pair is what gets saved.
                    this.ProjectUserName = string.Empty;
                    this.ProjectPassword = string.Empty;
                }
            }

            try
            {
                System.IO.File.Delete(sampleFile);
            }
            catch (Exception e)
            {
                Logger.Log(e);
            }

            // The cursor is restored only on this path. An exception thrown by the converter call
            // would skip this line.
            System.Windows.Forms.Cursor.Current = currentCursor;
            return comtainsError;
        }

        /// <summary>
        /// Saves the project settings.
        /// </summary>
        private void SaveProjectSettings()
        {
            try
            {
                // The shared in-memory settings object is changed directly. It reflects the new
                // values even when the user file below cannot be read.
                ProjectSetting projectSetting = ToolSettingsData.Instance.ConfigData.AppSettings.ProjectSetting;
                projectSetting.G2ASelectedLanguage = this.SelectedLanguageG2A;
                projectSetting.G2OSelectedLanguage = this.SelectedLanguageG2O;
                // The column is clamped once more before saving, in case the text box held an
                // out-of-range value that never lost focus.
                this.AdjustColumnNumber();
                projectSetting.CommentColumnNumber = this.ColumnNumber;
                projectSetting.ProjectFilePath = this.ProjectFilePath;
                projectSetting.ProjectFileUserName = this.ProjectUserName;
                // Only the encrypted form of the password goes into the settings.
                projectSetting.ProjectFilePassword = CommonUtilityFunctions.GetEncryptedPassword(this.ProjectPassword);

                // The file on disk is updated only when the current user file can be read. Its
                // project section is replaced whole by the in-memory one.
                ConfigData configData = ConfigFileIo.ReadUserFile();
                if (configData != null)
                {
                    configData.AppSettings.ProjectSetting = projectSetting;
                    ConfigFileIo.UpdateUserFile(configData);
                }
            }
            catch (Exception e)
            {
                Logger.Log(e);
            }
        }

        /// <summary>
        /// Gets the project settings.
        /// </summary>
        private void GetProjectSettings()
        {
            ProjectSetting projectSetting = ToolSettingsData.Instance.ConfigData.AppSettings.ProjectSetting;
            this.ProjectFilePath = projectSetting.ProjectFilePath;
            // The backup is taken straight after loading. Failed path checks on OK then fall back
            // to the stored path, not to the last typed one.
            this._projectPathBackup = this._projectFilePath;
            this.ProjectUserName = projectSetting.ProjectFileUserName;
            this.ProjectPassword = CommonUtilityFunctions.GetDecryptedPassword(projectSetting.ProjectFilePassword);
            this.ColumnNumber = projectSetting.CommentColumnNumber;

            // Stored column numbers outside the allowed range are clamped when the dialog opens.
            this.AdjustColumnNumber();
            // Settings with neither per-type language stored come from the older single-language
            // format. For those, the choice follows the application UI language.
            if (projectSetting.G2ASelectedLanguage != null || projectSetting.G2OSelectedLanguage != null)
            {
                this.SelectedLanguageG2A = this.GetLanguage(projectSetting.G2ASelectedLanguage);
                this.SelectedLanguageG2O = this.GetLanguage(projectSetting.G2OSelectedLanguage);
            }
            else
            {
                // backward compatibility
                if (ToolSettingsData.Instance.ConfigData.AppSettings.LanguageSetting.SelectedLanguage ==
                    "ja-JP")
                {
                    this.SelectedLanguageG2A = CommonUtilityData.ProjectSettingEnglishLanguage_jp;
                    this.SelectedLanguageG2O = CommonUtilityData.ProjectSettingEnglishLanguage_jp;
                }
                else
                {
                    this.SelectedLanguageG2A = CommonUtilityData.ProjectSettingEnglishLanguage_en;
                    this.SelectedLanguageG2O = CommonUtilityData.ProjectSettingEnglishLanguage_en;
                }
            }

            // The login backups are taken after loading. A rejected login on OK reverts to the
            // values that were stored.
            this._projectUserNameBackup = this.ProjectUserName;
            this._projectPasswordBackup = this.ProjectPassword;
        }

        /// <summary>
        /// Adjusts the ColumnNumber.
        /// </summary>
        private void AdjustColumnNumber()
        {
            if (this.ColumnNumber < Utilities.CommonUtilityData.ColumnNumberMin)
            {
                this.ColumnNumber = Utilities.CommonUtilityData.ColumnNumberMin;
            }
            else if (this.ColumnNumber > Utilities.CommonUtilityData.ColumnNumberMax)
            {
                this.ColumnNumber = Utilities.CommonUtilityData.ColumnNumberMax;
            }
            else
            {
                // An in-range value is re-announced unchanged, so the bound text box reloads it
                // and drops any stale text.
                this.RaisePropertyChanged("ColumnNumber");
            }
        }

        /// <summary>
        /// To get whether any short cut key is pressed for 'Normal', 'Download', 'DTP', 'Circular' and 'Last' conversion type.
        /// </summary>
        /// <param name="key">key</param>
        /// <returns>returns</returns>
        private bool IsAnyShortCutKeyPressed(Key key)
        {
            // Alt combined with N, P, C, L, D or A counts as a shortcut. The column number is
            // clamped before the shortcut acts, because the text box may not lose focus first.
            if (Keyboard.IsKeyDown(Key.LeftAlt) || Keyboard.IsKeyDown(Key.RightAlt))
            {
                switch (key)
                {
                    case Key.N:
                        {
                            return true;
                        }

                    case Key.P:
                        {
                            return true;
                        }

                    case Key.C:
                        {
                            return true;
                        }

                    case Key.L:
                        {
                            return true;
                        }

                    case Key.D:
                        {
                            return true;
                        }

                    case Key.A:
                        {
                            return true;
                        }
                }
            }

            return false;
        }

        /// <summary>
        /// Sets which output types are among the selected files, matched by file-name suffix
        /// without regard to case. With no model or no selection both flags stay false, and OK then
        /// skips every project check.
        /// </summary>
        private void GetG2AG2OSelectionStatus()
        {
            if (this.explorerModel != null)
            {
                List<GTOutputData> selectedInputFile = this.explorerModel.getSelectedOutputDataList();
                if (selectedInputFile != null && selectedInputFile.Count > 0)
                {
                    this.IsG2ASelected = selectedInputFile.Any(x => x.FileName.EndsWith(CommonUtilityData.G2AKey, StringComparison.OrdinalIgnoreCase));
                    this.IsG2OSelected = selectedInputFile.Any(x => x.FileName.EndsWith(CommonUtilityData.G2OKey, StringComparison.OrdinalIgnoreCase));
                }
            }
        }

        /// <summary>
        /// Maps a stored language to one of the two display entries in LanguageCollection. English
        /// or Japanese is accepted in either localized spelling, ignoring case. Null or an unknown
        /// value gives English.
        /// </summary>
        private string GetLanguage(string selectedLanguage)
        {
            string language = Properties.Resources.ProjectLanguage_English;

            if (selectedLanguage == null)
            {
                return language;
            }

            if (selectedLanguage.Equals(CommonUtilityData.ProjectSettingEnglishLanguage_en,
                    StringComparison.OrdinalIgnoreCase)
                || selectedLanguage.Equals(CommonUtilityData.ProjectSettingEnglishLanguage_jp,
                    StringComparison.OrdinalIgnoreCase)
            )
            {
                language = Properties.Resources.ProjectLanguage_English;
            }
            else if (selectedLanguage.Equals(CommonUtilityData.ProjectSettingJapaneseLanguage_en,
                         StringComparison.OrdinalIgnoreCase)
                     || selectedLanguage.Equals(CommonUtilityData.ProjectSettingJapaneseLanguage_jp,
                         StringComparison.OrdinalIgnoreCase)
            )
            {
                language = Properties.Resources.ProjectLanguage_Japanese;
            }

            return language;
        }

        #endregion Private Methods
    }
}
