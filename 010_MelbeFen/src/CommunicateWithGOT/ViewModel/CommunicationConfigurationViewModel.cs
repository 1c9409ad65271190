/*
 * Loads the GOT communication settings from the shared ToolSettingsData singleton, replaces
 * out-of-range values with fixed defaults, and exposes them to the configuration dialog through
 * change-notifying properties. OK and Test both call ValidateMaster first. OK then writes the
 * values back into the singleton and serializes them to the settings file, putting the previous
 * values back if anything throws. Test runs an external setting command and then a test command
 * through CommonUtilityFunctionsForCWG, and reports the outcome through the dialog service. Key
 * filtering and focus-loss validation on the IP address box use tempGOTIPAddress2 as the last
 * accepted address, and instance and static flags decide when that validation is skipped.
 */
using System;
using System.ComponentModel;
using System.Configuration;
using System.Text.RegularExpressions;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using GalaSoft.MvvmLight;
using GalaSoft.MvvmLight.Command;
using MelbeFen.MainWindow.ViewModel;
using MelbeFen.Properties;
using Logger;
using Model.Configuration;
using Utiities;
using Utilities;

namespace MelbeFen.CommunicateWithGOT.ViewModel
{
    /// <summary>
    /// Described a Communication Configuration ViewModel class having all the methods and properties required by communication configuration view.
    /// </summary>

    public class CommunicationConfigurationViewModel : ViewModelBase
    {
        #region "Constructor"
        /// <summary>
        /// CommunicationConfigurationViewModel Constructor.
        /// </summary>
        /// <param name="dialogService">ICustomDialogService to handle dialog service</param>
        public CommunicationConfigurationViewModel(ICustomDialogService dialogService)
        {
            this.dialogService = dialogService;
            // Settings must be loaded before the next line so that tempGOTIPAddress2 starts as the
            // loaded or default address. If loading throws partway, it captures whatever was set
            // before the failure, possibly null.
            GetAndSetSettingsFromXML();
            this.tempGOTIPAddress2 = GOTIPAddress;
            // Test and OK take the IP address TextBox as their parameter, so a failed IP check can
            // move focus and the caret back into that box.
            this.TestCommand = new RelayCommand<TextBox>(this.OnTestButtonClick, false);
            this.OKCommand = new RelayCommand<TextBox>(this.OKButtonPressed, false);
            this.IPAddressLostKeyBoardFocus = new RelayCommand<KeyboardFocusChangedEventArgs>(this.OnIPAddressLostKeyBoardFocus, false);
            // A right mouse press on the IP box only sets isMouseRightClickPressed. That flag
            // makes the next keyboard focus loss skip validation.
            this.IPAddressMouseRightButtonDown = new RelayCommand<RoutedEventArgs>(this.OnIPAddressLostFocus, false);
            this.IPAddressKeyboardDownCommand = new RelayCommand<KeyEventArgs>(this.OnIPAddressKeyboardDownCommand, false);
            // Closing does not cancel the close. It only sets IsWindowClose, so focus loss during
            // shutdown shows no IP error.
            this.ClosingCommand = new RelayCommand<CancelEventArgs>(this.OnClosing, false);
            this.CancelCommand = new RelayCommand<object>(this.CancelButtonPressed, false);
        }
        #endregion

        #region"Private Members"

        /// <summary>
        /// Used for every message box and to close the dialog. ValidateMaster needs it as well as
        /// the command handlers.
        /// </summary>
        private ICustomDialogService dialogService;

        private string gotIPAddress;

        /// <summary>
        /// Only 0 and 1 are accepted. 0 uses timeout and retry only. 1 also uses the IP address and
        /// port, and enables the IP check.
        /// </summary>
        private int pcSideInterfaceType;

        /// <summary>
        /// Valid range is 1024 to 65534. Loading falls back to 5015 outside it.
        /// </summary>
        private int peripheralSWCommunicationPortNo;

        /// <summary>
        /// Valid range is 1 to 9999. Loading falls back to 30 outside it.
        /// </summary>
        private int timeOut;

