/*
 * Main window view model for a tool that runs in manual mode or in an auto mode with a tray icon.
 * It builds the child view models around shared model objects and handles loading, closing and
 * exiting. Static state ties the static exit path to the instance closing handler. When exit is
 * confirmed, ExitApplication sets _isExit, writes auto mode off and closes the main window, and
 * the OnClosing that follows skips its prompt and its tray-hiding steps. Settings live in
 * ToolSettingsData.Instance and ToolAutoModeSettingData.Instance and are written back to files
 * under the program data folder. Each write waits in a retry loop until IsFileLocked finds the
 * file free.
 */
using System;
using System.ComponentModel;
using System.IO;
using System.Threading;
using System.Windows;
using System.Windows.Input;
using System.Windows.Threading;
using GalaSoft.MvvmLight;
using GalaSoft.MvvmLight.CommandWpf;
using GalaSoft.MvvmLight.Messaging;
using MelbeFen.Helper;
using MelbeFen.IOView.ViewModel;
using MelbeFen.ProgressBar.ViewModel;
using MelbeFen.Service;
using MelbeFen.StatusView.ViewModel;
using MelbeFen.ToolbarView.ViewModel;
using MelbeFen.UserManagement.ViewModel;
using MelbeFen.UserManagement.View;
using Model;
using Model.Configuration;
using Model.Progress;
using Utilities;
using Utiities;
using Application = System.Windows.Application;
using Cursors = System.Windows.Input.Cursors;

namespace MelbeFen.MainWindow.ViewModel
{
    /// <summary>
    /// The main window view model class
    /// </summary>
    public class MainWindowViewModel : ViewModelBase
    {
        #region _isExit
        /// <summary>
        /// Static, so the static ExitApplication and the instance OnClosing see the same value.
        /// Once it is true, OnClosing neither asks about the log nor saves the config or hides to
        /// the tray.
        /// </summary>
        public static bool _isExit = false;
        /// <summary>
        /// Set to true when a normal close in auto mode is turned into hiding to the tray.
        /// </summary>
        public static bool IsNewMessage=false;
        /// <summary>
        /// Set just before ExitApplication shows the login dialog.
        /// </summary>
        public static bool IsCallFromExitContextMenu=false;
        #endregion
        #region Service Error
        internal static string ServiceStopErrorMessage=string.Empty;
        #endregion

        #region Properties

        /// <summary>
        /// Gets or sets the command for closing main window
        /// </summary>
        public ICommand ClosingCommand { get; set; }

        
        /// <summary>
        /// Gets or sets the command triggered when window is loaded
        /// </summary>
        public ICommand LoadedCommand { get; set; }

        /// <summary>
        ///  View Model for IOView Control
        /// </summary>
        public IOViewModel IOViewModel { get; set; }

        /// <summary>
        /// Gets or sets ExplorerViewModel View Model
        /// </summary>
        public ExplorerView.ViewModel.ExplorerViewModel ExplorerViewModel { get; set; }

        /// <summary>
        /// Gets or sets ToolbarViewModel Model
        /// </summary>
        public ToolBarViewModel ToolbarViewModel { get; set; }

        /// <summary>
        /// Gets or sets Status View Model
        /// </summary>
        public StatusViewModel StatusViewModel { get; set; }

        /// <summary>
        /// Gets or sets ProgressBar View model
        /// </summary>
        public ProgressBarViewModel ProgressBarViewModel { get; set; }

        /// <summary>
        /// Gets or sets Progress Indicator View model
        /// </summary>
        public ProgressIndicatorViewModel ProgressIndicatorViewModel { get; set; }
        #endregion

        #region Public Events and method
        /// <summary>
        /// Progress Start Event Handler
        /// </summary>
        public event EventHandler ProgressStartEventHandler;

        /// <summary>
        /// Wait Cursor Start Event Handler
        /// </summary>
        public event EventHandler WaitCursorStartEventHandler;

        /// <summary>
        /// Progress End Event Handler
        /// </summary>
        public event EventHandler ProgressEndEventHandler;

        /// <summary>
        /// Wait Cursor End Event Handler
        /// </summary>
        public event EventHandler WaitCursorEndEventHandler;

