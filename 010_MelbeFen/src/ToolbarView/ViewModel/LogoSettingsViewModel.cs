/*
 * Backs a dialog for choosing up to three logo images, one each for the left, center and right
 * positions, and whether logos are inserted at all. Edits are held in the LogoSettings object and
 * in three path fields. The shared configuration in ToolSettingsData.Instance is read when the
 * view model is built and written back by the OK command, and some failure paths clear
 * configuration entries directly. On construction it loads each enabled saved logo, reports saved
 * files that are missing or cannot be read as images, disables those positions, and then copies
 * the cleaned configuration into LogoSettings. File picks arrive as messenger notifications, and
 * each one loads the chosen image to check that it can be read.
 */
namespace MelbeFen.ToolbarView.ViewModel
{
    #region

    using System;
    using GalaSoft.MvvmLight;
    using GalaSoft.MvvmLight.Command;
    using Utilities;
    using Helper;
    using GalaSoft.MvvmLight.Messaging;

    using Microsoft.Win32;
    using System.Drawing;
    using System.IO;
    using Logger;
    using Model;
    using Model.Configuration;
    using System.Windows;

    using Utiities;
    using Image = System.Drawing.Image;    

    #endregion

    /// <summary>
    /// Derives from the MVVM Light ViewModelBase, whose RaisePropertyChanged calls and
    /// MessengerInstance this class uses to update bindings and to receive file picks for each logo
    /// position.
    /// </summary>
    public class LogoSettingsViewModel : ViewModelBase
    {
        #region Variables        
        /// <summary>
        /// Shows error messages and the yes/no prompt, and closes the dialog after a successful OK.
        /// It is supplied by the constructor and used by every validation path.
        /// </summary>
        private ICustomDialogService dialogService;

        /// <summary>
        /// Backing values for ImageForLeft, ImageForCenter and ImageForRight. Some methods write
        /// them directly, which skips the image load and the change notification that the setters
        /// perform. An empty string means no image is shown for that position, and OnOK treats it
        /// as "nothing selected".
        /// </summary>
        private string leftpath = string.Empty;
        private string centerpath = string.Empty;
        private string rightpath = string.Empty;
        /// <summary>
        /// Only stored and returned by IsLogoEnable, with no change notification.
        /// </summary>
        private bool _isLogoEnable;
        /// <summary>
        /// The command fields are reassigned with a new RelayCommand each time the matching
        /// property is read, so they only hold the most recently built instance.
        /// </summary>
        private RelayCommand _defaultsettingsCommand;
        private RelayCommand _okCommand;
        /// <summary>
        /// Holds the value exposed through ImgWidth. The three width helpers set it to 100 whenever
        /// an image path is assigned.
        /// </summary>
        private long imgWidth;
        /// <summary>
        /// Only stored and returned by SelIndex, with no change notification.
        /// </summary>
        private int _selIndex;

        /// <summary>
        /// Working copy of the dialog's choices. The bound properties read and write it, and OnOK
        /// copies it into the shared configuration, so edits made here reach ToolSettingsData only
        /// through that command.
        /// </summary>
        public LogoSettings LogoSettings = new LogoSettings();

        /// <summary>
        /// These flags become true only when loading the matching image throws
        /// OutOfMemoryException, which System.Drawing raises for data it cannot decode as an image.
        /// Nothing in this class sets them back to false. The constructor reads them to choose
        /// which invalid-image message to show.
        /// </summary>
        private bool isLeftImageInvalid = false;
        private bool isCenterImageInvalid = false;
        private bool isRightImageInvalid = false;

        /// <summary>
        /// Get sets the CancelButtonCommand property.
        /// </summary>
        private RelayCommand _cancelButtonCommand;
        #endregion
        /// <summary>
        /// Starts true and becomes false once an image for the left position loads. It returns to
        /// true on a failed load and in UpdateAllProperties. The private setter means only this
        /// class changes it, and every change is followed by its own RaisePropertyChanged call.
        /// </summary>
        public bool InvalidLeftFile { get; private set; } = true;

        public bool InvalidCenterFile { get; private set; } = true;

        public bool InvalidRightFile { get; private set; } = true;

