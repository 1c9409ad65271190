using System;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using System.Windows.Controls;
using System.Windows.Input;
using GalaSoft.MvvmLight;
using GalaSoft.MvvmLight.Command;
using GalaSoft.MvvmLight.Messaging;
using MelbeFen.CommunicateWithGOT.View;
using MelbeFen.Service;
using Model.Configuration;
using Utiities;
using Utilities;

namespace MelbeFen.CommunicateWithGOT.ViewModel
{
    /// <summary>
    /// Communicate-with-GOT dialog: the resource files picked in ResourceDataSelectionView are read
    /// from the GOT into the destination folder by the data transfer tool, with the data password,
    /// while the wait window (ProgressIndicatorViewModelCWG) is shown.
    /// </summary>
    public class CommunicateWithGOTViewModel : ViewModelBase
    {
        /// <summary>
        /// Messenger token of the destination folder's browse button (SaveFolderDialogBehavior).
        /// </summary>
        public const string DestinationFolderToken = "CWGDestinationFolder";

        private readonly ICustomDialogService dialogService;

        private string destinationFolderPath = string.Empty;

        private string selectedResourceFiles = string.Empty;

        public CommunicateWithGOTViewModel(ICustomDialogService dialogService)
        {
            this.dialogService = dialogService;
            ProgressIndicatorViewModelCWG = new ProgressIndicatorViewModelCWG(this);
            // The selection is handed over in static fields; a new dialog starts without the last one's.
            ResourceDataSelectionViewModel.ResourceFileStringToCWGVM = string.Empty;
            ResourceDataSelectionViewModel.ResourceFileStringToCWGVMForDuplicacyCheck = string.Empty;
            SelectResourceFilesCommand = new RelayCommand(OnSelectResourceFiles);
            CommunicationSettingsCommand = new RelayCommand(OnCommunicationSettings);
            ReadCommand = new RelayCommand(OnRead);
            DefaultSettingsCommand = new RelayCommand(OnDefaultSettings);
            CloseCommand = new RelayCommand(OnClose);
            PasswordChangedCommand = new RelayCommand<object>(OnPasswordChanged);
            MessengerInstance.Register<NotificationMessage<OpenFolderMessage>>(this, DestinationFolderToken, OnDestinationFolderSelected);
        }

        public event EventHandler WaitCursorStartEventHandler;

        public event EventHandler WaitCursorEndEventHandler;

        public ProgressIndicatorViewModelCWG ProgressIndicatorViewModelCWG { get; }

        public string DestinationFolderPath
        {
            get => destinationFolderPath;
            set
            {
                destinationFolderPath = value;
                RaisePropertyChanged(nameof(DestinationFolderPath));
            }
        }

        public string DataPassword { get; set; } = string.Empty;

        /// <summary>
        /// The files chosen for reading, as the view lists them.
        /// </summary>
        public string SelectedResourceFiles
        {
            get => selectedResourceFiles;
            private set
            {
                selectedResourceFiles = value;
                RaisePropertyChanged(nameof(SelectedResourceFiles));
            }
        }

        public ICommand SelectResourceFilesCommand { get; }

        public ICommand CommunicationSettingsCommand { get; }

        public ICommand ReadCommand { get; }

        public ICommand DefaultSettingsCommand { get; }

        public ICommand CloseCommand { get; }

        public ICommand PasswordChangedCommand { get; }

        internal void RaiseWaitCursorStartEvent()
        {
            WaitCursorStartEventHandler?.Invoke(this, EventArgs.Empty);
        }

        internal void RaiseWaitCursorEndEvent()
        {
            WaitCursorEndEventHandler?.Invoke(this, EventArgs.Empty);
        }

        /// <summary>
        /// Checks the selection and the destination, reads the files, and returns the message
        /// to show with its type.
        /// </summary>
        public async Task<Tuple<string, MessageTypes>> ReadResourceData()
        {
            string resourceFiles = ResourceDataSelectionViewModel.ResourceFileStringToCWGVM;
            if (string.IsNullOrWhiteSpace(resourceFiles))
            {
                return Error(Properties.Resources.CWGNoResourceFileSelectedErrMsg);
            }
            if (string.IsNullOrEmpty(DestinationFolderPath) || !Directory.Exists(DestinationFolderPath))
            {
                return Error(Properties.Resources.CannotFindPath);
            }
            // The tool puts every file into the destination folder itself, so two files of one
            // name would overwrite each other.
            string[] duplicates = ResourceDataSelectionViewModel.ResourceFileStringToCWGVMForDuplicacyCheck
                .Split(new[] { CommonUtilityData.OneSpace }, StringSplitOptions.RemoveEmptyEntries)
                .GroupBy(path => path.Substring(path.LastIndexOf('\\') + 1), StringComparer.OrdinalIgnoreCase)
                .Where(group => group.Count() > 1).Select(group => group.Key).ToArray();
            if (duplicates.Length > 0)
            {
                return Error(string.Format(Properties.Resources.CWGDuplicateResourceFileErrMsg, string.Join(", ", duplicates)));
            }
            if (!CommonUtilityFunctionsForCWG.CheckCommandPromptPresence())
            {
                return Error(Properties.Resources.CWGCMDAbsenceErrMsg);
            }
            if (!CommonUtilityFunctionsForCWG.CheckDataTransfersPresence())
            {
                return Error(Properties.Resources.CWGDataTransferToolAbsenceErrMsg);
            }

            string readCommand = CommonUtilityFunctionsForCWG.BuildReadResourceDataCommand(resourceFiles, DestinationFolderPath, DataPassword);
            Tuple<string, ResponseTypes> response;
            ProgressIndicatorViewModelCWG.ShowWaitCursor();
            try
            {
                // The tool runs off the UI thread, so the wait window shows meanwhile.
                response = await Task.Run(() => CommunicationSettingAndRead(readCommand));
            }
            finally
            {
                ProgressIndicatorViewModelCWG.StopWaitCursor();
            }

            if (response.Item2 == ResponseTypes.Success)
            {
                return new Tuple<string, MessageTypes>(string.Format(Properties.Resources.CWGReadSuccessMsg, DestinationFolderPath), MessageTypes.Information);
            }
            if (response.Item2 == ResponseTypes.GOTErrorResponse || response.Item2 == ResponseTypes.InformationPresentInResponse)
            {
                return Error(response.Item1);
            }
            return Error(Properties.Resources.CWGOperationNotSuccessfulErrMsg);
        }

