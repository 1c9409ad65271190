using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using MelbeFen.UserManagement.ViewModel;

namespace MelbeFen.UserManagement.View
{
    /// <summary>
    /// Interaction logic for ChangePasswordView.xaml
    /// </summary>
    public partial class ChangePasswordView : Window
    {
        #region -------- Constructors--------
        /// <summary>
        /// The view model is the window's data context, so bindings resolve against it.
        /// </summary>
        public ChangePasswordView(ChangePasswordViewModel changepasswordViewModel)
        {
            InitializeComponent();
            DataContext = changepasswordViewModel;
        }

        #endregion
        #region -------- Methods--------
        /// <summary>
        /// This event is fired when the text in the confirm password text box changes. It copies the text into the
        /// verify password password box
        /// </summary>
        private void ConfirmPwdTxt_OnTextChanged(object sender, TextChangedEventArgs e)
        {
            // Each change overwrites the whole password box, so it always mirrors this text box,
            // including when it is emptied.
            VerifyPasswordBx.Password = ConfirmPwdTxt.Text;
        }

        /// <summary>
        /// This event is fired when the text in the password text box changes. It copies the text into the
        /// new password password box
        /// </summary>
        private void PasswordTxt_OnTextChanged(object sender, TextChangedEventArgs e)
        {
            NewPasswordBx.Password = PasswordTxt.Text;
        }
        /// <summary>
        /// This method is to block cut copy paste command in password field
        /// </summary>
        private void HandleCanExecute(object sender, CanExecuteRoutedEventArgs e)
        {
            // Only cut, copy and paste are refused; other commands are left unhandled and keep
            // their normal state.
            if (e.Command == ApplicationCommands.Cut ||
                e.Command == ApplicationCommands.Copy ||
                e.Command == ApplicationCommands.Paste)
            {
                e.CanExecute = false;
                e.Handled = true;
            }

        }
      
        private void txtOldPassword_OnTextChanged(object sender, TextChangedEventArgs e)
        {
            // Same mirroring as the new and verify password fields.
            PwdBxOldPassword.Password = txtOldPassword.Text;
        }

        #endregion

        private void btnOK_Click(object sender, RoutedEventArgs e)
        {

        }
    }
}
