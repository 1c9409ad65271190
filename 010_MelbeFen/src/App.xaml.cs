/*
 * Starts the WPF application and decides, from a single-instance check and the first command-line
 * argument, whether to run interactively, run hidden in the tray for scheduled auto-mode
 * conversion, or tell the user and exit. OnStartup loads the auto-mode, user and user-management
 * settings into the shared singletons ToolAutoModeSettingData, ToolSettingsData and
 * ToolUserSettingData. It then asks about unusable logo files and unacceptable header or footer
 * text, and finally shows a login dialog or the main window with its tray icon. ShowMainWindow
 * handles reopening from the tray, and ReadStatusLog replays the saved status log to listeners
 * over MVVM Light Messenger tokens. Helpers that end startup set _startupAborted, because
 * Current.Shutdown lets the calling code keep running, and OnStartup checks that flag after each
 * of them.
 */
using C1.C1Pdf;
using GalaSoft.MvvmLight.Messaging;
using MelbeFen.Helper;
using MelbeFen.MainWindow.View;
using MelbeFen.Properties;
using MelbeFen.Service;
using MelbeFen.UserManagement.View;
using MelbeFen.UserManagement.ViewModel;
using Logger;
using Model;
using Model.Configuration;
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Management;
using System.Runtime.Serialization;
using System.Threading;
using System.Windows;
using Utilities;
using Utiities;
using Application = System.Windows.Application;
using MessageBox = System.Windows.MessageBox;

namespace MelbeFen
{
    /// <summary>
    /// Interaction logic for App.xaml
    /// </summary>
    public partial class App : Application
    {
        /// <summary>
        /// Holds the object SingleInstance.Take returns; keeping it in a static field keeps it
        /// referenced for the life of the process.
        /// </summary>
        private static System.Threading.Mutex _mutex = null;
        /// <summary>
        /// Copy of the first command-line argument, set by OnStartup. LoadUserData and
        /// ShowMainWindow lower-case it and compare it with "auto" to tell a scheduled start from a
        /// manual one; it stays empty when the program is launched with no argument.
        /// </summary>
        public static string IsStartFromStartUp = string.Empty;
        /// <summary>
        /// Incremented by ShowMainWindow each time it shows the main window, and reset to 0 when
        /// the window opens while the loaded auto-mode data says the tool was not in manual mode.
        /// </summary>
        public static int ISOKPressedDouble = 0;
        public static bool StoredLang = false;
        /// <summary>
        /// Set to true only by CreateContextMenu. While it is false and user login is enabled,
        /// ShowMainWindow builds the main window and the tray icon itself, which is how the login
        /// path, where OnStartup creates neither, gets them.
        /// </summary>
        private bool _isLoggedIn;
        /// <summary>
        /// True only while ShowMainWindow has its tray-opened login dialog open; during that time a
        /// ShowMainWindow(false) call shows the window instead of hiding it under an "auto" start.
        /// </summary>
        private bool isOpenFromContextMenuCalled;
        /// <summary>
        /// Set by LoadUserData, LoadUserMgtSettingData and validateHeaderFooterSettings whenever
        /// they call Current.Shutdown. Because Shutdown returns to the caller, OnStartup checks
        /// this flag after each of those calls and returns before it creates any window.
        /// </summary>
        private bool _startupAborted;

