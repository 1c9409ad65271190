using System;
using System.IO;
using Utilities;

namespace Logger
{
    /// <summary>
    /// Writes exceptions to the tool's log file under the program data folder.
    /// </summary>
    public static class Logger
    {
        private static readonly object sync = new object();

        /// <summary>
        /// Log file: ProgramDataPath + UserSettingFolderPath + "GTReportingTool.log".
        /// </summary>
        public static string LogFilePath => CommonUtilityData.ProgramDataPath + CommonUtilityData.UserSettingFolderPath + "GTReportingTool.log";

        /// <summary>
        /// Appends the time and the exception; a log that cannot be written is skipped.
        /// </summary>
        public static void Log(Exception ex)
        {
            if (ex == null)
            {
                return;
            }

            try
            {
                lock (sync)
                {
                    Directory.CreateDirectory(Path.GetDirectoryName(LogFilePath));
                    File.AppendAllText(LogFilePath, DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") + CommonUtilityData.TabCharacter + ex + Environment.NewLine);
                }
            }
            catch (IOException)
            {
            }
            catch (UnauthorizedAccessException)
            {
            }
        }
    }
}