        /// <summary>
        /// Valid range is 0 to 5. Loading falls back to 1 outside it.
        /// </summary>
        private int retryTimes;

        private bool isFocusedOnIPAddress;

        /// <summary>
        /// Set by a right click or the Apps key. It is cleared at the end of every keyboard focus
        /// loss, so it suppresses at most one validation.
        /// </summary>
        private bool isMouseRightClickPressed;

        /// <summary>
        /// Set by Cancel or by window closing and never cleared here. Once set, focus-loss
        /// validation is skipped for the rest of this instance's life.
        /// </summary>
        private bool IsWindowClose;

        /// <summary>
        /// Last IP address accepted as valid. Failed checks in ValidateMaster and on focus loss
        /// restore GOTIPAddress to this value.
        /// </summary>
        private string tempGOTIPAddress2;
        #endregion

        #region "Public Properties"

        /// <summary>
        /// Gets or Sets the GOTIPAddress.
        /// </summary>
        public string GOTIPAddress
        {
            get
            {
                return this.gotIPAddress;
            }

            set
            {
                this.gotIPAddress = value;
                // Notification uses the property name as a string literal, so renaming the
                // property without changing the string stops bindings from updating. The same
                // holds for every setter below.
                this.RaisePropertyChanged("GOTIPAddress");
            }
        }

        /// <summary>
        /// Gets or Sets the PCSideInterfaceType.
        /// </summary>
        public int PCSideInterfaceType
        {
            get
            {
                return this.pcSideInterfaceType;
            }

            set
            {
                this.pcSideInterfaceType = value;
                this.RaisePropertyChanged("PCSideInterfaceType");
            }
        }

        /// <summary>
        /// Gets or Sets the PeripheralSWCommunicationPortNo.
        /// </summary>
        public int PeripheralSWCommunicationPortNo
        {
            get
            {
                return this.peripheralSWCommunicationPortNo;
            }

            set
            {
                this.peripheralSWCommunicationPortNo = value;
                this.RaisePropertyChanged("PeripheralSWCommunicationPortNo");
            }
        }

        /// <summary>
        /// Gets or Sets the Timeout value.
        /// </summary>
        public int Timeout
        {
            get
            {
                return this.timeOut;
            }

            set
            {
                this.timeOut = value;
                this.RaisePropertyChanged("Timeout");
            }
        }

        /// <summary>
        /// Gets or Sets the RetryTimes value.
        /// </summary>
        public int RetryTimes
        {
            get
            {
                return this.retryTimes;
            }

            set
            {
                this.retryTimes = value;
                this.RaisePropertyChanged("RetryTimes");
            }
        }

        /// <summary>
        /// Gets or Sets the IsFocusedOnIPAddress value.
        /// </summary>
        public bool IsFocusedOnIPAddress
        {
            get
            {
                return this.isFocusedOnIPAddress;
            }

            // When the new value equals the current one, the setter first raises a change with
            // false and then with the value. For example, setting true while already true sends
            // false then true, so a bound focus mechanism sees a transition each time.
            set
            {
                if (this.isFocusedOnIPAddress == value)
                {
                    this.isFocusedOnIPAddress = false;
                    this.RaisePropertyChanged("IsFocusedOnIPAddress");
                }
                this.isFocusedOnIPAddress = value;
                this.RaisePropertyChanged("IsFocusedOnIPAddress");
            }
        }

        /// <summary>
        /// Static, so shared by every instance and readable by other classes. Focus-loss validation
        /// is skipped while it is true, and that handler resets it to false afterwards.
        /// </summary>
        public static bool isCallFromCancelButton = false;

        /// <summary>
        /// Set false before an Enter-triggered OK and true after it returns, bracketing that
        /// validation.
        /// </summary>
        public static bool isIPAddressValidationCompleted = false;

        /// <summary>
        /// Set true whenever focus-loss validation rejects the IP address. Nothing in this class
        /// resets it.
        /// </summary>
        public static bool isIncreaseButtonPressedWithWrongIPAddresss = false;
        #endregion

        #region "Public Commands"

        /// <summary>
        /// Gets or sets the OKCommand.
        /// </summary>
        public ICommand OKCommand { get; set; }