        /// <summary>
        /// Registers the three file-pick handlers, then checks the saved logo configuration before
        /// filling LogoSettings from it. The order inside the try block matters: loading the images
        /// sets the invalid flags that InvalidLogoFile reads, and both checks may clear
        /// configuration entries that GetSettings then copies, so LogoSettings starts from the
        /// cleaned state.
        /// </summary>
        public LogoSettingsViewModel(ICustomDialogService dialogService)
        {
            // Each registration listens for a NotificationMessage of OpenFolderMessage sent with
            // the given token, so a pick made for one position reaches only the matching handler.
            MessengerInstance.Register<NotificationMessage<OpenFolderMessage>>(this, "OpenLeftLogoFile", SelectImageFileCallbackLeft);
            MessengerInstance.Register<NotificationMessage<OpenFolderMessage>>(this, "OpenCenterLogoFile", SelectImageFileCallbackCenter);
            MessengerInstance.Register<NotificationMessage<OpenFolderMessage>>(this, "OpenRightLogoFile", SelectImageFileCallbackRight);
            this.dialogService = dialogService;

            try
            {
                // Saved logos are examined only when insertion is on. Otherwise GetSettings copies
                // the configuration exactly as stored.
                if (ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.InsertLogo)
                {
                    // File.Exists returns false for null or empty paths, so an enabled position
                    // without a stored path is skipped here and counted as missing below.
                    // Assigning ImageForLeft runs its setter, which tries to load the file as an
                    // image and, on failure, marks it invalid and clears LeftLogo in the
                    // configuration.
                    if (ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogo && File.Exists(ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogoPath))
                    {
                        ImageForLeft = ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogoPath;
                        RaisePropertyChanged("ImageForLeft");
                    }
                    if (ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogo && File.Exists(ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogoPath))
                    {
                        ImageForCenter = ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogoPath;
                        RaisePropertyChanged("ImageForCenter");
                    }
                    if (ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogo && File.Exists(ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogoPath))
                    {
                        ImageForRight = ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogoPath;
                        RaisePropertyChanged("ImageForRight");
                    }

                    // True when any enabled position points at a file that does not exist.
                    // Example: LeftLogo is true with a deleted file and the other two positions
                    // are disabled; this test is true, and LogoFileNotExist then reports the left
                    // path and disables that position.
                    if ((ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogo && !File.Exists(ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogoPath)) || (ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogo && !File.Exists(ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogoPath))
                                                                              || (ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogo && !File.Exists(ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogoPath)))
                    {
                        LogoFileNotExist();
                    }

                    // The flags tested here were set during the image loads above, so this check
                    // has to follow them.
                    if (isLeftImageInvalid || isCenterImageInvalid || isRightImageInvalid)
                    {
                        InvalidLogoFile();
                    }

                    // Turns insertion off when no position is enabled and none of the three stored
                    // paths names an existing file. Because the two checks above may have just
                    // disabled positions and emptied their paths, this also applies when every
                    // enabled position was removed a moment ago. Example: only left was enabled
                    // and its file was missing; after LogoFileNotExist clears it, all six tests
                    // hold.
                    if (!ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogo && !File.Exists(ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogoPath)
                        && !ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogo && !File.Exists(ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogoPath)
                        && !ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogo && !File.Exists(ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogoPath))
                    {
                            ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.InsertLogo = false;
                    }
                }

                // Runs whether or not insertion was on, copying the configuration as it now stands
                // into LogoSettings and choosing the folders the pickers start in.
                GetSettings();
            }
            catch (UnauthorizedAccessException uae)
            {
                // An access failure while checking or loading a saved path is logged and reported
                // with the access-denied text. Any steps after the failing one, including
                // GetSettings if it had not run yet, are skipped.
                Logger.Log(uae);
                dialogService.ShowMessageBox(Properties.Resources.AccessDenied, MessageTypes.Error);
            }
            catch (Exception ex)
            {
                // Any other failure is only logged; the view model is still created with whatever
                // state was reached.
                Logger.Log(ex);
            }
        }

        #region Property       
        /// <summary>
        /// Gets and sets the property InsertLogo
        /// </summary>
        public bool InsertLogo
        {
            // Reads and writes LogoSettings.IsInsertLogo, raising the change notification on set
            // so bound controls refresh. OnOK reads this edited value, not the saved one, to
            // choose between its commit branches.
            get
            {
                return LogoSettings.IsInsertLogo;
            }

            set
            {
                LogoSettings.IsInsertLogo = value;
                RaisePropertyChanged("InsertLogo");
            }
        }

        /// <summary>
        /// Gets and sets the property LeftLogo
        /// </summary>
        public bool LeftLogo
        {
            // Each alignment property maps to one LogoSettings flag. When InsertLogo is true, OnOK
            // requires at least one of the three to be set.
            get
            {
                return LogoSettings.IsLogoAlignmentLeft;
            }

            set
            {
                LogoSettings.IsLogoAlignmentLeft = value;
                RaisePropertyChanged("LeftLogo");
            }
        }

        /// <summary>
        /// Gets and sets the property CenterLogo
        /// </summary>
        public bool CenterLogo
        {
            get
            {
                return LogoSettings.IsLogoAlignmentCenter;
            }

            set
            {
                LogoSettings.IsLogoAlignmentCenter = value;
                RaisePropertyChanged("CenterLogo");
            }
        }

        /// <summary>
        /// Gets and sets the property RightLogo
        /// </summary>
        public bool RightLogo
        {
            get
            {
                return LogoSettings.IsLogoAlignmentRight;
            }

            set
            {
                LogoSettings.IsLogoAlignmentRight = value;
                RaisePropertyChanged("RightLogo");
            }
        }

        /// <summary>
        /// Gets and sets the property OpenFolderPath
        /// </summary>
        public string OpenFolderLeftPath
        {
            // The three folder properties hold the directory that the file picker for each
            // position starts in. GetSettings sets each one to the saved file's folder or to the
            // documents path.
            get
            {

                return LogoSettings.OpenFolderLeftPath;
            }

            set
            {
                LogoSettings.OpenFolderLeftPath = value;
                RaisePropertyChanged("OpenFolderLeftPath");
            }
        }

        /// <summary>
        /// Gets and sets the property OpenFolderPath
        /// </summary>
        public string OpenFolderCenterPath
        {
            get
            {

                return LogoSettings.OpenFolderCenterPath;
            }

            set
            {
                LogoSettings.OpenFolderCenterPath = value;
                RaisePropertyChanged("OpenFolderCenterPath");
            }
        }

        /// <summary>
        /// Gets and sets the property OpenFolderPath
        /// </summary>
        public string OpenFolderRightPath
        {
            get
            {

                return LogoSettings.OpenFolderRightPath;
            }

            set
            {
                LogoSettings.OpenFolderRightPath = value;
                RaisePropertyChanged("OpenFolderRightPath");
            }
        }

        /// <summary>
        /// Stored without change notification; no other shown member reads it.
        /// </summary>
        public bool IsLogoEnable
        {
            get
            {
                return _isLogoEnable;
            }
            set
            {
                _isLogoEnable = value;
            }
        }

