/*
 * Code-behind for the communication settings dialog, which keeps the view model in sync and limits
 * what the user can enter. Input to the IP address box is filtered to digits and dots whether it
 * is typed or pasted, and its text is copied to the view model when the box loses focus. The
 * numeric boxes roll back values outside their ranges. They also roll back when the view model's
 * static flag for an increase with a bad IP address is set. Static flags on
 * CommunicationConfigurationViewModel coordinate the Cancel press and the Enter key with that view
 * model's validation.
 */
using MelbeFen.CommunicateWithGOT.ViewModel;
using MelbeFen.Service;
using Logger;
using System;
using System.Text.RegularExpressions;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Markup;
using C1.WPF;

namespace MelbeFen.CommunicateWithGOT.View
{
    /// <summary>
    /// Interaction logic for CommunicationConfiguration.xaml
    /// </summary>
    public partial class CommunicationConfigurationView : Window, IComponentConnector
    {
        /// <summary>
        /// This is the same instance as DataContext, kept typed so the handlers can call it without
        /// a cast.
        /// </summary>
        CommunicationConfigurationViewModel _communicationConfigurationViewModel;

        public CommunicationConfigurationView(CommunicationConfigurationViewModel communicateConfigurationViewModel) : base()
        {
            InitializeComponent();
            DataContext = communicateConfigurationViewModel;
            _communicationConfigurationViewModel = communicateConfigurationViewModel;

            // The input method editor is turned off so keystrokes reach the text filter one at a
            // time.
            InputMethod.SetIsInputMethodEnabled(txtIpAddress, false);
            DataObject.AddPastingHandler(txtIpAddress, OnPaste);
        }

        private void OnPaste(object sender, DataObjectPastingEventArgs e)
        {
            // Only Unicode text is inspected; a paste without that format returns here and is not
            // cancelled.
            if (!e.SourceDataObject.GetDataPresent(DataFormats.UnicodeText, true))
                return;

            var ipAddressAsString = e.SourceDataObject.GetData(DataFormats.UnicodeText) as string;
            var regex = new Regex("[^0-9\\.]");
            if (regex.IsMatch(ipAddressAsString))
            {
                e.CancelCommand();
            }
        }

        private void C1MaskedTextBox_LostFocus(object sender, RoutedEventArgs e)
        {
            try
            {
                C1MaskedTextBox maskedTextBox = sender as C1MaskedTextBox;
                _communicationConfigurationViewModel.GOTIPAddress = maskedTextBox.Text;
            }
            catch (Exception)
            {
                // If the sender is not a C1MaskedTextBox, the cast yields null and the read
                // throws, so the address is cleared.
                _communicationConfigurationViewModel.GOTIPAddress = "";
            }
        }

        private void cmbInterface_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // Index 0 hides the IP address and port fields. Hidden, unlike Collapsed, keeps their
            // layout space, so the dialog does not resize.
            if (cmbInterface.SelectedIndex == 0)
            {
                lblGOTIPAddress.Visibility = System.Windows.Visibility.Hidden;
                txtIpAddress.Visibility = System.Windows.Visibility.Hidden;
                lblPeripheralSWCommPortNo.Visibility = System.Windows.Visibility.Hidden;
                numBoxPeripheralSWCommPortNo.Visibility = System.Windows.Visibility.Hidden;
            } 
            else
            {
                lblGOTIPAddress.Visibility = System.Windows.Visibility.Visible;
                txtIpAddress.Visibility = System.Windows.Visibility.Visible;
                lblPeripheralSWCommPortNo.Visibility = System.Windows.Visibility.Visible;
                numBoxPeripheralSWCommPortNo.Visibility = System.Windows.Visibility.Visible;
            }
        }

        //TextBoxValidation for digits and dots only
        private void IPAddressValidationTextBox(object sender, TextCompositionEventArgs e)
        {
            var regex = new Regex("[^0-9\\.]");
            // Marking the text input as handled rejects it whenever it contains any character
            // other than a digit or a dot.
            e.Handled = regex.IsMatch(e.Text);
        }

