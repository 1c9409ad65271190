/*
 * Window that edits PDF security settings through the supplied view model and seeds its password
 * boxes from it on open. Visible text boxes copy their text into matching password boxes, cut,
 * copy and paste are blocked where the handler is wired, and Enter selects the highlighted combo
 * box item.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using MelbeFen.ToolbarView.ViewModel;

namespace MelbeFen.ToolbarView.View
{
    /// <summary>
    /// Interaction logic for PDFSecuritySettingsView.xaml
    /// </summary>
    public partial class PDFSecuritySettingsView : Window
    {
        public PDFSecuritySettingsView(PDFSecuritySettingsViewModel pdfSecuritySettingsViewModel)
        {
            InitializeComponent();
            this.DataContext = pdfSecuritySettingsViewModel;

            // The sign password is seeded only when Password is non-empty.
            if (!string.IsNullOrEmpty(pdfSecuritySettingsViewModel.Password))
            {
                // PasswordBox.Password is not a dependency property, so it cannot be bound and is
                // set directly.
                SignPasswordBx.Password = pdfSecuritySettingsViewModel.SignPassword;
                PasswordBx.Password = pdfSecuritySettingsViewModel.Password;
                ConfirmPwdBx.Password = pdfSecuritySettingsViewModel.ConfirmPassword;
            }
        }

        private void SignPasswordTxt_TextChanged(object sender, TextChangedEventArgs e)
        {
            // Runs on every edit, so the password box always holds the text box's text.
            SignPasswordBx.Password = SignPasswordTxt.Text;
        }

        private void HandleCanExecute(object sender, CanExecuteRoutedEventArgs e)
        {
            if (e.Command == ApplicationCommands.Cut || e.Command == ApplicationCommands.Copy
                || e.Command == ApplicationCommands.Paste)
            {
                e.CanExecute = false;
                // Marking the event handled stops routing, so no later handler re-enables these
                // commands.
                e.Handled = true;
            }
        }

        private void PasswordTxt_OnTextChanged(object sender, TextChangedEventArgs e)
        {
            PasswordBx.Password = PasswordTxt.Text;
        }

        private void ConfirmPwdTxt_OnTextChanged(object sender, TextChangedEventArgs e)
        {
            ConfirmPwdBx.Password = ConfirmPwdTxt.Text;
        }

        /// <summary>
        /// Fixing Enter key issue for combobox in .Net framework
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void SignAlignment_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            
            if (e.Key == Key.Return)
            {
                var combo = sender as ComboBox;
                // When the source is not a ComboBoxItem, item is null and the selection stays
                // unchanged.
                object item = (e.OriginalSource as ComboBoxItem)?.DataContext;
                if (item != null)
                   combo.SelectedItem = item;
            }
        }
    }
}