        /// <summary>
        /// Stored without change notification; no other shown member reads it.
        /// </summary>
        public int SelIndex
        {
            get
            {
                return _selIndex;
            }

            set
            {
                _selIndex = value;
            }
        }

        /// <summary>
        /// These path properties raise no change notification. The file-pick handlers write the
        /// underlying LogoSettings values, and OnOK checks and saves them. They can therefore
        /// differ from ImageForLeft, for example when a picked file failed to load and the shown
        /// path was cleared.
        /// </summary>
        public string LeftLogoPath
        {
            get { return LogoSettings.LeftLogoPath; }
            set
            {
                LogoSettings.LeftLogoPath = value;
            }
        }

        public string CenterLogoPath
        {
            get { return LogoSettings.CenterLogoPath; }
            set
            {
                LogoSettings.CenterLogoPath = value;
            }
        }

        public string RightLogoPath
        {
            get { return LogoSettings.RightLogoPath; }
            set
            {
                LogoSettings.RightLogoPath = value;
            }
        }

        public string ImageForLeft
        {
            get
            {
                return leftpath;
            }

            // The value is stored before SetLeftImage runs because that method reads it back
            // through this getter. A failed load clears the backing field, so the notification
            // raised last reports an empty path and the view shows no image.
            set
            {
                leftpath = value;
                SetLeftImage();
                SetImageWidth();
                RaisePropertyChanged("ImageForLeft");
            }
        }


        /// <summary>
        /// Same store, load, width and notify sequence as ImageForLeft, applied to the center
        /// position and its flags.
        /// </summary>
        public string ImageForCenter
        {
            get
            {
                return centerpath;
            }

            set
            {
                centerpath = value;
                SetCenterImage();
                SetCenterImageWidth();
                RaisePropertyChanged("ImageForCenter");
            }
        }

        /// <summary>
        /// Same store, load, width and notify sequence as ImageForLeft, applied to the right
        /// position and its flags.
        /// </summary>
        public string ImageForRight
        {
            get
            {
                return rightpath;
            }

            set
            {
                rightpath = value;
                SetRightImage();
                SetRightImageWidth();
                RaisePropertyChanged("ImageForRight");
            }
        }

        /// <summary>
        /// Raises its change notification on every set, including when the new value equals the old
        /// one.
        /// </summary>
        public long ImgWidth
        {
            get
            {
                return imgWidth;
            }

            set
            {
                imgWidth = value;
                RaisePropertyChanged("ImgWidth");
            }
        }

        /// <summary>
        /// Gets the DefaultSettingsCommand.
        /// </summary>
        public RelayCommand DefaultSettingsCommand
        {
            // Each read builds a new command that wraps RestoreDefault.
            get
            {
                _defaultsettingsCommand = new RelayCommand(() =>
                {
                    RestoreDefault();
                });

                return _defaultsettingsCommand;
            }
        }

        /// <summary>
        /// Gets the OkCommand.
        /// </summary>
        public RelayCommand OkButtonCommand
        {
            get
            {
                // Each read builds a new command around OnOK.
                _okCommand = new RelayCommand(OnOK);

                return _okCommand;
            }
        }

        /// <summary>
        /// Gets the CancelButtonCommand.
        /// </summary>
        public RelayCommand CancelButtonCommand
        {
            get
            {
                // Each read builds a new command around OnCancel.
                _cancelButtonCommand = new RelayCommand(OnCancel);

                return _cancelButtonCommand;
            }
        }
        #endregion

        //restores the saved logo paths
        private void OnCancel()
        {
            // Only the three paths in LogoSettings are reset from the saved configuration. The
            // insertion and alignment flags, the ImageFor backing fields and the invalid flags
            // keep their current values, and this method does not close the dialog.
            LogoSettings.LeftLogoPath= ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogoPath;
            LogoSettings.CenterLogoPath= ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogoPath;
            LogoSettings.RightLogoPath= ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogoPath;
        }