        /// <summary>
        /// Gets or sets the TestCommand.
        /// </summary>
        public ICommand TestCommand { get; set; }

        /// <summary>
        /// Gets or sets the IPAddressLostKeyBoardFocus command.
        /// </summary>
        public ICommand IPAddressLostKeyBoardFocus { get; set; }

        /// <summary>
        /// Gets or sets the IPAddressMouseRightButtonDown command.
        /// </summary>
        public ICommand IPAddressMouseRightButtonDown { get; set; }

        /// <summary>
        /// Gets or sets the IPAddressKeyboardDownCommand.
        /// </summary>
        public ICommand IPAddressKeyboardDownCommand { get; set; }

        /// <summary>
        /// Gets or sets the ClosingCommand.
        /// </summary>
        public ICommand ClosingCommand { get; set; }

        /// <summary>
        /// Gets or sets the CancelCommand.
        /// </summary>
        public ICommand CancelCommand { get; set; }
        #endregion

        #region "Management of Xml File Methods"
        /// <summary>
        /// Method to Get And Set values to respective properties
        /// </summary>
        private void GetAndSetSettingsFromXML()
        {
            // Exceptions are logged and swallowed. Properties assigned before the failure keep
            // their values, and the rest keep field defaults of 0 or null.
            try
            {
                // A missing section means no stored settings, so every property gets its default.
                if (ToolSettingsData.Instance.CommunicateWithGOT != null)
                {
                    // Any interface value other than 0 or 1, for example 2 or -1, falls back to 0.
                    if (ToolSettingsData.Instance.CommunicateWithGOT.PCSideInterface == 0 || ToolSettingsData.Instance.CommunicateWithGOT.PCSideInterface == 1)
                    {
                        this.PCSideInterfaceType = ToolSettingsData.Instance.CommunicateWithGOT.PCSideInterface;
                    }
                    else
                    {
                        this.PCSideInterfaceType = 0;
                    }

                    // The address is copied without checking. It is validated only on focus loss
                    // or when ValidateMaster runs with interface 1.
                    this.GOTIPAddress = ToolSettingsData.Instance.CommunicateWithGOT.GOTIPAddress;

                    // Example: stored 0 or 10000 fails the range and becomes 30. Stored 500 is
                    // kept.
                    if (ToolSettingsData.Instance.CommunicateWithGOT.Timeout >= 1 && ToolSettingsData.Instance.CommunicateWithGOT.Timeout <= 9999)
                    {
                        this.Timeout = ToolSettingsData.Instance.CommunicateWithGOT.Timeout;
                    }
                    else
                    {
                        this.Timeout = 30;
                    }

                    // Example: stored -1 or 6 becomes 1. Stored 0 is kept, meaning no retries is
                    // allowed.
                    if (ToolSettingsData.Instance.CommunicateWithGOT.RetryTimes >= 0 && ToolSettingsData.Instance.CommunicateWithGOT.RetryTimes <= 5)
                    {
                        this.RetryTimes = ToolSettingsData.Instance.CommunicateWithGOT.RetryTimes;
                    }
                    else
                    {
                        this.RetryTimes = 1;
                    }

                    // Example: stored 80 becomes 5015, and so does 65535 because the upper bound
                    // is 65534.
                    if (ToolSettingsData.Instance.CommunicateWithGOT.PeripheralSWCommunicationPortNo >= 1024 && ToolSettingsData.Instance.CommunicateWithGOT.PeripheralSWCommunicationPortNo <= 65534)
                    {
                        this.PeripheralSWCommunicationPortNo = ToolSettingsData.Instance.CommunicateWithGOT.PeripheralSWCommunicationPortNo;
                    }
                    else
                    {
                        this.PeripheralSWCommunicationPortNo = 5015;
                    }
                }
                else
                {
                    this.SetDefaultValues();
                }
            }
            catch (Exception exception)
            {
                Logger.Logger.Log(exception);
            }
        }

