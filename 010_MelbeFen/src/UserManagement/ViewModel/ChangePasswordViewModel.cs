using System;
using System.Collections.ObjectModel;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Input;
using GalaSoft.MvvmLight;
using GalaSoft.MvvmLight.Command;
using Model.UserManager.Dto_s;
using Utilities;
using Utiities;

namespace MelbeFen.UserManagement.ViewModel
{
    /// <summary>
    /// Change-password dialog of the user management dialog: the old password of the user, the
    /// new one and its verification.
    /// </summary>
    public class ChangePasswordViewModel : ViewModelBase
    {
        private readonly ICustomDialogService dialogService;

        public ChangePasswordViewModel(ICustomDialogService dialogService, ObservableCollection<Users> users)
        {
            this.dialogService = dialogService;
            UserMgtUserDto = users;
            OkButtonCommand = new RelayCommand(OnOK);
            // The parameter of each is its PasswordBox, whose password cannot be bound.
            OldPasswordChangeCommnad = new RelayCommand<object>(box => OldPassword = ((System.Windows.Controls.PasswordBox)box).Password);
            NewPasswordChangeCommnad = new RelayCommand<object>(box => NewPassword = ((System.Windows.Controls.PasswordBox)box).Password);
            VerifyPasswordChangeCommnad = new RelayCommand<object>(box => VerifyPassword = ((System.Windows.Controls.PasswordBox)box).Password);
        }

        public string UserName { get; set; }
        public Guid UserId { get; set; }

        /// <summary>
        /// The users, with the changed password once the dialog is confirmed.
        /// </summary>
        public ObservableCollection<Users> UserMgtUserDto { get; set; }

        public string OldPassword { get; set; }
        public string NewPassword { get; set; }
        public string VerifyPassword { get; set; }

        public ICommand OkButtonCommand { get; }
        public ICommand OldPasswordChangeCommnad { get; }
        public ICommand NewPasswordChangeCommnad { get; }
        public ICommand VerifyPasswordChangeCommnad { get; }

        /// <summary>
        /// The old password must be the user's, the new one must follow the password rule and
        /// match its verification; then the user's entry gets the new encrypted password, which
        /// the user management dialog saves with its OK.
        /// </summary>
        private void OnOK()
        {
            try
            {
                Users user = UserMgtUserDto.FirstOrDefault(x => x.UserId == UserId);
                if (user == null || CommonUtilityFunctions.GetDecryptedPassword(user.Password) != (OldPassword ?? string.Empty))
                {
                    dialogService.ShowMessageBox(Properties.Resources.OldPasswordWrong_ErrMsg, MessageTypes.Information);
                    return;
                }
                if (string.IsNullOrEmpty(NewPassword))
                {
                    dialogService.ShowMessageBox(Properties.Resources.PasswordEmptyMessage, MessageTypes.Information);
                    return;
                }
                if (NewPassword.Length < 8 || NewPassword.Length > 16 || !Regex.IsMatch(NewPassword, CommonUtilityData.PasswordPattern))
                {
                    dialogService.ShowMessageBox(Properties.Resources.PasswordValidation_ErrMsg, MessageTypes.Information);
                    return;
                }
                if (NewPassword != VerifyPassword)
                {
                    dialogService.ShowMessageBox(Properties.Resources.PasswordMismatch_ErrMsg, MessageTypes.Information);
                    return;
                }

                user.Password = CommonUtilityFunctions.GetEncryptedPassword(NewPassword);
                dialogService.CloseDialog();
            }
            catch (Exception ex)
            {
                Logger.Logger.Log(ex);
            }
        }
    }
}
