using System;
using System.Linq;
using System.Windows.Input;
using GalaSoft.MvvmLight;
using GalaSoft.MvvmLight.Command;
using MelbeFen.MainWindow.ViewModel;
using Model.Configuration;
using Utilities;
using Utiities;
using Application = System.Windows.Application;

namespace MelbeFen.UserManagement.ViewModel
{
    /// <summary>
    /// Login dialog. It is opened at start (App.OnStartup), from the tray Open item
    /// (App.ShowMainWindow) and from the tray Exit item (MainWindowViewModel.ExitApplication).
    /// </summary>
    public class LoginWindowViewModel : ViewModelBase
    {
        private readonly ICustomDialogService dialogService;
        private string userName;

        public LoginWindowViewModel(ICustomDialogService dialogService)
        {
            this.dialogService = dialogService;
            OkButtonCommand = new RelayCommand(OnOK);
            CancelButtonCommand = new RelayCommand(OnCancel);
            // The parameter is the PasswordBox, whose password cannot be bound.
            PasswordChangeCommnad = new RelayCommand<object>(box => Password = ((System.Windows.Controls.PasswordBox)box).Password);
        }

        public string UserName
        {
            get { return userName; }
            set
            {
                userName = value;
                RaisePropertyChanged(nameof(UserName));
            }
        }

        public string Password { get; set; }

        public ICommand OkButtonCommand { get; }

        public ICommand CancelButtonCommand { get; }

        public ICommand PasswordChangeCommnad { get; }

        /// <summary>
        /// Checks the user and password against the user management data. A good login sets the
        /// logged-in name and role, then opens the main window (start and tray Open) or exits
        /// (tray Exit); a wrong one shows a message and keeps the dialog open.
        /// </summary>
        private void OnOK()
        {
            try
            {
                Users user = ToolUserSettingData.UserMgt.Users.FirstOrDefault(x => x.UserName == UserName);
                if (user == null || string.IsNullOrEmpty(Password) || CommonUtilityFunctions.GetDecryptedPassword(user.Password) != Password)
                {
                    dialogService.ShowMessageBox(Properties.Resources.LoginFailed_ErrMsg, MessageTypes.Error);
                    return;
                }

                ToolUserSettingData.LoggedInUsername = user.UserName;
                // The group is stored as its display text in either language.
                ToolUserSettingData.LoggedInuserrole = user.UserGroup == "Admin" || user.UserGroup == "管理者" ? UserGroup.Admin : UserGroup.User;

                if (MainWindowViewModel.IsCallFromExitContextMenu)
                {
                    // The login stands for the exit confirmation of the tray Exit item.
                    MainWindowViewModel.IsCallFromExitContextMenu = false;
                    dialogService.CloseDialog();
                    MainWindowViewModel._isExit = true;
                    MainWindowViewModel.SetAutoModeFalseandNotifyIcon();
                    MainWindowViewModel.SaveConfigFile();
                    return;
                }

                // At start this builds the main window and the tray; from the tray it shows the
                // hidden window. The window exists before the dialog closes, so closing the
                // dialog does not end the application.
                ((App)Application.Current).ShowMainWindow(false);
                dialogService.CloseDialog();
            }
            catch (Exception ex)
            {
                Logger.Logger.Log(ex);
            }
        }

        /// <summary>
        /// Cancel at start ends the tool, which has no main window yet; from the tray it only
        /// closes the dialog.
        /// </summary>
        private void OnCancel()
        {
            MainWindowViewModel.IsCallFromExitContextMenu = false;
            dialogService.CloseDialog();
            if (!(Application.Current.MainWindow is MainWindow.View.MvvmView1))
            {
                Application.Current.Shutdown();
            }
        }
    }
}
