using System;
using System.Collections.ObjectModel;
using GalaSoft.MvvmLight;
using MelbeFen.Service;
using Model.UserManager.Dto_s;

namespace MelbeFen.UserManagement.ViewModel
{
    /// <summary>
    /// Change-password dialog. Compile shell: the members the user management dialog uses; the
    /// dialog comes with the views.
    /// </summary>
    public class ChangePasswordViewModel : ViewModelBase
    {
        private readonly DialogService dialogService;

        public ChangePasswordViewModel(DialogService dialogService, ObservableCollection<Users> users)
        {
            this.dialogService = dialogService;
            UserMgtUserDto = users;
        }

        public string UserName { get; set; }
        public Guid UserId { get; set; }

        /// <summary>
        /// The users, with the changed password once the dialog is confirmed.
        /// </summary>
        public ObservableCollection<Users> UserMgtUserDto { get; set; }
    }
}
