/*
 * Backs the PDF security settings dialog by copying the stored PDF security configuration into a
 * working PDFSecuritySettings object, letting the view edit it, and writing it back to the shared
 * configuration only when OnOK's checks pass. Stored passwords are byte arrays: they are decrypted
 * on load and encrypted on save, using a key and IV taken from resources. Password boxes push
 * their text in through change commands. The show and hide commands switch between a masked box
 * and a plain-text view of the same value. A messenger message with token "OpenPFXFile" delivers
 * the chosen signature file, and restoring defaults resets only the working copy until OK is
 * pressed.
 */
using GalaSoft.MvvmLight;
using GalaSoft.MvvmLight.Command;
using GalaSoft.MvvmLight.Messaging;
using MelbeFen.Helper;
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using System.Text.RegularExpressions;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using Utiities;
using Utilities;

namespace MelbeFen.ToolbarView.ViewModel
{

    public class PDFSecuritySettingsViewModel : ViewModelBase
    {
        /// <summary>
        /// Assigned as the last step of the constructor; it shows the messages and confirmations
        /// and closes the dialog.
        /// </summary>
        private ICustomDialogService dialogService;
        /// <summary>
        /// Working copy that all edits go to; the shared configuration only changes inside OnOK.
        /// </summary>
        public Model.PDFSecuritySettings ObjSettings = new Model.PDFSecuritySettings();
        /// <summary>
        /// Turns the resource key and IV strings into the byte arrays that the encrypt and decrypt
        /// helpers take.
        /// </summary>
        private UTF8Encoding utf8 = new UTF8Encoding();

        Dictionary<string, string> _signatureAlignment;
        RelayCommand _defaultsettingsCommand;
        RelayCommand _okCommand;
        /// <summary>
        /// Receives Password in OnOK once it matches the pattern and equals ConfirmPassword.
        /// </summary>
        string pdfPassword;
        /// <summary>
        /// The plain-text views start hidden, so passwords are masked when the dialog opens.
        /// </summary>
        public Visibility SignPasswordTxtVisibility { get; set; } = Visibility.Hidden;
        public Visibility ConfirmTxtVisibility { get; set; } = Visibility.Hidden;
        public Visibility PasswordTxtVisibility { get; set; } = Visibility.Hidden;

        /*\
        ^                          # start-of-string
        (?=.*[A-Za-z])             # a letter must occur at least once
        (?=.*\d)                   # a digit must occur at least once
        (?=.*[@$!%*#+=])             # a special character must occur at least once
        [A-Za-z\d@$!%*#+=]{8,}      # no other characters allowed
        $                          # end-of-string
        */
        Regex regex = new Regex(@"^(?=.*[A-Za-z])(?=.*\d)(?=.*[@$!%*#+=])[A-Za-z\d@$!%*#+=]{8,}$");
        /// <summary>
        /// Loads the settings before it builds the commands, so the bound values are in place
        /// first. The false passed to every RelayCommand is MvvmLight's keepTargetAlive flag.
        /// </summary>
        public PDFSecuritySettingsViewModel(ICustomDialogService dialogService)
        {
            // Tells the status area, on the update-info token, that PDF security was selected.
            Messenger.Default.Send(new NotificationMessage<string>(
               Properties.Resources.PDFSecuritySelected, string.Empty), CommonUtilityData.TokenUpdateInfoStatus);
            GetSettings();
            _pChange = new RelayCommand<PasswordBox>(SecurityPasswordChanged, false);
            _cpChange = new RelayCommand<PasswordBox>(ConfirmPasswordChanged, false); 
            SignPasswordChangedCommnad = new RelayCommand<PasswordBox>(SignPasswordChanged, false);
            ShowPasswordCommand = new RelayCommand(ShowPassword, false);
            ShowConfirmPasswordCommand = new RelayCommand(ShowConfirmPassword, false);
            ShowSignPasswordCommand = new RelayCommand(ShowSignPassword, false);
            ShowPasswordBxCommand = new RelayCommand(ShowPasswordBx, false);
            PreviewKeyDownCommand = new RelayCommand<KeyEventArgs>(RaisePreviewKeyDownCommand, false);
            ShowConfirmPasswordBxCommand = new RelayCommand(ShowConfirmPasswordBx, false);
            ShowSignPasswordBxCommand = new RelayCommand(ShowSignPasswordBx, false);
            // Only messages sent with the "OpenPFXFile" token reach SelectSignatureFileCallback,
            // which takes the chosen path from the nested Content.
            base.MessengerInstance.Register<NotificationMessage<OpenFolderMessage>>(this, "OpenPFXFile", SelectSignatureFileCallback);
            _signatureAlignment = getSignatureAlignment();
            this.dialogService = dialogService;
        }