        /// <summary>
        /// Runs once at launch, and the order of its steps matters: the single-instance check comes
        /// first, then the settings files are checked and loaded, then the logo and header/footer
        /// questions, then user management, and only then a login dialog or main window. Only
        /// SerializationException is caught here; any other exception from the settings readers
        /// propagates out of this method.
        /// </summary>
        protected override void OnStartup(StartupEventArgs e)
        {
            // The report engine's font lookup before any PDF is drawn, the status log's included:
            // PDFsharp takes no other after its first font.
            GTReportConverter.GTReportGenerator.SetFontResolvers();

            // Each flag starts true and is cleared only when IsLogoExtentionCorrect returns
            // ErrMessageTypes.ImageFileCorrupted for that side; any other return code leaves that
            // side counted as usable.
            bool InsertLogo = true;
            bool InsertLogoCenter = true;
            bool InsertLogoRight = true;
            // Environment.GetCommandLineArgs puts the executable path at index 0, so index 1 is
            // the first real argument and the only one this method reads.
            string[] CmdLineArg = Environment.GetCommandLineArgs();
            // This local hides the static field of the same name. OnStartup compares the local,
            // and the value is copied into App.IsStartFromStartUp for the other methods. With no
            // argument both stay empty, and every "auto" comparison then takes the manual path.
            string IsStartFromStartUp = string.Empty;

            // Only a launch with at least one argument changes the static field; otherwise it
            // keeps its empty default.
            if (CmdLineArg.Length > 1)
            {
                IsStartFromStartUp = CmdLineArg[1];
                App.IsStartFromStartUp = IsStartFromStartUp;
            }
            
            bool ifNotCreated;
            // The out flag picks the branch below: false leads to the message-and-exit branch,
            // true to the full startup.
            _mutex = SingleInstance.Take(out ifNotCreated);
                      
            try
            {
                // When the flag reports another instance, this process only shows a message and
                // exits; it never creates a window or tray icon. Which message appears depends on
                // the settings files and on the running copy's manual-mode flag, and an "auto"
                // start gets no message at all.
                if (!ifNotCreated)
                {
                    // The user data file is present but the auto-mode file is not.
                    // GetLanguageSettings needs both files to read the saved language, so here it
                    // takes its text choice from Settings.Default.Lang.
                    if (!File.Exists(CommonUtilityData.ProgramDataPath + CommonUtilityData.UserSettingFolderPath + CommonUtilityData.AutoModeSettingFile) && File.Exists(CommonUtilityData.ProgramDataPath + CommonUtilityData.UserSettingFolderPath + CommonUtilityData.UserDataFile))
                    {
                        // Shows the environment message first; GetStatuslogFormat then reloads the
                        // user settings into the shared ConfigData.
                        GetLanguageSettings();
                        GetStatuslogFormat();
                        Current.Shutdown();
                    }
                    else
                    {
                        // Loads the auto-mode data only if nothing has filled it yet;
                        // LoadAutoModeSettingData reads nothing if all 20 of its lock checks find
                        // the file locked.
                        if (ToolAutoModeSettingData.Instance.AutoModeConfigData == null)
                        {
                            LoadAutoModeSettingData();
                        }

                        // IsCurrentlyInManualMode comes from the auto-mode file, which
                        // ShowMainWindow and the auto-start path write back. When it is false, the
                        // auto-mode variant of the already-running message is shown.
                        if (!ToolAutoModeSettingData.Instance.AutoModeConfigData.IsCurrentlyInManualMode)
                        {
                            if (IsStartFromStartUp.ToLower() != "auto")
                            {
                                // A second copy started with "auto" stays silent in both modes.
                                GetApplicationMessageForAutoMode();
                            }
                        }
                        else
                        {
                            if (IsStartFromStartUp.ToLower() != "auto")
                            {
                                // LoadUserData applies the saved language to the current thread
                                // before the already-running message is chosen and shown.
                                this.LoadUserData();
                                GetApplicationMessage();
                            }
                        }
                    }

                    Current.Shutdown();
                    return;
                }
                else
                {
                    // A first start puts the shipped settings files in place.
                    ConfigFileIo.InstallDefaultSettingsFiles();

                    // Full startup needs all three files: user management, user data and auto-mode
                    // settings. If any of them is still absent after the defaults are installed, a
                    // manual start shows the environment message and an "auto" start exits
                    // silently.
                    if (!File.Exists(CommonUtilityData.ProgramDataPath + CommonUtilityData.UserSettingFolderPath + CommonUtilityData.UserManagementFile)
                        || !File.Exists(CommonUtilityData.ProgramDataPath + CommonUtilityData.UserSettingFolderPath + CommonUtilityData.UserDataFile)
                        || !File.Exists(CommonUtilityData.ProgramDataPath + CommonUtilityData.UserSettingFolderPath + CommonUtilityData.AutoModeSettingFile))
                    {
                        if (IsStartFromStartUp.ToLower() != "auto")
                        {
                            GetLanguageSettings();
                        }

                        Current.Shutdown();
                        return;
                    }

                    // Loaded before base.OnStartup, because the next check and the auto-start path
                    // further down read AutoModeSettings from it.
                    LoadAutoModeSettingData();

                    // A scheduled start with auto mode switched off exits before anything is
                    // shown.
                    if (!ToolAutoModeSettingData.Instance.AutoModeConfigData.AutoModeSettings.AutoModeEnable && IsStartFromStartUp.ToLower() == "auto")
                    {
                        Current.Shutdown();
                        return;
                    }

                    // base.OnStartup raises the Startup event; every early exit above returns
                    // before it is reached.
                    base.OnStartup(e);

                    // Reads the user settings and sets the thread culture. On an access error
                    // during a manual start it sets _startupAborted, which is checked next.
                    LoadUserData();

                    if (_startupAborted)
                    {
                        return;
                    }

                    // The logo and header/footer checks can ask Yes/No questions, so they run only
                    // for manual starts; an "auto" start carries on with the settings exactly as
                    // loaded.
                    if (IsStartFromStartUp.ToLower() != "auto")
                    {
                        // When logos are turned on, each enabled side's file is checked; when they
                        // are off, the else branch below clears every logo flag and path.
                        if (ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.InsertLogo)
                        {
                            if (ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogo)
                            {
                                // Path.GetFileName followed by Path.GetExtension gives the
                                // extension with its dot, so "logo.png" yields ".png". That
                                // extension is passed to IsLogoExtentionCorrect together with the
                                // full path.
                                int leftLogo = CommonUtilityFunctions.IsLogoExtentionCorrect(Path.GetExtension(Path.GetFileName(ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogoPath)), ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogoPath);

                                // Only this one return code marks the side as unusable.
                                if (leftLogo == (int)ErrMessageTypes.ImageFileCorrupted)
                                {
                                    InsertLogo = false;
                                }
                            }

                            if (ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogo)
                            {
                                int centreLogo = CommonUtilityFunctions.IsLogoExtentionCorrect(Path.GetExtension(Path.GetFileName(ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogoPath)),ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogoPath);

                                if (centreLogo == (int)ErrMessageTypes.ImageFileCorrupted)
                                {
                                    InsertLogoCenter = false;
                                }
                            }

                            if (ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogo)
                            {
                                int RightLogo = CommonUtilityFunctions.IsLogoExtentionCorrect(Path.GetExtension(Path.GetFileName(ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogoPath)),ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogoPath);

                                if (RightLogo == (int)ErrMessageTypes.ImageFileCorrupted)
                                {
                                    InsertLogoRight = false;
                                }
                            }

                            // Failures are reported by a single question. All three sides are
                            // tested first, then the pairs left+center, center+right and
                            // left+right, then single sides, each as an else-if of the one before.
                            // For example, if left and right are enabled and broken but center is
                            // fine, the left+right branch asks about those two paths.
                            if (ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogo && !InsertLogo && ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogo && !InsertLogoCenter && ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogo && !InsertLogoRight)
                            {
                                // Yes turns logos off altogether and clears all three paths; No
                                // shuts the application down. These changes stay in memory and
                                // reach the user file through SaveUserData in OnExit.
                                if (MessageBox.Show(String.Format(MelbeFen.Properties.Resources.InitialLogoCheck3, ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogoPath, ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogoPath, ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogoPath), MelbeFen.Properties.Resources.ToolName, MessageBoxButton.YesNo, MessageBoxImage.Warning) == MessageBoxResult.Yes)
                                {
                                    ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.InsertLogo = false;
                                    ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogo = false;
                                    ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogoPath = string.Empty;
                                    ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogo = false;
                                    ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogoPath = string.Empty;
                                    ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogo = false;
                                    ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogoPath = string.Empty;
                                }
                                else
                                {
                                    // Returning here ends OnStartup directly, so _startupAborted
                                    // is not needed on this path.
                                    Current.Shutdown();
                                    return;
                                }
                            }
                            else
                            {
                                // Pairs are tried only when the three-side case did not match.
                                if (ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogo && !InsertLogo && ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogo && !InsertLogoCenter)
                                {
                                    if (MessageBox.Show(String.Format(MelbeFen.Properties.Resources.InitialLogoCheck2, ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogoPath, ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogoPath), MelbeFen.Properties.Resources.ToolName, MessageBoxButton.YesNo, MessageBoxImage.Warning) == MessageBoxResult.Yes)
                                    {
                                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogo = false;
                                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogoPath = string.Empty;
                                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogo = false;
                                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogoPath = string.Empty;
                                        // Unlike the three-side case, a pair or a single side
                                        // clears only those sides. DisableLogo then turns
                                        // InsertLogo off only if no side is still enabled and none
                                        // of the three stored paths names an existing file.
                                        DisableLogo();
                                    }
                                    else
                                    {
                                        Current.Shutdown();
                                        return;
                                    }
                                }
                                else if (ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogo && !InsertLogoCenter && ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogo && !InsertLogoRight)
                                {
                                    if (MessageBox.Show(String.Format(MelbeFen.Properties.Resources.InitialLogoCheck2, ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogoPath, ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogoPath), MelbeFen.Properties.Resources.ToolName, MessageBoxButton.YesNo, MessageBoxImage.Warning) == MessageBoxResult.Yes)
                                    {
                                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogo = false;
                                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogoPath = string.Empty;
                                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogo = false;
                                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogoPath = string.Empty;
                                        DisableLogo();
                                    }
                                    else
                                    {
                                        Current.Shutdown();
                                        return;
                                    }
                                }
                                else if (ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogo && !InsertLogo && ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogo && !InsertLogoRight)
                                {
                                    if (MessageBox.Show(String.Format(MelbeFen.Properties.Resources.InitialLogoCheck2, ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogoPath, ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogoPath), MelbeFen.Properties.Resources.ToolName, MessageBoxButton.YesNo, MessageBoxImage.Warning) == MessageBoxResult.Yes)
                                    {
                                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogo = false;
                                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogoPath = string.Empty;
                                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogo = false;
                                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogoPath = string.Empty;
                                        DisableLogo();
                                    }
                                    else
                                    {
                                        Current.Shutdown();
                                        return;
                                    }
                                }
                                else if (ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogo && !InsertLogo)
                                {
                                    // Single-side questions use InitialLogoCheck1 with one path,
                                    // while pair questions use InitialLogoCheck2 with two.
                                    if (MessageBox.Show(String.Format(MelbeFen.Properties.Resources.InitialLogoCheck1, ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogoPath), MelbeFen.Properties.Resources.ToolName, MessageBoxButton.YesNo, MessageBoxImage.Warning) == MessageBoxResult.Yes)
                                    {
                                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogo = false;
                                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogoPath = string.Empty;
                                        DisableLogo();
                                    }
                                    else
                                    {
                                        Current.Shutdown();
                                        return;
                                    }
                                }
                                else if (ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogo && !InsertLogoCenter)
                                {
                                    if (MessageBox.Show(String.Format(MelbeFen.Properties.Resources.InitialLogoCheck1, ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogoPath), MelbeFen.Properties.Resources.ToolName, MessageBoxButton.YesNo, MessageBoxImage.Warning) == MessageBoxResult.Yes)
                                    {
                                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogo = false;
                                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogoPath = string.Empty;
                                        DisableLogo();
                                    }
                                    else
                                    {
                                        Current.Shutdown();
                                        return;
                                    }
                                }
                                else if (ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogo && !InsertLogoRight)
                                {
                                    if (MessageBox.Show(String.Format(MelbeFen.Properties.Resources.InitialLogoCheck1, ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogoPath), MelbeFen.Properties.Resources.ToolName, MessageBoxButton.YesNo, MessageBoxImage.Warning) == MessageBoxResult.Yes)
                                    {
                                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogo = false;
                                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogoPath = string.Empty;
                                        DisableLogo();
                                    }
                                    else
                                    {
                                        Current.Shutdown();
                                        return;
                                    }
                                }
                            }
                        }
                        else
                        {
                            // Logos are off in the settings, so every side flag and path is
                            // cleared to match.
                            ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.InsertLogo = false;
                            ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogo = false;
                            ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogoPath = string.Empty;
                            ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogo = false;
                            ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogoPath = string.Empty;
                            ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogo = false;
                            ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogoPath = string.Empty;
                        }
                        // Checks the header and footer text. If the user declines a fix, it sets
                        // _startupAborted and shuts down, so the flag is checked straight
                        // afterwards.
                        validateHeaderFooterSettings();

                        if (_startupAborted)
                        {
                            return;
                        }
                    }

                    // Runs only after the questions above have passed; a failed read sets
                    // _startupAborted, which is checked next.
                    LoadUserMgtSettingData();

                    if (_startupAborted)
                    {
                        return;
                    }

                    Utiities.CommonUtilityFunctions.ReadToolVersion(MelbeFen.Properties.Resources.ToolName);

                    // With login enabled, a manual start shows only the login dialog here. No main
                    // window or tray icon is created on this path, and _isLoggedIn stays false, so
                    // a later ShowMainWindow call builds them.
                    if (ToolUserSettingData.UserMgt.EnableUserLogin && IsStartFromStartUp.ToLower() != "auto")
                    {
                        // The dialog gets its own DialogService and view model and is shown
                        // through ShowDialogExt.
                        ICustomDialogService dialogService = new DialogService();
                        LoginWindowViewModel viewModel = new LoginWindowViewModel(dialogService);
                        dialogService.ShowDialogExt(typeof(LoginWindow), viewModel);
                    }
                    else
                    {
                        // Without login, or on an "auto" start, the main window and tray icon are
                        // created here. CreateContextMenu must come after the icon exists because
                        // it sets the icon's menu. ShowMainWindow(false) then hides the window for
                        // an "auto" start and shows it otherwise.
                        MainWindow = new MvvmView1();

                        // The static NotifyIcon is shared through ShowNotifications; it starts
                        // with the auto-mode-off image and becomes visible only on the auto-start
                        // path below.
                        ShowNotifications.NotifyIcon = new System.Windows.Forms.NotifyIcon();
                        ShowNotifications.NotifyIcon.Icon = MelbeFen.Properties.Resources.AutoModeOFF;
                        CreateContextMenu();
                        ShowMainWindow(false);

                        // An "auto" start with auto mode on puts the tool into auto mode. The
                        // window is hidden, the manual and running flags are cleared and written
                        // to the auto-mode file, and the tray icon appears with the auto-mode-on
                        // image. ShowMainWindow(false) above had set IsCurrentlyInManualMode to
                        // true and written it, so this write replaces that value.
                        if (CmdLineArg.Length > 1 && IsStartFromStartUp.ToLower() == "auto")
                        {
                            if (ToolAutoModeSettingData.Instance.AutoModeConfigData.AutoModeSettings.AutoModeEnable)
                            {
                                Application.Current.MainWindow.Hide();

                                ToolAutoModeSettingData.Instance.AutoModeConfigData.IsCurrentlyInManualMode = false;
                                ToolAutoModeSettingData.Instance.AutoModeConfigData.IsConversionRunninginAutoMode = false;

                                if (File.Exists(CommonUtilityData.ProgramDataPath + CommonUtilityData.UserSettingFolderPath + CommonUtilityData.AutoModeSettingFile))
                                {
                                    if (ToolAutoModeSettingData.Instance.AutoModeConfigData != null)
                                    {
                                        // Makes up to 20 lock checks with no pause between them.
                                        // The file is written on the first check that finds it
                                        // unlocked, and not at all if every check finds it locked.
                                        for (int i = 0; i < 20; i++)
                                        {
                                            if (!MelbeFen.MainWindow.ViewModel.MainWindowViewModel.IsFileLocked(new FileInfo(CommonUtilityData.ProgramDataPath + CommonUtilityData.UserSettingFolderPath + CommonUtilityData.AutoModeSettingFile)))
                                            {
                                                AutoModeSettingFileIO.UpdateAutoConfigFile(ToolAutoModeSettingData.Instance.AutoModeConfigData);
                                                break;
                                            }
                                        }
                                    }
                                }

                                ShowNotifications.NotifyIcon.Visible = true;
                                ShowNotifications.NotifyIcon.Icon = MelbeFen.Properties.Resources.AutoModeON;

                                // The tool's timer converts at each due time of the schedule, as once
                                // the auto-mode dialog's OK has started it.
                                if (AutoModeTimer.timerStarted == false)
                                {
                                    // timerStarted keeps this path from starting the timer a
                                    // second time in the same process.
                                    AutoModeTimer.start();
                                }
                            }
                            else
                            {
                                Current.Shutdown();
                            }
                        }
                    }

                }
            }
            catch (SerializationException ex)
            {
                // Only a serialization failure in a settings file is caught here: the environment
                // message comes first, then the settings-file error message, then the exception is
                // logged and the application shuts down.
                GetLanguageSettings();

                MessageBox.Show(MelbeFen.Properties.Resources.ToolSettingFileErrMsg, MelbeFen.Properties.Resources.ToolName, MessageBoxButton.OK, MessageBoxImage.Information);

                Logger.Logger.Log(ex);
                Current.Shutdown();
            }
        }