        /// <summary>
        /// Method to set default values to the properties.
        /// </summary>
        private void SetDefaultValues()
        {
            // These defaults match the per-field fallbacks in GetAndSetSettingsFromXML, so both
            // places must change together.
            this.PCSideInterfaceType = 0;
            this.GOTIPAddress = "192.168.3.18";
            this.Timeout = 30;
            this.RetryTimes = 1;
            this.PeripheralSWCommunicationPortNo = 5015;
        }

        /// <summary>
        /// Method to validate all Field
        /// </summary>
        /// <param name="obj">Conatains TextBox IPAddress</param>
        /// <returns>It returns True if All the field are valid else False</returns>
        public bool ValidateMaster(TextBox obj)
        {
            // With interface 0, only timeout and retry are checked, and the IP address and port
            // are ignored. Range failures return false without any message; only a bad IP address
            // shows an error.
            if (PCSideInterfaceType == 0)
            {
                if (this.Timeout >= 1 &&
                    this.Timeout <= 9999 &&
                    this.RetryTimes >= 0 &&
                    this.RetryTimes <= 5)
                {
                    return true;
                }
                return false;
            }
            // Interface 1 checks the ranges first, then the IP address, then the port. Any other
            // interface value returns false.
            if (PCSideInterfaceType == 1)
            {
                if (this.Timeout >= 1 &&
                    this.Timeout <= 9999 &&
                    this.RetryTimes >= 0 &&
                    this.RetryTimes <= 5)
                {
                    // On a bad address, the box is reset to the last accepted address and
                    // refocused with the caret at the end. obj must not be null on this path.
                    if (!this.IsGOTIPAddressValid(this.GOTIPAddress))
                    {
                        this.dialogService.ShowMessageBox(Properties.Resources.CWGIPAddressErrMsg, MessageTypes.Error);
                        this.GOTIPAddress = this.tempGOTIPAddress2;
                        obj.Focus();
                        obj.CaretIndex = obj.Text.Length;
                        return false;
                    }
                    // The address becomes the new fallback as soon as it passes, even if the port
                    // check below then fails.
                    this.tempGOTIPAddress2 = this.GOTIPAddress;

                    if (this.PeripheralSWCommunicationPortNo >= 1024 &&
                        this.PeripheralSWCommunicationPortNo <= 65534)
                    {
                        return true;
                    }
                    return false;
                }
                return false;
            }
            return false;
        }

        /// <summary>
        /// Method to check if GOTIP address is valid.
        /// </summary>
        /// <param name="gotipaddress">IPAddress</param>
        /// <returns>returns true if address is valid, else returns false.</returns>
        public bool IsGOTIPAddressValid(string gotipaddress)
        {
            try
            {
                // The pattern comes from CommonUtilityData and is compiled on every call.
                Regex ipAddressCheck = new Regex(CommonUtilityData.IPAddressRegularExpression);

                // Returns true if regular expression match the IP address in correct format else returns false
                if (string.IsNullOrEmpty(gotipaddress))
                {
                    return false;
                }

                // IsMatch with start index 0 succeeds if the pattern matches anywhere in the
                // string. Whole-string matching depends on the pattern's own anchors.
                return ipAddressCheck.IsMatch(gotipaddress, 0);
            }
            catch (Exception)
            {
                // Any exception, such as from an invalid pattern, is treated as an invalid
                // address.
                return false;
            }
        }

        /// <summary>
        /// Bound to the right mouse button press on the IP box, not to a focus event. It only
        /// raises the flag that skips the next focus-loss validation.
        /// </summary>
        private void OnIPAddressLostFocus(RoutedEventArgs obj)
        {
            try
            {
                this.isMouseRightClickPressed = true;
            }
            catch (Exception)
            {
            }
        }
        #endregion

