/*
 * Builds the file and folder paths this library uses. DataStorePath creates the
 * MELVIRIX\IndustrialCloudLibrary folder under the local application data folder on first access
 * and caches it, and the settings, settings-copy and log paths are built on it. The copy path and
 * TempPath read ApplicationEnvironment on each access, so they reflect HwndString and CurrentGuid
 * as set at that moment.
 */
using System;
using System.IO;

namespace Mileria.IndustrialCloud.Environments
{
    /// <summary>
    /// 参照するファイルパスを管理する
    /// </summary>
    internal class FilePathCollection
    {
        /// <summary>
        /// Melcoフォルダ名
        /// </summary>
        private static readonly string MelvirixFolderName = "MELVIRIX";

        /// <summary>
        /// フォルダ名
        /// </summary>
        private static readonly string FolderName = "IndustrialCloudLibrary";

        /// <summary>
        /// 設定ファイル名
        /// </summary>
        private static readonly string SettingFileName = "CloudLibrary.ini";

        /// <summary>
        /// ログファイル名
        /// </summary>
        private static readonly string LogFileName = "CloudLibrary.log";

        /// <summary>
        /// シングルトンな<see cref="FilePathCollection"/>のインスタンス
        /// </summary>
        private static FilePathCollection instance;

        /// <summary>
        /// データストアのパス
        /// </summary>
        private string dataStorePath = string.Empty;

        /// <summary>
        /// プライベートコンストラクタ
        /// </summary>
        private FilePathCollection()
        { }

        /// <summary>
        /// データストアのパス
        /// LOCALAPPDATA/MELVIRIX/IndustrialCloudLibrary
        /// </summary>
        internal string DataStorePath
        {
            get
            {
                if (string.IsNullOrEmpty(dataStorePath))
                {
                    // SpecialFolderOption.Create makes Windows create the local application data
                    // folder if it does not exist.
                    var path = Path.Combine(
                        Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData, Environment.SpecialFolderOption.Create),
                        MelvirixFolderName);
                    // CreateDirectory succeeds and returns the existing folder when it is already
                    // there, so later runs reuse it.
                    var melvirixDir = Directory.CreateDirectory(path);
                    var dataStoreFolder = Path.Combine(melvirixDir.FullName, FolderName);
                    var dataStoreDir = Directory.CreateDirectory(dataStoreFolder);
                    // The path is cached only after both folders exist. If creation throws,
                    // nothing is stored and the next access tries again.
                    dataStorePath = dataStoreDir.FullName;
                }
                return dataStorePath;
            }
        }

        /// <summary>
        /// 設定ファイルのパス
        /// データストアのパス/CloudLibrary.ini
        /// </summary>
        internal string SettingFilePath { get { return Path.Combine(DataStorePath, SettingFileName); } }

        /// <summary>
        /// 起動元画面ごとの設定ファイルのコピーのパス
        /// データストアのパス/CloudLibrary.ini_Hwnd文字列
        /// </summary>
        internal string CopiedSettingFilePath { get { return Path.Combine(DataStorePath, SettingFileName + "_" + ApplicationEnvironment.GetInstance().HwndString); } }

        /// <summary>
        /// ログファイルのパス
        /// データストアのパス/CloudLibrary.log
        /// </summary>
        internal string LogFilePath { get { return Path.Combine(DataStorePath, LogFileName); } }

        /// <summary>
        /// アプリケーションごとの一時フォルダ
        /// AppData/Local/Temp/CurrentGuid
        /// </summary>
        internal string TempPath
        {
            get
            {
                // Not cached: the folder name follows the current CurrentGuid, so setting a new
                // GUID yields a different folder on the next access.
                var path = Path.Combine(Path.GetTempPath(), ApplicationEnvironment.GetInstance().CurrentGuid.ToString());
                // Created on every access, which changes nothing when the folder already exists.
                var tempDir = Directory.CreateDirectory(path);
                return tempDir.FullName;
            }

        }

        /// <summary>
        /// シングルトンインスタンス取得
        /// </summary>
        /// <returns><see cref="FilePathCollection"/>のインスタンス</returns>
        public static FilePathCollection GetInstance()
        {
            // Created lazily without a lock. DataStorePath is cached per instance, so the shared
            // instance creates the data-store folders once.
            if (instance == null)
            {
                instance = new FilePathCollection();
            }
            return instance;
        }
    }
}
