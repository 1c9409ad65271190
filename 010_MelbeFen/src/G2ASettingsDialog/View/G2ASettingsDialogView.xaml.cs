using System;
using System.ComponentModel;
using System.Linq;
using System.Reflection;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;
using System.Windows.Input;
using System.Windows.Markup;
using GalaSoft.MvvmLight.Messaging;
using MelbeFen.G2ASettingsDialog.ViewModel;
using Utilities;
using Logger;
using System.Text.RegularExpressions;

namespace MelbeFen.G2ASettingsDialog.View
{
    public partial class G2ASettingsDialogView : Window
    {
        private readonly G2ASettingsDialogViewModel projectSettingViewModel;

        /// <summary>
        /// Constructor: Initialize Component with Passing an project setting object.
        /// </summary>
        /// <param name="g2ASettingsViewModel">Project setting view model.</param>
        public G2ASettingsDialogView(G2ASettingsDialogViewModel g2ASettingsViewModel)
        {
            InitializeComponent();
            if (g2ASettingsViewModel == null)
            {
                // Without a view model from the caller, a default one built with null arguments is
                // used, so the bindings always have a data context.
                projectSettingViewModel = new G2ASettingsDialogViewModel(null, null);
            }
            else
            {
                projectSettingViewModel = g2ASettingsViewModel;
            }
            Closing += G2ASettingsDialogView_Closing;
            DataContext = projectSettingViewModel;
            // Paste into the column box has two handlers: this one rejects anything that is not
            // digits, and the one added below rejects characters outside Latin-1.
            DataObject.AddPastingHandler(ColumnNumberTextBox, HandlePasteOpertionInColumnNumberTextBox);
            Messenger.Default.Register<string>(this, CommonUtilityData.G2ASettingsBrowseButtonFocus, SetFocusOnBrowseButton);
            Messenger.Default.Register<string>(this, CommonUtilityData.G2ASettingsProjectPathTextBoxFocus, SetFocusOnPathTextBox);
            // Turning off the input method editor blocks composed non-Latin text, which the digit
            // and Latin-1 checks on paste and typed input would not otherwise see.
            InputMethod.SetIsInputMethodEnabled(UserNameTextBox, false);
            InputMethod.SetIsInputMethodEnabled(ColumnNumberTextBox, false);
            DataObject.AddPastingHandler(UserNameTextBox, DenyUnicodeCharacters);
            DataObject.AddPastingHandler(ColumnNumberTextBox, DenyUnicodeCharacters);
        }

        /// <summary>
        /// G2A Settings dialog view closing event.
        /// </summary>
        /// <param name="sender">The object where the event handler is attached.</param>
        /// <param name="e">Cancel Event Arguments</param>
        private void G2ASettingsDialogView_Closing(object sender, CancelEventArgs e)
        {
            // Clearing the data context on close detaches the bindings from the view model, so
            // later changes to the view model do not reach this closed window.
            DataContext = null;
        }

        /// <summary>
        /// Used to validate column number text in Published Column textbox.
        /// </summary>
        /// <param name="sender">textbox.</param>
        /// <param name="e">TextCompositionEventArgs.</param>
        private void NumberValidationTextBox(object sender, TextCompositionEventArgs e)
        {
            // Empty or whitespace-only input is always refused. Other text is allowed only when it
            // is made entirely of the digits 0 to 9.
            if (!string.IsNullOrEmpty(e.Text) && !string.IsNullOrWhiteSpace(e.Text))
            {
                e.Handled = IsColumnNumberNotValid(e.Text);
                return;
            }
            e.Handled = true;
        }

        /// <summary>
        /// Handles Key pressed event and performs action based on key.
        /// </summary>
        /// <param name="sender">sender object</param>
        /// <param name="e">CanExecuteRoutedEventArgs</param>
        private void HandleCanExecute(object sender, CanExecuteRoutedEventArgs e)
        {
            // Cut, copy and paste are blocked on both password controls. Otherwise the
            // visible-to-code TextBox would let the plain-text password be copied out.
            if (e.Command == ApplicationCommands.Cut || e.Command == ApplicationCommands.Copy || e.Command == ApplicationCommands.Paste)
            {
                e.CanExecute = false;
                e.Handled = true;
            }
        }

        /// <summary>
        /// Handles Mouse Cursor Enter an control
        /// </summary>
        /// <param name="sender">sender object</param>
        /// <param name="e">MouseEventArgs</param>
        private void TextBox_MouseEnter(object sender, MouseEventArgs e)
        {
            var control = sender as Control;
            UpdatePasswordPanelBorder(control);
        }