        /// <summary>
        /// Raises progress start event
        /// </summary>       
        internal void RaiseProgressStartEvent()
        {
            // Each Raise method invokes its event only when it has subscribers, passing this view
            // model as sender and an empty EventArgs.
            if (ProgressStartEventHandler != null)
            {
                var args = new EventArgs();
                ProgressStartEventHandler(this, args);
            }
        }
        /// <summary>
        /// Raises wait cursor start event
        /// </summary>       
        internal void RaiseWaitCursorStartEvent()
        {
            if (WaitCursorStartEventHandler != null)
            {
                var args = new EventArgs();
                WaitCursorStartEventHandler(this, args);
            }
        }
        /// <summary>
        /// Raises progress end event
        /// </summary>
        internal void RaiseProgressEndEvent()
        {
            if (ProgressEndEventHandler != null)
            {
                var args = new EventArgs();
                ProgressEndEventHandler(this, args);
            }
        }
        /// <summary>
        /// Raises wait cursor end event
        /// </summary>
        internal void RaiseWairCursorEndEvent()
        {
            if (WaitCursorEndEventHandler != null)
            {
                var args = new EventArgs();
                WaitCursorEndEventHandler(this, args);
            }
        }
        #endregion
        
        /// <summary>
        /// These models are shared. The toolbar and IO view models get the same explorer model, and
        /// the progress bar and IO view models get the same progress model.
        /// </summary>
        private ExplorerModel explorerModel = new ExplorerModel();
        ProgressBarModel progressbarModel = new ProgressBarModel();

        /// <summary>
        /// Constructor
        /// </summary>
        public MainWindowViewModel()
        {         
            //Creates command executed when window is loaded
            LoadedCommand = new RelayCommand(OnLoaded);

            //Creates ProgressBarViewModel object 
            ProgressBarViewModel = new ProgressBarViewModel(progressbarModel, this);
            // Both progress view models are built before IOViewModel because its constructor takes
            // them; reordering these lines would pass nulls.
            ProgressIndicatorViewModel = new ProgressIndicatorViewModel(this);

            //Creates Explorer View Model object
            ExplorerViewModel = new ExplorerView.ViewModel.ExplorerViewModel(true);

            //To handle toolbar button click operations
            ToolbarViewModel = new ToolBarViewModel(explorerModel);

            //Creates Status View Model object
            StatusViewModel = new StatusViewModel();

            //Creates IO View Model object
            IOViewModel = new IOViewModel(explorerModel, progressbarModel, ProgressBarViewModel, ProgressIndicatorViewModel);

            //Creates Closing command to handle closing event
            ClosingCommand = new RelayCommand<CancelEventArgs>(OnClosing);

        }
        /// <summary>
        /// Performs OnLoadActions
        /// </summary>
        private void OnLoaded()
        {
            App.ISOKPressedDouble = 0;
            // Sends the starting folder on the "FolderPath1" token to receivers registered there.
            // It sends the configured input folder if that is set and not empty, and the documents
            // path otherwise.
            if (ToolSettingsData.Instance.ConfigData.AppSettings.FolderDialogData.InputFolderPath != null && 
                ToolSettingsData.Instance.ConfigData.AppSettings.FolderDialogData.InputFolderPath != string.Empty)
            {
                Messenger.Default.Send(new PropertyChangedMessage<string>("",
                    ToolSettingsData.Instance.ConfigData.AppSettings.FolderDialogData.InputFolderPath, "FolderPath1"));
            }
            else
            {
                Messenger.Default.Send(new PropertyChangedMessage<string>("",
                    CommonUtilityData.MyDocumentPath, "FolderPath1"));
            }
        }

        /// <summary>
        /// Save config file when tool is closed.
        /// </summary>

