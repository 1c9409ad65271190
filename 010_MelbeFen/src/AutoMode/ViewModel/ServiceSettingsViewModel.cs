using GalaSoft.MvvmLight;
using GalaSoft.MvvmLight.Command;
using MelbeFen.AutoMode.View;
using Model.Configuration;
using System.DirectoryServices.AccountManagement;
using System.Linq;
using System.Security.Principal;
using System.IO;
using System;
using System.ServiceProcess;
using System.Management;
using System.Windows.Controls;
using System.Windows;
using System.Windows.Input;
using MelbeFen.Properties;
using Utiities;
using Utilities;
using Logger;

namespace MelbeFen.AutoMode.ViewModel
{
    /// <summary>
    /// This view model is responsible in handling the tool service settings data
    /// </summary>
    public class ServiceSettingsViewModel : ViewModelBase
    {
        #region Private Members
        private ICustomDialogService dialogService;
        /// <summary>
        /// Relay cammand for OK button
        /// </summary>
        private RelayCommand _okCommand;
        /// <summary>
        /// Relay cammand for Different user command
        /// </summary>
        private RelayCommand _diffUserCommand;
        /// <summary>
        /// Relay cammand for Change user command
        /// </summary>
        private RelayCommand _changeUserCommand;
        /// <summary>
        /// Command to keep track of password changing
        /// </summary>
        private ICommand _pChange;
        /// <summary>
        /// Command to keep track of confirm password changing
        /// </summary>
        private ICommand _cpChange;
        /// <summary>
        /// Variable to keep the reference of network drive settings model
        /// </summary>
        private NetworkDriveSettings objNetworkSettings;
        /// <summary>
        /// Command to keep track of verify password changing
        /// </summary>
        private ICommand _vpChange;
        /// <summary>
        /// Variable to keep the user name of the previous service account user.
        /// </summary>
        private string previousUserName;
        #endregion Private Members

        #region Properties
        public Visibility VerifyPasswordTxtVisibility { get; set; } = Visibility.Hidden;
        public Visibility ConfirmTxtVisibility { get; set; } = Visibility.Hidden;
        public Visibility PasswordTxtVisibility { get; set; } = Visibility.Hidden;
        public string VerifyPassword { get; set; }

        /// <summary>
        /// Property to access the static Text for user properties describing the permissions of user.
        /// </summary>
        public string StaticTextServiceConfirmSettings
        {
            get
            {
                return string.Format(Resources.StaticTextServiceConfirmSettings, ToolAutoModeSettingData.Instance.AutoModeConfigData.NetworkDriveSettings.NetworkDriveUserName,
                    ToolAutoModeSettingData.Instance.AutoModeConfigData.NetworkDriveSettings.NetworkDriveUserName);
            }
        }
        #region Command Properties
        /// <summary>
        /// This property is responsible in handling the Ok button click event using RelayCommand
        /// </summary>
        public RelayCommand OkButtonCommand
        {
            get
            {
                // A new RelayCommand is created on every get. The field only holds the most recent
                // one.
                _okCommand = new RelayCommand(OnOK);
                return _okCommand;
            }
        }