        /// <summary>
        /// Sends the stored communication setting to the tool (it may have changed since the drive
        /// was listed), then the read command.
        /// </summary>
        private static Tuple<string, ResponseTypes> CommunicationSettingAndRead(string readCommand)
        {
            var settings = ToolSettingsData.Instance.CommunicateWithGOT;
            string settingCommand = settings.PCSideInterface == (int)InterfaceOptions.SerialCommunication
                ? CommonUtilityFunctionsForCWG.BuildCommunicationSettingCommand(settings.Timeout, settings.RetryTimes)
                : CommonUtilityFunctionsForCWG.BuildCommunicationSettingCommand(settings.GOTIPAddress, settings.PeripheralSWCommunicationPortNo, settings.Timeout, settings.RetryTimes);
            Tuple<string, ResponseTypes> response = CommonUtilityFunctionsForCWG.CheckIfCommunicationSettingIsSuccessfulNew(
                CommonUtilityFunctionsForCWG.ExecuteCommunicationSettingCommand(settingCommand).Item1);
            return response.Item2 == ResponseTypes.Success ? CommonUtilityFunctionsForCWG.ExecuteReadResourceDataCommand(readCommand) : response;
        }

        private static Tuple<string, MessageTypes> Error(string message)
        {
            return new Tuple<string, MessageTypes>(message, MessageTypes.Error);
        }

        private async void OnRead()
        {
            try
            {
                Tuple<string, MessageTypes> result = await ReadResourceData();
                dialogService.ShowMessageBox(result.Item1, result.Item2);
            }
            catch (Exception ex)
            {
                Logger.Logger.Log(ex);
                dialogService.ShowMessageBox(Properties.Resources.CWGOperationNotSuccessfulErrMsg, MessageTypes.Error);
            }
        }

        /// <summary>
        /// The selection dialog hands its checked files back in ResourceFileStringToCWGVM.
        /// </summary>
        private void OnSelectResourceFiles()
        {
            ICustomDialogService selectionDialogService = new DialogService();
            selectionDialogService.ShowDialog(typeof(ResourceDataSelectionView), new ResourceDataSelectionViewModel(selectionDialogService));
            SelectedResourceFiles = ResourceDataSelectionViewModel.ResourceFileStringToCWGVM.Replace("\"", string.Empty).Trim();
        }

        private void OnCommunicationSettings()
        {
            ICustomDialogService settingsDialogService = new DialogService();
            settingsDialogService.ShowDialog(typeof(CommunicationConfigurationView), new CommunicationConfigurationViewModel(settingsDialogService));
        }

        /// <summary>
        /// Puts the default communication settings into CommunicateWithGOT.xml.
        /// </summary>
        private void OnDefaultSettings()
        {
            try
            {
                if (CommonUtilityFunctionsForCWG.CheckCommunicateWithGOTXMLPresence())
                {
                    var defaults = new Model.Configuration.CommunicateWithGOT();
                    defaults.Serialize(CommonUtilityData.ProgramDataPath + CommonUtilityData.UserSettingFolderPath + CommonUtilityData.CommunicateWithGOTFile);
                    ToolSettingsData.Instance.CommunicateWithGOT = defaults;
                    dialogService.ShowMessageBox(Properties.Resources.CWGCommSettingSaveSuccessMsg, MessageTypes.Information);
                    return;
                }
            }
            catch (Exception ex)
            {
                Logger.Logger.Log(ex);
            }
            dialogService.ShowMessageBox(Properties.Resources.ToolSettingFileErrMsg, MessageTypes.Error);
        }

        private void OnClose()
        {
            Cleanup();
            dialogService.CloseDialog();
        }

        /// <summary>
        /// A PasswordBox cannot be bound, so the view passes the box on every change.
        /// </summary>
        private void OnPasswordChanged(object passwordBox)
        {
            DataPassword = ((PasswordBox)passwordBox).Password;
        }

        private void OnDestinationFolderSelected(NotificationMessage<OpenFolderMessage> message)
        {
            DestinationFolderPath = message.Content.Content;
        }
    }
}
