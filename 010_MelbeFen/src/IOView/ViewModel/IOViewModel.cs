using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using System.Windows.Input;
using GalaSoft.MvvmLight;
using GalaSoft.MvvmLight.Command;
using GalaSoft.MvvmLight.Messaging;
using GTReportConverter;
using MelbeFen.G2ASettingsDialog.View;
using MelbeFen.G2ASettingsDialog.ViewModel;
using MelbeFen.Helper;
using MelbeFen.ProgressBar.ViewModel;
using MelbeFen.Service;
using Model;
using Model.Configuration;
using Model.Progress;
using Utilities;
using Utiities;

namespace MelbeFen.IOView.ViewModel
{
    /// <summary>
    /// Input folder, output folder, project settings row and conversion of the main window. The
    /// input folder fills the explorer model that the explorer, the toolbar and the conversion
    /// share.
    /// </summary>
    public class IOViewModel : ViewModelBase
    {
        /// <summary>
        /// Messenger tokens of the folder dialogs of the input and output rows.
        /// </summary>
        internal const string InputFolderToken = "OpenInputFolder";
        internal const string OutputFolderToken = "SaveOutputFolder";

        private readonly ExplorerModel explorerModel;
        private readonly ProgressBarModel progressBarModel;
        private readonly ProgressBarViewModel progressBarViewModel;
        private readonly ProgressIndicatorViewModel progressIndicatorViewModel;
        private readonly ICustomDialogService dialogService;
        private readonly IOViewModelHelper helper;
        private string inputFolderPath;
        private string outputFolderPath;
        private bool isConvertEnabled;
        private bool isRefreshEnabled;
        private bool isConfigureEnabled;

        public IOViewModel(ExplorerModel explorerModel, ProgressBarModel progressBarModel, ProgressBarViewModel progressBarViewModel, ProgressIndicatorViewModel progressIndicatorViewModel)
            : this(explorerModel, progressBarModel, progressBarViewModel, progressIndicatorViewModel, new DialogService())
        {
        }

        internal IOViewModel(ExplorerModel explorerModel, ProgressBarModel progressBarModel, ProgressBarViewModel progressBarViewModel, ProgressIndicatorViewModel progressIndicatorViewModel, ICustomDialogService dialogService)
        {
            this.explorerModel = explorerModel;
            this.progressBarModel = progressBarModel;
            this.progressBarViewModel = progressBarViewModel;
            this.progressIndicatorViewModel = progressIndicatorViewModel;
            this.dialogService = dialogService;
            helper = new IOViewModelHelper(dialogService);

            FolderDialogData folders = ToolSettingsData.Instance.ConfigData.AppSettings.FolderDialogData;
            inputFolderPath = folders.InputFolderPath;
            outputFolderPath = folders.OutputFolderPath.Path;

            InputPathEnteredCommand = new RelayCommand(() => { EnterKeyPressed = true; LoadInputFolder(InputFolderPath); });
            InputPathLostFocusCommand = new RelayCommand(() => { if (!EnterKeyPressed) { EnterKeyPressed = true; LoadInputFolder(InputFolderPath); } });
            OutputPathEnteredCommand = new RelayCommand(() => { EnterKeyPressedOutput = true; CommitOutputFolder(); });
            OutputPathLostFocusCommand = new RelayCommand(() => { if (!EnterKeyPressedOutput) { EnterKeyPressedOutput = true; CommitOutputFolder(); } });
            RefreshCommand = new RelayCommand(() => MessengerInstance.Send(new PropertyChangedMessage<string>("", "refresh", "Refresh")));
            ConvertCommand = new RelayCommand(Convert);
            ConfigureCommand = new RelayCommand(Configure);

            MessengerInstance.Register<PropertyChangedMessage<string>>(this, ReceiveMessage);
            MessengerInstance.Register<NotificationMessage<OpenFolderMessage>>(this, InputFolderToken, message => LoadInputFolder(message.Content.Content));
            MessengerInstance.Register<NotificationMessage<OpenFolderMessage>>(this, OutputFolderToken, message => { OutputFolderPath = message.Content.Content; CommitOutputFolder(); });
        }

        #region Properties

        /// <summary>
        /// True once the typed input folder has been taken (Enter, lost focus, or the window
        /// closing), so leaving the box does not take it a second time.
        /// </summary>
        public bool EnterKeyPressed { get; set; }

        /// <summary>
        /// The same for the output folder box.
        /// </summary>
        public bool EnterKeyPressedOutput { get; set; }

