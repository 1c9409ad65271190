using GalaSoft.MvvmLight;

namespace MelbeFen.UserManagement.ViewModel
{
    /// <summary>
    /// Login dialog. Compile shell: the constructor App and the main window call; the login
    /// comes with the views.
    /// </summary>
    public class LoginWindowViewModel : ViewModelBase
    {
        private readonly ICustomDialogService dialogService;

        public LoginWindowViewModel(ICustomDialogService dialogService)
        {
            this.dialogService = dialogService;
        }
    }
}