        /// <summary>
        /// Enter runs the same checks and save as the OK button; every other key is ignored.
        /// </summary>
        private void RaisePreviewKeyDownCommand(KeyEventArgs obj)
        {
            if (obj.Key == Key.Return)
            {
                OnOK();
            }
        }

        /// <summary>
        /// Reads and writes ObjSettings.OutputFolderPath directly and raises no change notification
        /// from its setter.
        /// </summary>
        public string OpenFolderPath
        {
            get
            {
                return ObjSettings.OutputFolderPath;
            }
            set
            {
                ObjSettings.OutputFolderPath = value;
            }
        }

        /// <summary>
        /// Backing fields for PasswordChangeCommnad and ConfirmPasswordChangeCommnad, both created
        /// in the constructor.
        /// </summary>
        ICommand _pChange;
        ICommand _cpChange;

        public ICommand ShowPasswordCommand { get; set; }
        public ICommand ShowPasswordBxCommand { get; set; }
        public ICommand PreviewKeyDownCommand { get; set; }

        public ICommand ShowConfirmPasswordCommand { get; set; }
        public ICommand ShowConfirmPasswordBxCommand { get; set; }
        /// <summary>
        /// SignPassword, Password and ConfirmPassword are plain auto-properties with no
        /// notification, so the methods that change them raise PropertyChanged themselves.
        /// </summary>
        public string SignPassword { get; set; }
        public ICommand SignPasswordChangedCommnad { get; set; }
        public ICommand ShowSignPasswordCommand { get; set; }
        public ICommand ShowSignPasswordBxCommand { get; set; }
        /// <summary>
        /// Password is the value that is checked in OnOK, while ObjSettings.SecurityPassword is the
        /// value that gets encrypted and stored. The change handlers and GetSettings keep the two
        /// equal.
        /// </summary>
        public string Password { get; set; }
        public string ConfirmPassword { get; set; }

        public ICommand PasswordChangeCommnad
        {
            get
            {
                return this._pChange;
            }
        }
        public ICommand ConfirmPasswordChangeCommnad
        {
            get
            {
                return this._cpChange;
            }
        }


        public string PfxFilePath
        {
            get
            {
                return ObjSettings.SignaturePath;
            }
            set
            {
                ObjSettings.SignaturePath = value;
            }
        }

        /// <summary>
        /// Always returns false; the PropertyChanged calls for it only make bindings read false
        /// again.
        /// </summary>
        public bool SignPasswordExtra
        {
            get
            {
                return false;
            }
        }

        public bool PasswordExtra
        {
            get
            {
                return false;
            }
        }

        public bool ConfirmPasswordExtra
        {
            get
            {
                return false;
            }
        }

        /// <summary>
        /// Reads and writes the working copy; OnOK copies the value into the configuration whether
        /// it is on or off.
        /// </summary>
        public bool SetSecurityPassword
        {
            get
            {
                return ObjSettings.SetSecurityPassword;
            }
            set
            {
                ObjSettings.SetSecurityPassword = value;
            }
        }