        /// <summary>
        /// Project password FocusChanged event
        /// </summary>
        /// <param name="sender">sender Object</param>
        /// <param name="e">RoutedEventArgs</param>
        private void projectPassword_FocusChanged(object sender, RoutedEventArgs e)
        {
            var control = sender as Control;
            UpdatePasswordPanelBorder(control);
        }

        /// <summary>
        /// Update from password box when mouse enter or on focus
        /// </summary>
        /// <param name="control">Control whose border brush is applied</param>
        private void UpdatePasswordPanelBorder(Control control)
        {
            if (control != null)
            {
                PasswordControlPanelBorder.BorderBrush = control.BorderBrush;
                // When the control template has a part named "border", that part's brush is used
                // in place of the control's own brush. It is applied to the outer border so the
                // pair of password controls looks like one box on hover and focus.
                var innerBorder = (Border)control.Template.FindName("border", control);
                if (innerBorder != null)
                {
                    PasswordControlPanelBorder.BorderBrush = innerBorder.BorderBrush;
                }
            }
        }

        /// <summary>
        /// Check Column number text, invalid value and provide result.
        /// </summary>
        /// <param name="columnNumber">Column Number String.</param>
        /// <returns>True: if column number is invalid; False: if column number is valid.</returns>
        private bool IsColumnNumberNotValid(string columnNumber)
        {
            // Matches any character that is not a digit. An empty string therefore counts as valid
            // here; callers deal with empty or null input themselves.
            Regex regex = new Regex("[^0-9]+");
            return regex.IsMatch(columnNumber);
        }

        /// <summary>
        /// Handle Past operation in column number textbox.
        /// </summary>
        /// <param name="sender">sender object</param>
        /// <param name="e">DataObjectPastingEventArgs</param>
        private void HandlePasteOpertionInColumnNumberTextBox(object sender, DataObjectPastingEventArgs e)
        {
            if (sender is TextBox)
            {
                // Clipboard content that has no Unicode text gives null, and that paste is refused
                // as well.
                string tempText = e.DataObject.GetData(DataFormats.UnicodeText) as string;

                if (tempText == null || IsColumnNumberNotValid(tempText))
                {
                    e.CancelCommand();
                    e.Handled = true;
                }
            }
        }

        /// <summary>
        /// Set focus on Project Path text box when Browse Dialog return false.
        /// </summary>
        /// <param name="message">Message</param>
        private void SetFocusOnPathTextBox(string message)
        {
            // The messenger token already picks this handler, and the message payload is checked
            // against the same token as well.
            if (message == CommonUtilityData.G2ASettingsProjectPathTextBoxFocus)
            {
                ProjectPathTextBox.Focus();
            }
        }

        /// <summary>
        /// Handle Project Password TextBox Change Event
        /// </summary>
        /// <param name="sender">sender object</param>
        /// <param name="e">TextChangedEventArgs</param>
        private void ProjectPasswordTxt_TextChanged(object sender, TextChangedEventArgs e)
        {
            if (ProjectPasswordBox.Password != ProjectPasswordTxt.Text)
            {
                ProjectPasswordBox.Password = ProjectPasswordTxt.Text;
                // Keeps the hidden PasswordBox in step with the overlaid TextBox, which is
                // transparent (Opacity 0) but receives the typing. The check stops a re-entrant
                // assignment when the two already match. The Select call uses a non-public method
                // found by reflection, so it can fail at run time; a failure is only logged and
                // the password has still been copied.
                try
                {
                    // Setting a invisble PasswordBox Caret position
                    ProjectPasswordBox.GetType().GetMethod("Select", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(ProjectPasswordBox,
                        new object[] { ProjectPasswordTxt.Text.Length, 0 });
                }
                catch (Exception ex)
                {
                    //Failed to set caret position
                    Logger.Logger.Log(ex);
                }
            }
        }

        /// <summary>
        /// Set caret position to last character of project path when load the setting dialog
        /// </summary>
        /// <param name="sender">Project Path Textbox</param>
        /// <param name="e">RoutedEventArgs</param>
        private void ProjectPathTextBox_Loaded(object sender, RoutedEventArgs e)
        {
            TextBox txtbox = sender as TextBox;
            // The caret is moved only when there is text. Scrolling to Double.MaxValue brings the
            // end of a long path into view.
            if (txtbox != null && txtbox.Text.Length > 0)
            {
                // Setting TextBox cursor position
                txtbox.CaretIndex = txtbox.Text.Length;
                // Scrolling TextBox to the end
                txtbox.ScrollToHorizontalOffset(Double.MaxValue);
            }
        }

        /// <summary>
        /// Set focus on Browse button when Browse dialog return cancel
        /// </summary>
        /// <param name="message">message.</param>
        private void SetFocusOnBrowseButton(string message)
        {
            if (message == CommonUtilityData.G2ASettingsBrowseButtonFocus)
            {
                BrowseButton.Focus();
            }
        } 

        /// <summary>
        /// Handle Project Path Text Box Preview key down to suppress the Return key.
        /// </summary>
        /// <param name="sender">Project Path Text Box</param>
        /// <param name="e">KeyEventArgs</param>
        private void ProjectPathTextBox_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            // Stops Return from being handled inside the path box; the key does not edit the path.
            if (e.Key == Key.Return)
            {
                e.Handled = true;
            }
        }