        #region "Public Methods / Functions"
        /// <summary>
        /// Method to handle OK Command
        /// </summary>
        /// <param name="obj">IPAddress text box</param>
        public void OKButtonPressed(TextBox obj)
        {
            // These hold the singleton's previous values so the catch block can write them back.
            int tempPCSideInterface = 0;
            string tempIPAddress = string.Empty;
            int tempPortNumber = 0;
            int tempTimeout = 0;
            int tempRetry = 0;

            try
            {
                // If validation fails, nothing is saved and the dialog stays open for correction.
                if (this.ValidateMaster(obj))
                {
                    if (CommonUtilityFunctionsForCWG.CheckCommunicateWithGOTXMLPresence())
                    {
                        tempPCSideInterface = ToolSettingsData.Instance.CommunicateWithGOT.PCSideInterface;
                        tempIPAddress = ToolSettingsData.Instance.CommunicateWithGOT.GOTIPAddress;
                        tempPortNumber = ToolSettingsData.Instance.CommunicateWithGOT.PeripheralSWCommunicationPortNo;
                        tempTimeout = ToolSettingsData.Instance.CommunicateWithGOT.Timeout;
                        tempRetry = ToolSettingsData.Instance.CommunicateWithGOT.RetryTimes;

                        // The singleton is updated in memory before Serialize writes it out. If
                        // Serialize throws, the catch block puts the previously captured values
                        // back.
                        ToolSettingsData.Instance.CommunicateWithGOT.PCSideInterface = PCSideInterfaceType;
                        ToolSettingsData.Instance.CommunicateWithGOT.GOTIPAddress = this.GOTIPAddress;
                        ToolSettingsData.Instance.CommunicateWithGOT.PeripheralSWCommunicationPortNo = this.PeripheralSWCommunicationPortNo;
                        ToolSettingsData.Instance.CommunicateWithGOT.Timeout = this.Timeout;
                        ToolSettingsData.Instance.CommunicateWithGOT.RetryTimes = this.RetryTimes;
                        // The target path is built by plain concatenation of three
                        // CommonUtilityData parts, so separators must already be part of those
                        // values.
                        ToolSettingsData.Instance.CommunicateWithGOT.Serialize(CommonUtilityData.ProgramDataPath + CommonUtilityData.UserSettingFolderPath + CommonUtilityData.CommunicateWithGOTFile);
                        this.dialogService.ShowMessageBox(Properties.Resources.CWGCommSettingSaveSuccessMsg, MessageTypes.Error);
                        this.dialogService.CloseDialog();
                    }
                    else
                    {
                        // If the settings file is absent, the dialog reports an error and closes
                        // without saving.
                        this.dialogService.ShowMessageBox(Properties.Resources.ToolSettingFileErrMsg, MessageTypes.Error);
                        this.dialogService.CloseDialog();
                    }
                }
            }
            catch (Exception ex)
            {
                // Any exception logs, restores the old values, shows the settings file error and
                // closes the dialog.
                Logger.Logger.Log(ex);
                ToolSettingsData.Instance.CommunicateWithGOT.PCSideInterface = tempPCSideInterface;
                ToolSettingsData.Instance.CommunicateWithGOT.GOTIPAddress = tempIPAddress;
                ToolSettingsData.Instance.CommunicateWithGOT.PeripheralSWCommunicationPortNo = tempPortNumber;
                ToolSettingsData.Instance.CommunicateWithGOT.Timeout = tempTimeout;
                ToolSettingsData.Instance.CommunicateWithGOT.RetryTimes = tempRetry;
                this.dialogService.ShowMessageBox(Properties.Resources.ToolSettingFileErrMsg, MessageTypes.Error);
                this.dialogService.CloseDialog();
            }
        }