        internal static void SaveConfigFile()
        {
            // Only UnauthorizedAccessException is caught and logged; any other error passes to the
            // caller.
            try
            {
                //When tool is closed we need to cleat project from ToolSettings.config
                if (File.Exists(CommonUtilityData.ProgramDataPath + CommonUtilityData.UserSettingFolderPath + CommonUtilityData.UserDataFile))
                {
                    if (ToolSettingsData.Instance.ConfigData != null)
                    {
                        // In manual mode a stored project login is cleared before saving. The path
                        // and user name become empty, and the password is stored as the encrypted
                        // form of an empty string. Nothing is cleared in auto mode or when the
                        // user name is already empty.
                        if (!ToolAutoModeSettingData.Instance.AutoModeConfigData.AutoModeSettings.AutoModeEnable)
                        {
                            if (ToolSettingsData.Instance.ConfigData.AppSettings.ProjectSetting.ProjectFileUserName != string.Empty)
                            {
                                ToolSettingsData.Instance.ConfigData.AppSettings.ProjectSetting.ProjectFilePath = string.Empty;
                                ToolSettingsData.Instance.ConfigData.AppSettings.ProjectSetting.ProjectFileUserName = string.Empty;
                                ToolSettingsData.Instance.ConfigData.AppSettings.ProjectSetting.ProjectFilePassword = CommonUtilityFunctions.GetEncryptedPassword(string.Empty);
                            }
                        }
                        // Up to 20 tries are made, and each locked check sleeps 300 ms. The write
                        // therefore waits about 6 seconds at most and is skipped if the file stays
                        // locked.
                        for (int i = 0; i < 20; i++)
                        {
                            if (!IsFileLocked(new FileInfo(CommonUtilityData.ProgramDataPath + CommonUtilityData.UserSettingFolderPath + CommonUtilityData.UserDataFile)))
                            {
                                ConfigFileIo.UpdateUserFile(ToolSettingsData.Instance.ConfigData);
                                break;
                            }
                        }
                        
                    }
                }
                else
                    MessageBox.Show(Properties.Resources.ToolSettingFileErrMsg, Properties.Resources.ToolName, MessageBoxButton.OK, MessageBoxImage.Information);
            }

            catch (UnauthorizedAccessException ex1)
            {
                Logger.Logger.Log(ex1);
            }
        }
        /// <summary>
        /// Closing takes one of three paths. A normal close in auto mode is cancelled and the
        /// window is hidden to the tray. In manual mode the user may first be asked whether to save
        /// the log, and can cancel the close; then the status-log files are deleted.
        /// </summary>
        private void OnClosing(CancelEventArgs e)
        {
            // Both IO flags are set before any prompt, so they stay set even if the close is then
            // cancelled.
            IOViewModel.EnterKeyPressed = true;
            IOViewModel.EnterKeyPressedOutput = true;
            if (ToolSettingsData.Instance.ConfigData.AppSettings.StatusLog.SaveLogFile)
            {
                // The save prompt appears only when log saving is on, auto mode is off, the start
                // argument is not "auto" (compared case-insensitively), and no exit is in
                // progress.
                if (!ToolAutoModeSettingData.Instance.AutoModeConfigData.AutoModeSettings.AutoModeEnable && (App.IsStartFromStartUp.ToLower() != "auto") && !_isExit)
                {
                    DialogService objDialog = new DialogService();
                    MessageBoxResult result = objDialog.ShowYesNoCancelMsgBox(Properties.Resources.StatusLogSave, MessageTypes.Information);

                    if (result == System.Windows.MessageBoxResult.Yes)
                    {
                        // Messenger sends synchronously, so the recipient's handling has finished
                        // when IsSaveCancelled is read, and a cancelled save cancels the close.
                        // Answering No skips saving and continues closing.
                        Messenger.Default.Send(new GalaSoft.MvvmLight.Messaging.NotificationMessage<string>(Properties.Resources.WarningMsg, string.Empty),
                                                            Properties.Resources.TokenSaveStatusLog);
                        if (StatusViewModel.IsSaveCancelled)
                            e.Cancel = true;
                    }
                    else if (result == System.Windows.MessageBoxResult.Cancel)
                    {
                        e.Cancel = true;
                    }
                }
            }
            // A cancelled close leaves the settings and log files untouched.
            if (e.Cancel)
                return;
            try
            {
                // This block is skipped during ExitApplication, so the window really closes
                // instead of hiding.
                if (!_isExit)
                {
                    SaveConfigFile();
                    if (ToolAutoModeSettingData.Instance.AutoModeConfigData.AutoModeSettings.AutoModeEnable)
                    {
                        if (File.Exists(CommonUtilityData.ProgramDataPath + CommonUtilityData.UserSettingFolderPath + CommonUtilityData.AutoModeSettingFile))
                        {
                            if (ToolAutoModeSettingData.Instance.AutoModeConfigData != null)
                            {
                                // Marks the stored auto config as not in manual mode, requests
                                // that the status log be cleared, and resets the last start time
                                // to DateTime.MinValue. It then writes the config using the same
                                // 20-try wait as SaveConfigFile.
                                for (int i = 0; i < 20; i++)
                                {
                                    if (!IsFileLocked(new FileInfo(CommonUtilityData.ProgramDataPath + CommonUtilityData.UserSettingFolderPath + CommonUtilityData.AutoModeSettingFile)))
                                    {
                                        ToolAutoModeSettingData.Instance.AutoModeConfigData.IsCurrentlyInManualMode = false;
                                        ToolAutoModeSettingData.Instance.AutoModeConfigData.ClearStatusLog = true;
                                        ToolAutoModeSettingData.Instance.AutoModeConfigData.LastExecutionStartedOn = DateTime.MinValue;
                                        AutoModeSettingFileIO.UpdateAutoConfigFile(ToolAutoModeSettingData.Instance.AutoModeConfigData);
                                        break;
                                    }
                                }
                            }
                        }
                        else
                        {
                            // If the auto-mode settings file is missing, the application is shut
                            // down instead of hidden.
                            MessageBox.Show(Properties.Resources.ToolSettingFileErrMsg, Properties.Resources.ToolName, MessageBoxButton.OK, MessageBoxImage.Information);
                            Application.Current.Shutdown();
                            return;
                        }
                        // Shows the auto-mode icon and a 2000 ms balloon, and enables tray menu
                        // items 0 and 1, which ExitApplication disables while it runs.
                        ShowNotifications.NotifyIcon.Visible = true;
                        ShowNotifications.NotifyIcon.Icon = Properties.Resources.AutoModeON;
                        ShowNotifications.NotifyIcon.BalloonTipIcon = System.Windows.Forms.ToolTipIcon.Info;
                        ShowNotifications.NotifyIcon.BalloonTipText = Properties.Resources.GTReportingSwithAutoModeInfoMsg;
                        ShowNotifications.NotifyIcon.ShowBalloonTip(2000);
                        ShowNotifications.NotifyIcon.ContextMenuStrip.Items[0].Enabled = true;
                        ShowNotifications.NotifyIcon.ContextMenuStrip.Items[1].Enabled = true;
                        Messenger.Default.Send(new NotificationMessage<string>(Properties.Resources.GTReportingSwithAutoModeInfoMsg, string.Empty),
                            CommonUtilityData.TokenUpdateInfoStatus);
                        // Cancelling the close keeps the window alive and only hides it. Messages
                        // are then sent on the save-log and clear-log tokens.
                        e.Cancel = true;
                        IsNewMessage = true;
                        Messenger.Default.Send(new NotificationMessage<string>("",string.Empty), "Token_SaveStatusLoogInAutoMode");
                        Messenger.Default.Send(new NotificationMessage<string>("", string.Empty), "Token_ClearStatusLog");
                        Application.Current.MainWindow.Hide();
                    }
                }
                // Read after the auto block, so in auto mode the status-log files are kept. In
                // manual mode, or after ExitApplication has switched auto mode off, every
                // StatusLog_*.txt file in the settings folder is deleted.
                if (!ToolAutoModeSettingData.Instance.AutoModeConfigData.AutoModeSettings.AutoModeEnable)
                {
                    foreach (var file in Directory.GetFiles(CommonUtilityData.ProgramDataPath + CommonUtilityData.UserSettingFolderPath , "StatusLog_*.txt"))
                    {
                        File.Delete(file);
                    }
                }
            }
            catch(Exception ex)
            {
                // An exception in the save or delete steps is logged, and the close goes ahead
                // unless it was already cancelled.
                Logger.Logger.Log(ex);
            }
        }