        public bool InsertDigitalSignature
        {
            get
            {
                return ObjSettings.InsertDigitalSignature;
            }
            set
            {
                ObjSettings.InsertDigitalSignature = value;
            }
        }

        /// <summary>
        /// Built once in the constructor. Keys are the alignment codes stored in settings, and
        /// values are the display texts from resources.
        /// </summary>
        public Dictionary<string, string> SignatureAlignment
        {
            get
            {
                return _signatureAlignment;
            }
        }

        /// <summary>
        /// Holds one of the keys of SignatureAlignment; the value is stored as-is when a signature
        /// is inserted.
        /// </summary>
        public string SelSignAlignment
        {
            get
            {
                return ObjSettings.SignatureAlignment;
            }
            set
            {
                ObjSettings.SignatureAlignment = value;
            }
        }

        /// <summary>
        /// Every read of this property builds a new command, so the field only ever holds the
        /// latest one.
        /// </summary>
        public RelayCommand DefaultSettingsCommand
        {
            get
            {
                _defaultsettingsCommand = new RelayCommand(() => this.RestoreDefault(), false);
                return _defaultsettingsCommand;
            }
        }

        public RelayCommand OkButtonCommand
        {
            get
            {
                _okCommand = new RelayCommand(this.OnOK, false);
                return _okCommand;
            }
        }
        /// <summary>
        /// These are never initialised, so they start as Visibility.Visible, the enum's default,
        /// which pairs with the Hidden text views above.
        /// </summary>
        public Visibility SignPasswordBxVisibility { get; set; }
        public Visibility ConfirmPasswordBxVisibility { get; set; }
        public Visibility PasswordBxVisibility { get; set; }

