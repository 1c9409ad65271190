using System.Windows;
using MelbeFen.LanguageSetting.ViewModel;

namespace MelbeFen.LanguageSetting.View
{
    /// <summary>
    /// Language dialog. Compile shell: the view comes with the views.
    /// </summary>
    public class LanguageSettingView : Window
    {
        public LanguageSettingView(LanguageSettingViewModel viewModel)
        {
            DataContext = viewModel;
        }
    }
}
