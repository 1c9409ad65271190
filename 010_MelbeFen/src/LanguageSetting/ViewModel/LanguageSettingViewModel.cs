using GalaSoft.MvvmLight;

namespace MelbeFen.LanguageSetting.ViewModel
{
    /// <summary>
    /// Language dialog. Compile shell: the constructor the toolbar calls; the dialog comes with
    /// the views.
    /// </summary>
    public class LanguageSettingViewModel : ViewModelBase
    {
        private readonly ICustomDialogService dialogService;

        public LanguageSettingViewModel(ICustomDialogService dialogService)
        {
            this.dialogService = dialogService;
        }
    }
}
