/*
 * Runs the start-up options dialog. It locates the XML settings file, loads it through
 * CClnDdeBtCfgInfoMgr and shows the first option set in radio buttons, check boxes and text boxes.
 * On OK or Apply it copies the controls back, rewrites the XML and regenerates a .cfg file beside
 * the assembly. That .cfg file holds a comment line and one quoted command line whose switches
 * come from the same option set. Window_Loaded must run before any save, since it sets the
 * manager's file path; the check handlers only enable or disable controls.
 */
using System;
using System.IO;
using System.Reflection;
using System.Windows;
using System.Windows.Controls;
using galteTo.Common;
using normeVan.Properties;

namespace normeVan
{
	//-------------------------------------------------------------------
	// Classname: MainWindow
	//-------------------------------------------------------------------
	public partial class MainWindow : Window
	{
        /// <summary>
        /// Created in the constructor and shared by load, display and save. Only its first
        /// BootOptions entry is ever read or written by this window.
        /// </summary>
        private CClnDdeBtCfgInfoMgr m_CBootConfigMgr;
		
		//---------------------------------------------------------------
		// 起動時オプションパラメータ定義
		//---------------------------------------------------------------
		public const string SOLNORIA_BOOT_OPTNAME_DPATH     = "-dpath";
		/// <summary>
		/// These switch names are appended to the command line in fnSaveSvrBootCfg. The log-level
		/// and log-path switches are always written together or not at all.
		/// </summary>
		public const string SOLNORIA_BOOT_OPTNAME_LLEVEL    = "-logLevel";
		public const string SOLNORIA_BOOT_OPTNAME_LPATH     = "-logpath";
		public const string SOLNORIA_BOOT_OPTNAME_SILENT    = "-silent";

		//---------------------------------------------------------------
		// 関 数 名：MainWindow
		//
		// 機能概要：コンストラクタ
		//
		// 引    数：なし
		//
		// 戻 り 値：なし
		//
		//---------------------------------------------------------------
		public MainWindow()
		{
			// Errors during construction are shown in a message box instead of propagating, so the
			// window object is still created.
			try {
				this.InitializeComponent();
                m_CBootConfigMgr      = new CClnDdeBtCfgInfoMgr();
			}
			catch (System.Exception ex)
			{
				MessageBox.Show(ex.Message,
                                "",
								MessageBoxButton.OK, MessageBoxImage.Error);
			}
		}

		//---------------------------------------------------------------
		// 関 数 名：Window_Loaded
		//
		// 機能概要：初期表示処理
		//
		// 引    数：sender      イベント送信オブジェクト
		//           e           イベント情報
		//
		// 戻 り 値：なし
		//
		//---------------------------------------------------------------
		private void Window_Loaded(object sender, RoutedEventArgs e)
		{
			try {
				string filePath = "";
				Assembly myAssembly = Assembly.GetExecutingAssembly();

				// When the variable is null or empty, the code falls back to a path relative to
				// the process's current directory, not the executable's directory.
				string mnOPCUACLIENT = System.Environment.GetEnvironmentVariable("MNOPCUACLIENT");
				if (mnOPCUACLIENT != null && mnOPCUACLIENT.Length > 0) {
					// For example, a variable value of C:\app gives
					// C:\app\settings\ClnDdeBtCfgInfo.xml. A trailing backslash in the variable
					// yields a doubled separator.
					filePath = mnOPCUACLIENT + "\\settings\\ClnDdeBtCfgInfo.xml";
				} else {
					filePath = "..\\settings\\ClnDdeBtCfgInfo.xml";
				}

				// Stored here so that fnSaveSettings later writes back to the same file that was
				// read.
				m_CBootConfigMgr.filePath   = filePath;

				// ファイルの存在チェック
				if (!File.Exists(m_CBootConfigMgr.filePath))
				{
					// A missing file closes the window before anything is loaded or displayed, so
					// no save can run from this instance.
					MessageBox.Show(Properties.Resources.CFG_ERROR_CANNOT_FINED_BFILE,
									"",
									MessageBoxButton.OK, MessageBoxImage.Error);
					Close();
					return;
				}

				// クライアント・ サーバ設定ファイル取り込み
				m_CBootConfigMgr.fnLoadXmlSetting(m_CBootConfigMgr.filePath);

				// 起動情報設定
				fnDispBootTab();
			}
			catch (System.Exception ex)
			{
				MessageBox.Show(ex.Message,
                                "",
								MessageBoxButton.OK, MessageBoxImage.Error);
			}
		}