        /// <summary>
        /// This property is responsible to close the dialog when cancel button is clicked
        /// </summary>
        public RelayCommand CancelCommand
        {
            get
            {
                // This reuses the _okCommand field; because both getters rebuild it each time, OK
                // and Cancel each still get their own handler.
                _okCommand = new RelayCommand(onCancel);
                return _okCommand;
            }
        }
        /// <summary>
        /// Property to access the Command value of Change user Command
        /// </summary>
        public RelayCommand ChangeUserCommand
        {
            get
            {
                _changeUserCommand = new RelayCommand(changeServiceUser);
                return _changeUserCommand;
            }
        }
        /// <summary>
        /// Property to access the Command value of Different user Command
        /// </summary>
        public RelayCommand DiffUserCommand
        {
            get
            {
                _diffUserCommand = new RelayCommand(useDifferentUserAccount);
                return _diffUserCommand;
            }
        }
        /// <summary>
        /// Property to access the value for username
        /// </summary>
        public string UserName { get; set; }
        /// <summary>
        /// Property to access the value for password
        /// </summary>
        public string Password { get; set; }
        /// <summary>
        /// Property to access the value for confirm password.
        /// </summary>
        public string ConfirmPassword { get; set; }
        /// <summary>
        /// Property to access command to keep track of verify password changing 
        /// </summary>
        public ICommand VerifyPasswordChangedCommand
        {
            get
            {
                _vpChange = new RelayCommand<PasswordBox>(VerifyPasswordChanged);
                return _vpChange;
            }
        }
        /// <summary>
        /// Property to access command to keep track of password changing
        /// </summary>
        public ICommand PasswordChangeCommnad
        {
            get
            {
                _pChange = new RelayCommand<PasswordBox>(PasswordChanged);
                return _pChange;
            }
        }
        /// <summary>
        /// Property to access command to keep track of confirm password changing
        /// </summary>
        public ICommand ConfirmPasswordChangeCommnad
        {
            get
            {
                _cpChange = new RelayCommand<PasswordBox>(ConfirmPasswordChanged);
                return _cpChange;
            }
        }
        #endregion Command Properties
        #region UI Proeprties
        public Visibility VerifyPasswordBxVisibility { get; set; }
        public Visibility ConfirmPasswordBxVisibility { get; set; }
        public Visibility PasswordBxVisibility { get; set; }
        public ICommand ShowPasswordCommand { get; set; }
        public ICommand ShowPasswordBxCommand { get; set; }
        public ICommand ShowConfirmPasswordCommand { get; set; }
        public ICommand ShowConfirmPasswordBxCommand { get; set; }
        public ICommand ShowVerifyPasswordCommand { get; set; }
        public ICommand ShowVerifyPasswordBxCommand { get; set; }
        private void ShowVerifyPassword()
        {
            if (VerifyPasswordTxtVisibility == Visibility.Visible)
            {
                VerifyPasswordTxtVisibility = Visibility.Hidden;
                VerifyPasswordBxVisibility = Visibility.Visible;
            }
            else
            {
                // The bound text is refreshed before the plain-text box is shown, so it shows the
                // current password.
                RaisePropertyChanged("VerifyPassword");
                VerifyPasswordTxtVisibility = Visibility.Visible;
                VerifyPasswordBxVisibility = Visibility.Hidden;
            }
            RaisePropertyChanged("VerifyPasswordTxtVisibility");
            RaisePropertyChanged("VerifyPasswordBxVisibility");
        }

        /// <summary>
        /// Shows verify password box after key down event
        /// </summary>
        private void ShowVerifyPasswordBx()
        {
            VerifyPasswordTxtVisibility = Visibility.Hidden;
            VerifyPasswordBxVisibility = Visibility.Visible;
            RaisePropertyChanged("VerifyPasswordTxtVisibility");
            RaisePropertyChanged("VerifyPasswordBxVisibility");
        }