        /// <summary>
        /// Toggles between masked and plain text. When revealing, it raises SignPassword first so
        /// the text view shows the current value.
        /// </summary>
        private void ShowSignPassword()
        {
            if (SignPasswordTxtVisibility == Visibility.Visible)
            {
                SignPasswordTxtVisibility = Visibility.Hidden;
                SignPasswordBxVisibility = Visibility.Visible;
            }
            else
            {
                RaisePropertyChanged("SignPassword");
                SignPasswordTxtVisibility = Visibility.Visible;
                SignPasswordBxVisibility = Visibility.Hidden;
            }
            RaisePropertyChanged("SignPasswordTxtVisibility");
            RaisePropertyChanged("SignPasswordBxVisibility");
        }
        /// <summary>
        /// Forces the masked state whatever the current state is.
        /// </summary>
        private void ShowSignPasswordBx()
        {
            SignPasswordTxtVisibility = Visibility.Hidden;
            SignPasswordBxVisibility = Visibility.Visible;
            RaisePropertyChanged("SignPasswordTxtVisibility");
            RaisePropertyChanged("SignPasswordBxVisibility");
        }
        /// <summary>
        /// Same toggle as ShowSignPassword, for the confirmation field.
        /// </summary>
        private void ShowConfirmPassword()
        {
            if (ConfirmTxtVisibility == Visibility.Visible)
            {
                ConfirmTxtVisibility = Visibility.Hidden;
                ConfirmPasswordBxVisibility = Visibility.Visible;
            }
            else
            {
                RaisePropertyChanged("confirmPassword");
                ConfirmTxtVisibility = Visibility.Visible;
                ConfirmPasswordBxVisibility = Visibility.Hidden;
            }
            RaisePropertyChanged("ConfirmTxtVisibility");
            RaisePropertyChanged("ConfirmPasswordBxVisibility");
        }
        private void ShowConfirmPasswordBx()
        {

            ConfirmTxtVisibility = Visibility.Hidden;
            ConfirmPasswordBxVisibility = Visibility.Visible;
            RaisePropertyChanged("ConfirmTxtVisibility");
            RaisePropertyChanged("ConfirmPasswordBxVisibility");
        }
        /// <summary>
        /// Same toggle as ShowSignPassword, for the main security password.
        /// </summary>
        private void ShowPassword()
        {
            if (PasswordTxtVisibility == Visibility.Visible)
            {
                PasswordTxtVisibility = Visibility.Hidden;
                PasswordBxVisibility = Visibility.Visible;
            }
            else
            {
                RaisePropertyChanged("Password");
                PasswordTxtVisibility = Visibility.Visible;
                PasswordBxVisibility = Visibility.Hidden;
            }
            RaisePropertyChanged("PasswordTxtVisibility");
            RaisePropertyChanged("PasswordBxVisibility");
        }
        private void ShowPasswordBx()
        {
            PasswordTxtVisibility = Visibility.Hidden;
            PasswordBxVisibility = Visibility.Visible;
            RaisePropertyChanged("PasswordTxtVisibility");
            RaisePropertyChanged("PasswordBxVisibility");
        }
        /// <summary>
        /// Fills the working copy from the shared configuration. The output folder is the directory
        /// of the stored signature path, for example C:\certs\a.pfx gives C:\certs, or My Documents
        /// when there is no stored path.
        /// </summary>
        private void GetSettings()
        {
            if (!string.IsNullOrEmpty(Model.Configuration.ToolSettingsData.Instance.ConfigData.AppSettings.PDFSecurity.SignaturePath))
            {
                ObjSettings.OutputFolderPath = Path.GetDirectoryName(Model.Configuration.ToolSettingsData.Instance.ConfigData.AppSettings.PDFSecurity.SignaturePath);
            }
            else
            {
                ObjSettings.OutputFolderPath = CommonUtilityData.MyDocumentPath;
            }
            RaisePropertyChanged("OpenFolderPath");
            ObjSettings.SetSecurityPassword = Model.Configuration.ToolSettingsData.Instance.ConfigData.AppSettings.PDFSecurity.SetSecurityPassword;
            ObjSettings.SecurityPassword = GetDecryptedPassword(Model.Configuration.ToolSettingsData.Instance.ConfigData.AppSettings.PDFSecurity.SecurityPassword);
            // Both fields start with the stored password, so pressing OK unchanged passes the
            // match check.
            Password = ObjSettings.SecurityPassword;
            ConfirmPassword = ObjSettings.SecurityPassword;
            ObjSettings.InsertDigitalSignature = Model.Configuration.ToolSettingsData.Instance.ConfigData.AppSettings.PDFSecurity.InsertDigitalSignature;
            ObjSettings.SignaturePath = Model.Configuration.ToolSettingsData.Instance.ConfigData.AppSettings.PDFSecurity.SignaturePath;
            ObjSettings.SecurityPassword = GetDecryptedPassword(Model.Configuration.ToolSettingsData.Instance.ConfigData.AppSettings.PDFSecurity.SecurityPassword);
            // A null or empty stored array decrypts to an empty string, so both fields start
            // empty.
            ObjSettings.SignaturePassword = GetDecryptedPassword(Model.Configuration.ToolSettingsData.Instance.ConfigData.AppSettings.PDFSecurity.SignaturePassword);
            SignPassword = ObjSettings.SignaturePassword;
            ObjSettings.SignatureAlignment = Model.Configuration.ToolSettingsData.Instance.ConfigData.AppSettings.PDFSecurity.SignatureAlignment;
        }