		//---------------------------------------------------------------
		// 関 数 名：fnDispBootTab
		//
		// 機能概要：起動情報タブの値表示処理
		//
		// 引    数：なし
		//
		// 戻 り 値：なし
		//
		//---------------------------------------------------------------
		private void fnDispBootTab()
		{
			// Defaults are set first, so a failed load or an empty list still leaves a consistent
			// form. Both buttons of each radio pair are set explicitly.
			try {
				// デフォルト値
				RadLoadOn.IsChecked              = false;
				RadLoadOff.IsChecked             = true;
				LoadFileTextBox.Text             = "";
				chLogInfoEnable.IsChecked        = true;
				chLogOpeEnable.IsChecked         = true;
				chLogErrorEnable.IsChecked       = true;
				chLogDebugEnable.IsChecked       = false;
				RadLogOutOn.IsChecked            = true;
				RadLogOutOff.IsChecked           = false;
				LogOutDirTextBox.Text            = "";
				RadDialog.IsChecked              = true;
				RadSilent.IsChecked              = false;

				// 設定情報がある場合
				if (m_CBootConfigMgr.cConfiguration != null 
				 && m_CBootConfigMgr.cConfiguration.BootOptions != null
				 && m_CBootConfigMgr.cConfiguration.BootOptions.Count > 0)
				{
					// Only entry 0 is shown. Any further entries in the file are ignored here and
					// written back unchanged on save.
					if (m_CBootConfigMgr.cConfiguration.BootOptions[0].LOADDEFFILE) {
						RadLoadOn.IsChecked              = true;
						RadLoadOff.IsChecked             = false;
					} else {
						RadLoadOn.IsChecked              = false;
						RadLoadOff.IsChecked             = true;
					}

					string  stPathName;
					stPathName  = m_CBootConfigMgr.cConfiguration.BootOptions[0].DEFFILEPATH;
					// Variable references such as %TEMP% are expanded for display, so the next
					// save stores the expanded form. A null path, from a file without this
					// element, throws here; the catch below then shows the message, leaving the
					// later controls at their defaults.
					stPathName  = Environment.ExpandEnvironmentVariables(stPathName);
					LoadFileTextBox.Text                = stPathName;

					if (m_CBootConfigMgr.cConfiguration.BootOptions[0].LOGOUTFILE) {
						RadLogOutOn.IsChecked            = true;
						RadLogOutOff.IsChecked           = false;
					} else {
						RadLogOutOn.IsChecked            = false;
						RadLogOutOff.IsChecked           = true;
					}

					string  stLPathName;
					stLPathName  = m_CBootConfigMgr.cConfiguration.BootOptions[0].LOGOUTDIR;
					stLPathName  = Environment.ExpandEnvironmentVariables(stLPathName);
					LogOutDirTextBox.Text                = stLPathName;

					// Each check box mirrors one log-level flag directly.
					if (m_CBootConfigMgr.cConfiguration.BootOptions[0].LOGLV_INF) {
						chLogInfoEnable.IsChecked        = true;
					} else {
						chLogInfoEnable.IsChecked        = false;
					}

					if (m_CBootConfigMgr.cConfiguration.BootOptions[0].LOGLV_OPE) {
						chLogOpeEnable.IsChecked         = true;
					} else {
						chLogOpeEnable.IsChecked         = false;
					}

					if (m_CBootConfigMgr.cConfiguration.BootOptions[0].LOGLV_ERR) {
						chLogErrorEnable.IsChecked       = true;
					} else {
						chLogErrorEnable.IsChecked       = false;
					}

					if (m_CBootConfigMgr.cConfiguration.BootOptions[0].LOGLV_DBG) {
						chLogDebugEnable.IsChecked       = true;
					} else {
						chLogDebugEnable.IsChecked       = false;
					}

					// The silent flag chooses between the two radio buttons; false selects dialog
					// mode.
					if (m_CBootConfigMgr.cConfiguration.BootOptions[0].OPT_SLT) {
						RadSilent.IsChecked              = true;
						RadDialog.IsChecked              = false;
					} else {
						RadSilent.IsChecked              = false;
						RadDialog.IsChecked              = true;
					}
				}
			}
			catch (System.Exception ex)
			{
				MessageBox.Show(ex.Message,
                                "",
								MessageBoxButton.OK, MessageBoxImage.Error);
			}
		}