        /// <summary>
        /// Shows confirm password on eye button click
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
                // This name does not match the ConfirmPassword property's casing, so no binding to
                // ConfirmPassword is updated by it.
                RaisePropertyChanged("confirmPassword");
                ConfirmTxtVisibility = Visibility.Visible;
                ConfirmPasswordBxVisibility = Visibility.Hidden;
            }
            RaisePropertyChanged("ConfirmTxtVisibility");
            RaisePropertyChanged("ConfirmPasswordBxVisibility");
        }

        /// <summary>
        /// Shows confirm password after key down event
        /// </summary>
        private void ShowConfirmPasswordBx()
        {
            ConfirmTxtVisibility = Visibility.Hidden;
            ConfirmPasswordBxVisibility = Visibility.Visible;
            RaisePropertyChanged("ConfirmTxtVisibility");
            RaisePropertyChanged("ConfirmPasswordBxVisibility");
        }

        /// <summary>
        /// Shows password after eye button click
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

        /// <summary>
        /// Shows password after key down event
        /// </summary>
        private void ShowPasswordBx()
        {
            PasswordTxtVisibility = Visibility.Hidden;
            PasswordBxVisibility = Visibility.Visible;
            RaisePropertyChanged("PasswordTxtVisibility");
            RaisePropertyChanged("PasswordBxVisibility");
        }
        #endregion
        #endregion Properties
        /// <summary>
        /// Constructor for System Settings view model
        /// </summary>
        /// <param name="dialogService"></param>
        public ServiceSettingsViewModel(ICustomDialogService dialogService)
        {
            this.dialogService = dialogService;
            ShowPasswordCommand = new RelayCommand(ShowPassword);
            ShowConfirmPasswordCommand = new RelayCommand(ShowConfirmPassword);
            ShowVerifyPasswordCommand = new RelayCommand(ShowVerifyPassword);

            ShowPasswordBxCommand = new RelayCommand(ShowPasswordBx);
            ShowConfirmPasswordBxCommand = new RelayCommand(ShowConfirmPasswordBx);
            ShowVerifyPasswordBxCommand = new RelayCommand(ShowVerifyPasswordBx);

            objNetworkSettings = ToolAutoModeSettingData.Instance.AutoModeConfigData.NetworkDriveSettings;
            // The account in use when the dialog opened; changeServiceUser reads it again before
            // changing the account.
            previousUserName = ToolAutoModeSettingData.Instance.AutoModeConfigData.NetworkDriveSettings.NetworkDriveUserName;
        }

        /// <summary>
        /// This property is to check the cancel button is pressed or not.
        /// </summary>
        public bool CancelPressed { get; private set; }

        /// <summary>
        /// Keeps the verify password in sync with the password box
        /// </summary>
        /// <param name="obj"></param>
        private void VerifyPasswordChanged(PasswordBox obj)
        {
            VerifyPassword = obj.Password;
            // The Password property is set directly because a PasswordBox value cannot be
            // data-bound.
            RaisePropertyChanged("VerifyPasswordExtra");
        }

        /// <summary>
        /// Keeps the confirm password in sync with the password box
        /// </summary>
        /// <param name="obj"></param>
        private void ConfirmPasswordChanged(PasswordBox obj)
        {
            ConfirmPassword = obj.Password;
            RaisePropertyChanged("confirmPasswordExtra");
        }

        /// <summary>
        /// Keeps the password in sync with the password box
        /// </summary>
        /// <param name="obj"></param>
        private void PasswordChanged(PasswordBox obj)
        {
            Password = obj.Password;
            RaisePropertyChanged("PasswordExtra");
        }

        /// <summary>
        /// Function to change the user account the service runs under
        /// </summary>
        private void changeServiceUser()
        {
            //check if user name is empty
            if (string.IsNullOrEmpty(UserName))
            {
                dialogService.ShowMessageBox(Resources.NetworkDriveNamePwdError, MessageTypes.WARNING);
                return;
            }

            //check if user name does not contain a domain
            if (!string.IsNullOrEmpty(UserName) && !UserName.Contains("\\"))
            {
                dialogService.ShowMessageBox(Resources.NetworkDriveCredentialsError, MessageTypes.WARNING);
                return;
            }

            //check if password is empty
            if (string.IsNullOrEmpty(Password))
            {
                dialogService.ShowMessageBox(Resources.NetworkDriveNamePwdError, MessageTypes.WARNING);
                return;
            }

            //compare password and confirm password
            if (!Password.Equals(ConfirmPassword))
            {
                dialogService.ShowMessageBox(Resources.NetworkDrivePwdError, MessageTypes.WARNING);
                return;
            }

            //check if credentials are correct.
            if (isCredentialsCorrect())
            {
                IntPtr token = IntPtr.Zero;
                // LogonUser gets the part after the backslash as user and the part before it as
                // domain; for "CORP\svc" that is user "svc", domain "CORP". The earlier check
                // guarantees a backslash is present, so both Substring calls stay in range. The
                // arguments 2 and 0 are passed straight to the native logon call.
                if (LocalSecurityAuthorityController.LogonUser(UserName.Substring(UserName.IndexOf("\\") + 1), UserName.Substring(0, UserName.IndexOf("\\")), Password, 2, 0, ref token))
                {
                    // checkIfUserCanAccessNetworkDrive always closes the token in its finally
                    // block, so the token must not be used or closed again after this call.
                    if (checkIfUserCanAccessNetworkDrive(token))
                    {
                        try
                        {
                            String systemService = String.Format("Win32_Service.Name='{0}'", "GTAutoModeService");
                            // The current account is read again here so that the finally block
                            // knows which account to take the logon right from, even if the change
                            // fails partway.
                            previousUserName = ToolAutoModeSettingData.Instance.AutoModeConfigData.NetworkDriveSettings.NetworkDriveUserName;
                            //Assigning Log On As Service Right to user
                            LSAWrapper.SetRight(UserName, "SeServiceLogonRight");

                            using (ManagementObject service = new ManagementObject(new ManagementPath(systemService)))
                            {
                                // Win32_Service.Change takes ten positional arguments; only index
                                // 6 (start name) and index 7 (start password) are set, and the
                                // null entries leave the other service settings as they are.
                                object[] args = new object[10];
                                args[6] = UserName;
                                args[7] = Password;
                                // A nonzero return code means WMI rejected the change. A warning
                                // is shown and the method stops without restarting the service
                                // or saving the new account.
                                if (Convert.ToInt16(service.InvokeMethod("Change", args)) != 0)
                                {
                                    dialogService.ShowMessageBox(Resources.NetworkDriveCredentialsError, MessageTypes.WARNING);
                                    return;
                                }

                                service.Dispose();
                            }

                            // FirstOrDefault returns null when no service has this name, and
                            // sc.Refresh then throws; the catch block below reports that as a
                            // credentials error.
                            using (ServiceController sc = ServiceController.GetServices().FirstOrDefault(s => s.ServiceName == "GTAutoModeService"))
                            {
                                sc.Refresh();
                                // The service is stopped and then started so it runs again under
                                // the new logon account. WaitForStatus has no timeout, so this
                                // line blocks until the service reports Stopped.
                                if (sc.Status != ServiceControllerStatus.Stopped)
                                {
                                    sc.Stop();
                                    sc.WaitForStatus(ServiceControllerStatus.Stopped);
                                }

                                sc.Refresh();
                                sc.Start();
                                sc.Close();
                                sc.Dispose();
                            }

                            // The account is saved only after the service has been restarted. The
                            // password is stored encrypted.
                            ToolAutoModeSettingData.Instance.AutoModeConfigData.NetworkDriveSettings.NetworkDriveUserName = UserName;
                            ToolAutoModeSettingData.Instance.AutoModeConfigData.NetworkDriveSettings.NetworkDriveUserPassword = CommonUtilityFunctions.GetEncryptedPassword(Password);

                            dialogService.CloseDialog();
                            // This sets CancelPressed to false so that callers can tell the dialog
                            // was closed by a successful change rather than by Cancel.
                            CancelPressed = false;
                        }
                        catch (Exception ex)
                        {
                            dialogService.ShowMessageBox(Resources.NetworkDriveCredentialsError, MessageTypes.WARNING);
                            Logger.Logger.Log(ex);
                        }
                        finally
                        {
                            //Removing log On As Service Right from previous user if it is not the same as current.
                            try
                            {
                                // The right is taken from the old account only if it differs from
                                // the new one. LocalSystem is skipped because it is not an account
                                // that holds this right. This step only acts once the new account
                                // has been saved.
                                if (previousUserName != UserName && previousUserName != "LocalSystem" && ToolAutoModeSettingData.Instance.AutoModeConfigData.NetworkDriveSettings.NetworkDriveUserName == UserName)
                                {
                                    LSAWrapper.RemoveRight(previousUserName, "SeServiceLogonRight");
                                }
                            }
                            catch (Exception ex)
                            {
                                Logger.Logger.Log(ex);
                            }

                        }
                    }
                    else
                    {
                        dialogService.ShowMessageBox(Resources.NetworkDriveAccessError, MessageTypes.WARNING);
                    }
                }
                else
                {
                    dialogService.ShowMessageBox(Resources.NetworkDriveCredentialsError, MessageTypes.WARNING);
                }
            }
        }

        /// <summary>
        /// Function to check if user credentials are correct or not.
        /// </summary>
        /// <returns></returns>
        private bool isCredentialsCorrect()
        {
            try
            {
                bool isPortableServiceUser = false;
                using (PrincipalContext pc = new PrincipalContext(ContextType.Domain))
                {
                    // Only the part after the backslash is checked, against the domain of the
                    // current machine; the domain typed before the backslash is not used here.
                    isPortableServiceUser = pc.ValidateCredentials(UserName.Substring(UserName.IndexOf("\\") + 1), Password);
                }

                if (!isPortableServiceUser)
                {
                    dialogService.ShowMessageBox(Resources.NetworkDriveCredentialsError, MessageTypes.WARNING);
                    return false;
                }

                return isPortableServiceUser;
            }
            catch (Exception ex)
            {
                Logger.Logger.Log(ex);

                // This HResult is matched to show the "disconnected" message. Every other failure
                // is reported as bad credentials.
                if (ex.HResult == -2146233087)
                {
                    dialogService.ShowMessageBox(Resources.NetworkDriveDisconnectError, MessageTypes.WARNING);
                }
                else
                {
                    dialogService.ShowMessageBox(Resources.NetworkDriveCredentialsError, MessageTypes.WARNING);
                }

                return false;
            }

        }

        /// <summary>
        /// Function to check if user can access that network drive or not. 
        /// </summary>
        /// <returns></returns>
        private bool checkIfUserCanAccessNetworkDrive(IntPtr token)
        {
            try
            {
                // The folder checks run under the candidate account's identity, so they test that
                // account's rights and not the administrator's.
                using (WindowsImpersonationContext impersonatedUser = new WindowsIdentity(token).Impersonate())
                {
                    // A missing input folder counts as no access. The input folder must exist and
                    // be readable.
                    if (Directory.Exists(ToolSettingsData.Instance.ConfigData.AppSettings.FolderDialogData.InputFolderPath))
                    {
                        if (!CommonUtilityFunctions.HasReadAccessToFolder(ToolSettingsData.Instance.ConfigData.AppSettings.FolderDialogData.InputFolderPath))
                        {
                            impersonatedUser.Undo();
                            return false;
                        }
                    }
                    else
                    {
                        impersonatedUser.Undo();
                        return false;
                    }


                    // The output folder must exist and be writable. When the output path is
                    // linked, this checks the input folder for write access.
                    if (Directory.Exists(getOutputPath()))
                    {
                        //Output folder should have write permission
                        if (!CommonUtilityFunctions.HasWriteAccessToFolder(getOutputPath()))
                        {
                            impersonatedUser.Undo();
                            return false;
                        }
                    }
                    else
                    {
                        impersonatedUser.Undo();
                        return false;
                    }

                    impersonatedUser.Undo();
                    return true;
                }
            }
            catch
            {
                return false;
            }
            finally
            {
                // The token is closed here on every path, including the catch path.
                LocalSecurityAuthorityController.CloseHandle(token);
            }
        }

        /// <summary>
        /// Function to get the output path
        /// </summary>
        /// <returns></returns>
        private string getOutputPath()
        {
            // A linked output means results are written into the input folder.
            if (ToolSettingsData.Instance.ConfigData.AppSettings.FolderDialogData.OutputFolderPath.PathType == OutputPathType.Linked)
            {
                return ToolSettingsData.Instance.ConfigData.AppSettings.FolderDialogData.InputFolderPath;
            }
            else
            {
                return ToolSettingsData.Instance.ConfigData.AppSettings.FolderDialogData.OutputFolderPath.Path;
            }
        }

        /// <summary>
        /// Function which gets called when you press ok button.
        /// </summary>
        private void OnOK()
        {
            try
            {
                bool isPortableServiceUser = false;
                using (PrincipalContext pc = new PrincipalContext(ContextType.Domain))
                {
                    // This checks that the saved service account still has the password typed into
                    // the verify box. The saved name must contain a backslash, or the Substring
                    // calls on the next lines fail.
                    isPortableServiceUser = pc.ValidateCredentials(ToolAutoModeSettingData.Instance.AutoModeConfigData.NetworkDriveSettings.NetworkDriveUserName.Substring(ToolAutoModeSettingData.Instance.AutoModeConfigData.NetworkDriveSettings.NetworkDriveUserName.IndexOf("\\") + 1), VerifyPassword);
                }

                if (!isPortableServiceUser)
                {
                    dialogService.ShowMessageBox(Resources.ServiceUserPasswordWrong, MessageTypes.WARNING);
                    return;
                }

                IntPtr token = IntPtr.Zero;
                if (LocalSecurityAuthorityController.LogonUser(ToolAutoModeSettingData.Instance.AutoModeConfigData.NetworkDriveSettings.NetworkDriveUserName.Substring(ToolAutoModeSettingData.Instance.AutoModeConfigData.NetworkDriveSettings.NetworkDriveUserName.IndexOf("\\") + 1), ToolAutoModeSettingData.Instance.AutoModeConfigData.NetworkDriveSettings.NetworkDriveUserName.Substring(0, ToolAutoModeSettingData.Instance.AutoModeConfigData.NetworkDriveSettings.NetworkDriveUserName.IndexOf("\\")), VerifyPassword, 2, 0, ref token))
                {
                    if (checkIfUserCanAccessNetworkDrive(token))
                    {
                        dialogService.CloseDialog();
                        CancelPressed = false;
                    }
                    else
                    {
                        // Only administrators see the access error message. Everyone then goes on
                        // to useDifferentUserAccount, which either reopens the dialog for an
                        // administrator or closes it with an info message.
                        var identity = WindowsIdentity.GetCurrent();
                        var principal = new WindowsPrincipal(identity);
                        if (principal.IsInRole(WindowsBuiltInRole.Administrator))
                        {
                            dialogService.ShowMessageBox(Resources.NetworkDriveAccessError, MessageTypes.WARNING);
                        }

                        useDifferentUserAccount();
                    }
                }
                else
                {
                    dialogService.ShowMessageBox(Resources.ServiceUserPasswordWrong, MessageTypes.WARNING);
                }
            }
            catch (Exception ex)
            {
                Logger.Logger.Log(ex);

                if (ex.HResult == -2146233087)
                {
                    dialogService.ShowMessageBox(Resources.NetworkDriveDisconnectError, MessageTypes.WARNING);
                }
                else
                {
                    dialogService.ShowMessageBox(Resources.ServiceUserPasswordWrong, MessageTypes.WARNING);
                }
            }

        }

        /// <summary>
        /// Function which gets called when you press Different user account.
        /// </summary>
        private void useDifferentUserAccount()
        {
            var identity = WindowsIdentity.GetCurrent();
            var principal = new WindowsPrincipal(identity);

            if (principal.IsInRole(WindowsBuiltInRole.Administrator))
            {
                dialogService.CloseDialog();
                // The current dialog is closed first, and then the service settings view opens
                // with this same view model, so the entered state carries over.
                dialogService.ShowDialog(typeof(AutoModeServiceSettingsView), new object[] { this });
            }
            else
            {
                dialogService.ShowMessageBox(Resources.ServiceUserChangeAdmin, MessageTypes.INFORMATION);
                dialogService.CloseDialog();
            }
        }

        /// <summary>
        /// Function which gets called when you press cancel button.
        /// </summary>
        private void onCancel()
        {
            // Only sets the flag; the dialog itself is closed elsewhere.
            CancelPressed = true;
        }
    }
}
