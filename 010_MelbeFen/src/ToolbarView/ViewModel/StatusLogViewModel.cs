/*
 * Backs the status log settings dialog by copying the stored status log options into a StatusModel
 * when it is built. It exposes those options for binding and, on OK, writes them back to the
 * shared configuration and closes the dialog. Restoring defaults asks for confirmation and resets
 * only the working copy, to logging off and PDF format. A stored file type that is null or is
 * neither text nor PDF, ignoring case, loads as PDF.
 */
using GalaSoft.MvvmLight;
using GalaSoft.MvvmLight.Command;
using MelbeFen.Helper;
using System;
using System.Windows;
using System.Windows.Input;
using Utilities;

namespace MelbeFen.ToolbarView.ViewModel
{
    public class StatusLogViewModel : ViewModelBase
    {
        RelayCommand _okCommand;
        RelayCommand _defaultsettingsCommand;
        public Model.StatusModel ObjStatusModel = new Model.StatusModel();
        /// <summary>
        /// The DialogService created here is replaced by the constructor argument.
        /// </summary>
        private readonly ICustomDialogService dialogService = new Service.DialogService();
        #region constructor
        public StatusLogViewModel(ICustomDialogService dialogService)
        {
            this.dialogService = dialogService;
            GetSettings();
        }
        #endregion

        #region Command Implementation
        /// <summary>
        /// Every read builds a new command, so the field only holds the latest one.
        /// </summary>
        public RelayCommand DefaultSettings
        {
            get
            {
                _defaultsettingsCommand = new RelayCommand(() => this.RestoreDefault(), false);
                return _defaultsettingsCommand;
            }
        }

        public RelayCommand OkButtonCommand
        {
            get
            {
                _okCommand = new RelayCommand(this.OnOK, false);
                return _okCommand;
            }
        }
        public ICommand OkClickCommand { get; set; }
        #endregion

        #region property
        /// <summary>
        /// Its setter raises no notification, so UpdateAllProperties raises StatusLog itself.
        /// </summary>
        public bool StatusLog
        {
            get
            {
                return ObjStatusModel.IsStatusLog;
            }
            set
            {
                ObjStatusModel.IsStatusLog = value;
            }
        }

        public string FormatOfStatusLog
        {
            get
            {
                return ObjStatusModel.StatusLogFileType;
            }
            set
            {
                ObjStatusModel.StatusLogFileType = value;
                RaisePropertyChanged("FormatOfStatusLog");
            }
        }
        #endregion


        #region Functions

        /// <summary>
        /// A stored type that matches a constant while ignoring case is replaced by that constant's
        /// exact text, so the view and the later save see one spelling.
        /// </summary>
        private void GetSettings()
        {
            ObjStatusModel.IsStatusLog = Model.Configuration.ToolSettingsData.Instance.ConfigData.AppSettings.StatusLog.SaveLogFile;
            if (Model.Configuration.ToolSettingsData.Instance.ConfigData.AppSettings.StatusLog.StatusLogFileType != null)
            {
                if (Model.Configuration.ToolSettingsData.Instance.ConfigData.AppSettings.StatusLog.StatusLogFileType.Equals(CommonUtilityData.StatusLogFiletypeText, StringComparison.OrdinalIgnoreCase))
                {
                    ObjStatusModel.StatusLogFileType = CommonUtilityData.StatusLogFiletypeText;
                }
                else if (Model.Configuration.ToolSettingsData.Instance.ConfigData.AppSettings.StatusLog.StatusLogFileType.Equals(CommonUtilityData.StatusLogFiletypePDF, StringComparison.OrdinalIgnoreCase))
                {
                    ObjStatusModel.StatusLogFileType = CommonUtilityData.StatusLogFiletypePDF;
                }
                else
                {
                    ObjStatusModel.StatusLogFileType = CommonUtilityData.StatusLogFiletypePDF;
                }
            }
            else
            {
                ObjStatusModel.StatusLogFileType = CommonUtilityData.StatusLogFiletypePDF;
            }
        }


        /// <summary>
        /// Async void, so any exception is logged here; a no answer changes nothing.
        /// </summary>
        private async void RestoreDefault()
        {
            try
            {
                bool retval = await dialogService.ShowYesNoMessagBox(Properties.Resources.StatuslogSettings_InfoMsg, MessageTypes.Warning);
                if (retval)
                {
                    UpdateAllProperties();
                }
            }
            catch (Exception ex)
            {
                Logger.Logger.Log(ex);
            }
        }
        private void UpdateAllProperties()
        {
            try
            {
                ObjStatusModel.IsStatusLog = false;
                RaisePropertyChanged("StatusLog");
                ObjStatusModel.StatusLogFileType = CommonUtilityData.StatusLogFiletypePDF;
                RaisePropertyChanged("FormatOfStatusLog");
            }
            catch (Exception ex)
            {
                Logger.Logger.Log(ex);
            }
        }
        /// <summary>
        /// Saves both values without any checks and then closes the dialog; an exception is logged
        /// and the dialog stays open.
        /// </summary>
        void OnOK()
        {
            try
            {
                Model.Configuration.ToolSettingsData.Instance.ConfigData.AppSettings.StatusLog.SaveLogFile = ObjStatusModel.IsStatusLog;
                Model.Configuration.ToolSettingsData.Instance.ConfigData.AppSettings.StatusLog.StatusLogFileType = ObjStatusModel.StatusLogFileType;
                this.dialogService.CloseDialog();
            }
            catch (Exception ex)
            {
                Logger.Logger.Log(ex);
            }
        }

        #endregion


    }

}