		//---------------------------------------------------------------
		// 機能名：fnSaveSettings
		//
		// 機能概要：設定保存
		//
		// 引    数：なし
		//
		// 戻 り 値：保存成功:true 保存失敗:false
		//
		//---------------------------------------------------------------
		private Boolean fnSaveSettings()
		{
			try {
				// A null configuration or list stops the save without any message. An empty list
				// instead reaches BootOptions[0] below, and the catch reports its exception as a
				// save error.
				if (m_CBootConfigMgr.cConfiguration == null || m_CBootConfigMgr.cConfiguration.BootOptions == null)
				{
					return false;
				}

				////起動時データファイルチェック
				String  stDefFilePath;
				stDefFilePath   = "";
				// IsChecked is a nullable bool, so comparing with true treats the indeterminate
				// state as off.
				if (RadLoadOn.IsChecked == true) {
					stDefFilePath   = LoadFileTextBox.Text;
					// The path is stored in expanded form, and the empty check runs on the
					// expanded text.
					stDefFilePath   = Environment.ExpandEnvironmentVariables(stDefFilePath);

					if (stDefFilePath.Length < 1) {
						MessageBox.Show(Properties.Resources.CFG_ERROR_CANNOTSET_B_NOTINFO,
                                "",
								MessageBoxButton.OK,
								MessageBoxImage.Error);
								return false;
					}

					m_CBootConfigMgr.cConfiguration.BootOptions[0].LOADDEFFILE	= true;
					m_CBootConfigMgr.cConfiguration.BootOptions[0].DEFFILEPATH	= stDefFilePath;
				} else {
					m_CBootConfigMgr.cConfiguration.BootOptions[0].LOADDEFFILE	= false;
					// Turning loading off also clears the stored path, so the XML keeps no path
					// the command line would not use.
					m_CBootConfigMgr.cConfiguration.BootOptions[0].DEFFILEPATH	= "";
				}

				////ログファイルチェック
				String  stLDefFilePath;
				stLDefFilePath   = "";
				if (RadLogOutOn.IsChecked == true) {
					// Unlike the data-file path, the log directory is stored exactly as typed,
					// without expansion. The same empty-text rule and message apply.
					stLDefFilePath   = LogOutDirTextBox.Text;

					if (stLDefFilePath.Length < 1) {
						MessageBox.Show(Properties.Resources.CFG_ERROR_CANNOTSET_B_NOTINFO,
                                "",
								MessageBoxButton.OK,
								MessageBoxImage.Error);
								return false;
					}
					m_CBootConfigMgr.cConfiguration.BootOptions[0].LOGOUTFILE	= true;
					m_CBootConfigMgr.cConfiguration.BootOptions[0].LOGOUTDIR	= stLDefFilePath;
				} else {
					m_CBootConfigMgr.cConfiguration.BootOptions[0].LOGOUTFILE	= false;
					m_CBootConfigMgr.cConfiguration.BootOptions[0].LOGOUTDIR	= "";
				}

				Boolean	bLogInfoEnable;
				bLogInfoEnable   = false;
				// The level flags are saved even when log output is off and these check boxes are
				// disabled.
				if (chLogInfoEnable.IsChecked == true) {
					bLogInfoEnable   = true;
				}
				m_CBootConfigMgr.cConfiguration.BootOptions[0].LOGLV_INF 				= bLogInfoEnable;

				Boolean	bLogOpeEnable;
				bLogOpeEnable   = false;
				if (chLogOpeEnable.IsChecked == true) {
					bLogOpeEnable   = true;
				}
				m_CBootConfigMgr.cConfiguration.BootOptions[0].LOGLV_OPE 				= bLogOpeEnable;

				Boolean	bLogErrorEnable;
				bLogErrorEnable   = false;
				if (chLogErrorEnable.IsChecked == true) {
					bLogErrorEnable   = true;
				}
				m_CBootConfigMgr.cConfiguration.BootOptions[0].LOGLV_ERR 				= bLogErrorEnable;

				Boolean	bLogDebugEnable;
				bLogDebugEnable   = false;
				if (chLogDebugEnable.IsChecked == true) {
					bLogDebugEnable   = true;
				}
				m_CBootConfigMgr.cConfiguration.BootOptions[0].LOGLV_DBG 				= bLogDebugEnable;

				Boolean	bSilent;
				bSilent   = false;
				if (RadSilent.IsChecked == true) {
					bSilent   = true;
				}
				m_CBootConfigMgr.cConfiguration.BootOptions[0].OPT_SLT 					= bSilent;

				// 設定ファイル更新
				m_CBootConfigMgr.fnWriteXmlSetting(m_CBootConfigMgr.filePath);

				// ブートファイル更新
				if (!fnSaveSvrBootCfg()) {
					// Reached when the .cfg file could not be written. The XML has already been
					// written by this point, so the two files can differ.
					MessageBox.Show(Properties.Resources.CFG_ERROR_SAVE_BOOTCONFIGFILES,
							"",
							MessageBoxButton.OK, MessageBoxImage.Error);
					return false;
				}
				return true;
			}
			catch (System.Exception)
			{
				// This catch handles both exceptions rethrown from fnSaveSvrBootCfg and indexing
				// errors, showing the same save-error message for each.
				MessageBox.Show(Properties.Resources.CFG_ERROR_SAVE_BOOTCONFIGFILES,
                                "",
								MessageBoxButton.OK, MessageBoxImage.Error);
				return false;
			}
		}
		