        /// <summary>
        /// Async void, so exceptions are caught and logged here; nothing reaches the command that
        /// called it.
        /// </summary>
        private async void RestoreDefault()
        {
            try
            {
                Messenger.Default.Send(new NotificationMessage<string>(
                    "SettingViewModel : RestoreDefault : Start", string.Empty), CommonUtilityData.TokenLogManager);
                // Resets only when the user answers yes; a no leaves every field as it was.
                bool retval = await dialogService.ShowYesNoMessagBox(Properties.Resources.SecuritySettings_InfoMsg, MessageTypes.Warning);
                if (retval)
                {
                    UpdateAllProperties();
                }
            }
            catch (Exception ex)
            {
                Logger.Logger.Log(ex);
            }
        }
        /// <summary>
        /// Runs when a file is picked. Picking a different path clears the signature password,
        /// which belonged to the old file; picking the same path keeps it.
        /// </summary>
        private void SelectSignatureFileCallback(NotificationMessage<OpenFolderMessage> obj)
        {
            if (PfxFilePath != obj.Content.Content)
            {
                RaisePropertyChanged("SignPassword");
                ObjSettings.SignaturePassword = string.Empty;
                SignPassword = string.Empty;
                RaisePropertyChanged("PfxFilePath");
                RaisePropertyChanged("SignPassword");
                RaisePropertyChanged("SignPasswordExtra");
            }
            // The path is stored and announced even when it has not changed.
            ObjSettings.SignaturePath = obj.Content.Content;
            RaisePropertyChanged("PfxFilePath");
        }
        /// <summary>
        /// Checks the signature first, then the password, and closes the dialog only if every check
        /// passes. The signature values are written to the configuration before the password checks
        /// run, so a password error returns with them already stored.
        /// </summary>
        void OnOK()
        {
            try
            {
                if (InsertDigitalSignature)
                {
                    // The order of the checks is: path present, file exists, password opens the
                    // file, certificate not expired. Each failure shows one message and returns.
                    if (string.IsNullOrEmpty(PfxFilePath))
                    {
                        dialogService.ShowMessageBox(Properties.Resources.DigitalSignature_ErrMsg, MessageTypes.Error);
                        return;
                    }
                    else
                    {
                        if (!System.IO.File.Exists(PfxFilePath))
                        {
                            dialogService.ShowMessageBox(Properties.Resources.NoSignatureFile_ErrMsg, MessageTypes.Error);
                            return;
                        }
                        else
                        {
                            // A result of 1 means the file opened with that password. Other codes
                            // map to wrong-password or damaged-file messages, and any code not
                            // listed returns without a message.
                            int retval = Utiities.CommonUtilityFunctions.IsSignatureCorrect(ObjSettings.SignaturePath, ObjSettings.SignaturePassword);
                            if (retval != 1)
                            {
                                if (retval == CommonUtilityData.WrongPassword)
                                {
                                    dialogService.ShowMessageBox(Properties.Resources.SignatureFileWrongPassword_ErrMsg, MessageTypes.Error);
                                }
                                else if (retval == CommonUtilityData.InvalidFile || retval == CommonUtilityData.CurruptedFile)
                                {
                                    dialogService.ShowMessageBox(Properties.Resources.SignatureFileCurrupted_ErrMsg, MessageTypes.Error);
                                }
                                return;
                            }
                            // Expiry is only checked after the file has opened, since it needs the
                            // same path and password.
                            if (Utiities.CommonUtilityFunctions.IsSignatureExpired(ObjSettings.SignaturePath, ObjSettings.SignaturePassword))
                            {
                                dialogService.ShowMessageBox(Properties.Resources.SignatureFileExpiredSelectErrMsg, MessageTypes.Error);
                                return;
                            }
                        }
                    }
                    Model.Configuration.ToolSettingsData.Instance.ConfigData.AppSettings.PDFSecurity.InsertDigitalSignature = ObjSettings.InsertDigitalSignature;
                    Model.Configuration.ToolSettingsData.Instance.ConfigData.AppSettings.PDFSecurity.SignaturePath = ObjSettings.SignaturePath;
                    Model.Configuration.ToolSettingsData.Instance.ConfigData.AppSettings.PDFSecurity.SignatureAlignment = ObjSettings.SignatureAlignment;
                    Model.Configuration.ToolSettingsData.Instance.ConfigData.AppSettings.PDFSecurity.SignaturePassword = GetEncryptedPassword(ObjSettings.SignaturePassword);
                }
                if (SetSecurityPassword)
                {
                    // Needs 8 or more characters drawn only from letters, digits and @$!%*#+=,
                    // with at least one of each kind. For example, "abc12345" fails because it has
                    // no special character, "abc1234$" passes, and any space fails.
                    if (regex.IsMatch(Password))
                    {
                        // string.Equals is an ordinal, case-sensitive comparison, so "Abc1234$"
                        // and "abc1234$" do not match.
                        if (Password.Equals(ConfirmPassword))
                        {
                            pdfPassword = Password;
                        }
                        else
                        {
                            dialogService.ShowMessageBox(Properties.Resources.PDFPassword_ErrMsg, MessageTypes.Error);
                            return;
                        }
                    }
                    else
                    {
                        dialogService.ShowMessageBox(Properties.Resources.PasswordValidation_ErrMsg, MessageTypes.Error);
                        return;
                    }
                    Model.Configuration.ToolSettingsData.Instance.ConfigData.AppSettings.PDFSecurity.SetSecurityPassword = ObjSettings.SetSecurityPassword;
                    // Stores ObjSettings.SecurityPassword, which SecurityPasswordChanged keeps
                    // equal to the Password that was just checked.
                    Model.Configuration.ToolSettingsData.Instance.ConfigData.AppSettings.PDFSecurity.SecurityPassword = GetEncryptedPassword(ObjSettings.SecurityPassword);
                }
                // With the password option off, the stored password becomes an empty array; the
                // empty string encrypts to zero bytes.
                if (!SetSecurityPassword)
                {
                    Model.Configuration.ToolSettingsData.Instance.ConfigData.AppSettings.PDFSecurity.SetSecurityPassword = ObjSettings.SetSecurityPassword;
                    Model.Configuration.ToolSettingsData.Instance.ConfigData.AppSettings.PDFSecurity.SecurityPassword = GetEncryptedPassword(string.Empty);
                }
                // With signing off, the stored path, alignment and password go back to their
                // defaults, whatever is in the working copy.
                if (!InsertDigitalSignature)
                {
                    Model.Configuration.ToolSettingsData.Instance.ConfigData.AppSettings.PDFSecurity.InsertDigitalSignature = ObjSettings.InsertDigitalSignature;
                    Model.Configuration.ToolSettingsData.Instance.ConfigData.AppSettings.PDFSecurity.SignaturePath = string.Empty;
                    Model.Configuration.ToolSettingsData.Instance.ConfigData.AppSettings.PDFSecurity.SignatureAlignment = CommonUtilityData.BottomLeftAlignment;
                    Model.Configuration.ToolSettingsData.Instance.ConfigData.AppSettings.PDFSecurity.SignaturePassword = GetEncryptedPassword(string.Empty);
                }
                // Reached only after every check passed. An exception is logged and leaves the
                // dialog open.
                dialogService.CloseDialog();
            }
            catch (Exception ex)
            {
                Logger.Logger.Log(ex);
            }
        }
        /// <summary>
        /// A null or empty array gives an empty string without calling the decryptor, which is how
        /// the empty arrays saved by GetEncryptedPassword come back.
        /// </summary>
        private string GetDecryptedPassword(byte[] signaturePassword)
        {
            string pwd = string.Empty;
            if (signaturePassword != null && signaturePassword.Length > 0)
            {
                var tempKey = Properties.Resources.PasswordKEY;
                var key = utf8.GetBytes(tempKey);
                var tempIV = Properties.Resources.PasswordIV;
                var iv = utf8.GetBytes(tempIV);
                pwd = Utiities.CommonUtilityFunctions.DecryptStringFromBytes(signaturePassword, key, iv);
            }
            return pwd;
        }
        private byte[] GetEncryptedPassword(string signaturePassword)
        {
            // Convert.FromBase64String(string.Empty) returns a zero-length array, so null or empty
            // input is stored as an empty array rather than null.
            byte[] retVal = Convert.FromBase64String(string.Empty);
            if (signaturePassword != null && signaturePassword.Length > 0)
            {
                var tempKey = Properties.Resources.PasswordKEY;
                var key = utf8.GetBytes(tempKey);
                var tempIV = Properties.Resources.PasswordIV;
                var iv = utf8.GetBytes(tempIV);
                retVal = Utiities.CommonUtilityFunctions.EncryptStringToBytes(signaturePassword, key, iv);
            }
            return retVal;
        }
        /// <summary>
        /// Resets the working copy and notifies the view; the configuration is untouched until
        /// OnOK.
        /// </summary>
        private void UpdateAllProperties()
        {
            try
            {
                ObjSettings.SetSecurityPassword = false;
                ObjSettings.InsertDigitalSignature = false;
                RaisePropertyChanged("SetSecurityPassword");
                RaisePropertyChanged("InsertDigitalSignature");
                SetPasswordDefualtValues();
                SetSignatureDefualtValues();
            }
            catch (Exception ex)
            {
                Logger.Logger.Log(ex);
            }
        }
        /// <summary>
        /// Raises SignPassword both before and after clearing it, as the show and hide handlers do,
        /// and resets alignment to bottom-left.
        /// </summary>
        private void SetSignatureDefualtValues()
        {
            RaisePropertyChanged("SignPassword");
            ObjSettings.SignaturePath = string.Empty;
            ObjSettings.SignatureAlignment = CommonUtilityData.BottomLeftAlignment;
            ObjSettings.SignaturePassword = string.Empty;
            SignPassword = string.Empty;
            RaisePropertyChanged("PfxFilePath");
            RaisePropertyChanged("SelSignAlignment");
            RaisePropertyChanged("SignPassword");
            RaisePropertyChanged("SignPasswordExtra");
        }
        /// <summary>
        /// Clears the security password and both bound fields, then raises notifications so the
        /// boxes show empty.
        /// </summary>
        private void SetPasswordDefualtValues()
        {
            RaisePropertyChanged("Password");
            RaisePropertyChanged("ConfirmPassword");
            ObjSettings.SecurityPassword = string.Empty;
            Password = string.Empty;
            ConfirmPassword = string.Empty;
            RaisePropertyChanged("Password");
            RaisePropertyChanged("PasswordExtra");
            RaisePropertyChanged("ConfirmPassword");
            RaisePropertyChanged("confirmPasswordExtra");
        }
        /// <summary>
        /// The view passes the PasswordBox itself because the box's Password is read here directly.
        /// The working copy and the bound field are kept equal.
        /// </summary>
        private void SignPasswordChanged(PasswordBox obj)
        {
            ObjSettings.SignaturePassword = obj.Password;
            SignPassword = obj.Password;
            RaisePropertyChanged("SignPasswordExtra");
        }
        /// <summary>
        /// Updates only the bound confirmation field; ObjSettings has no confirmation value.
        /// </summary>
        private void ConfirmPasswordChanged(PasswordBox obj)
        {
            ConfirmPassword = obj.Password;
            RaisePropertyChanged("confirmPasswordExtra");
        }
        /// <summary>
        /// Keeps ObjSettings.SecurityPassword and Password equal, which OnOK relies on when it
        /// validates one and stores the other.
        /// </summary>
        private void SecurityPasswordChanged(PasswordBox obj)
        {
            ObjSettings.SecurityPassword = obj.Password;
            Password = obj.Password;
            RaisePropertyChanged("PasswordExtra");
        }
        /// <summary>
        /// The three bottom positions offered for placing the signature.
        /// </summary>
        private Dictionary<string, string> getSignatureAlignment()
        {
            return new Dictionary<string, string> { { CommonUtilityData.BottomLeftAlignment, Properties.Resources.BottomLeft },
                        { CommonUtilityData.BottomCenterAlignment, Properties.Resources.BottomCenter },
                        { CommonUtilityData.BottomRightAlignment, Properties.Resources.BottomRight } };
        }
    }
}
