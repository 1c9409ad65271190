/*
 * Code-behind for a confirmation window bound to a ServiceSettingsViewModel. It blocks cut, copy
 * and paste, and mirrors text typed in one box into a PasswordBox.
 */
using MelbeFen.AutoMode.ViewModel;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

namespace MelbeFen.AutoMode.View
{
    /// <summary>
    /// Interaction logic for ServiceSettingsConfirmView.xaml
    /// </summary>
    public partial class ServiceSettingsConfirmView : Window
    {
        public ServiceSettingsConfirmView(ServiceSettingsViewModel serviceSettingsConfirmViewModel)
        {
            InitializeComponent();
            // Bindings in the window resolve against the view model passed in.
            DataContext = serviceSettingsConfirmViewModel;
        }

        private void HandleCanExecute(object sender, CanExecuteRoutedEventArgs e)
        {
            // Disable cut, copy and paste in the password fields.
            if (e.Command == ApplicationCommands.Cut || e.Command == ApplicationCommands.Copy || e.Command == ApplicationCommands.Paste)
            {
                e.CanExecute = false;
                // Marking the event handled stops it routing further, so no other handler can
                // re-enable the command.
                e.Handled = true;
            }
        }

        private void VerifyPasswordTxt_TextChanged(object sender, TextChangedEventArgs e)
        {
            // The copy goes one way only: each text change overwrites VerifyPasswordBx.Password,
            // replacing anything entered there directly.
            VerifyPasswordBx.Password = VerifyPasswordTxt.Text;
        }
    }
}