        protected override void OnExit(ExitEventArgs e)
        {
            // Saves the user settings first, then removes the tray icon, then sends the
            // save-message-log notification under TokenSaveMessageLog; base.OnExit runs last.
            SaveUserData();

            // The icon is hidden, disposed and its static reference set to null. The null check
            // covers exits where no icon was ever created, such as the second-instance and
            // early-exit paths.
            if (ShowNotifications.NotifyIcon != null)
            {
                ShowNotifications.NotifyIcon.Visible = false;
                ShowNotifications.NotifyIcon.Dispose();
                ShowNotifications.NotifyIcon = null;
            }

            Messenger.Default.Send(new GalaSoft.MvvmLight.Messaging.NotificationMessage<string>("Message", string.Empty), MelbeFen.Properties.Resources.TokenSaveMessageLog);

            base.OnExit(e);
        }

        /// <summary>
        /// Shows or restores the main window. IsOpenFromSystemTray is true from the tray menu's
        /// Open item and false from OnStartup. The method reloads the auto-mode file first, so its
        /// decisions use the file's current flags rather than those loaded at startup, and it ends
        /// by writing the auto-mode data back.
        /// </summary>
        public void ShowMainWindow(bool IsOpenFromSystemTray)
        {
            try
            {
                LoadAutoModeSettingData();

                // Opening from the tray while an auto-mode conversion is running only shows a
                // warning. The return leaves the method before the write-back at the end, so the
                // file is not rewritten.
                if (ToolAutoModeSettingData.Instance.AutoModeConfigData.AutoModeSettings.AutoModeEnable && IsOpenFromSystemTray && ToolAutoModeSettingData.Instance.AutoModeConfigData.IsConversionRunninginAutoMode)
                {
                    MessageBox.Show(MelbeFen.Properties.Resources.GTToolConversionWarMsg, MelbeFen.Properties.Resources.ToolName, MessageBoxButton.OK, MessageBoxImage.Information);
                    return;
                }
                else
                {
                    // Opening from the tray with no conversion running switches to manual mode.
                    // The status log is replayed into the window, both tray menu items are
                    // disabled, and LastExecutionStartedOn is reset to DateTime.MinValue. Index 0
                    // is Open and index 1 is Exit, in the order CreateContextMenu adds them.
                    if (IsOpenFromSystemTray && !ToolAutoModeSettingData.Instance.AutoModeConfigData.IsConversionRunninginAutoMode)
                    {
                        ReadStatusLog();

                        ShowNotifications.NotifyIcon.ContextMenuStrip.Items[0].Enabled = false;
                        ShowNotifications.NotifyIcon.ContextMenuStrip.Items[1].Enabled = false;

                        // Messenger delivers this synchronously after the replay, so the
                        // switch-to-manual entry arrives after the replayed entries.
                        Messenger.Default.Send(new GalaSoft.MvvmLight.Messaging.NotificationMessage<string>(MelbeFen.Properties.Resources.GRTSwitchmanuleModefromAutomode, string.Empty), CommonUtilityData.TokenUpdateInfoStatus);

                        ToolAutoModeSettingData.Instance.AutoModeConfigData.LastExecutionStartedOn = DateTime.MinValue;
                    }

                    // A tray open of a hidden window, with login enabled and an auto-mode user
                    // recorded, asks for a login first. After the dialog, the profile status
                    // message is chosen by ToolUserSettingData.LoggedInuserrole: Admin gets one
                    // message and every other role gets the other.
                    if (ToolUserSettingData.UserMgt.EnableUserLogin && IsOpenFromSystemTray && !MainWindow.IsVisible && !string.IsNullOrEmpty(ToolAutoModeSettingData.Instance.AutoModeConfigData.AutoModeUser))
                    {
                        ICustomDialogService dialogService = new DialogService();
                        isOpenFromContextMenuCalled = true;
                        dialogService.ShowDialogExt(typeof(LoginWindow), new LoginWindowViewModel(dialogService));
                        isOpenFromContextMenuCalled = false;

                        if (ToolUserSettingData.UserMgt.EnableUserLogin)
                        {
                            if (ToolUserSettingData.LoggedInuserrole == UserGroup.Admin)
                            {
                                Messenger.Default.Send(new GalaSoft.MvvmLight.Messaging.NotificationMessage<string>(MelbeFen.Properties.Resources.LogProfileAdmin, string.Empty), CommonUtilityData.TokenUpdateInfoStatus);
                            }
                            else
                            {
                                Messenger.Default.Send(new GalaSoft.MvvmLight.Messaging.NotificationMessage<string>(MelbeFen.Properties.Resources.LogProfileUser, string.Empty), CommonUtilityData.TokenUpdateInfoStatus);
                            }
                        }

                        // Sent with empty text on Token_SetPermission after every tray login,
                        // whatever the role.
                        Messenger.Default.Send(new GalaSoft.MvvmLight.Messaging.NotificationMessage<string>("", string.Empty), "Token_SetPermission");
                    }
                    else
                    {
                        // On the login path no window exists yet, so the window and a hidden tray
                        // icon with its menu are built here. CreateContextMenu then sets
                        // _isLoggedIn, so this happens only once.
                        if (!_isLoggedIn)
                        {
                            if (ToolUserSettingData.UserMgt.EnableUserLogin)
                            {
                                // The new window replaces Application.MainWindow; the icon created
                                // here starts hidden with the auto-mode-off image.
                                MainWindow = new MvvmView1();

                                MelbeFen.Helper.ShowNotifications.NotifyIcon = new System.Windows.Forms.NotifyIcon();
                                MelbeFen.Helper.ShowNotifications.NotifyIcon.Visible = false;
                                MelbeFen.Helper.ShowNotifications.NotifyIcon.Icon = MelbeFen.Properties.Resources.AutoModeOFF;
                                CreateContextMenu();
                            }
                        }

                        // A window that is already visible is restored if minimized and brought to
                        // the front; it is not shown a second time.
                        if (MainWindow.IsVisible)
                        {
                            if (MainWindow.WindowState == WindowState.Minimized)
                            {
                                MainWindow.WindowState = WindowState.Normal;
                            }

                            MainWindow.Activate();
                        }
                        else
                        {
                            // A hidden window stays hidden only for an "auto" start that is
                            // neither a tray open nor inside the tray login dialog. Every other
                            // call shows it and counts the show in ISOKPressedDouble.
                            if (App.IsStartFromStartUp.ToLower() == "auto" && !IsOpenFromSystemTray && !isOpenFromContextMenuCalled)
                            {
                                MainWindow.Hide();
                            }
                            else
                            {
                                ISOKPressedDouble++;

                                MainWindow.Show();
                            }

                            // If the loaded data says auto mode was active, the counter is reset,
                            // the icon goes back to the auto-mode-off image, and a balloon
                            // announcing the switch to manual mode is shown for 2000 ms.
                            if (ToolAutoModeSettingData.Instance.AutoModeConfigData.IsCurrentlyInManualMode == false)
                            {
                                ISOKPressedDouble = 0;
                                MelbeFen.Helper.ShowNotifications.NotifyIcon.Icon = MelbeFen.Properties.Resources.AutoModeOFF;
                                MelbeFen.Helper.ShowNotifications.NotifyIcon.BalloonTipIcon = System.Windows.Forms.ToolTipIcon.Info;
                                MelbeFen.Helper.ShowNotifications.NotifyIcon.BalloonTipText = MelbeFen.Properties.Resources.GTToolSwitchFromToManualMode;
                                MelbeFen.Helper.ShowNotifications.NotifyIcon.ShowBalloonTip(2000);
                            }

                            // Either way, manual mode is recorded here and written back by the
                            // loop at the end of the method.
                            ToolAutoModeSettingData.Instance.AutoModeConfigData.IsCurrentlyInManualMode = true;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Any failure is only logged, and the auto-mode data is still written back below.
                Logger.Logger.Log(ex);
            }

            // The same 20-check write as in OnStartup. It runs after every path except the
            // conversion-running warning, which returns early.
            if (File.Exists(CommonUtilityData.ProgramDataPath + CommonUtilityData.UserSettingFolderPath + CommonUtilityData.AutoModeSettingFile))
            {
                if (ToolAutoModeSettingData.Instance.AutoModeConfigData != null)
                {
                    for (int i = 0; i < 20; i++)
                    {
                        if (!MelbeFen.MainWindow.ViewModel.MainWindowViewModel.IsFileLocked(new FileInfo(CommonUtilityData.ProgramDataPath + CommonUtilityData.UserSettingFolderPath + CommonUtilityData.AutoModeSettingFile)))
                        {
                            AutoModeSettingFileIO.UpdateAutoConfigFile(ToolAutoModeSettingData.Instance.AutoModeConfigData);
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Load the user settings file into ToolSettingsData.Instance.ConfigData
        /// </summary>
        private void LoadUserData()
        {
            try
            {
                // The result of the read replaces the shared ConfigData instance as a whole.
                ConfigData configData = ConfigFileIo.ReadUserFile();
                ToolSettingsData.Instance.ConfigData = configData;

                // A saved language is applied as it is. With none saved, ja-JP is kept only when
                // the installed UI culture is exactly ja-JP, and every other culture becomes
                // en-US; for example, de-DE gives en-US. The chosen name is written into the
                // settings, so SaveUserData stores it on exit.
                if (!string.IsNullOrEmpty(ToolSettingsData.Instance.ConfigData.AppSettings.LanguageSetting.SelectedLanguage))
                {
                    CultureResources.ChangeCulture(new CultureInfo(ToolSettingsData.Instance.ConfigData.AppSettings.LanguageSetting.SelectedLanguage));
                }
                else
                {
                    switch (CultureInfo.InstalledUICulture.Name)
                    {
                        case "en-US":
                            ToolSettingsData.Instance.ConfigData.AppSettings.LanguageSetting.SelectedLanguage = "en-US";
                            break;

                        case "ja-JP":
                            ToolSettingsData.Instance.ConfigData.AppSettings.LanguageSetting.SelectedLanguage = "ja-JP";
                            break;

                        default:
                            ToolSettingsData.Instance.ConfigData.AppSettings.LanguageSetting.SelectedLanguage = "en-US";
                            break;
                    }

                    CultureResources.ChangeCulture(new CultureInfo(ToolSettingsData.Instance.ConfigData.AppSettings.LanguageSetting.SelectedLanguage));
                }

                // Passing true lets the user's own Windows overrides for that culture take part in
                // formatting.
                Thread.CurrentThread.CurrentCulture = new CultureInfo(ToolSettingsData.Instance.ConfigData.AppSettings.LanguageSetting.SelectedLanguage, true);
                Thread.CurrentThread.CurrentUICulture = new CultureInfo(ToolSettingsData.Instance.ConfigData.AppSettings.LanguageSetting.SelectedLanguage, true);
            }
            catch (UnauthorizedAccessException)
            {
                // During a manual start, an access error shows the environment message and ends
                // startup. During an "auto" start it is swallowed, and OnStartup continues with
                // whatever ConfigData holds; any other exception propagates to OnStartup.
                if (IsStartFromStartUp.ToLower() != "auto")
                {
                    GetLanguageSettings();
                    _startupAborted = true;
                    Current.Shutdown();
                }
            }
        }

        /// <summary>
        /// Copies the user-management file into ToolUserSettingData.UserMgt. Settings and users are
        /// taken only when the file lists at least one user; with an empty list, EnableUserLogin
        /// keeps its prior value. Users are appended to the existing list, which is not cleared
        /// first. Any exception shows the environment message, is logged, sets _startupAborted and
        /// shuts down.
        /// </summary>
        private void LoadUserMgtSettingData()
        {
            Model.UserManagement userManagement = new Model.UserManagement();

            // OnStartup calls this only after confirming the file exists, so the missing-file case
            // leaves everything unchanged.
            if (File.Exists(CommonUtilityData.ProgramDataPath + CommonUtilityData.UserSettingFolderPath + CommonUtilityData.UserManagementFile))
            {
                try
                {
                    userManagement = SerializerExtensions.Deserialize<Model.UserManagement>(CommonUtilityData.ProgramDataPath + CommonUtilityData.UserSettingFolderPath + CommonUtilityData.UserManagementFile);

                    if (userManagement.Users.Count > 0)
                    {
                        Model.Configuration.ToolUserSettingData.UserMgt.EnableUserLogin = userManagement.EnableUserLogin;
                        Model.Configuration.ToolUserSettingData.UserMgt.InsertUsernameonPDFReport = userManagement.InsertUserNameonPDFReport;

                        foreach (var item in userManagement.Users)
                        {
                            // Each entry is copied field by field into the configuration type
                            // rather than kept as deserialized.
                            Model.Configuration.Users user = new Model.Configuration.Users
                            {
                                UserId = item.UserId,
                                UserName = item.UserName,
                                Password = item.Password,
                                UserGroup = item.UserGroup
                            };

                            Model.Configuration.ToolUserSettingData.UserMgt.Users.Add(user);
                        }
                    }
                }
                catch (Exception ex)
                {
                    GetLanguageSettings();
                    Logger.Logger.Log(ex);
                    _startupAborted = true;
                    Current.Shutdown();
                }
            }
        }

        /// <summary>
        /// Fills ToolAutoModeSettingData only when the file exists and one of up to 20 back-to-back
        /// lock checks finds it free. Otherwise the previously loaded data, which may be null,
        /// stays in place.
        /// </summary>
        private void LoadAutoModeSettingData()
        {
            if (File.Exists(CommonUtilityData.ProgramDataPath + CommonUtilityData.UserSettingFolderPath + CommonUtilityData.AutoModeSettingFile))
            {
                for (int i = 0; i < 20; i++)
                {
                    // IsFileLocked is asked again on each pass, with a new FileInfo for the same
                    // path.
                    if (!MelbeFen.MainWindow.ViewModel.MainWindowViewModel.IsFileLocked(new FileInfo(CommonUtilityData.ProgramDataPath + CommonUtilityData.UserSettingFolderPath + CommonUtilityData.AutoModeSettingFile)))
                    {
                        AutoModeConfig autoModeConfigData = AutoModeSettingFileIO.ReadUserFile();
                        ToolAutoModeSettingData.Instance.AutoModeConfigData = autoModeConfigData;
                        break;
                    }
                }
            }
        }

        /// <summary>
        /// Writes the shared settings to the user file only when that file already exists and
        /// settings were loaded. It is called from OnExit and right after a header or footer is
        /// disabled. An access error is logged; any other exception reaches the caller.
        /// </summary>
        public static void SaveUserData()
        {
            try
            {
                if (File.Exists(CommonUtilityData.ProgramDataPath + CommonUtilityData.UserSettingFolderPath + CommonUtilityData.UserDataFile) && ToolSettingsData.Instance.ConfigData != null)
                {
                    ConfigFileIo.UpdateUserFile(ToolSettingsData.Instance.ConfigData);
                }
            }
            catch (UnauthorizedAccessException ex)
            {
                Logger.Logger.Log(ex);
            }
        }

        /// <summary>
        /// Shows the operating-environment message in the saved language. The language comes from
        /// the user file only when both that file and the auto-mode file exist, and from
        /// Settings.Default.Lang otherwise. en-US and ja-JP pick the matching text, while any other
        /// value, empty included, shows the settings-file error resource. Reading the user file
        /// also replaces ToolSettingsData.Instance.ConfigData, and exceptions are only logged, so a
        /// failed read shows no message.
        /// </summary>
        private static void GetLanguageSettings()
        {
            try
            {
                string Language = string.Empty;

                if (File.Exists(CommonUtilityData.ProgramDataPath + CommonUtilityData.UserSettingFolderPath + CommonUtilityData.AutoModeSettingFile) && File.Exists(CommonUtilityData.ProgramDataPath + CommonUtilityData.UserSettingFolderPath + CommonUtilityData.UserDataFile))
                {
                    ConfigData configData = ConfigFileIo.ReadUserFile();
                    ToolSettingsData.Instance.ConfigData = configData;

                    Language = ToolSettingsData.Instance.ConfigData.AppSettings.LanguageSetting.SelectedLanguage;

                }
                else
                {
                    Language = Settings.Default.Lang;
                }

                switch (Language)
                {
                    case "en-US":
                        MessageBox.Show(CommonUtilityData.OperatingEnvironEn, MelbeFen.Properties.Resources.ToolName, MessageBoxButton.OK, MessageBoxImage.Information);
                        break;
                    case "ja-JP":
                        MessageBox.Show(CommonUtilityData.OperatingEnvironJp, MelbeFen.Properties.Resources.ToolName, MessageBoxButton.OK, MessageBoxImage.Information);
                        break;

                    default:
                        MessageBox.Show(MelbeFen.Properties.Resources.ToolSettingFileErrMsg, MelbeFen.Properties.Resources.ToolName, MessageBoxButton.OK, MessageBoxImage.Information);
                        break;
                }
            }
            catch (Exception ex)
            {
                Logger.Logger.Log(ex);
            }
        }

        /// <summary>
        /// When both settings files exist, reloads the user file into
        /// ToolSettingsData.Instance.ConfigData; exceptions are only logged.
        /// </summary>
        private static void GetStatuslogFormat()
        {
            try
            {
                string Format = string.Empty;

                if (File.Exists(CommonUtilityData.ProgramDataPath + CommonUtilityData.UserSettingFolderPath + CommonUtilityData.AutoModeSettingFile) && File.Exists(CommonUtilityData.ProgramDataPath + CommonUtilityData.UserSettingFolderPath + CommonUtilityData.UserDataFile))
                {
                    ConfigData configData = ConfigFileIo.ReadUserFile();
                    ToolSettingsData.Instance.ConfigData = configData;
                    Format = ToolSettingsData.Instance.ConfigData.AppSettings.StatusLog.StatusLogFileType;
                }
            }
            catch (Exception ex)
            {
                Logger.Logger.Log(ex);
            }
        }

        /// <summary>
        /// Chooses the language the same way as GetLanguageSettings, but falls back to
        /// Settings.Default.Lang1. It shows the already-running text, and the
        /// MultipleInstance_Error resource for any language other than en-US or ja-JP.
        /// </summary>
        private static void GetApplicationMessage()
        {
            try
            {
                string Language;

                if (File.Exists(CommonUtilityData.ProgramDataPath + CommonUtilityData.UserSettingFolderPath + CommonUtilityData.AutoModeSettingFile) && File.Exists(CommonUtilityData.ProgramDataPath + CommonUtilityData.UserSettingFolderPath + CommonUtilityData.UserDataFile))
                {
                    ConfigData configData = ConfigFileIo.ReadUserFile();
                    ToolSettingsData.Instance.ConfigData = configData;
                    Language = ToolSettingsData.Instance.ConfigData.AppSettings.LanguageSetting.SelectedLanguage;
                }
                else
                {
                    Language = Settings.Default.Lang1;
                }

                switch (Language)
                {
                    case "en-US":
                        MessageBox.Show(CommonUtilityData.AppRunningEn, MelbeFen.Properties.Resources.ToolName, MessageBoxButton.OK, MessageBoxImage.Information);
                        break;

                    case "ja-JP":
                        MessageBox.Show(CommonUtilityData.AppRunningJp, MelbeFen.Properties.Resources.ToolName, MessageBoxButton.OK, MessageBoxImage.Information);
                        break;

                    default:
                        MessageBox.Show(MelbeFen.Properties.Resources.MultipleInstance_Error, MelbeFen.Properties.Resources.ToolName, MessageBoxButton.OK, MessageBoxImage.Information);
                        break;
                }
            }
            catch (Exception ex)
            {
                Logger.Logger.Log(ex);
            }
        }

        /// <summary>
        /// Variant of GetApplicationMessage for a running copy in auto mode, using the auto-mode
        /// texts and the MultipleInstanceForAutomode_Error resource as the fallback.
        /// </summary>
        private static void GetApplicationMessageForAutoMode()
        {
            try
            {
                string Language;

                if (File.Exists(CommonUtilityData.ProgramDataPath + CommonUtilityData.UserSettingFolderPath + CommonUtilityData.AutoModeSettingFile) && File.Exists(CommonUtilityData.ProgramDataPath + CommonUtilityData.UserSettingFolderPath + CommonUtilityData.UserDataFile))
                {
                    ConfigData configData = ConfigFileIo.ReadUserFile();
                    ToolSettingsData.Instance.ConfigData = configData;
                    Language = ToolSettingsData.Instance.ConfigData.AppSettings.LanguageSetting.SelectedLanguage;
                }
                else
                {
                    Language = Settings.Default.Lang1;
                }

                switch (Language)
                {
                    case "en-US":
                        MessageBox.Show(CommonUtilityData.AppRunningAutoModeEn, MelbeFen.Properties.Resources.ToolName, MessageBoxButton.OK, MessageBoxImage.Information);
                        break;

                    case "ja-JP":
                        MessageBox.Show(CommonUtilityData.AppRunningAutoModeJp, MelbeFen.Properties.Resources.ToolName, MessageBoxButton.OK, MessageBoxImage.Information);
                        break;

                    default:
                        MessageBox.Show(MelbeFen.Properties.Resources.MultipleInstanceForAutomode_Error, MelbeFen.Properties.Resources.ToolName, MessageBoxButton.OK, MessageBoxImage.Information);
                        break;
                }
            }
            catch (Exception ex)
            {
                Logger.Logger.Log(ex);
            }
        }

        /// <summary>
        /// Stores the current culture name, such as ja-JP, in both Lang and Lang1 and saves them.
        /// These are the fallbacks GetLanguageSettings and the message helpers read when the
        /// settings files are missing.
        /// </summary>
        private static void SetAppConfigValue()
        {
            Settings.Default.Lang = System.Globalization.CultureInfo.CurrentCulture.Name;
            Settings.Default.Lang1 = System.Globalization.CultureInfo.CurrentCulture.Name;
            Settings.Default.Save();
        }

        /// <summary>
        /// To Create the Notify Context Menu
        /// </summary>
        public void CreateContextMenu()
        {
            // Marks the tray setup as done; ShowMainWindow reads this flag to decide whether it
            // still has to build the window and icon.
            _isLoggedIn = true;

            // The tray icon must already exist. A new strip replaces any earlier one, with Open
            // added first at index 0 and Exit second at index 1, the positions ShowMainWindow
            // disables.
            ShowNotifications.NotifyIcon.ContextMenuStrip = new System.Windows.Forms.ContextMenuStrip();
            ShowNotifications.NotifyIcon.ContextMenuStrip.Items.Add(MelbeFen.Properties.Resources.OpenContextMenuString).Click += (s, e) => ShowMainWindow(true);
            ShowNotifications.NotifyIcon.ContextMenuStrip.Items.Add(MelbeFen.Properties.Resources.ExitContextMenuString).Click += (s, e) => MelbeFen.MainWindow.ViewModel.MainWindowViewModel.ExitApplication();

        }

        /// <summary>
        /// Replays the status-log file for the current auto-mode end time into the window through
        /// Messenger. The file name joins the user settings folder, "StatusLog_", the end date
        /// formatted for the selected language, and ".txt". If no such file exists, nothing is
        /// sent, not even the clear message.
        /// </summary>
        public static void ReadStatusLog()
        {
            var EndDateTimeFormat = CommonUtilityFunctions.GetEndDateFormatAsPerLanguageSelection(ToolSettingsData.Instance.ConfigData.AppSettings.LanguageSetting.SelectedLanguage, ToolAutoModeSettingData.Instance.AutoModeConfigData.AutoModeSettings.EndDateTime);

            var filePath = CommonUtilityData.ProgramDataPath + CommonUtilityData.UserSettingFolderPath + "StatusLog_" + EndDateTimeFormat + ".txt";

            if (System.IO.File.Exists(filePath))
            {

                List<string> lines = new List<string>();
                var InfolinesEn = new List<Tuple<string, string>>();
                var ErrlinesEn = new List<Tuple<string, string>>();
                var PDFlinesEn = new List<Tuple<string, string>>();

                // Splitting on '\r' and then on '\n' separates CRLF, LF and lone CR endings alike.
                // A CRLF leaves an empty piece, which the loop below skips.
                string[] lines1 = System.IO.File.ReadAllText(filePath).Split('\r');

                foreach (var line1 in lines1)
                {
                    string[] lines2 = line1.Split('\n');
                    foreach (var line2 in lines2)
                    {
                        lines.Add(line2);
                    }
                }

                // Flag holds the last section marker seen, in English or Japanese. Lines before
                // the first marker match no case and are dropped.
                string Flag = string.Empty;

                foreach (var line in lines)
                {
                    // Empty pieces left by the split are skipped before any marker test.
                    if (!string.IsNullOrEmpty(line) && line != "" && line != "\r")
                    {
                        if (line == "***Information***" || line == "***情報***")
                        {
                            Flag = line;
                        }

                        if (line == "***Error***" || line == "***エラー***")
                        {
                            Flag = line;
                        }

                        if (line == "***PDF Reports***" || line == "***PDFレポート***")
                        {
                            Flag = line;
                        }

                        // Marker lines themselves are never stored. Every other line is split on
                        // tabs and only its first two fields are kept; for example, "A\tB\tC"
                        // becomes (A, B).
                        if (line != "***Information***" && line != "***情報***"
                            && line != "***Error***" && line != "***エラー***"
                            && line != "***PDF Reports***" && line != "***PDFレポート***")
                        {
                            switch (Flag)
                            {
                                case "***Information***":
                                case "***情報***":
                                    {
                                        string[] array = line.Split('\t');
                                        // In the information and PDF sections, a line with no tab
                                        // becomes (text, "").
                                        if (array.Length < 2)
                                        {
                                            InfolinesEn.Add(new Tuple<string, string>(array[0], ""));
                                        }

                                        else
                                        {
                                            InfolinesEn.Add(new Tuple<string, string>(array[0], array[1]));
                                        }
                                    }
                                    break;

                                case "***Error***":
                                case "***エラー***":
                                    {
                                        string[] array = line.Split('\t');
                                        // In the error section, a line with no tab becomes ("",
                                        // text), so the lone text lands in the second slot, which
                                        // is sent as the message content. A second field that is
                                        // exactly "Service Stopped" is replaced by
                                        // MainWindowViewModel.ServiceStopErrorMessage.
                                        if (array.Length >= 2)
                                        {
                                            if (array[1] == "Service Stopped")
                                            {
                                                ErrlinesEn.Add(new Tuple<string, string>(array[0], MelbeFen.MainWindow.ViewModel.MainWindowViewModel.ServiceStopErrorMessage));
                                            }

                                            else
                                            {
                                                ErrlinesEn.Add(new Tuple<string, string>(array[0], array[1]));
                                            }
                                        }
                                        else
                                        {
                                            ErrlinesEn.Add(new Tuple<string, string>("", array[0]));
                                        }
                                    }
                                    break;

                                case "***PDF Reports***":
                                case "***PDFレポート***":
                                    {
                                        string[] array = line.Split('\t');

                                        if (array.Length < 2)
                                        {
                                            PDFlinesEn.Add(new Tuple<string, string>(array[0], ""));
                                        }
                                        else
                                        {
                                            PDFlinesEn.Add(new Tuple<string, string>(array[0], array[1]));
                                        }
                                    }
                                    break;
                            }
                        }
                    }
                }
                // The view is cleared first. Each list is then reversed, so its last line in the
                // file is sent first. Each tuple goes out with Item2 as the message content and
                // Item1 as the notification, on the token for its section.
                Messenger.Default.Send(new GalaSoft.MvvmLight.Messaging.NotificationMessage<string>("", string.Empty), "Token_ClearStatusLog");

                InfolinesEn.Reverse();
                foreach (var line in InfolinesEn)
                {
                    Messenger.Default.Send(new GalaSoft.MvvmLight.Messaging.NotificationMessage<string>(line.Item2, line.Item1), CommonUtilityData.TokenUpdateInfoStatus);
                }

                ErrlinesEn.Reverse();
                foreach (var line in ErrlinesEn)
                {
                    Messenger.Default.Send(new GalaSoft.MvvmLight.Messaging.NotificationMessage<string>(line.Item2, line.Item1), CommonUtilityData.TokenUpdateErrorStatus);
                }

                PDFlinesEn.Reverse();
                foreach (var line in PDFlinesEn)
                {
                    Messenger.Default.Send(new GalaSoft.MvvmLight.Messaging.NotificationMessage<string>(line.Item2, line.Item1), CommonUtilityData.TokenUpdatePDFStatus);
                }
            }
        }
        /// <summary>
        /// Clears InsertLogo only when no side is enabled and none of the three stored paths names
        /// an existing file; if any side remains, logo insertion stays on.
        /// </summary>
        private void DisableLogo()
        {
            if (!ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogo && !File.Exists(ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogoPath) &&
                            !ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogo && !File.Exists(ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogoPath) &&
                            !ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogo && !File.Exists(ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogoPath))
            {
                ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.InsertLogo = false;
            }
        }

        /// <summary>
        /// Runs four rounds of checks on the enabled header and footer parts:
        /// IsLessThanOrEqualTo200Bytes, IsLessThanOrEqualTo5Lines,
        /// DoesAllLinesContainsLessThan40Chars and IsValidText. In each round the header is checked
        /// before the footer, and left, center and right in that order. Yes disables that whole
        /// header or footer and saves at once; No sets _startupAborted and shuts down. A failed
        /// side keeps its valid flag false, so later rounds skip it.
        /// </summary>
        private void validateHeaderFooterSettings()
        {
            bool isHeaderValid = true;
            bool isFooterValid = true;
            string position = "";
            var header = ToolSettingsData.Instance.ConfigData.AppSettings.HeaderData;
            var footer = ToolSettingsData.Instance.ConfigData.AppSettings.FooterData;
            // Null header or footer data counts as not inserted, so no check touches it.
            bool isHeaderInserted = header != null && ToolSettingsData.Instance.ConfigData.AppSettings.HeaderData.InsertHeader;
            bool isFooterInserted = footer != null && ToolSettingsData.Instance.ConfigData.AppSettings.FooterData.InsertFooter;
            if (isHeaderInserted)
            {
                if (header.LeftHeader && !Helper.HeaderFooterSettings.IsLessThanOrEqualTo200Bytes(header.LeftHeaderData))
                {
                    isHeaderValid = false;
                    position = MelbeFen.Properties.Resources.LeftHeaderM;
                }
                else if (header.CenterHeader && !Helper.HeaderFooterSettings.IsLessThanOrEqualTo200Bytes(header.CenterHeaderData))
                {
                    isHeaderValid = false;
                    position = MelbeFen.Properties.Resources.CenterHeaderM;
                }
                else if (header.RightHeader && !Helper.HeaderFooterSettings.IsLessThanOrEqualTo200Bytes(header.RightHeaderData))
                {
                    isHeaderValid = false;
                    position = MelbeFen.Properties.Resources.RightHeaderM;
                }
                // One question is asked per side per round, naming only the first failing position
                // even when others fail too.
                if (!isHeaderValid)
                {
                    // The "[HeaderPosition]" placeholder in the resource text is replaced with the
                    // name of the failing position.
                    var message = MelbeFen.Properties.Resources.MaxHeaderTextInfoMsg.Replace("[HeaderPosition]", position);

                    if (MessageBox.Show(message, MelbeFen.Properties.Resources.ToolName, MessageBoxButton.YesNo, MessageBoxImage.Warning) == MessageBoxResult.Yes)
                    {
                        disableHeader();
                    }
                    else
                    {
                        _startupAborted = true;
                        Current.Shutdown();
                        return;
                    }
                }
            }

            // Footer checks run even if the header was disabled just before; position is then
            // overwritten with the failing footer position.
            if (isFooterInserted)
            {
                if (footer.LeftFooter && !Helper.HeaderFooterSettings.IsLessThanOrEqualTo200Bytes(footer.LeftFooterData))
                {
                    isFooterValid = false;
                    position = MelbeFen.Properties.Resources.LeftFooterM;
                }
                else if (footer.CenterFooter && !Helper.HeaderFooterSettings.IsLessThanOrEqualTo200Bytes(footer.CenterFooterData))
                {
                    isFooterValid = false;
                    position = MelbeFen.Properties.Resources.CenterFooterM;
                }
                else if (footer.RightFooter && !Helper.HeaderFooterSettings.IsLessThanOrEqualTo200Bytes(footer.RightFooterData))
                {
                    isFooterValid = false;
                    position = MelbeFen.Properties.Resources.RightFooterM;
                }

                if (!isFooterValid)
                {
                    var message = MelbeFen.Properties.Resources.MaxFooterTextInfoMsg.Replace("[FooterPosition]", position);

                    if (MessageBox.Show(message, MelbeFen.Properties.Resources.ToolName, MessageBoxButton.YesNo, MessageBoxImage.Warning) == MessageBoxResult.Yes)
                    {
                        disableFooter();
                    }
                    else
                    {
                        _startupAborted = true;
                        Current.Shutdown();
                        return;
                    }
                }
            }

            // Checking for max 5 lines
            if (isHeaderValid && isHeaderInserted)
            {
                if (header.LeftHeader && !Helper.HeaderFooterSettings.IsLessThanOrEqualTo5Lines(header.LeftHeaderData))
                {
                    isHeaderValid = false;
                    position = MelbeFen.Properties.Resources.LeftHeaderM;
                }
                else if (header.CenterHeader && !Helper.HeaderFooterSettings.IsLessThanOrEqualTo5Lines(header.CenterHeaderData))
                {
                    isHeaderValid = false;
                    position = MelbeFen.Properties.Resources.CenterHeaderM;
                }
                else if (header.RightHeader && !Helper.HeaderFooterSettings.IsLessThanOrEqualTo5Lines(header.RightHeaderData))
                {
                    isHeaderValid = false;
                    position = MelbeFen.Properties.Resources.RightHeaderM;
                }
                if (!isHeaderValid)
                {
                    var message = MelbeFen.Properties.Resources.MaxHeaderTextLinesInfoMsg.Replace("[HeaderPosition]", position);

                    if (MessageBox.Show(message, MelbeFen.Properties.Resources.ToolName, MessageBoxButton.YesNo, MessageBoxImage.Warning) == MessageBoxResult.Yes)
                    {
                        disableHeader();
                    }
                    else
                    {
                        _startupAborted = true;
                        Current.Shutdown();
                        return;
                    }
                }
            }

            // Runs only when the footer is inserted and passed the earlier round.
            if (isFooterValid && isFooterInserted)
            {
                if (footer.LeftFooter && !Helper.HeaderFooterSettings.IsLessThanOrEqualTo5Lines(footer.LeftFooterData))
                {
                    isFooterValid = false;
                    position = MelbeFen.Properties.Resources.LeftFooterM;
                }
                else if (footer.CenterFooter && !Helper.HeaderFooterSettings.IsLessThanOrEqualTo5Lines(footer.CenterFooterData))
                {
                    isFooterValid = false;
                    position = MelbeFen.Properties.Resources.CenterFooterM;
                }
                else if (footer.RightFooter && !Helper.HeaderFooterSettings.IsLessThanOrEqualTo5Lines(footer.RightFooterData))
                {
                    isFooterValid = false;
                    position = MelbeFen.Properties.Resources.RightFooterM;
                }

                if (!isFooterValid)
                {
                    var message = MelbeFen.Properties.Resources.MaxFooterTextLinesInfoMsg.Replace("[FooterPosition]", position);

                    if (MessageBox.Show(message, MelbeFen.Properties.Resources.ToolName, MessageBoxButton.YesNo, MessageBoxImage.Warning) == MessageBoxResult.Yes)
                    {
                        disableFooter();
                    }
                    else
                    {
                        _startupAborted = true;
                        Current.Shutdown();
                        return;
                    }
                }
            }

            // checking max 40 char per line
            if (isHeaderValid && isHeaderInserted)
            {
                if (header.LeftHeader && !Helper.HeaderFooterSettings.DoesAllLinesContainsLessThan40Chars(header.LeftHeaderData))
                {
                    isHeaderValid = false;
                    position = MelbeFen.Properties.Resources.LeftHeaderM;
                }
                else if (header.CenterHeader && !Helper.HeaderFooterSettings.DoesAllLinesContainsLessThan40Chars(header.CenterHeaderData))
                {
                    isHeaderValid = false;
                    position = MelbeFen.Properties.Resources.CenterHeaderM;
                }
                else if (header.RightHeader && !Helper.HeaderFooterSettings.DoesAllLinesContainsLessThan40Chars(header.RightHeaderData))
                {
                    isHeaderValid = false;
                    position = MelbeFen.Properties.Resources.RightHeaderM;
                }
                if (!isHeaderValid)
                {
                    var message = MelbeFen.Properties.Resources.MaxHeaderTextPerLineInfoMsg.Replace("[HeaderPosition]", position);

                    if (MessageBox.Show(message, MelbeFen.Properties.Resources.ToolName, MessageBoxButton.YesNo, MessageBoxImage.Warning) == MessageBoxResult.Yes)
                    {
                        disableHeader();
                    }
                    else
                    {
                        _startupAborted = true;
                        Current.Shutdown();
                        return;
                    }
                }
            }

            if (isFooterValid && isFooterInserted)
            {
                if (footer.LeftFooter && !Helper.HeaderFooterSettings.DoesAllLinesContainsLessThan40Chars(footer.LeftFooterData))
                {
                    isFooterValid = false;
                    position = MelbeFen.Properties.Resources.LeftFooterM;
                }
                else if (footer.CenterFooter && !Helper.HeaderFooterSettings.DoesAllLinesContainsLessThan40Chars(footer.CenterFooterData))
                {
                    isFooterValid = false;
                    position = MelbeFen.Properties.Resources.CenterFooterM;
                }
                else if (footer.RightFooter && !Helper.HeaderFooterSettings.DoesAllLinesContainsLessThan40Chars(footer.RightFooterData))
                {
                    isFooterValid = false;
                    position = MelbeFen.Properties.Resources.RightFooterM;
                }

                if (!isFooterValid)
                {
                    var message = MelbeFen.Properties.Resources.MaxFooterTextPerLineInfoMsg.Replace("[FooterPosition]", position);

                    if (MessageBox.Show(message, MelbeFen.Properties.Resources.ToolName, MessageBoxButton.YesNo, MessageBoxImage.Warning) == MessageBoxResult.Yes)
                    {
                        disableFooter();
                    }
                    else
                    {
                        _startupAborted = true;
                        Current.Shutdown();
                        return;
                    }
                }
            }

            // The last round tests the text itself with IsValidText, using its own header and
            // footer messages.
            if (isHeaderValid && isHeaderInserted)
            {
                if (header.LeftHeader && !Helper.HeaderFooterSettings.IsValidText(header.LeftHeaderData))
                {
                    isHeaderValid = false;
                    position = MelbeFen.Properties.Resources.LeftHeaderM;
                }
                else if (header.CenterHeader && !Helper.HeaderFooterSettings.IsValidText(header.CenterHeaderData))
                {
                    isHeaderValid = false;
                    position = MelbeFen.Properties.Resources.CenterHeaderM;
                }
                else if (header.RightHeader && !Helper.HeaderFooterSettings.IsValidText(header.RightHeaderData))
                {
                    isHeaderValid = false;
                    position = MelbeFen.Properties.Resources.RightHeaderM;
                }
                if (!isHeaderValid)
                {
                    var message = MelbeFen.Properties.Resources.InvalidHeaderTextInfoMsg.Replace("[HeaderPosition]", position);

                    if (MessageBox.Show(message, MelbeFen.Properties.Resources.ToolName, MessageBoxButton.YesNo, MessageBoxImage.Warning) == MessageBoxResult.Yes)
                    {
                        disableHeader();
                    }
                    else
                    {
                        _startupAborted = true;
                        Current.Shutdown();
                        return;
                    }
                }
            }

            // Runs only when the footer is inserted and passed every earlier round.
            if (isFooterValid && isFooterInserted)
            {
                if (footer.LeftFooter && !Helper.HeaderFooterSettings.IsValidText(footer.LeftFooterData))
                {
                    isFooterValid = false;
                    position = MelbeFen.Properties.Resources.LeftFooterM;
                }
                else if (footer.CenterFooter && !Helper.HeaderFooterSettings.IsValidText(footer.CenterFooterData))
                {
                    isFooterValid = false;
                    position = MelbeFen.Properties.Resources.CenterFooterM;
                }
                else if (footer.RightFooter && !Helper.HeaderFooterSettings.IsValidText(footer.RightFooterData))
                {
                    isFooterValid = false;
                    position = MelbeFen.Properties.Resources.RightFooterM;
                }

                if (!isFooterValid)
                {
                    var message = MelbeFen.Properties.Resources.InvalidFooterTextInfoMsg.Replace("[FooterPosition]", position);

                    if (MessageBox.Show(message, MelbeFen.Properties.Resources.ToolName, MessageBoxButton.YesNo, MessageBoxImage.Warning) == MessageBoxResult.Yes)
                    {
                        disableFooter();
                    }
                    else
                    {
                        _startupAborted = true;
                        Current.Shutdown();
                        return;
                    }
                }
            }

        }

        /// <summary>
        /// Turns off the header and all three of its positions while leaving the text itself in
        /// place, and saves at once through SaveUserData instead of waiting for exit.
        /// </summary>
        private void disableHeader()
        {
            ToolSettingsData.Instance.ConfigData.AppSettings.HeaderData.InsertHeader = false;
            ToolSettingsData.Instance.ConfigData.AppSettings.HeaderData.LeftHeader = false;
            ToolSettingsData.Instance.ConfigData.AppSettings.HeaderData.CenterHeader = false;
            ToolSettingsData.Instance.ConfigData.AppSettings.HeaderData.RightHeader = false;
            SaveUserData();

        }

        /// <summary>
        /// Footer counterpart of disableHeader, with the same immediate save.
        /// </summary>
        private void disableFooter()
        {
            ToolSettingsData.Instance.ConfigData.AppSettings.FooterData.InsertFooter = false;
            ToolSettingsData.Instance.ConfigData.AppSettings.FooterData.LeftFooter = false;
            ToolSettingsData.Instance.ConfigData.AppSettings.FooterData.CenterFooter = false;
            ToolSettingsData.Instance.ConfigData.AppSettings.FooterData.RightFooter = false;
            SaveUserData();
        }
    }
}
