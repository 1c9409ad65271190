using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Text.RegularExpressions;
using MelbeFen.UserManagement.ViewModel;

namespace MelbeFen.UserManagement.View
{
    /// <summary>
    ///     Interaction logic for LoginWindow.xaml
    /// </summary>
    public partial class LoginWindow : Window
    {
        #region -------- Constructors--------
        /// <summary>
        /// This event is initiated when login window is instantiated 
        /// </summary>
        public LoginWindow(LoginWindowViewModel loginVm)
        {
            InitializeComponent();

            // Turning the input method off for the user name keeps typed text going through the
            // key and text-input filters below.
            InputMethod.SetIsInputMethodEnabled(txtUserName, false);
            this.DataContext = loginVm;

            // Removing first keeps the paste check attached only once; removing a handler that is
            // not attached has no effect.
            DataObject.RemovePastingHandler(txtUserName, DenyNonDecimalFromClipboad);
			DataObject.AddPastingHandler(txtUserName, DenyNonDecimalFromClipboad);
            txtUserName.Focus();
        }
        #endregion

        #region ------------Methods-----------
        /// <summary>
        /// This method binds the password text box attribute of password box
        /// </summary>
        private void PasswordTxt_OnTextChanged(object sender, TextChangedEventArgs e)
        {
            PasswordBx.Password = PasswordTxt.Text;
        }
		
		/// <summary>
        /// This method is to block cut copy paste command in password field
        /// </summary>
        private void HandleCanExecute(object sender, CanExecuteRoutedEventArgs e)
        {
            if (e.Command == ApplicationCommands.Cut ||
                e.Command == ApplicationCommands.Copy ||
                e.Command == ApplicationCommands.Paste)
            {
                e.CanExecute = false;
                e.Handled = true;
            }

        }

		/// <summary>
		/// This method checks whether input string contains only letters
		/// </summary>
		/// <param name="Input">String to check</param>
		/// <returns></returns>
		private static bool IsAllCharEnglish(string Input)
        {
            foreach (char inputChar in Input.ToCharArray())
            {
                // Upper- and lower-case letters, digits and whitespace pass; any other character
                // fails, and an empty string passes.
                if (!char.IsLower(inputChar) && !char.IsUpper(inputChar) && !char.IsDigit(inputChar)
                    && !char.IsWhiteSpace(inputChar))
                {

                    return false;
                }
            }
            return true;
        }

        /// <summary>
        /// This method checks the content of clipboard if it equals English and Denies it if its not.
        /// </summary>
        /// <param name="sender">Object who iniated the event</param>
        /// <param name="e">Instance of DataObjectPastingEventArgs</param>
        private static void DenyNonDecimalFromClipboad(object sender, DataObjectPastingEventArgs e)
		{
			string text = e.DataObject.GetData(DataFormats.UnicodeText) as string;
                       
            if (IsAllCharEnglish(text))
            {
                // Whitespace passes the check above, so this rejects it; "ab 12" is cancelled
                // while "ab12" pastes.
                if (text.Any(c => !char.IsLetterOrDigit(c)))
				{
                    e.CancelCommand();
                    e.Handled = true;
                    return;
                }
                if (text.Any(c => char.IsWhiteSpace(c)))
                {
                    e.CancelCommand();
                    e.Handled = true;
                    return;
                }
                e.Handled = false;
            }
            else
            {
                // Text with other characters is cancelled only while the input method is off;
                // otherwise the paste goes ahead.
                if (InputMethod.Current.ImeState == InputMethodState.Off)
                {
                    e.CancelCommand();
                    e.Handled = true;
                    return;
                }
                e.Handled = false;
            }
        }

        private void txtUserName_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            //Below key events is for preventing Oem5 (Backslash) and Space Key from being typed on.
            if (e.Key == Key.Space || e.Key == Key.Oem5)
            {
                // Marking the key handled stops space and backslash before they become text.
                e.Handled = true;
            }
        }
        private void txtUserName_PreviewTextInput(object sender, TextCompositionEventArgs e)
        {

            string regexPattern = @"[^a-zA-Z0-9\\s]";
            Regex regex = new Regex(regexPattern);
            // One character outside the allowed set blocks the whole input, so "a" is typed and
            // "-" is not.
            e.Handled = regex.IsMatch(e.Text);
        }
        #endregion

    }
}