        public string InputFolderPath
        {
            get { return inputFolderPath; }
            set
            {
                inputFolderPath = value;
                EnterKeyPressed = false;
                RaisePropertyChanged(nameof(InputFolderPath));
            }
        }

        /// <summary>
        /// The folder the reports go to: the input folder while linked, else the custom folder.
        /// </summary>
        public string OutputFolderPath
        {
            get { return IsOutputLinked ? inputFolderPath : outputFolderPath; }
            set
            {
                outputFolderPath = value;
                EnterKeyPressedOutput = false;
                RaisePropertyChanged(nameof(OutputFolderPath));
            }
        }

        public bool IsOutputLinked
        {
            get { return ToolSettingsData.Instance.ConfigData.AppSettings.FolderDialogData.OutputFolderPath.PathType == OutputPathType.Linked; }
            set
            {
                ToolSettingsData.Instance.ConfigData.AppSettings.FolderDialogData.OutputFolderPath.PathType = value ? OutputPathType.Linked : OutputPathType.Custom;
                RaisePropertyChanged(nameof(IsOutputLinked));
                RaisePropertyChanged(nameof(IsOutputCustom));
                RaisePropertyChanged(nameof(OutputFolderPath));
            }
        }

        public bool IsOutputCustom
        {
            get { return !IsOutputLinked; }
            set { IsOutputLinked = !value; }
        }

        /// <summary>
        /// The project file of the G2A/G2O settings, shown in the project settings row.
        /// </summary>
        public string ProjectFilePath => ToolSettingsData.Instance.ConfigData.AppSettings.ProjectSetting.ProjectFilePath;

        public bool IsConvertEnabled
        {
            get { return isConvertEnabled; }
            set
            {
                isConvertEnabled = value;
                RaisePropertyChanged(nameof(IsConvertEnabled));
            }
        }

        public bool IsRefreshEnabled
        {
            get { return isRefreshEnabled; }
            set
            {
                isRefreshEnabled = value;
                RaisePropertyChanged(nameof(IsRefreshEnabled));
            }
        }

        public bool IsConfigureEnabled
        {
            get { return isConfigureEnabled; }
            set
            {
                isConfigureEnabled = value;
                RaisePropertyChanged(nameof(IsConfigureEnabled));
            }
        }

        public ICommand InputPathEnteredCommand { get; }
        public ICommand InputPathLostFocusCommand { get; }
        public ICommand OutputPathEnteredCommand { get; }
        public ICommand OutputPathLostFocusCommand { get; }
        public ICommand RefreshCommand { get; }
        public ICommand ConvertCommand { get; }
        public ICommand ConfigureCommand { get; }

        #endregion

        #region Messages

        /// <summary>
        /// The explorer and the main window talk to this row by property name: "FolderPath1"
        /// (list this folder), "Convert" (the explorer's context menu) and the enabled states.
        /// </summary>
        private void ReceiveMessage(PropertyChangedMessage<string> message)
        {
            switch (message.PropertyName)
            {
                case "FolderPath1":
                    LoadInputFolder(message.NewValue);
                    break;
                case "Convert":
                    Convert();
                    break;
                case "DisableConvert":
                    IsConvertEnabled = string.Equals(message.NewValue, "true", StringComparison.OrdinalIgnoreCase);
                    break;
                case "EnableRefresh":
                    IsRefreshEnabled = string.Equals(message.NewValue, "true", StringComparison.OrdinalIgnoreCase);
                    break;
                case CommonUtilityData.TokenUpdateConfigureButtonEnabledStatus:
                    IsConfigureEnabled = string.Equals(message.NewValue, "true", StringComparison.OrdinalIgnoreCase);
                    break;
            }
        }

        #endregion

        #region Input and output folders

