using System.IO;
using Model.Configuration;
using Utilities;

namespace MelbeFen.Helper
{
    /// <summary>
    /// Reads and writes the user data file.
    /// </summary>
    public static class ConfigFileIo
    {
        public static string UserFilePath => CommonUtilityData.ProgramDataPath + CommonUtilityData.UserSettingFolderPath + CommonUtilityData.UserDataFile;

        public static ConfigData ReadUserFile()
        {
            return SerializerExtensions.Deserialize<ConfigData>(UserFilePath);
        }

        public static void UpdateUserFile(ConfigData configData)
        {
            configData.Serialize(UserFilePath);
        }

        /// <summary>
        /// Folder of the settings files that ship with the tool.
        /// </summary>
        public static string DefaultSettingsFolder => Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory, "UserSettings");

        /// <summary>
        /// Puts each shipped settings file that is missing into the user settings folder, so a
        /// first start finds the files it requires; an existing file is kept.
        /// </summary>
        public static void InstallDefaultSettingsFiles()
        {
            string folder = CommonUtilityData.ProgramDataPath + CommonUtilityData.UserSettingFolderPath;
            foreach (string name in new[] { CommonUtilityData.UserManagementFile, CommonUtilityData.UserDataFile, CommonUtilityData.AutoModeSettingFile, CommonUtilityData.CommunicateWithGOTFile })
            {
                string source = Path.Combine(DefaultSettingsFolder, name);
                try
                {
                    if (!File.Exists(folder + name) && File.Exists(source))
                    {
                        Directory.CreateDirectory(folder);
                        File.Copy(source, folder + name);
                    }
                }
                catch (System.Exception ex) when (ex is IOException || ex is System.UnauthorizedAccessException)
                {
                    // The start then finds the file missing and reports the operating environment.
                    Logger.Logger.Log(ex);
                }
            }
        }
    }

    /// <summary>
    /// Reads and writes the auto-mode settings file.
    /// </summary>
    public static class AutoModeSettingFileIO
    {
        public static string AutoModeFilePath => CommonUtilityData.ProgramDataPath + CommonUtilityData.UserSettingFolderPath + CommonUtilityData.AutoModeSettingFile;

        public static AutoModeConfig ReadUserFile()
        {
            return SerializerExtensions.Deserialize<AutoModeConfig>(AutoModeFilePath);
        }

        public static void UpdateAutoConfigFile(AutoModeConfig autoModeConfig)
        {
            autoModeConfig.Serialize(AutoModeFilePath);
        }
    }
}
