/*
 * Settings window whose bindings read from the ServiceSettingsViewModel passed in. It refuses
 * clipboard commands routed to HandleCanExecute and copies two plain text boxes into matching
 * password boxes.
 */
using MelbeFen.AutoMode.ViewModel;
using System.Windows;
using System.Windows.Input;


namespace MelbeFen.AutoMode.View
{
    /// <summary>
    /// Interaction logic for AutoModeServiceSettingsView.xaml
    /// </summary>
    public partial class AutoModeServiceSettingsView : Window
    {
        public AutoModeServiceSettingsView(ServiceSettingsViewModel viewModel)
        {
            InitializeComponent();
            DataContext = viewModel;
        }

        /// <summary>
        /// Only cut, copy and paste are refused, and they are marked handled so routing stops here;
        /// every other command is left to normal routing.
        /// </summary>
        private void HandleCanExecute(object sender, CanExecuteRoutedEventArgs e)
        {
            if(e.Command == ApplicationCommands.Cut || e.Command == ApplicationCommands.Copy || e.Command == ApplicationCommands.Paste)
            {
                e.CanExecute = false;
                e.Handled = true;
            }
        }

        /// <summary>
        /// Each text change overwrites the whole PasswordBox content, so the box holds exactly the
        /// text box's current text.
        /// </summary>
        private void PasswordTxt_OnTextChanged(object sender, System.Windows.Controls.TextChangedEventArgs e)
        {
            PasswordBx.Password = PasswordTxt.Text;
        }

        private void ConfirmPwdTxt_OnTextChanged(object sender, System.Windows.Controls.TextChangedEventArgs e)
        {
            ConfirmPwdBx.Password = ConfirmPwdTxt.Text;
        }
    }
}