        /// <summary>
        /// Return or Space Key Down Action in Column Column TextBox
        /// </summary>
        /// <param name="sender">Column number TextBox</param>
        /// <param name="e">KeyEventArgs</param>
        private void ColumnNumberPreviewKeyDown(object sender, KeyEventArgs e)
        {
            // Space is blocked here because it is a key press, not text input, so the digit filter
            // on text input would not catch it.
            if(e.Key == Key.Space)
            {
                e.Handled = true;
                return;
            }

            if (e.Key == Key.Return)
            {
                TextBox tempTextBox = sender as TextBox;
                if (tempTextBox != null)
                {
                    // Return pushes the typed column number to the view model straight away, so
                    // the default OK button acts on the current value.
                    BindingExpression expression1 = tempTextBox.GetBindingExpression(TextBox.TextProperty);
                    // Update Source
                    expression1.UpdateSource();
                }
            }
        }

        /// <summary>
        /// Handles Text change event and perform updates
        /// </summary>
        /// <param name="sender">sender object</param>
        /// <param name="e">TextChangedEventArgs</param>
        private void TextBox_TextChanged(object sender, TextChangedEventArgs e)
        {
            TextBox textBoxTemp = sender as TextBox;
            if (textBoxTemp != null)
            {
                BindingExpression bindingExp = textBoxTemp.GetBindingExpression(TextBox.TextProperty);
                // A box without focus changes only through code or paste, so its text is pushed to
                // the view model at once; focused boxes keep their binding's normal update timing.
                if (!textBoxTemp.IsFocused)
                {
                    //Update Source manually
                    bindingExp.UpdateSource();
                }

                // Moves the caret to the end whenever the binding holds a value not yet pushed to
                // the source. The Published Column box is excluded so that editing digits in the
                // middle of a number does not jump the caret.
                if (bindingExp.IsDirty && textBoxTemp.Name != "ColumnNumberTextBox")
                {
                    textBoxTemp.CaretIndex = textBoxTemp.Text.Length;
                }
            }
        }

        /// <summary>
        /// Denies paste unicode characters
        /// </summary>
        /// <param name="sender">sender object</param>
        /// <param name="e">DataObjectPastingEventArgs</param>
        private static void DenyUnicodeCharacters(object sender, DataObjectPastingEventArgs e)
        {
            if (e != null)
            {
                string pastedText = e.DataObject.GetData(DataFormats.UnicodeText) as string;
                char[] data = pastedText != null ? pastedText.ToArray() : null;
                if (data != null)
                {
                    foreach (char theCharacter in data)
                    {
                        // Refuses the whole paste when any character is above 255, that is,
                        // outside Latin-1. The test below zero can never be true for a char. The
                        // loop does not stop early, so the cancel may run more than once.
                        if (theCharacter < 0 || theCharacter > 255)
                        {
                            e.CancelCommand();
                            e.Handled = true;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Update cursor to end by defaults
        /// </summary>
        /// <param name="sender">Project Path TextBox</param>
        /// <param name="e">DataTransferEventArgs</param>
        private void TextBox_TargetUpdated(object sender, DataTransferEventArgs e)
        {
            TextBox txtbox = sender as TextBox;
            // Runs when the view model updates the box, so new values show their end, the same as
            // on load.
            if (txtbox != null && txtbox.Text.Length > 0)
            {
                // Setting TextBox cursor position
                txtbox.CaretIndex = txtbox.Text.Length;
                // Scrolling TextBox to the end
                txtbox.ScrollToHorizontalOffset(Double.MaxValue);
            }
        }
    }
}
