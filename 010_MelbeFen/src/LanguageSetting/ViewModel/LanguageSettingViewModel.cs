using System;
using System.Collections.Generic;
using System.Globalization;
using System.Windows.Input;
using GalaSoft.MvvmLight;
using GalaSoft.MvvmLight.Command;
using GalaSoft.MvvmLight.Messaging;
using MelbeFen.Helper;
using Model.Configuration;

namespace MelbeFen.LanguageSetting.ViewModel
{
    /// <summary>
    /// Language dialog: the language of the tool (en-US or ja-JP) and, for English, the date
    /// format of the status and explorer lists (en-US month first, en-GB day first).
    /// </summary>
    public class LanguageSettingViewModel : ViewModelBase
    {
        private readonly ICustomDialogService dialogService;

        public LanguageSettingViewModel(ICustomDialogService dialogService)
        {
            this.dialogService = dialogService;
            Languages = new Dictionary<string, string>
            {
                { "en-US", Properties.Resources.ProjectLanguage_English },
                { "ja-JP", Properties.Resources.ProjectLanguage_Japanese }
            };
            DateTimeFormats = new Dictionary<string, string>
            {
                { "en-US", "MM/dd/yyyy" },
                { "en-GB", "dd/MM/yyyy" }
            };
            SelectedLanguage = ToolSettingsData.Instance.ConfigData.AppSettings.LanguageSetting.SelectedLanguage;
            DateTimeFormat = string.IsNullOrEmpty(ToolSettingsData.Instance.ConfigData.AppSettings.LanguageSetting.DateTimeFormat)
                ? "en-US" : ToolSettingsData.Instance.ConfigData.AppSettings.LanguageSetting.DateTimeFormat;
            OkButtonCommand = new RelayCommand(OnOK);
        }

        public Dictionary<string, string> Languages { get; }

        public Dictionary<string, string> DateTimeFormats { get; }

        public string SelectedLanguage { get; set; }

        public string DateTimeFormat { get; set; }

        public ICommand OkButtonCommand { get; }

        /// <summary>
        /// Applies the language to the tool's texts, tells the open lists, and saves it in the
        /// user data file.
        /// </summary>
        private void OnOK()
        {
            try
            {
                ToolSettingsData.Instance.ConfigData.AppSettings.LanguageSetting.SelectedLanguage = SelectedLanguage;
                ToolSettingsData.Instance.ConfigData.AppSettings.LanguageSetting.DateTimeFormat = DateTimeFormat;
                CultureResources.ChangeCulture(new CultureInfo(SelectedLanguage));
                Messenger.Default.Send(Tuple.Create(SelectedLanguage, DateTimeFormat), "LanguageChanged");
                App.SaveUserData();
                dialogService.CloseDialog();
            }
            catch (Exception ex)
            {
                Logger.Logger.Log(ex);
            }
        }
    }
}
