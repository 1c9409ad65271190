/*
 * Drives a toolbar by holding one enable flag per button, exposing one command per button, and
 * turning each command into a dialog, a broadcast message or a report preview. The logged-in role
 * sets the enable flags once in the constructor and again whenever a "Token_SetPermission"
 * notification arrives. PropertyChangedMessage broadcasts from elsewhere also toggle the
 * select-all, deselect-all and preview flags. Most actions first post a status text on the
 * TokenUpdateInfoStatus token, then check that a settings file exists or deserializes, and only
 * then open a dialog through the shared dialog service. PDF preview builds a temporary report from
 * the outputs selected in the ExplorerModel, shows it, and deletes the file afterwards.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Input;
using GalaSoft.MvvmLight;
using GalaSoft.MvvmLight.Command;
using GalaSoft.MvvmLight.Messaging;
using GTReportConverter;
using MelbeFen.AutoMode.View;
using MelbeFen.AutoMode.ViewModel;
using MelbeFen.CommunicateWithGOT.View;
using MelbeFen.CommunicateWithGOT.ViewModel;
using MelbeFen.Helper;
using MelbeFen.LanguageSetting.View;
using MelbeFen.LanguageSetting.ViewModel;
using Model;
using Model.Configuration;
using MelbeFen.Properties;
using MelbeFen.Service;
using MelbeFen.ToolbarView.View;
using MelbeFen.ToolbarView.ViewModel;
using MelbeFen.UserManagement.View;
using MelbeFen.UserManagement.ViewModel;
using Utilities;
using Application = System.Windows.Forms.Application;
using CommonUtilityFunctionsForCWG = Utiities.CommonUtilityFunctionsForCWG;
using Cursor = System.Windows.Forms.Cursor;
using Cursors = System.Windows.Forms.Cursors;
using HeaderFooterSettingsView = MelbeFen.HeaderFooterSettings.View.HeaderFooterSettingsView;
using HeaderFooterSettingsViewModel = MelbeFen.HeaderFooterSettings.ViewModel.HeaderFooterSettingsViewModel;

namespace MelbeFen.ToolbarView.ViewModel
{
	/// <summary>
	/// Each public bool ...Enable property raises change notification, so bound buttons and the
	/// matching Can... predicate both see the current value.
	/// </summary>
	public class ToolBarViewModel : ViewModelBase
	{
		#region Properties

		/// <summary>
		/// Backing fields for the commands; each getter overwrites its field with a fresh
		/// RelayCommand, so a field holds only the last instance handed out.
		/// </summary>
		private RelayCommand _selectAllCommand;
		private RelayCommand _deSelectAllCommand;
		private RelayCommand _refreshCommand;
		private RelayCommand _pdfPreviewCommand;
		private RelayCommand _pdfSecurityCommand;
		private RelayCommand _logoCommand;
		private RelayCommand _statusLogCommand;
		private RelayCommand _userManagementCommand;
		private RelayCommand _autoModeCommand;
		private RelayCommand _communicateWithGOTCommand;
		private RelayCommand _changeLanguageCommand;
		private RelayCommand _helpCommand;
		private RelayCommand _aboutCommand;
		private RelayCommand _headerFooterSettingsCommand;
		private RelayCommand _reportFormattingCommand;

		/// <summary>
		/// Enable flags start false; both permission sets fill every one of them except
		/// _selectAllEnable and _deSelectAllEnable, which change only through EnableSelectAll
		/// messages.
		/// </summary>
		private bool _selectAllEnable;
		private bool _deSelectAllEnable;
		private bool _pdfSecurityEnable;
		private bool _pdfPreviewEnable;
		private bool _logoSettingsEnable;
		private bool _statusLogEnable;
		private bool _userMgtSettingEnable;
		private bool _autoModeSettingEnable;
		private bool _languageSwitchingSettingEnable;
		private bool _communicateWithGOTEnable;
		private bool _reportFormattingEnable;
		private bool _headerFooterSettingsEnable;

		/// <summary>
		/// Supplies the selected output list that PDF preview reads; it is set once by the
		/// constructor.
		/// </summary>
		private readonly ExplorerModel explorerModel;
		/// <summary>
		/// One dialog service, used by this class and passed into each settings view model it
		/// creates, so every child dialog opens through the same service.
		/// </summary>
		public readonly ICustomDialogService dialogService = new DialogService();
		private bool invalidFile;

		/// <summary>
		/// Written by both permission sets and by "EnablePDFPreview" messages; CanPDFPreview reads
		/// it, so whichever wrote last decides.
		/// </summary>
		public bool PDFPreviewEnable
		{
			get
			{
				return _pdfPreviewEnable;
			}
			set
			{
				_pdfPreviewEnable = value;
				RaisePropertyChanged(nameof(PDFPreviewEnable));
			}
		}

		public bool InvalidFile
		{
			get
			{
				return invalidFile;
			}
			private set
			{
				invalidFile = value;
				RaisePropertyChanged(nameof(InvalidFile));
			}
		}

		public bool CommunicateWithGOTEnable
		{
			get
			{
				return _communicateWithGOTEnable;
			}
			set
			{
				_communicateWithGOTEnable = value;
				RaisePropertyChanged(nameof(CommunicateWithGOTEnable));
			}
		}

		public bool PDFSecurityEnable
		{
			get
			{
				return _pdfSecurityEnable;
			}
			set
			{
				_pdfSecurityEnable = value;
				RaisePropertyChanged(nameof(PDFSecurityEnable));
			}
		}

		public bool LogoSettingEnable
		{
			get
			{
				return _logoSettingsEnable;
			}
			set
			{
				_logoSettingsEnable = value;
				RaisePropertyChanged(nameof(LogoSettingEnable));
			}
		}

		public bool StatusLogEnable
		{
			get
			{
				return _statusLogEnable;
			}
			set
			{
				_statusLogEnable = value;
				RaisePropertyChanged(nameof(StatusLogEnable));
			}
		}

		public bool UserMgtSettingEnable
		{
			get
			{
				return _userMgtSettingEnable;
			}
			set
			{
				_userMgtSettingEnable = value;
				RaisePropertyChanged(nameof(UserMgtSettingEnable));
			}
		}

		public bool AutoModeSettingEnable
		{
			get
			{
				return _autoModeSettingEnable;
			}
			set
			{
				_autoModeSettingEnable = value;
				RaisePropertyChanged(nameof(AutoModeSettingEnable));
			}
		}

		public bool ReportFormattingEnable
		{
			get
			{
				return _reportFormattingEnable;
			}
			set
			{
				_reportFormattingEnable = value;
				RaisePropertyChanged(nameof(ReportFormattingEnable));
			}
		}
		public bool HeaderFooterSettingsEnable
		{
			get
			{
				return _headerFooterSettingsEnable;
			}
			set
			{
				_headerFooterSettingsEnable = value;
				RaisePropertyChanged(nameof(HeaderFooterSettingsEnable));
			}
		}

		public bool LanguageSwitchingSettingEnable
		{
			get
			{
				return _languageSwitchingSettingEnable;
			}
			set
			{
				_languageSwitchingSettingEnable = value;
				RaisePropertyChanged(nameof(LanguageSwitchingSettingEnable));
			}
		}

		/// <summary>
		/// The role never changes this flag; only an "EnableSelectAll" message does.
		/// </summary>
		public bool SelectAllEnable
		{
			get
			{
				return _selectAllEnable;
			}
			set
			{
				_selectAllEnable = value;
				RaisePropertyChanged(nameof(SelectAllEnable));
			}
		}

		public bool DeSelectAllEnable
		{
			get
			{
				return _deSelectAllEnable;
			}
			set
			{
				_deSelectAllEnable = value;
				RaisePropertyChanged(nameof(DeSelectAllEnable));
			}
		}

		public RelayCommand SelectAllCommand
		{
			get
			{
				// Built anew on every read and given no can-execute predicate, so the command
				// itself never consults SelectAllEnable.
				_selectAllCommand = new RelayCommand(() =>
				{
					SelectAllSettings();
				});
				return _selectAllCommand;
			}
		}

		public RelayCommand DeSelectAllCommand
		{
			get
			{
				_deSelectAllCommand = new RelayCommand(() =>
				{
					DeSelectAllSettings();
				});
				return _deSelectAllCommand;
			}
		}

		/// <summary>
		/// No predicate; RefreshSettings does its own gating on App.ISOKPressedDouble.
		/// </summary>
		public RelayCommand RefreshCommand
		{
			get
			{
				_refreshCommand = new RelayCommand(() =>
				{
					RefreshSettings();
				});
				return _refreshCommand;
			}
		}

		public RelayCommand PDFPreviewCommand
		{
			get
			{
				// Paired with CanPDFPreview, so the command reports itself not executable while
				// PDFPreviewEnable is false.
				_pdfPreviewCommand = new RelayCommand(() =>
				{
					PDFPreviewSettings();
				}, CanPDFPreview);
				return _pdfPreviewCommand;
			}
		}

		/// <summary>
		/// Mirrors PDFPreviewEnable; the other Can... methods below follow the same pattern, each
		/// for its own flag.
		/// </summary>
		private bool CanPDFPreview()
		{
			if (PDFPreviewEnable == true)
			{
				return true;
			}
			return false;
		}

		private bool CanPDFSecurity()
		{
			if (PDFSecurityEnable == true)
			{
				return true;
			}
			return false;
		}

		public RelayCommand PDFSecurityCommand
		{
			get
			{
				_pdfSecurityCommand = new RelayCommand(() =>
				{
					PDFSecuritySettings();
				}, CanPDFSecurity);
				return _pdfSecurityCommand;
			}
		}

		private bool CanLogo()
		{
			if (LogoSettingEnable == true)
			{
				return true;
			}
			{
				return false;
			}
		}

		public RelayCommand LogoCommand
		{
			get
			{
				_logoCommand = new RelayCommand(() =>
				{
					LogoSettings();
				}, CanLogo);
				return _logoCommand;
			}
		}

		public RelayCommand StatusLogCommand
		{
			get
			{
				_statusLogCommand = new RelayCommand(() =>
				{
					StatusLogSettings();
				}, CanStatusLog);
				return _statusLogCommand;
			}
		}

		private bool CanStatusLog()
		{
			if (StatusLogEnable == true)
			{
				return true;
			}
			{
				return false;
			}
		}

		public RelayCommand UserManagementCommand
		{
			get
			{
				_userManagementCommand = new RelayCommand(() =>
				{
					UserManagementSettings();
				}, CanUserManagement);
				return _userManagementCommand;
			}
		}

		private bool CanUserManagement()
		{
			if (UserMgtSettingEnable == true)
			{
				return true;
			}
			{
				return false;
			}
		}

		public RelayCommand AutoModeCommand
		{
			get
			{
				_autoModeCommand = new RelayCommand(() =>
				{
					AutoModeSettings();
				}, CanAutoMode);
				return _autoModeCommand;
			}
		}

		private bool CanAutoMode()
		{
			if (AutoModeSettingEnable == true)
			{
				return true;
			}
			{
				return false;
			}
		}

		public RelayCommand CommunicateWithGOTCommand
		{
			get
			{
				_communicateWithGOTCommand = new RelayCommand(() =>
				{
					CommunicateWithGOTSettings();
				}, CanCommunicateWithGOT);
				return _communicateWithGOTCommand;
			}
		}

		private bool CanCommunicateWithGOT()
		{
			if (CommunicateWithGOTEnable == true)
			{
				return true;
			}
			{
				return false;
			}
		}

		public RelayCommand ChangeLanguageCommand
		{
			get
			{
				_changeLanguageCommand = new RelayCommand(() =>
				{
					ChangeLanguageSettings();
				}, CanChangeLanguage);
				return _changeLanguageCommand;
			}
		}

		private bool CanChangeLanguage()
		{
			if (LanguageSwitchingSettingEnable == true)
			{
				return true;
			}
			{
				return false;
			}
		}

		public RelayCommand HelpCommand
		{
			get
			{
				// Help and About have no predicate and no enable flag, so no role or message ever
				// disables them.
				_helpCommand = new RelayCommand(() =>
				{
					HelpSettings();
				});
				return _helpCommand;
			}
		}

		public RelayCommand AboutCommand
		{
			get
			{
				_aboutCommand = new RelayCommand(() =>
				{
					AboutSettings();
				});
				return _aboutCommand;
			}
		}

		public RelayCommand HeaderFooterSettingsCommand
		{
			get
			{
				_headerFooterSettingsCommand = new RelayCommand(() =>
				{
					HeaderFooterSettings();
				}, CanHeaderFooterSettings);
				return _headerFooterSettingsCommand;
			}
		}

		/// <summary>
		/// Same rule as the other Can... methods, written as a direct return of the flag.
		/// </summary>
		private bool CanHeaderFooterSettings()
		{
			return HeaderFooterSettingsEnable;
		}
		public RelayCommand ReportFormattingCommand
		{
			get
			{
				_reportFormattingCommand = new RelayCommand(() =>
				{
					ReportFormatting();
				}, CanReportFormatting);
				return _reportFormattingCommand;
			}
		}

		private bool CanReportFormatting()
		{
			if (ReportFormattingEnable == true)
			{
				return true;
			}
			{
				return false;
			}
		}

		#endregion Properties

		public ToolBarViewModel(ExplorerModel explorerModel)
		{
			// Registered before the flags are set, so a later permission notification re-runs the
			// same role check that follows.
			MessengerInstance.Register<NotificationMessage<string>>(this, "Token_SetPermission", SetPermissionAsPerRole);

			this.explorerModel = explorerModel;
			// Overwritten right away, because both permission sets below turn PDFPreviewEnable on.
			PDFPreviewEnable = false;

			// Registered without a token, so every PropertyChangedMessage<string> sent through
			// this messenger reaches EnableSelectAll, which ignores names it does not know.
			MessengerInstance.Register<PropertyChangedMessage<string>>(this, EnableSelectAll);
			// Admin gets every flag; any non-Admin role ranked above None gets the restricted user
			// set.
			if (ToolUserSettingData.LoggedInuserrole == UserGroup.Admin)
			{
				SetPermissionForAdmin();
			}
			else if (ToolUserSettingData.LoggedInuserrole > UserGroup.None)
			{
				SetPermissionForUser();
			}
			else
			{
				SetPermissionForAdmin();
			}
		}

		#region Set Button Permission

		/// <summary>
		/// Handler for "Token_SetPermission"; it ignores the message payload and reads only the
		/// current ToolUserSettingData.LoggedInuserrole.
		/// </summary>
		private void SetPermissionAsPerRole(NotificationMessage<string> obj)
		{
			if (ToolUserSettingData.LoggedInuserrole == UserGroup.Admin)
			{
				SetPermissionForAdmin();
			}
			else if (ToolUserSettingData.LoggedInuserrole > UserGroup.None)
			{
				SetPermissionForUser();
			}
			else
			{
				SetPermissionForAdmin();
			}
			// The commands are built anew on each read: the bound buttons read them again, so
			// their can-execute follows the new role.
			RaisePropertyChanged(string.Empty);
		}

		/// <summary>
		/// Maps three message names onto flags. Only the exact string "true" enables, since the
		/// comparison is ordinal and case-sensitive; any other value, including "True" or null,
		/// disables. For example, PropertyName "EnableDeselectAll" with NewValue "yes" sets
		/// DeSelectAllEnable to false.
		/// </summary>
		private void EnableSelectAll(PropertyChangedMessage<string> obj)
		{
			if (obj.PropertyName == "EnableSelectAll")
			{
				if (obj.NewValue == "true")
				{
					SelectAllEnable = true;
				}
				else
				{
					SelectAllEnable = false;
				}
			}

			if (obj.PropertyName == "EnableDeselectAll")
			{
				if (obj.NewValue == "true")
				{
					DeSelectAllEnable = true;
				}
				else
				{
					DeSelectAllEnable = false;
				}
			}

			if (obj.PropertyName == "EnablePDFPreview")
			{
				if (obj.NewValue == "true")
				{
					PDFPreviewEnable = true;
				}
				else
				{
					PDFPreviewEnable = false;
				}
			}
		}

		/// <summary>
		/// Turns on all ten role-controlled flags.
		/// </summary>
		public void SetPermissionForAdmin()
		{
			PDFPreviewEnable = true;
			PDFSecurityEnable = true;
			LogoSettingEnable = true;
			StatusLogEnable = true;
			UserMgtSettingEnable = true;
			AutoModeSettingEnable = true;
			LanguageSwitchingSettingEnable = true;
			CommunicateWithGOTEnable = true;
			ReportFormattingEnable = true;
			HeaderFooterSettingsEnable = true;
		}

		/// <summary>
		/// Restricted set: only PDF preview and communicate-with-GOT stay on, and every other
		/// role-controlled button is off.
		/// </summary>
		public void SetPermissionForUser()
		{
			PDFSecurityEnable = false;
			LogoSettingEnable = false;
			StatusLogEnable = false;
			UserMgtSettingEnable = false;
			AutoModeSettingEnable = false;
			LanguageSwitchingSettingEnable = false;
			PDFPreviewEnable = true;
			CommunicateWithGOTEnable = true;
			ReportFormattingEnable = false;
			HeaderFooterSettingsEnable = false;
		}
		#endregion

		#region SelectAllDeselectAll

		/// <summary>
		/// Broadcasts a message named "SelectAll" with new value "false"; EnableSelectAll also
		/// receives it and ignores it, because the name matches none of its cases.
		/// </summary>
		private void SelectAllSettings()
		{
			MessengerInstance.Send(new PropertyChangedMessage<string>("", "false", "SelectAll"));
		}

		private void DeSelectAllSettings()
		{
			MessengerInstance.Send(new PropertyChangedMessage<string>("", "false", "DeSelectAll"));
		}

		#endregion

		#region Refresh

		/// <summary>
		/// The refresh broadcast goes out only while App.ISOKPressedDouble is 0; any other value
		/// makes the command do nothing.
		/// </summary>
		private void RefreshSettings()
		{
			if (App.ISOKPressedDouble == 0)
			{
				MessengerInstance.Send(new PropertyChangedMessage<string>("", "refresh", "Refresh"));
			}
		}

		#endregion

		#region SettingsWindows

		private void PDFPreviewSettings()
		{
			// Posted before any check, so the status text changes even if the user then cancels.
			Messenger.Default.Send(new NotificationMessage<string>(Resources.PDFPreviewSelected, string.Empty),
				CommonUtilityData.TokenUpdateInfoStatus);

			// With more than one selected output the user must confirm first, and answering no
			// ends the action here. Zero or one selection goes straight on, and showPDFPreview
			// handles the empty case.
			if (explorerModel.getSelectedOutputDataList().Count > 1)
			{
				if (dialogService.ShowYesNoMessag(Resources.PDFPreviewMultiFile_InfoMsg, MessageTypes.Warning))
				{
					showPDFPreview();
				}
				return;
			}

			showPDFPreview();
		}
		/// <summary>
		/// Declared async void so it can await the delay after the page-limit message; callers get
		/// no task to wait on.
		/// </summary>
		private async void showPDFPreview()
		{
			if (explorerModel.getSelectedOutputDataList().Count > 0)
			{
				// check if the file are modified and saved as for the project file attribute
				if (FileModifiedCheck())
				{
					// A true result means the user declined to continue after the
					// modified-attribute warning.
					return;
				}
				var g2aConverter = new GTReportGenerator();
				// The wait cursor covers GetReport, which runs synchronously here, so the UI
				// thread is busy until the report is built.
				var currentCursor = Cursor.Current;
				Cursor.Current = Cursors.WaitCursor;
				// GetReport fills this with status text, and the checks below look for known
				// substrings in it.
				string rcconvProcessStatus = "";
				string filename = g2aConverter.GetReport(explorerModel, out rcconvProcessStatus);
				Cursor.Current = currentCursor;

				// A page-limit status can come with a file: the error box appears, then after a
				// one-second pause the preview still opens.
				if (!string.IsNullOrEmpty(filename))
				{
					if (rcconvProcessStatus.Contains(CommonUtilityData.PDFPreviewMaxPagesExceeded))
					{
						dialogService.ShowMessageBox(Resources.PDFPreviewMaxPagesLimitError, MessageTypes.Error);
						await Task.Delay(1000);
					}

					// Despite its name, this holds the first selected output's file name, and its
					// last four characters become the extension shown in the title. For example,
					// "Line1.gtx" yields ".gtx", and a report file "rep42.tmp" then gives the
					// title PDFPreview + " - rep42.gtx".
					var extension = explorerModel.getSelectedOutputDataList()[0].FileName;
					string ext = extension.Substring(extension.Length - 4);
					var vm = new PDFPreviewViewModel(filename, Resources.PDFPreview + " - " + Path.GetFileNameWithoutExtension(filename) + ext);
					dialogService.ShowDialog(typeof(PDFPreviewView), vm);
					// Deleted once ShowDialog returns, so the report file exists only for the
					// preview.
					if (File.Exists(filename))
						File.Delete(filename);
				}
				else
				{
					// Settings-related failures get the settings error: invalid project data,
					// unreadable project settings or wrong credentials (each in English or
					// Japanese wording), and GTXS file problems. Any other failure gets the
					// generic preview error.
					if (rcconvProcessStatus.Contains(CommonUtilityData.InvalidProjectData_EN) ||
						rcconvProcessStatus.Contains(CommonUtilityData.InvalidProjectData_JP) ||
						rcconvProcessStatus.Contains(CommonUtilityData.FailedRetrieveProjectSettings_EN) ||
						rcconvProcessStatus.Contains(CommonUtilityData.FailedRetrieveProjectSettings_JP) ||
						rcconvProcessStatus.Contains(CommonUtilityData.ProjectCredentailsIncorrect_EN) ||
						rcconvProcessStatus.Contains(CommonUtilityData.ProjectCredentailsIncorrect_JP) || rcconvProcessStatus.Contains(CommonUtilityData.GTXSFileIsInvalid)
						|| rcconvProcessStatus.Contains(CommonUtilityData.GTXSFileIsNotAccissble))
					{
						dialogService.ShowMessageBox(Resources.PDFPreview_G2ASettingsErrMsg, MessageTypes.Error);
					}
					else
					{
						dialogService.ShowMessageBox(Resources.PDFPreview_ErrMsg, MessageTypes.Error);
					}
				}
			}
			else
			{
				// Reached when no output is selected.
				dialogService.ShowMessageBox(Resources.PDFPreview_InfoMsg, MessageTypes.Error);
			}
		}

		/// <summary>
		/// Opens the dialog without first posting a status message, unlike most other actions.
		/// </summary>
		private void PDFSecuritySettings()
		{
			var vm = new PDFSecuritySettingsViewModel(dialogService);
			dialogService.ShowDialog(typeof(PDFSecuritySettingsView), vm);
		}

		private void LogoSettings()
		{
			Messenger.Default.Send(new NotificationMessage<string>(Resources.LogoSettingsSelected, string.Empty),
				CommonUtilityData.TokenUpdateInfoStatus);
			var vm = new LogoSettingsViewModel(dialogService);
			dialogService.ShowDialog(typeof(LogoSettingsView), vm);
		}

		private void StatusLogSettings()
		{
			Messenger.Default.Send(new NotificationMessage<string>(Resources.StatusLogSelected, string.Empty),
				CommonUtilityData.TokenUpdateInfoStatus);
			var vm = new StatusLogViewModel(dialogService);
			dialogService.ShowDialog(typeof(MelbeFen.ToolbarView.View.StatusLog), vm);
		}

		private void UserManagementSettings()
		{
			Messenger.Default.Send(new NotificationMessage<string>(Resources.UserManagementSelected, string.Empty),
				CommonUtilityData.TokenUpdateInfoStatus);
			var objUserSetting = new Model.UserManagement();
			// The file must exist and deserialize to a non-null object. The object is only tested;
			// the view model is built without it. A missing file, a null result and any exception
			// all show the same tool-setting error.
			if (File.Exists(CommonUtilityData.ProgramDataPath + CommonUtilityData.UserSettingFolderPath + CommonUtilityData.UserManagementFile))
			{
				try
				{
					var userManagement =
						Utilities.SerializerExtensions.Deserialize<Model.UserManagement>(CommonUtilityData.ProgramDataPath + CommonUtilityData.UserSettingFolderPath +
						CommonUtilityData.UserManagementFile);
					if (userManagement != null)
					{
						var vm = new UserManagementSettingsViewModel(dialogService);
						dialogService.ShowDialog(typeof(UserManagementSettingsView), vm);
					}
					else
					{
						dialogService.ShowMessageBox(Resources.ToolSettingFileErrMsg, MessageTypes.Error);
					}
				}
				catch (Exception)
				{
					dialogService.ShowMessageBox(Resources.ToolSettingFileErrMsg, MessageTypes.Error);
				}
			}
			else
			{
				dialogService.ShowMessageBox(Resources.ToolSettingFileErrMsg, MessageTypes.Error);
			}
		}

		private void AutoModeSettings()
		{
			// If the service check fails, nothing further happens here, not even the status
			// message.
			if (AutoModeTimer.CheckAutoModeServiceStatus(dialogService))
			{
				Messenger.Default.Send(new NotificationMessage<string>(Resources.AutoModeSelected, string.Empty),
					CommonUtilityData.TokenUpdateInfoStatus);
				// Only the file's existence is checked here before the dialog opens.
				if (!File.Exists(CommonUtilityData.ProgramDataPath + CommonUtilityData.UserSettingFolderPath + CommonUtilityData.AutoModeSettingFile))
				{
					dialogService.ShowMessageBox(Resources.ToolSettingFileErrMsg, MessageTypes.Error);
					return;
				}

				var vm = new AutoModeViewModel(dialogService);
				dialogService.ShowDialog(typeof(AutoModeView), vm);
			}
		}

		private void CommunicateWithGOTSettings()
		{
			Messenger.Default.Send(new NotificationMessage<string>(Resources.CWGCommunicateWithGOTSelected, string.Empty),
				CommonUtilityData.TokenUpdateInfoStatus);
			// Two gates in order: the data-transfer tool must be present, then the settings XML,
			// and a failure at either shows its own message.
			if (CommonUtilityFunctionsForCWG.CheckDataTransfersPresence() == true)
			{
				if (CommonUtilityFunctionsForCWG.CheckCommunicateWithGOTXMLPresence() == true)
				{
					try
					{
						// The deserialized value replaces the shared
						// ToolSettingsData.Instance.CommunicateWithGOT even when it is null; the
						// dialog opens only for a non-null value.
						ToolSettingsData.Instance.CommunicateWithGOT =
							Utilities.SerializerExtensions.Deserialize<Model.Configuration.CommunicateWithGOT>(CommonUtilityData.ProgramDataPath + CommonUtilityData.UserSettingFolderPath +
							CommonUtilityData.CommunicateWithGOTFile);
						if (ToolSettingsData.Instance.CommunicateWithGOT != null)
						{
							var vm = new CommunicateWithGOTViewModel(dialogService);
							dialogService.ShowDialog(typeof(CommunicateWithGOTView), vm);
						}
						else
						{
							dialogService.ShowMessageBox(Resources.ToolSettingFileErrMsg, MessageTypes.Error);
						}
					}
					catch (Exception)
					{
						dialogService.ShowMessageBox(Resources.ToolSettingFileErrMsg, MessageTypes.Error);
					}
				}
				else
				{
					dialogService.ShowMessageBox(Resources.ToolSettingFileErrMsg, MessageTypes.Error);
					return;
				}
			}
			else
			{
				// A missing data-transfer tool gets its own message, and the settings file is
				// never looked at.
				dialogService.ShowMessageBox(Resources.CWGDataTransferToolAbsenceErrMsg, MessageTypes.Error);
			}

		}

		private void ChangeLanguageSettings()
		{
			Messenger.Default.Send(new NotificationMessage<string>(Resources.LangSettingsSelected, string.Empty),
				CommonUtilityData.TokenUpdateInfoStatus);
			// The language dialog needs the user data file to exist; if it is missing, the action
			// stops with the tool-setting error.
			if (!File.Exists(CommonUtilityData.ProgramDataPath + CommonUtilityData.UserSettingFolderPath + CommonUtilityData.UserDataFile))
			{
				dialogService.ShowMessageBox(Resources.ToolSettingFileErrMsg, MessageTypes.Error);
				return;
			}

			var vm = new LanguageSettingViewModel(dialogService);
			dialogService.ShowDialog(typeof(LanguageSettingView), vm);
		}

		private void HelpSettings()
		{
			// Manual lookup order is the Japanese manual for ja-JP, the English manual for en-US,
			// then the English manual for any language. Example: ja-JP with no Japanese manual
			// falls through to the third branch and opens the English one; if that is missing too,
			// an error box appears.
			if (ToolSettingsData.Instance.ConfigData.AppSettings.LanguageSetting.SelectedLanguage == "ja-JP"
				&& File.Exists(CommonUtilityData.AppDataPath + CommonUtilityData.FolderSeparator + CommonUtilityData.JapaneseManual))
			{
				Process.Start(CommonUtilityData.AppDataPath + CommonUtilityData.FolderSeparator + CommonUtilityData.JapaneseManual);
			}
			else if (ToolSettingsData.Instance.ConfigData.AppSettings.LanguageSetting.SelectedLanguage == "en-US"
				&& File.Exists(CommonUtilityData.AppDataPath + CommonUtilityData.FolderSeparator + CommonUtilityData.EnglishManual))
			{
				Process.Start(CommonUtilityData.AppDataPath + CommonUtilityData.FolderSeparator + CommonUtilityData.EnglishManual);
			}
			else if (File.Exists(CommonUtilityData.AppDataPath + CommonUtilityData.FolderSeparator + CommonUtilityData.EnglishManual))
			{
				Process.Start(CommonUtilityData.AppDataPath + CommonUtilityData.FolderSeparator + CommonUtilityData.EnglishManual);
			}
			else
			{
				dialogService.ShowMessageBox(Resources.UserManualFile_ErrMsg, MessageTypes.Error);
			}
		}

		/// <summary>
		/// About opens with a new AboutViewModel and posts no status message.
		/// </summary>
		private void AboutSettings()
		{
			dialogService.ShowDialog(typeof(About), new AboutViewModel());
		}

		private void HeaderFooterSettings()
		{
			Messenger.Default.Send(new NotificationMessage<string>(Resources.HeaderFooterSettingsSelected, string.Empty),
				CommonUtilityData.TokenUpdateInfoStatus);
			// A fresh view model is created each time the dialog opens, after the status message
			// has been posted.
			HeaderFooterSettingsViewModel headerFooterSettingsVM = new HeaderFooterSettingsViewModel(dialogService);
			dialogService.ShowDialog(typeof(HeaderFooterSettingsView), headerFooterSettingsVM);
		}

		private void ReportFormatting()
		{
			// Like PDF security, this action posts no status message.
			var vm = new ReportFormattingViewModel(dialogService);
			dialogService.ShowDialog(typeof(ReportFormattingView), vm);
		}
		#endregion SettingsWindows

		/// <summary>
		/// Check if the file are modified and saved as for the project file attribute 
		/// 
		/// </summary>
		private bool FileModifiedCheck()
		{
			// Returns true, which stops the preview, only when FileAttributeChanged is set and the
			// user answers no. With the flag clear, no question is asked, and false lets the
			// preview continue.
			if (ToolSettingsData.Instance.FileAttributeChanged)
			{
				var result =
					dialogService.ShowYesNoMessage(
						Resources.PrvModifiedResourceFileMsg,
						MessageTypes.Warning);

				return !result;
			}
			return false;
		}
	}
}