        /// <summary>
        /// async void, so callers cannot await it and its own catch receives its errors. Tray items
        /// 0 and 1 are disabled while it runs and enabled again on every path except an exception.
        /// </summary>
        public static async void ExitApplication()
        {
            try
            {
                ShowNotifications.NotifyIcon.ContextMenuStrip.Items[0].Enabled = false;
                ShowNotifications.NotifyIcon.ContextMenuStrip.Items[1].Enabled = false;

                // The auto-mode config is first reloaded from disk so the check below uses the
                // stored state. If the file is missing or stays locked, the copy already in memory
                // is used.
                if (File.Exists(CommonUtilityData.ProgramDataPath + CommonUtilityData.UserSettingFolderPath + CommonUtilityData.AutoModeSettingFile))
                {
                    for (int i = 0; i < 20; i++)
                    {
                        if (!IsFileLocked(new FileInfo(CommonUtilityData.ProgramDataPath + CommonUtilityData.UserSettingFolderPath + CommonUtilityData.AutoModeSettingFile)))
                        {
                            AutoModeConfig autoModedata = AutoModeSettingFileIO.ReadUserFile();
                            ToolAutoModeSettingData.Instance.AutoModeConfigData = autoModedata;
                            break;
                        }

                    }
                }

                // While a conversion runs in auto mode, exit is refused with a message.
                if (ToolAutoModeSettingData.Instance.AutoModeConfigData.AutoModeSettings.AutoModeEnable && ToolAutoModeSettingData.Instance.AutoModeConfigData.IsConversionRunninginAutoMode == true)
                {
                    System.Windows.MessageBox.Show(Properties.Resources.GTToolConversionWarMsg, Properties.Resources.ToolName, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Information);
                    ShowNotifications.NotifyIcon.ContextMenuStrip.Items[0].Enabled = true;
                    ShowNotifications.NotifyIcon.ContextMenuStrip.Items[1].Enabled = true;
                    return;
                }

                ICustomDialogService _dialogservice = new DialogService();
                // With user login enabled and an auto-mode user stored, a login dialog is shown
                // instead of the confirmation, and IsCallFromExitContextMenu is set first.
                if (ToolUserSettingData.UserMgt.EnableUserLogin && !string.IsNullOrEmpty(ToolAutoModeSettingData.Instance.AutoModeConfigData.AutoModeUser))
                {
                    IsCallFromExitContextMenu = true;
                    LoginWindowViewModel objvm = new LoginWindowViewModel(_dialogservice);
                    _dialogservice.ShowDialogExt(typeof(MelbeFen.UserManagement.View.LoginWindow), objvm);
                }
                else
                {
                    // Order matters here. _isExit is set before SetAutoModeFalseandNotifyIcon
                    // closes the window, so the OnClosing it triggers skips the prompt and the
                    // tray hiding. With auto mode now off, that OnClosing deletes the status logs,
                    // and SaveConfigFile runs afterwards.
                    bool result = await _dialogservice.ShowYesNoMessagBox(Properties.Resources.ApplicationExitInfoMsgForAutoMode, MessageTypes.Information);
                    if (result)
                    {
                        _isExit = true;
                        ShowNotifications.NotifyIcon.ContextMenuStrip.Items[0].Enabled = false;
                        ShowNotifications.NotifyIcon.ContextMenuStrip.Items[1].Enabled = false;
                        SetAutoModeFalseandNotifyIcon();
                        SaveConfigFile();
                    }
                }
                // Runs after either branch, including a No answer, so the tray items are usable
                // again once the dialog ends.
                ShowNotifications.NotifyIcon.ContextMenuStrip.Items[0].Enabled = true;
                ShowNotifications.NotifyIcon.ContextMenuStrip.Items[1].Enabled = true;
            }
            catch (Exception ex)
            {
                Logger.Logger.Log(ex);
            }
        }
        public static void SetAutoModeFalseandNotifyIcon()
        {
            // Turns auto mode off in memory first and then writes it using the 20-try wait. The
            // main window is closed whether or not the write happened.
            ToolAutoModeSettingData.Instance.AutoModeConfigData.ClearStatusLog = true;
            ToolAutoModeSettingData.Instance.AutoModeConfigData.AutoModeSettings.AutoModeEnable = false;
            ToolAutoModeSettingData.Instance.AutoModeConfigData.IsConversionRunninginAutoMode = false;
            ToolAutoModeSettingData.Instance.AutoModeConfigData.LastExecutionStartedOn = DateTime.MinValue;
            if (File.Exists(CommonUtilityData.ProgramDataPath + CommonUtilityData.UserSettingFolderPath + CommonUtilityData.AutoModeSettingFile))
            {
                if (ToolAutoModeSettingData.Instance.AutoModeConfigData != null)
                {
                    for (int i = 0; i < 20; i++)
                    {
                        if (!IsFileLocked(new FileInfo(CommonUtilityData.ProgramDataPath + CommonUtilityData.UserSettingFolderPath + CommonUtilityData.AutoModeSettingFile)))
                        {
                            AutoModeSettingFileIO.UpdateAutoConfigFile(ToolAutoModeSettingData.Instance.AutoModeConfigData);
                            break;
                        }
                    }
                }
            }
            Application.Current.MainWindow.Close();
        }
        
        /// <summary>
        /// Reports whether the file can be opened for exclusive read and write. Any IOException,
        /// including a missing file, counts as locked after a 300 ms sleep, and that sleep is what
        /// spaces out the callers' 20-try loops.
        /// </summary>
        public static bool IsFileLocked(FileInfo file)
        {
            try
            {
                using (FileStream stream = file.Open(FileMode.Open, FileAccess.ReadWrite, FileShare.None))
                {
                    stream.Close();
                }
            }
            catch (IOException)
            {
                //the file is unavailable because it is:
                //still being written to
                //or being processed by another thread
                //or does not exist (has already been processed)
                Thread.Sleep(300);
                return true;
            }

            //file is not locked
            return false;
        }
    }
    
}
