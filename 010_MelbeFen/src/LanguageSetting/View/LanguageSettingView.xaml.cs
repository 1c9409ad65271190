/*
 * A WPF window for the language settings whose bindings read the view model handed to the
 * constructor.
 */
using System.Windows;
using MelbeFen.LanguageSetting.ViewModel;

namespace MelbeFen.LanguageSetting.View
{
    /// <summary>
    /// Interaction logic for LanguageSettingView.xaml
    /// </summary>
    public partial class LanguageSettingView : Window
    {
        public LanguageSettingView(LanguageSettingViewModel viewModel)
        {
            InitializeComponent();
            DataContext = viewModel;
        }
    }
}