        /// <summary>
        /// Takes a folder as the input folder: its G2R/G2L/G2A/G2O files become the explorer
        /// model's files (the G2L/G2A/G2O ones with their text, which the conversion needs), the
        /// explorer is told the folder and the model, and the folder is kept in the settings.
        /// </summary>
        private void LoadInputFolder(string path)
        {
            if (string.IsNullOrEmpty(path) || !Directory.Exists(path))
            {
                dialogService.ShowMessageBox(string.Format(Properties.Resources.InputPath_ErrMsg, path), MessageTypes.Critical);
                Messenger.Default.Send("focus", "DoFocus");
                return;
            }
            if (path.Length > CommonUtilityData.MaxFolderPathLength)
            {
                dialogService.ShowMessageBox(Properties.Resources.InputPathLong_ErrMsg, MessageTypes.Critical);
                return;
            }
            if (!helper.CheckAuthorizedAccess(path))
            {
                return;
            }

            // The explorer joins folder and file names as text and as full paths; both match once
            // the folder is a full path.
            path = Path.GetFullPath(path);
            inputFolderPath = path;
            EnterKeyPressed = true;
            RaisePropertyChanged(nameof(InputFolderPath));
            RaisePropertyChanged(nameof(OutputFolderPath));
            ToolSettingsData.Instance.ConfigData.AppSettings.FolderDialogData.InputFolderPath = path;

            List<GTOutputData> files = explorerModel.getOutputDataList();
            files.Clear();
            explorerModel.ClearSelectedList();
            foreach (FileInfo file in CommonUtilityFunctions.GetReportInputFiles(path))
            {
                bool isG2R = file.Extension.Equals(CommonUtilityData.G2RExtension, StringComparison.OrdinalIgnoreCase);
                files.Add(new GTOutputData
                {
                    FileName = Path.Combine(path, file.Name),
                    FileContents = isG2R ? string.Empty : File.ReadAllText(file.FullName)
                });
            }

            // The folder first, so the explorer lists it when the model arrives.
            MessengerInstance.Send(new PropertyChangedMessage<string>(string.Empty, path, "FolderPath"));
            MessengerInstance.Send(explorerModel);
        }

        /// <summary>
        /// Keeps a custom output folder that exists in the settings.
        /// </summary>
        private void CommitOutputFolder()
        {
            if (IsOutputLinked)
            {
                return;
            }
            if (!string.IsNullOrEmpty(outputFolderPath) && !Directory.Exists(outputFolderPath))
            {
                dialogService.ShowMessageBox(Properties.Resources.CannotFindPath, MessageTypes.Critical);
                return;
            }
            ToolSettingsData.Instance.ConfigData.AppSettings.FolderDialogData.OutputFolderPath.Path = outputFolderPath;
        }

        #endregion

        #region Convert

        /// <summary>
        /// Converts the selected files into PDF reports in the output folder, one at a time, with
        /// the progress window open; the report engine reports each file to the status panel.
        /// </summary>
        private async void Convert()
        {
            try
            {
                if (helper.PreconditionCheck(explorerModel))
                {
                    return;
                }

                string destination = OutputFolderPath;
                if (string.IsNullOrEmpty(destination) || !Directory.Exists(destination))
                {
                    dialogService.ShowMessageBox(Properties.Resources.CannotFindPath, MessageTypes.Critical);
                    return;
                }
                if (!CommonUtilityFunctions.HasWriteAccessToFolder(destination))
                {
                    dialogService.ShowMessageBox(string.Format(Properties.Resources.AccessDenied, destination), MessageTypes.Critical);
                    return;
                }

                List<GTOutputData> files = explorerModel.getSelectedOutputDataList().ToList();
                if (helper.CheckIfAnyFileExist(destination, files) &&
                    !dialogService.ShowYesNoMessage(Properties.Resources.PDFOverwrite_InfoMsg, MessageTypes.Warning))
                {
                    return;
                }

                IsConvertEnabled = false;
                progressBarModel.Maximum = files.Count;
                progressBarModel.Value = 0;
                progressBarViewModel.ShowProgress();
                try
                {
                    GTReportGenerator generator = new GTReportGenerator();
                    foreach (GTOutputData file in files)
                    {
                        progressBarModel.FileName = Path.GetFileName(file.FileName);
                        // Lets the progress window open and redraw before each file.
                        await Task.Delay(1);
                        generator.ConvertToPDF(file, destination, out string status);
                        progressBarModel.Value++;
                    }
                }
                finally
                {
                    progressBarViewModel.CloseProgress();
                    IsConvertEnabled = true;
                }
            }
            catch (Exception ex)
            {
                Logger.Logger.Log(ex);
            }
        }

        #endregion

        /// <summary>
        /// Opens the G2A/G2O project settings, then shows the project file they keep.
        /// </summary>
        private void Configure()
        {
            var vm = new G2ASettingsDialogViewModel(dialogService, explorerModel);
            dialogService.ShowDialog(typeof(G2ASettingsDialogView), vm);
            RaisePropertyChanged(nameof(ProjectFilePath));
            Messenger.Default.Send(CommonUtilityData.G2ASettingsConfigButtonFocus, CommonUtilityData.G2ASettingsConfigButtonFocus);
        }
    }
}