        /// <summary>
        /// Method to handle Test Command
        /// </summary>
        /// <param name="obj">IPAddress text box</param>
        public void OnTestButtonClick(TextBox obj)
        {
            try
            {
                // The checks run in order: validation, command prompt presence, data transfer tool
                // presence, then the setting command. The test command runs only if the setting
                // command returns Success.
                if (this.ValidateMaster(obj))
                {
                    if (CommonUtilityFunctionsForCWG.CheckCommandPromptPresence())
                    {
                        if (CommonUtilityFunctionsForCWG.CheckDataTransfersPresence())
                        {
                            Tuple<string, ResponseTypes> communicationsettingreturnvalues = this.CommunicationSettingCommand();
                            if (communicationsettingreturnvalues.Item2 == ResponseTypes.Success)
                            {
                                this.CommunicationTestCommand();
                            }
                            else if (communicationsettingreturnvalues.Item2 == ResponseTypes.InformationPresentInResponse)
                            {
                                // InformationPresentInResponse shows the text returned from the
                                // setting check instead of a fixed message.
                                this.dialogService.ShowMessageBox(communicationsettingreturnvalues.Item1, MessageTypes.Error);
                            }
                            else
                            {
                                this.dialogService.ShowMessageBox(Properties.Resources.CWGOperationNotSuccessfulErrMsg, MessageTypes.Error);
                            }
                        }
                        else
                        {
                            this.dialogService.ShowMessageBox(Properties.Resources.CWGDataTransferToolAbsenceErrMsg, MessageTypes.Error);
                        }
                    }
                    else
                    {
                        this.dialogService.ShowMessageBox(Properties.Resources.CWGCMDAbsenceErrMsg, MessageTypes.Error);
                    }
                }
            }
            catch (Exception exception)
            {
                // Resets any wait cursor left by a failure before logging.
                Mouse.OverrideCursor = null;
                Logger.Logger.Log(exception);
            }
        }

        /// <summary>
        /// Method to handle CancelButtonPressed
        /// </summary>
        /// <param name="obj">Object</param>
        private void CancelButtonPressed(object obj)
        {
            // The flag is set before closing so that the focus loss caused by closing skips IP
            // validation.
            this.IsWindowClose = true;
            this.dialogService.CloseDialog();
        }

        private void OnIPAddressLostKeyBoardFocus(KeyboardFocusChangedEventArgs obj)
        {
            try
            {
                // Validation is skipped while the window is closing, the main window is exiting,
                // the cancel flag is set, or a right click or Apps key preceded this focus loss.
                if (!IsWindowClose && !MainWindowViewModel._isExit && !isCallFromCancelButton && !isMouseRightClickPressed)
                {
                    if (this.IsGOTIPAddressValid(this.GOTIPAddress))
                    {
                        // A valid address becomes the new fallback, and the change is raised again
                        // so the view refreshes the box.
                        this.tempGOTIPAddress2 = this.GOTIPAddress;
                        this.GOTIPAddress = this.GOTIPAddress;
                        this.RaisePropertyChanged("GOTIPAddress");
                    }
                    else
                    {
                        // On an invalid address, the static flag is set, an error is shown, the
                        // last accepted address is restored, and the caret moves to the end of the
                        // box losing focus. The event is marked handled; OldFocus is cast to
                        // TextBox.
                        isIncreaseButtonPressedWithWrongIPAddresss = true;
                        this.dialogService.ShowMessageBox(Properties.Resources.CWGIPAddressErrMsg, MessageTypes.Error);
                        this.GOTIPAddress = this.tempGOTIPAddress2;
                        TextBox oldfocusedtextbox1 = (TextBox)obj.OldFocus;
                        oldfocusedtextbox1.CaretIndex = oldfocusedtextbox1.Text.Length;
                        obj.Handled = true;
                    }
                }
                // Both flags are cleared after every focus loss, whether validation ran or not.
                this.isMouseRightClickPressed = false;
                isCallFromCancelButton = false;
            }
            catch (Exception ex)
            {
                Logger.Logger.Log(ex);
            }
        }