		//---------------------------------------------------------------
		// 機能名：fnSaveSvrBootCfg
		//
		// 機能概要：ファイル設定保存
		//
		// 引    数：なし
		//
		// 戻 り 値：保存成功:true 保存失敗:false
		//
		//---------------------------------------------------------------
		private Boolean fnSaveSvrBootCfg()
		{
			try {
				//  nullチェック
				if (m_CBootConfigMgr.cConfiguration == null || m_CBootConfigMgr.cConfiguration.BootOptions == null)
				{
					return false;
				}
				// An empty list returns false, which fnSaveSettings reports as a save error.
				if (m_CBootConfigMgr.cConfiguration.BootOptions.Count == 0)
				{
					return false;
				}
				BootOptionConfiguration	bootOption;

				bootOption = m_CBootConfigMgr.cConfiguration.BootOptions[0];
				if (bootOption == null) {
					return false;
				}

				Assembly myAssembly = Assembly.GetExecutingAssembly();
				//設定ファイル名称取得
				string bootFilePath;
				// The .cfg file and the command it names are both resolved against this assembly's
				// directory, not the current directory or the settings folder.
				bootFilePath = System.IO.Path.GetDirectoryName(myAssembly.Location) + "\\mnOPCDDEBoot.cfg";

				// 実行ファイル名
				string cmd;
				cmd = System.IO.Path.GetDirectoryName(myAssembly.Location) + "\\galteTo.exe";

				// Opened with append false, so each save replaces the whole file. The default
				// encoding is UTF-8 without a byte-order mark.
				StreamWriter aFile1 = new System.IO.StreamWriter(bootFilePath, false);
				if (aFile1 != null) {
					int iLogMode;
					// The mask starts at zero and ORs in one ConstClientLogMode bit per enabled
					// level flag.
					iLogMode    = 0;

					if (bootOption.LOGLV_INF) {
						iLogMode |= (int)ConstClientLogMode.LOG_MODE_I;
					}

					if (bootOption.LOGLV_OPE) {
						iLogMode |= (int)ConstClientLogMode.LOG_MODE_P;
					}

					if (bootOption.LOGLV_ERR) {
						iLogMode |= (int)ConstClientLogMode.LOG_MODE_E;
					}

					if (bootOption.LOGLV_DBG) {
						iLogMode |= (int)ConstClientLogMode.LOG_MODE_D;
					}

					string  stLogOutFile;
					stLogOutFile    = "";
					if (bootOption.LOGOUTFILE) {
						// Log switches are emitted only when output is on and the directory is
						// non-empty, so the level mask is never written alone.
						if (bootOption.LOGOUTDIR.Length > 0) {
							stLogOutFile    = bootOption.LOGOUTDIR;
						}
					}

					////アプリケーションパス等の設定
					string  stLine;
					stLine      = "";
					stLine      = "# galteTo.exe Start-Up";
					aFile1.WriteLine(stLine);
					// The executable path is always quoted, so spaces in the install directory
					// keep it a single argument.
					stLine      = "\"" + cmd + "\"";
					if (bootOption.OPT_SLT) {
						stLine      += " " + SOLNORIA_BOOT_OPTNAME_SILENT;
					}
					if (bootOption.LOADDEFFILE) {
						string  stDataFile;
						stDataFile  = bootOption.DEFFILEPATH;
						if (stDataFile.Length > 0) {
							stLine      = stLine + " " + SOLNORIA_BOOT_OPTNAME_DPATH
										 + " " + CUtility.AddDQStr(stDataFile);
						}
					}
					if (stLogOutFile.Length > 0) {
						stLine      = stLine + " " + SOLNORIA_BOOT_OPTNAME_LLEVEL
									 + " " + "h" + iLogMode.ToString("x2");
						stLine      = stLine + " " + SOLNORIA_BOOT_OPTNAME_LPATH
									 + " " + CUtility.AddDQStr(stLogOutFile);
					}
					// The finished line reads: quoted exe, -silent, -dpath with the data file,
					// then -logLevel with the mask and -logpath with the log directory. Each
					// switch appears only when its option applies, and a blank line follows.
					aFile1.WriteLine(stLine);

					aFile1.WriteLine("");
					aFile1.Close();

					return true;
				}
			}
			catch
			{
				// The exception is rethrown so that fnSaveSettings's catch reports the failure
				// with its save-error message.
				throw;
			}

			// Reached only if the writer reference is null.
			return false;

		}