        private void btnCancel_PreviewMouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            // The flag is set when the mouse button goes down, before the click completes, so it
            // is already true for code that runs between the press and the click.
            CommunicationConfigurationViewModel.isCallFromCancelButton = true;
        }

        private void numBoxTimeout_ValueChanged(object sender, PropertyChangedEventArgs<double> e)
        {
            // Out-of-range values fall back to the previous one: for example, 9999 changed to
            // 10000 returns to 9999.
            if (numBoxTimeout.Value > 9999 || numBoxTimeout.Value < 0)
            {
                numBoxTimeout.Value = e.OldValue;
            }
            
            if (CommunicationConfigurationViewModel.isIncreaseButtonPressedWithWrongIPAddresss)
            {
                // The flag is cleared before the revert, so a nested ValueChanged raised by the
                // assignment will not revert a second time.
                CommunicationConfigurationViewModel.isIncreaseButtonPressedWithWrongIPAddresss = false;
                numBoxTimeout.Value = e.OldValue;
            }
        }

        private void numBoxRetryTimes_ValueChanged(object sender, PropertyChangedEventArgs<double> e)
        {
            // The retry count is kept within 0 to 5.
            if (numBoxRetryTimes.Value > 5 || numBoxRetryTimes.Value < 0)
            {
                numBoxRetryTimes.Value = e.OldValue;
            }

            if (CommunicationConfigurationViewModel.isIncreaseButtonPressedWithWrongIPAddresss)
            {
                CommunicationConfigurationViewModel.isIncreaseButtonPressedWithWrongIPAddresss = false;
                numBoxRetryTimes.Value = e.OldValue;
            }
        }

        private void numBoxPeripheralSWCommPortNo_ValueChanged(object sender, PropertyChangedEventArgs<double> e)
        {
            // The port number is kept within 0 to 65534.
            if (numBoxPeripheralSWCommPortNo.Value > 65534 || numBoxPeripheralSWCommPortNo.Value < 0)
            {
                numBoxPeripheralSWCommPortNo.Value = e.OldValue;
            }

            if (CommunicationConfigurationViewModel.isIncreaseButtonPressedWithWrongIPAddresss)
            {
                CommunicationConfigurationViewModel.isIncreaseButtonPressedWithWrongIPAddresss = false;
                numBoxPeripheralSWCommPortNo.Value = e.OldValue;
            }
        }

        private void RadioButton_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            DisableArrowKeys(e);
        }

        private void btnTest_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            DisableArrowKeys(e);
        }

        private void btnOk_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            DisableArrowKeys(e);
        }

        private void btnCancel_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            DisableArrowKeys(e);
        }

        private void DisableArrowKeys(KeyEventArgs e)
        {
            try
            {
                Key key = e.Key == Key.System ? e.SystemKey : e.Key;
                if (key == Key.Right || key == Key.Down || key == Key.Left || key == Key.Up)
                {
                    e.Handled = true;  // Disable arrow keys
                }
            }
            catch (Exception ex)
            {
                Logger.Logger.Log(ex);
            }
        }

        private void Window_KeyDown(object sender, KeyEventArgs e)
        {
            try
            {
                Key key = e.Key == Key.System ? e.SystemKey : e.Key;
                // Enter triggers the OK handling only while the validation-completed flag is
                // false.
                if (key == Key.Enter && !CommunicationConfigurationViewModel.isIPAddressValidationCompleted)
                {
                    _communicationConfigurationViewModel.OKButtonPressed(txtIpAddress);
                }
                // The flag is reset after every key press, so a true value suppresses at most one
                // Enter.
                CommunicationConfigurationViewModel.isIPAddressValidationCompleted = false;
            }
            catch(Exception ex)
            {
                Logger.Logger.Log(ex);
            }
        }

        private void txtIpAddress_GotFocus(object sender, RoutedEventArgs e)
        {
            // Focusing the box puts the caret after the last character, ready for appending.
            txtIpAddress.CaretIndex = txtIpAddress.Text.Length;
        }

        private void numBoxTimeout_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            DisableMinusKey(e);
        }

        private void numBoxRetryTimes_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            DisableMinusKey(e);
        }

        private void numBoxPeripheralSWCommPortNo_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            DisableMinusKey(e);
        }

        private void DisableMinusKey(KeyEventArgs e)
        {
            try
            {
                Key key = e.Key == Key.System ? e.SystemKey : e.Key;
                // OemMinus is the main keyboard's minus key and Subtract the numeric keypad's.
                // Blocking both stops negative numbers from being typed, while the ValueChanged
                // range checks catch other out-of-range values.
                if (key == Key.OemMinus || key == Key.Subtract)
                {
                    e.Handled = true;  // Disable minus Key
                }

            }
            catch (Exception ex)
            {
                Logger.Logger.Log(ex);
            }
        }
    }
}