        private void OnIPAddressKeyboardDownCommand(KeyEventArgs obj)
        {
            try
            {
                // With Alt held, WPF reports Key.System and puts the real key in SystemKey, so
                // this gets the key actually pressed.
                Key inputKey = obj.Key == Key.System ? obj.SystemKey : obj.Key;
                // With Shift held, every key except Tab is blocked. Shift+Tab still navigates, but
                // shifted characters cannot be typed.
                if (Keyboard.IsKeyDown(Key.LeftShift) || Keyboard.IsKeyDown(Key.RightShift))
                {
                    if (inputKey != Key.Tab)
                    {
                        obj.Handled = true;
                    }
                }

                else if (inputKey == Key.Escape)
                {
                    // Escape is left unhandled so it can reach the dialog.
                    obj.Handled = false;
                }

                else if (inputKey == Key.Enter)
                {
                    // Enter runs the full OK path with the event source as the TextBox and does
                    // not mark the key handled. The static flag is false for the duration of that
                    // call.
                    isIPAddressValidationCompleted = false;
                    TextBox textbtxbox = (TextBox)obj.OriginalSource;
                    this.OKButtonPressed(textbtxbox);
                    isIPAddressValidationCompleted = true;
                }

                else if (inputKey == Key.Apps)
                {
                    // The Apps key opens the context menu like a right click, so it also
                    // suppresses the next focus-loss validation.
                    isMouseRightClickPressed = true;
                }

                else if (inputKey != Key.D0 && // 0
                    inputKey != Key.D1 && // 1
                    inputKey != Key.D2 && // 2
                    inputKey != Key.D3 && // 3
                    inputKey != Key.D4 && // 4
                    inputKey != Key.D5 && // 5
                    inputKey != Key.D6 && // 6
                    inputKey != Key.D7 && // 7
                    inputKey != Key.D8 && // 8
                    inputKey != Key.D9 && // 9

                    inputKey != Key.NumPad0 && //NumberPad 0
                    inputKey != Key.NumPad1 && //NumberPad 1
                    inputKey != Key.NumPad2 && //NumberPad 2
                    inputKey != Key.NumPad3 && //NumberPad 3
                    inputKey != Key.NumPad4 && //NumberPad 4
                    inputKey != Key.NumPad5 && //NumberPad 5
                    inputKey != Key.NumPad6 && //NumberPad 6
                    inputKey != Key.NumPad7 && //NumberPad 7
                    inputKey != Key.NumPad8 && //NumberPad 8
                    inputKey != Key.NumPad9 && //NumberPad 9

                    inputKey != Key.OemPeriod && // Period '.'
                    inputKey != Key.Decimal && //single '.'

                    inputKey != Key.Back && // Back
                    inputKey != Key.Delete && //Delete
                    inputKey != Key.Tab && //Tab
                    inputKey != Key.Left && //Left Arrow
                    inputKey != Key.Right) //Right Arrow
                {
                    // Reached only for keys outside the allowed set of digits, numpad digits, both
                    // period keys, Back, Delete, Tab, Left and Right. Ctrl+A, C, V and X still
                    // pass. Pasted text is not filtered here; it is checked by the regex on focus
                    // loss or in ValidateMaster.
                    if (!((Keyboard.IsKeyDown(Key.LeftCtrl) || Keyboard.IsKeyDown(Key.RightCtrl)) && inputKey == Key.A) &&
                        !((Keyboard.IsKeyDown(Key.LeftCtrl) || Keyboard.IsKeyDown(Key.RightCtrl)) && inputKey == Key.C) &&
                        !((Keyboard.IsKeyDown(Key.LeftCtrl) || Keyboard.IsKeyDown(Key.RightCtrl)) && inputKey == Key.V) &&
                        !((Keyboard.IsKeyDown(Key.LeftCtrl) || Keyboard.IsKeyDown(Key.RightCtrl)) && inputKey == Key.X))
                    {
                        // Any Alt combination passes, whether it is one of the listed keys or not,
                        // so menu access keys and Alt+F4 keep working.
                        if ((Keyboard.IsKeyDown(Key.LeftAlt) || Keyboard.IsKeyDown(Key.RightAlt)) &&
                            (inputKey == Key.I ||
                            inputKey == Key.M ||
                            inputKey == Key.R ||
                            inputKey == Key.S ||
                            inputKey == Key.T ||
                            inputKey == Key.F4))
                        {
                            obj.Handled = false;
                        }

                        else if (Keyboard.IsKeyDown(Key.LeftAlt) || Keyboard.IsKeyDown(Key.RightAlt))
                        {
                            obj.Handled = false;
                        }

                        else
                        {
                            // Every other key is swallowed. For example, the letter a, Space, Home
                            // or End does nothing in the box.
                            obj.Handled = true;
                        }

                    }
                }
            }
            catch (Exception execp)
            {
                // Key handling errors are logged, and the key is left as it was.
                Logger.Logger.Log(execp);
            }
        }

