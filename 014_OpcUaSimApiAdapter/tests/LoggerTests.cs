/*
 * Checks that FileLogger drops messages below its configured level unless AlwaysLog is passed, and
 * that an oversized log file already on disk is kept as a single .bak file.
 */
using System.IO;
using OpcUaSimApi.Base;
using Xunit;

namespace OpcUaSimApi.Adapter.Tests
{
    public class LoggerTests
    {
        [Fact]
        public void FileLoggerFiltersByLevelAndKeepsOneBackup()
        {
            var configuration = new Configuration("AdapterTestsLog") { LogLevel = LogLevel.Warning, LogMaxSize = 1 };
            var path = Misc.GetLogFilePath(configuration.Name);
            // The file is one byte longer than 1024 × 1024. The assertion on the .bak length
            // expects this whole content to survive as the backup.
            File.WriteAllText(path, new string('x', 1024 * 1024 + 1));
            var logger = new FileLogger(configuration);

            logger.LogInfoMessage("LoggerTests", "below the level");
            logger.LogMessage("LoggerTests", "always logged", LogLevel.Debug, LogOptions.AlwaysLog);
            logger.LogWarningMessage("LoggerTests", "at the level");

            var log = File.ReadAllText(path);
            Assert.DoesNotContain("below the level", log);
            Assert.Contains("always logged", log);
            Assert.Contains("at the level", log);
            // The backup keeps the old content byte for byte, while the new messages go into a
            // fresh file at the same path.
            Assert.Equal(1024 * 1024 + 1, new FileInfo(path + ".bak").Length);
        }
    }
}
