using System;
using System.IO;

namespace OpcUaSimApi.Base
{
    /// <summary>
    /// Locations of the SimApi's files: one machine-wide folder beside its certificate stores.
    /// </summary>
    public static class Misc
    {
        public static string GetFilePath(string fileName)
        {
            var folder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "OpcUaSimApi");
            Directory.CreateDirectory(folder);
            return Path.Combine(folder, fileName);
        }

        /// <summary>
        /// The log file of the named SimApi instance, for example OpcUaSimApiDefault.log.
        /// </summary>
        public static string GetLogFilePath(string name)
        {
            return GetFilePath($"OpcUaSimApi{(string.IsNullOrEmpty(name) ? "Default" : name)}.log");
        }
    }
}