        /// <summary>
        /// Method to handle on window closing event.
        /// </summary>
        /// <param name="obj">Cancel Event</param>
        private void OnClosing(CancelEventArgs obj)
        {
            this.IsWindowClose = true;
        }

        /// <summary>
        /// Method to execute communication setting command based on interface.
        /// </summary>
        /// <returns>Returns response as tuple of string and response type.</returns>
        public Tuple<string, ResponseTypes> CommunicationSettingCommand()
        {
            try
            {
                string gotcommandtype = string.Empty;
                if (PCSideInterfaceType == 0)
                {
                    // With interface 0, the command carries only timeout and retry.
                    gotcommandtype = CommonUtilityFunctionsForCWG.BuildCommunicationSettingCommand(this.Timeout, this.RetryTimes);
                }
                else if (this.GOTIPAddress != null)
                {
                    // For any non-zero interface with a non-null address, the command also carries
                    // the IP address and port. With a null address, the empty string is passed on
                    // unchanged.
                    gotcommandtype = CommonUtilityFunctionsForCWG.BuildCommunicationSettingCommand(this.GOTIPAddress, this.PeripheralSWCommunicationPortNo, this.Timeout, this.RetryTimes);
                }

                // Shows a wait cursor while the external setting command runs.
                Mouse.OverrideCursor = Cursors.Wait;
                Tuple<string, bool> communicationsettingcommandvalues = CommonUtilityFunctionsForCWG.ExecuteCommunicationSettingCommand(gotcommandtype);
                // The cursor is cleared here on success; if the call throws, the catch block
                // clears it before this method returns normally.
                Mouse.OverrideCursor = null;
                // The outcome is judged from the command's output text (Item1).
                Tuple<string, ResponseTypes> checkissettingsuccesful = CommonUtilityFunctionsForCWG.CheckIfCommunicationSettingIsSuccessfulNew(communicationsettingcommandvalues.Item1);
                return checkissettingsuccesful;
            }
            catch (Exception exception)
            {
                Mouse.OverrideCursor = null;
                Logger.Logger.Log(exception);
                // Any exception becomes OperationNotSuccesful with empty text, which
                // OnTestButtonClick reports with the generic failure message.
                return new Tuple<string, ResponseTypes>(string.Empty, ResponseTypes.OperationNotSuccesful);
            }
        }

        /// <summary>
        /// Method to execute communication test.
        /// </summary>
        public void CommunicationTestCommand()
        {
            try
            {
                // The test command takes no parameters. OnTestButtonClick calls this only after
                // the setting command returned Success.
                string commandtocheckcommunication = CommonUtilityFunctionsForCWG.BuildCommunicationTestCommand();
                Mouse.OverrideCursor = Cursors.Wait;
                Tuple<string, bool> communicationtestcommandvalues = CommonUtilityFunctionsForCWG.ExecuteCommunicationTestCommand(commandtocheckcommunication);
                // The same rule applies here: if the call throws, the catch block clears the
                // wait cursor, because this method handles the exception itself.
                Mouse.OverrideCursor = null;
                Tuple<string, bool> checkiscommdone = CommonUtilityFunctionsForCWG.CheckIfCommunicationTestIsSuccessful(communicationtestcommandvalues.Item1);

                // If the test fails, the returned text is shown when there is any; otherwise the
                // generic failure message is shown.
                if (checkiscommdone.Item2)
                {
                    this.dialogService.ShowMessageBox(Properties.Resources.CWGCommTestSuccessfulMsg, MessageTypes.Error);
                }
                else
                {
                    if (!string.IsNullOrEmpty(checkiscommdone.Item1))
                    {
                        this.dialogService.ShowMessageBox(checkiscommdone.Item1, MessageTypes.Error);
                    }
                    else
                    {
                        this.dialogService.ShowMessageBox(Properties.Resources.CWGOperationNotSuccessfulErrMsg, MessageTypes.Error);
                    }
                }
            }
            catch (Exception exception)
            {
                Mouse.OverrideCursor = null;
                Logger.Logger.Log(exception);
            }
        }
        #endregion
    }
}