		//---------------------------------------------
		// チェック変更時処理
		//---------------------------------------------
		private void RadLoad_Checked(object sender, RoutedEventArgs e)
		{
			// Only an explicit false disables the browse button; true or null enables it.
			if (RadLoadOn.IsChecked == false) {
				btnDefFilePath.IsEnabled = false;
			} else {
				btnDefFilePath.IsEnabled = true;
			}
		}

		//---------------------------------------------
		// チェック変更時処理
		//---------------------------------------------
		private void LogCheckChanged(object sender, RoutedEventArgs e)
		{
			// Turning log output off disables the directory button and all four level check boxes,
			// but their checked state is kept and still saved.
			if (RadLogOutOn.IsChecked == false) {
				btnLogDirPath.IsEnabled = false;
				chLogInfoEnable.IsEnabled = false;
				chLogOpeEnable.IsEnabled = false;
				chLogErrorEnable.IsEnabled = false;
				chLogDebugEnable.IsEnabled = false;
			} else {
				btnLogDirPath.IsEnabled = true;
				chLogInfoEnable.IsEnabled = true;
				chLogOpeEnable.IsEnabled = true;
				chLogErrorEnable.IsEnabled = true;
				chLogDebugEnable.IsEnabled = true;
			}
		}

		//---------------------------------------------
		// ボタン押下時処理
		//---------------------------------------------
		private void btnDefFilePath_Click(object sender, RoutedEventArgs e)
		{
			try {
				Microsoft.Win32.OpenFileDialog cDlg1  = new Microsoft.Win32.OpenFileDialog();
				// Setting CheckFileExists to false lets the user name a file that does not exist
				// yet. The text box changes only when the dialog returns true.
				cDlg1.CheckFileExists = false;
				cDlg1.Title = "ファイルを指定";
				cDlg1.Filter = "XML file (*.xml)|*.xml|All file (*.*)|*.*";
				if (cDlg1.ShowDialog() == true) {
					LoadFileTextBox.Text = cDlg1.FileName;
				}
			}
			catch (System.Exception ex)
			{
				MessageBox.Show(ex.Message,
                                "",
								MessageBoxButton.OK, MessageBoxImage.Error);
			}
		}

		//---------------------------------------------
		// ボタン押下時処理
		//---------------------------------------------
		private void btnLogDirPath_Click(object sender, RoutedEventArgs e)
		{
			try {
				System.Windows.Forms.FolderBrowserDialog  cDlg1  = new System.Windows.Forms.FolderBrowserDialog();
				// The dialog opens at the current text, and the text box changes only when the
				// user confirms with OK.
				cDlg1.SelectedPath = LogOutDirTextBox.Text;
				cDlg1.Description = Properties.Resources.CFG_MESS_SELECT_OUTPUTLOG_FOLDER;
				if (cDlg1.ShowDialog() == System.Windows.Forms.DialogResult.OK) {
					LogOutDirTextBox.Text = cDlg1.SelectedPath;
				}
			}
			catch (System.Exception ex)
			{
				MessageBox.Show(ex.Message,
                                "",
								MessageBoxButton.OK, MessageBoxImage.Error);
			}
		}

		//---------------------------------------------
		// チェック変更時処理
		//---------------------------------------------
		private void ActionCheckChanged(object sender, RoutedEventArgs e)
		{
		}

		//---------------------------------------------
		// ボタン押下時処理
		//---------------------------------------------
		private void BootOkButton_Click(object sender, RoutedEventArgs e)
		{
			try {
				// The window closes only after a successful save. On failure the error has already
				// been shown, and the form stays open for correction.
				if (fnSaveSettings()) {
					this.Close();
				}
			}
			catch (System.Exception)
			{
			}
		}

		//---------------------------------------------
		// ボタン押下時処理
		//---------------------------------------------
		private void BootApplyButton_Click(object sender, RoutedEventArgs e)
		{
			try {
				// Saves without closing. The result is not needed here because fnSaveSettings
				// shows its own messages.
				fnSaveSettings();
			}
			catch (System.Exception)
			{
			}
		}

		//---------------------------------------------
		// ボタン押下時処理
		//---------------------------------------------
		private void BootCancelButton_Click(object sender, RoutedEventArgs e)
		{
			// Closes without saving, so values written by an earlier Apply remain in both files.
			this.Close();
		}

	}
}