        //selected path of left image
        private void SelectImageFileCallbackLeft(NotificationMessage<OpenFolderMessage> obj)
        {
            try
            {
                // obj.Content.Content carries the picked file path. It is stored in LogoSettings
                // first, so a file that later fails to load remains the candidate path for OnOK
                // even though the shown path is cleared by the failed load.
                LogoSettings.LeftLogoPath = obj.Content.Content;
                leftpath = LogoSettings.LeftLogoPath;
                if (leftpath != string.Empty || leftpath != null)
                {
                    // Going through the property setter loads and checks the image, sets the width
                    // and raises the notifications that the direct field write above does not.
                    ImageForLeft = leftpath;
                }
            }
            catch (Exception ex)
            {
                // Any exception from the load that SetLeftImage does not catch, such as a missing
                // file, lands here. The shown path is cleared, while LogoSettings.LeftLogoPath
                // keeps the picked value.
                Logger.Log(ex);
                leftpath = string.Empty;
            }
        }
        //selected path of cneter image
        private void SelectImageFileCallbackCenter(NotificationMessage<OpenFolderMessage> obj)
        {
            try
            {
                // Same handling as the left callback, using the center fields and the center image
                // setter.
                LogoSettings.CenterLogoPath = obj.Content.Content;
                centerpath = LogoSettings.CenterLogoPath;
                if (centerpath != string.Empty || centerpath != null)
                {
                    ImageForCenter = centerpath;
                }
            }
            catch (Exception ex)
            {
                Logger.Log(ex);
                centerpath = string.Empty; ;
            }
        }
        //selected path of right image
        private void SelectImageFileCallbackRight(NotificationMessage<OpenFolderMessage> obj)
        {
            try
            {
                // Same handling as the left callback, using the right fields and the right image
                // setter.
                LogoSettings.RightLogoPath = obj.Content.Content;
                rightpath = LogoSettings.RightLogoPath;
                if (rightpath != string.Empty || rightpath != null)
                {
                    ImageForRight = rightpath;
                }
            }
            catch (Exception ex)
            {
                Logger.Log(ex);
                rightpath = string.Empty;
            }
        }
        /// <summary>
        /// Reports enabled positions whose saved file is missing and disables them in the
        /// configuration. It picks one message by how many positions fail: the three-path text, a
        /// two-path text for a pair, or a one-path text. Only the all-three case also turns
        /// InsertLogo off. Pairs are tried before single positions. Example: left and right are
        /// missing while center is present; the left-center and center-right tests fail and
        /// left-right matches, so LogoFileNotPresentError2 receives the left and right paths.
        /// </summary>
        private void LogoFileNotExist()
        {
            try
            {
                if ((ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogo && !File.Exists(ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogoPath)) || (ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogo && !File.Exists(ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogoPath))
                                                                              || (ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogo && !File.Exists(ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogoPath)))
                {
                    if (ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogo && !File.Exists(ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogoPath)
                        && ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogo && !File.Exists(ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogoPath)
                        && ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogo && !File.Exists(ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogoPath))
                    {
                        // The paths are formatted into the message before they are cleared, so the
                        // text still names the files that were expected.
                        dialogService.ShowMessageBox(string.Format(Properties.Resources.LogoFileNotPresentError3, ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogoPath
                            , ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogoPath, ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogoPath), MessageTypes.Error);
                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.InsertLogo = false;
                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogo = false;
                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogoPath = string.Empty;
                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogo = false;
                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogoPath = string.Empty;
                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogo = false;
                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogoPath = string.Empty;
                    }
                    else if ((ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogo && !File.Exists(ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogoPath)) || (ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogo && !File.Exists(ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogoPath))
                                                                                   || (ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogo && !File.Exists(ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogoPath)))
                    {
                        if (!File.Exists(ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogoPath) && ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogo
                            && !File.Exists(ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogoPath) && ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogo)
                        {
                            dialogService.ShowMessageBox(string.Format(Properties.Resources.LogoFileNotPresentError2, ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogoPath
                            , ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogoPath), MessageTypes.Error);
                            ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogo = false;
                            ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogoPath = string.Empty;
                            ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogo = false;
                            ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogoPath = string.Empty;
                        }
                        else if (!File.Exists(ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogoPath) && ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogo
                            && !File.Exists(ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogoPath) && ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogo)
                        {
                            dialogService.ShowMessageBox(string.Format(Properties.Resources.LogoFileNotPresentError2, ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogoPath
                            , ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogoPath), MessageTypes.Error);
                            ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogo = false;
                            ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogoPath = string.Empty;
                            ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogo = false;
                            ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogoPath = string.Empty;

                        }
                        else if (!File.Exists(ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogoPath) && ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogo
                            && !File.Exists(ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogoPath) && ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogo)
                        {
                            dialogService.ShowMessageBox(string.Format(Properties.Resources.LogoFileNotPresentError2, ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogoPath
                            , ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogoPath), MessageTypes.Error);
                            ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogo = false;
                            ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogoPath = string.Empty;
                            ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogo = false;
                            ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogoPath = string.Empty;

                        }
                        else if (!File.Exists(ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogoPath) && ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogo)
                        {
                            // Single-position branches run only when no pair matched, so exactly
                            // one enabled position is missing here. It is disabled and its path
                            // emptied, which the later insertion check in the constructor then
                            // sees.
                            dialogService.ShowMessageBox(string.Format(Properties.Resources.LogoFileNotPresentError1, ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogoPath),
                                MessageTypes.Error);
                            ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogo = false;
                            ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogoPath = string.Empty;
                        }
                        else if (!File.Exists(ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogoPath) && ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogo)
                        {
                            dialogService.ShowMessageBox(string.Format(Properties.Resources.LogoFileNotPresentError1, ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogoPath),
                                MessageTypes.Error);
                            ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogo = false;
                            ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogoPath = string.Empty;
                        }
                        else if (!File.Exists(ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogoPath) && ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogo)
                        {
                            dialogService.ShowMessageBox(string.Format(Properties.Resources.LogoFileNotPresentError1, ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogoPath),
                                MessageTypes.Error);
                            ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogo = false;
                            ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogoPath = string.Empty;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Failures are logged. Configuration changes made before the failure stay in
                // place.
                Logger.Log(ex);
            }
        }
        /// <summary>
        /// Mirrors LogoFileNotExist for files that exist but could not be loaded as images, using
        /// the flags set by the image setters and the InvalidCorruptedLogoFile texts. If all three
        /// are invalid, every position is cleared and InsertLogo is turned off. Otherwise the first
        /// matching pair, or else the single position, is disabled and its path emptied. Example:
        /// only the center is invalid; the three pair tests and the left test fail, so
        /// InvalidCorruptedLogoFile1 shows the center path.
        /// </summary>
        private void InvalidLogoFile()
        {
            try
            {
                if (isLeftImageInvalid && isCenterImageInvalid && isRightImageInvalid)
                {
                    dialogService.ShowMessageBox(string.Format(Properties.Resources.InvalidCorruptedLogoFile3, ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogoPath
                            , ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogoPath, ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogoPath), MessageTypes.Error);
                    ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.InsertLogo = false;
                    ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogo = false;
                    ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogoPath = string.Empty;
                    ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogo = false;
                    ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogoPath = string.Empty;
                    ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogo = false;
                    ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogoPath = string.Empty;
                }
                else if (isLeftImageInvalid || isCenterImageInvalid || isRightImageInvalid)
                {
                    if (isLeftImageInvalid && isCenterImageInvalid)
                    {
                        dialogService.ShowMessageBox(string.Format(Properties.Resources.InvalidCorruptedLogoFile2, ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogoPath
                            , ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogoPath), MessageTypes.Error);
                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogo = false;
                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogoPath = string.Empty;
                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogo = false;
                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogoPath = string.Empty;
                    }
                    else if (isCenterImageInvalid && isRightImageInvalid)
                    {
                        dialogService.ShowMessageBox(string.Format(Properties.Resources.InvalidCorruptedLogoFile2, ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogoPath
                            , ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogoPath), MessageTypes.Error);
                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogo = false;
                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogoPath = string.Empty;
                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogo = false;
                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogoPath = string.Empty;
                    }
                    else if (isLeftImageInvalid && isRightImageInvalid)
                    {
                        dialogService.ShowMessageBox(string.Format(Properties.Resources.InvalidCorruptedLogoFile2, ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogoPath
                            , ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogoPath), MessageTypes.Error);
                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogo = false;
                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogoPath = string.Empty;
                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogo = false;
                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogoPath = string.Empty;
                    }
                    else if (isLeftImageInvalid)
                    {
                        dialogService.ShowMessageBox(string.Format(Properties.Resources.InvalidCorruptedLogoFile1, ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogoPath), MessageTypes.Error);
                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogo = false;
                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogoPath = string.Empty;
                    }
                    else if (isCenterImageInvalid)
                    {
                        dialogService.ShowMessageBox(string.Format(Properties.Resources.InvalidCorruptedLogoFile1, ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogoPath), MessageTypes.Error);
                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogo = false;
                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogoPath = string.Empty;
                    }
                    else if (isRightImageInvalid)
                    {
                        dialogService.ShowMessageBox(string.Format(Properties.Resources.InvalidCorruptedLogoFile1, ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogoPath), MessageTypes.Error);
                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogo = false;
                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogoPath = string.Empty;
                    }
                }
            }
            catch (Exception ex)
            {
                Logger.Log(ex);
            }

        }
        /// <summary>
        /// The left, center and right width helpers each set ImgWidth to 100, and each call raises
        /// its change notification.
        /// </summary>
        private void SetImageWidth()
        {
            ImgWidth = 100;
        }

        private void SetCenterImageWidth()
        {
            ImgWidth = 100;
        }

        private void SetRightImageWidth()
        {
            ImgWidth = 100;
        }

        /// <summary>
        /// Chooses each picker's start folder: the folder of the saved path when that file exists,
        /// else CommonUtilityData.MyDocumentPath. It then copies the insertion, alignment and path
        /// values from the configuration into LogoSettings. Example: a saved left path
        /// C:\Logos\a.png that exists gives C:\Logos, while an empty or deleted path gives the
        /// documents path.
        /// </summary>
        private void GetSettings()
        {
            if (!string.IsNullOrEmpty(ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogoPath) && File.Exists(ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogoPath))
            {
                LogoSettings.OpenFolderLeftPath = Path.GetDirectoryName(ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogoPath);
            }
            else
            {
                LogoSettings.OpenFolderLeftPath = CommonUtilityData.MyDocumentPath;
            }

            if (!string.IsNullOrEmpty(ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogoPath) && File.Exists(ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogoPath))
            {
                LogoSettings.OpenFolderCenterPath = Path.GetDirectoryName(ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogoPath);
            }
            else
            {
                LogoSettings.OpenFolderCenterPath = CommonUtilityData.MyDocumentPath;
            }

            if (!string.IsNullOrEmpty(ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogoPath) && File.Exists(ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogoPath))
            {
                LogoSettings.OpenFolderRightPath = Path.GetDirectoryName(ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogoPath);
            }
            else
            {
                LogoSettings.OpenFolderRightPath = CommonUtilityData.MyDocumentPath;
            }

            // Only the folder properties raise notifications in this method. The flag and path
            // values are written straight into LogoSettings without notifying the view.
            RaisePropertyChanged("OpenFolderLeftPath");
            LogoSettings.IsInsertLogo = ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.InsertLogo;
            LogoSettings.IsLogoAlignmentLeft = ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogo;
            LogoSettings.LeftLogoPath = ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogoPath;

            RaisePropertyChanged("OpenFolderCenterPath");
            LogoSettings.IsInsertLogo = ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.InsertLogo;
            LogoSettings.IsLogoAlignmentCenter = ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogo;
            LogoSettings.CenterLogoPath = ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogoPath;

            RaisePropertyChanged("OpenFolderRightPath");
            LogoSettings.IsInsertLogo = ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.InsertLogo;
            LogoSettings.IsLogoAlignmentRight = ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogo;
            LogoSettings.RightLogoPath = ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogoPath;

        }

        /// <summary>
        /// Asks for confirmation through the dialog service and, on yes, resets only the edited
        /// state through UpdateAllProperties. The configuration keeps its values until OK commits.
        /// As an async void method, it catches and logs its own exceptions, since no caller awaits
        /// it.
        /// </summary>
        private async void RestoreDefault()   //Restoring Logo data to default
        {
            try
            {
                var res = await dialogService.ShowYesNoMessagBox(Properties.Resources.LogoSettings_InfoMsg, MessageTypes.Info);
                if (res)
                {
                    UpdateAllProperties();
                }
            }
            catch (Exception ex)
            {
                Logger.Log(ex);
            }
        }

        /// <summary>
        /// Tests whether the left path can be decoded by System.Drawing. Success clears
        /// InvalidLeftFile. Image.FromFile throws OutOfMemoryException for data it cannot read as
        /// an image, which marks the file invalid, clears the shown path and disables the left
        /// position in the configuration. Other exceptions, such as a missing file, are not caught
        /// here and pass to the caller.
        /// </summary>
        void SetLeftImage()
        {
            try
            {
                // An empty or null path skips the load and leaves InvalidLeftFile unchanged.
                if (ImageForLeft != string.Empty && ImageForLeft != null)
                {
                    Image img = Image.FromFile(ImageForLeft);
                    InvalidLeftFile = false;
                    RaisePropertyChanged("InvalidLeftFile");
                }
            }
            catch (OutOfMemoryException ex)
            {
                Logger.Log(ex);
                InvalidLeftFile = true;
                RaisePropertyChanged("InvalidLeftFile");
                // Sets the flag that the constructor reads to choose the invalid-image message.
                isLeftImageInvalid = true;
                leftpath = string.Empty;
                ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogo = false;
            }
        }

        /// <summary>
        /// Center counterpart of SetLeftImage, with the same success and failure effects on the
        /// center flags, the center backing field and CenterLogo in the configuration.
        /// </summary>
        void SetCenterImage()
        {
            try
            {
                if (ImageForCenter != string.Empty && ImageForCenter != null)
                {
                    Image img = Image.FromFile(ImageForCenter);
                    InvalidCenterFile = false;
                    RaisePropertyChanged("InvalidCenterFile");
                }
            }
            catch (OutOfMemoryException ex)
            {
                Logger.Log(ex);
                InvalidCenterFile = true;
                RaisePropertyChanged("InvalidCenterFile");
                isCenterImageInvalid = true;
                centerpath = string.Empty;
                ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogo = false;
            }
        }

        /// <summary>
        /// Right counterpart of SetLeftImage, with the same success and failure effects on the
        /// right flags, the right backing field and RightLogo in the configuration.
        /// </summary>
        void SetRightImage()
        {
            try
            {
                if (ImageForRight != string.Empty && ImageForRight != null)
                {
                    Image img = Image.FromFile(ImageForRight);
                    InvalidRightFile = false;
                    RaisePropertyChanged("InvalidRightFile");
                }
            }
            catch (OutOfMemoryException ex)
            {
                Logger.Log(ex);
                InvalidRightFile = true;
                RaisePropertyChanged("InvalidRightFile");
                isRightImageInvalid = true;
                rightpath = string.Empty;
                ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogo = false;
            }
        }

        /// <summary>
        /// Checks the edits and commits them to the shared configuration, closing the dialog only
        /// when every check passes. Each failed check shows one message and returns early, leaving
        /// the dialog open. The corrupt-file checks also clear the failing positions in the
        /// configuration before returning. Exceptions are logged, and the dialog is not closed.
        /// </summary>
        private void OnOK() //for ok button
        {
            try
            {
                if (InsertLogo)
                {

                    // With insertion on, at least one position must be chosen, or the
                    // ImageSelection message is shown.
                    if (!LeftLogo && !CenterLogo && !RightLogo)
                    {
                        dialogService.ShowMessageBox(Properties.Resources.ImageSelection, MessageTypes.Error);
                        return;
                    }
                    // Finds enabled positions that have no image shown and reports the largest
                    // matching group: all three, then the left-center, center-right and left-right
                    // pairs, then a single position. Example: left and right are enabled without
                    // images and center is enabled with one; the first three tests fail and
                    // left-right matches, so ImageSelField2 names TopLeftTxt and TopRightTxt.
                    if (LeftLogo && ImageForLeft == string.Empty || (ImageForCenter == string.Empty && CenterLogo) || (ImageForRight == string.Empty && RightLogo))  //if enable the checkbox of logo check whetehr the particular has image selected or not if not show error
                    {
                        if (ImageForLeft == string.Empty && LeftLogo && ImageForCenter == string.Empty && CenterLogo && ImageForRight == string.Empty && RightLogo)
                        {
                            dialogService.ShowMessageBox(string.Format(Properties.Resources.ImageSelField3, Properties.Resources.TopLeftTxt, Properties.Resources.TopCenterTxt, Properties.Resources.TopRightTxt), MessageTypes.Error);
                            return;
                        }
                        else if (ImageForLeft == string.Empty && LeftLogo && ImageForCenter == string.Empty && CenterLogo)
                        {
                            dialogService.ShowMessageBox(string.Format(Properties.Resources.ImageSelField2, Properties.Resources.TopLeftTxt, Properties.Resources.TopCenterTxt), MessageTypes.Error);
                            return;
                        }
                        else if (ImageForCenter == string.Empty && CenterLogo && ImageForRight == string.Empty && RightLogo)
                        {
                            dialogService.ShowMessageBox(string.Format(Properties.Resources.ImageSelField2, Properties.Resources.TopCenterTxt, Properties.Resources.TopRightTxt), MessageTypes.Error);
                            return;
                        }
                        else if (ImageForLeft == string.Empty && LeftLogo && ImageForRight == string.Empty && RightLogo)
                        {
                            dialogService.ShowMessageBox(string.Format(Properties.Resources.ImageSelField2, Properties.Resources.TopLeftTxt, Properties.Resources.TopRightTxt), MessageTypes.Error);
                            return;
                        }
                        else if (LeftLogo && ImageForLeft == string.Empty)
                        {
                            dialogService.ShowMessageBox(string.Format(Properties.Resources.ImageSelField1, Properties.Resources.TopLeftTxt), MessageTypes.Error);
                            return;
                        }

                        else if (ImageForCenter == string.Empty && CenterLogo)
                        {
                            dialogService.ShowMessageBox(string.Format(Properties.Resources.ImageSelField1, Properties.Resources.TopCenterTxt), MessageTypes.Error);
                            return;
                        }

                        else if (ImageForRight == string.Empty && RightLogo)
                        {
                            dialogService.ShowMessageBox(string.Format(Properties.Resources.ImageSelField1, Properties.Resources.TopRightTxt), MessageTypes.Error);
                            return;
                        }
                    }

                    // Inside the InsertLogo branch, this block is entered when any of the three
                    // ImageFor paths is not the empty string.
                    if (InsertLogo && ImageForLeft != string.Empty || (ImageForCenter != string.Empty || ImageForRight != string.Empty))  //only if the checkbox is enable lool forr check invalid or no image file wala condition
                    {
                        // CommonUtilityFunctions.IsLogoExtentionCorrect receives each position's
                        // extension and full LogoSettings path. A position fails when it is
                        // enabled, has a shown image, and the helper returns the
                        // ImageFileCorrupted code. If all three fail, insertion and every position
                        // are turned off in the configuration at once, although the dialog stays
                        // open.
                        if (LeftLogo && CommonUtilityFunctions.IsLogoExtentionCorrect(Path.GetExtension(Path.GetFileName(LogoSettings.LeftLogoPath)), LogoSettings.LeftLogoPath) == (int)ErrMessageTypes.ImageFileCorrupted && (ImageForLeft != string.Empty) && CenterLogo && CommonUtilityFunctions.IsLogoExtentionCorrect(Path.GetExtension(Path.GetFileName(LogoSettings.CenterLogoPath)), LogoSettings.CenterLogoPath) == (int)ErrMessageTypes.ImageFileCorrupted && (ImageForCenter != string.Empty) && RightLogo && CommonUtilityFunctions.IsLogoExtentionCorrect(Path.GetExtension(Path.GetFileName(LogoSettings.RightLogoPath)), LogoSettings.RightLogoPath) == (int)ErrMessageTypes.ImageFileCorrupted && (ImageForRight != string.Empty))
                        {
                            dialogService.ShowMessageBox(string.Format(Properties.Resources.InvalidCorruptedLogoFile3, LogoSettings.LeftLogoPath
                            , LogoSettings.CenterLogoPath, LogoSettings.RightLogoPath), MessageTypes.Error);
                            ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.InsertLogo = false;
                            ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogo = false;
                            ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogoPath = string.Empty;
                            ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogo = false;
                            ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogoPath = string.Empty;
                            ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogo = false;
                            ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogoPath = string.Empty;
                            return;
                        }

                        else if ((ImageForLeft != string.Empty) || (ImageForCenter != string.Empty) || (ImageForRight != string.Empty))
                        {
                            // Same grouping for fewer failures: pairs in left-center,
                            // center-right, left-right order, then single positions. Each match
                            // clears only those positions in the configuration and returns without
                            // committing the other edits.
                            if (LeftLogo && CommonUtilityFunctions.IsLogoExtentionCorrect(Path.GetExtension(Path.GetFileName(LogoSettings.LeftLogoPath)), LogoSettings.LeftLogoPath) == (int)ErrMessageTypes.ImageFileCorrupted && (ImageForLeft != string.Empty) && CenterLogo && CommonUtilityFunctions.IsLogoExtentionCorrect(Path.GetExtension(Path.GetFileName(LogoSettings.CenterLogoPath)), LogoSettings.CenterLogoPath) == (int)ErrMessageTypes.ImageFileCorrupted && (ImageForCenter != string.Empty))
                            {
                                dialogService.ShowMessageBox(string.Format(Properties.Resources.InvalidCorruptedLogoFile2, LogoSettings.LeftLogoPath
                            , LogoSettings.CenterLogoPath), MessageTypes.Error);
                                ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogo = false;
                                ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogoPath = string.Empty;
                                ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogo = false;
                                ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogoPath = string.Empty;
                                return;
                            }
                            else if (CenterLogo && CommonUtilityFunctions.IsLogoExtentionCorrect(Path.GetExtension(Path.GetFileName(LogoSettings.CenterLogoPath)), LogoSettings.CenterLogoPath) == (int)ErrMessageTypes.ImageFileCorrupted && (ImageForCenter != string.Empty) && RightLogo && CommonUtilityFunctions.IsLogoExtentionCorrect(Path.GetExtension(Path.GetFileName(LogoSettings.RightLogoPath)), LogoSettings.RightLogoPath) == (int)ErrMessageTypes.ImageFileCorrupted && (ImageForRight != string.Empty))
                            {
                                dialogService.ShowMessageBox(string.Format(Properties.Resources.InvalidCorruptedLogoFile2, LogoSettings.CenterLogoPath
                            , LogoSettings.RightLogoPath), MessageTypes.Error);
                                ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogo = false;
                                ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogoPath = string.Empty;
                                ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogo = false;
                                ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogoPath= string.Empty;
                                return;
                            }
                            else if (LeftLogo && CommonUtilityFunctions.IsLogoExtentionCorrect(Path.GetExtension(Path.GetFileName(LogoSettings.LeftLogoPath)), LogoSettings.LeftLogoPath) == (int)ErrMessageTypes.ImageFileCorrupted && (ImageForLeft != string.Empty) && RightLogo && CommonUtilityFunctions.IsLogoExtentionCorrect(Path.GetExtension(Path.GetFileName(LogoSettings.RightLogoPath)), LogoSettings.RightLogoPath) == (int)ErrMessageTypes.ImageFileCorrupted && (ImageForRight != string.Empty))
                            {
                                dialogService.ShowMessageBox(string.Format(Properties.Resources.InvalidCorruptedLogoFile2, LogoSettings.LeftLogoPath
                            , LogoSettings.RightLogoPath), MessageTypes.Error);
                                ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogo = false;
                                ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogoPath = string.Empty;
                                ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogo = false;
                                ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogoPath = string.Empty;
                                return;
                            }
                            else if (LeftLogo && CommonUtilityFunctions.IsLogoExtentionCorrect(Path.GetExtension(Path.GetFileName(LogoSettings.LeftLogoPath)), LogoSettings.LeftLogoPath) == (int)ErrMessageTypes.ImageFileCorrupted && (ImageForLeft != string.Empty))
                            {
                                dialogService.ShowMessageBox(string.Format(Properties.Resources.InvalidCorruptedLogoFile1, LogoSettings.LeftLogoPath), MessageTypes.Error);
                                ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogo = false;
                                ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogoPath = string.Empty;
                                return;
                            }

                            else if (CenterLogo && CommonUtilityFunctions.IsLogoExtentionCorrect(Path.GetExtension(Path.GetFileName(LogoSettings.CenterLogoPath)), LogoSettings.CenterLogoPath) == (int)ErrMessageTypes.ImageFileCorrupted && (ImageForCenter != string.Empty))
                            {
                                dialogService.ShowMessageBox(string.Format(Properties.Resources.InvalidCorruptedLogoFile1, LogoSettings.CenterLogoPath), MessageTypes.Error);
                                ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogo = false;
                                ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogoPath = string.Empty;
                                return;
                            }

                            else if (RightLogo && CommonUtilityFunctions.IsLogoExtentionCorrect(Path.GetExtension(Path.GetFileName(LogoSettings.RightLogoPath)), LogoSettings.RightLogoPath) == (int)ErrMessageTypes.ImageFileCorrupted && (ImageForRight != string.Empty))
                            {
                                dialogService.ShowMessageBox(string.Format(Properties.Resources.InvalidCorruptedLogoFile1, LogoSettings.RightLogoPath), MessageTypes.Error);
                                ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogo = false;
                                ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogoPath = string.Empty;
                                return;
                            }
                        }
                    }

                    // Reached only when every check passed, so the edited values are copied into
                    // the shared configuration.
                    ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.InsertLogo = LogoSettings.IsInsertLogo;
                    ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogo = LogoSettings.IsLogoAlignmentLeft;
                    ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogo = LogoSettings.IsLogoAlignmentCenter;
                    ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogo = LogoSettings.IsLogoAlignmentRight;
                    ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogoPath = LogoSettings.LeftLogoPath;
                    ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogoPath = LogoSettings.CenterLogoPath;
                    ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogoPath = LogoSettings.RightLogoPath;

                    // A position that is not enabled keeps no path in the configuration, even if a
                    // file was picked for it.
                    if (!LeftLogo)
                    {
                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogoPath = string.Empty;
                    }

                    if (!CenterLogo)
                    {                        
                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogoPath = string.Empty;
                    }

                    if (!RightLogo)
                    {                        
                        ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogoPath = string.Empty;
                    }
                }
                else
                {
                    // With insertion off, every position flag and path in the configuration is
                    // cleared, whatever was picked.
                    ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.InsertLogo = LogoSettings.IsInsertLogo;
                    ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogo = false;
                    ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogo = false;
                    ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogo = false;
                    ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogoPath = string.Empty;
                    ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.CenterLogoPath = string.Empty;
                    ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.RightLogoPath = string.Empty;
                }
                // Closing happens only after one of the two commit branches; the early returns
                // above skip it.
                dialogService.CloseDialog();
            }
            catch (Exception ex)
            {
                Logger.Log(ex);
            }
        }

        /// <summary>
        /// Resets the edited state to its defaults: insertion and all positions off, all paths
        /// empty, and every InvalidFile flag true. The backing fields are written directly so the
        /// ImageFor setters, and their image loading, do not run; each change is announced by name
        /// instead. The isLeftImageInvalid-style flags and the configuration are left unchanged.
        /// </summary>
        private void UpdateAllProperties()  //Resetting SEttings
        {
            try
            {
                LogoSettings.IsInsertLogo = false;
                RaisePropertyChanged("InsertLogo");
                LogoSettings.IsLogoAlignmentLeft = false;
                RaisePropertyChanged("LeftLogo");
                LogoSettings.IsLogoAlignmentCenter = false;
                RaisePropertyChanged("CenterLogo");
                LogoSettings.IsLogoAlignmentRight = false;
                RaisePropertyChanged("RightLogo");
                leftpath = string.Empty;
                centerpath = string.Empty;
                rightpath = string.Empty;
                LogoSettings.LeftLogoPath = string.Empty;
                RaisePropertyChanged("ImageForLeft");
                LogoSettings.CenterLogoPath = string.Empty;
                RaisePropertyChanged("ImageForCenter");
                LogoSettings.RightLogoPath = string.Empty;
                RaisePropertyChanged("ImageForRight");

                InvalidLeftFile = true;
                RaisePropertyChanged("InvalidLeftFile");
                InvalidCenterFile = true;
                RaisePropertyChanged("InvalidCenterFile");
                InvalidRightFile = true;
                RaisePropertyChanged("InvalidRightFile");
            }
            catch (Exception ex)
            {
                // A failure part way through leaves the earlier resets in place and is only
                // logged.
                Logger.Log(ex);
            }
        }
    }
}
