using System;
using System.Diagnostics;
using System.IO;
using System.Threading;
using Xunit;

namespace galteTo.Tests
{
    /// <summary>
    /// galteTo.exe as it is started (Mono, under the test's X display): options, licence (demo mode), main window.
    /// </summary>
    public class StartTests
    {
        [Fact]
        public void LogLevelAboveTheFiveBitsFallsBackToInformation()
        {
            // "22" is hex 0x22, above 0x1F, so the level becomes 1 (information) and the DDE server's start is logged;
            // read as decimal or kept as 0x22 the information bit would be clear.
            AssertInformationLogged(folder => "-logLevel 22 -logpath \"" + Path.Combine(folder, "logs") + "\"");
        }

        [Fact]
        public void LogLevelThatIsNotHexFallsBackToInformationAndLogPathVariablesAreExpanded()
        {
            // "H" alone is no hex number: the default level 1. The log folder is named through a variable, which is
            // expanded before the path is made full.
            AssertInformationLogged(_ => "-logLevel H -logpath %GALTETO_FOLDER%/logs");
        }

        /// <summary>
        /// Starts galteTo.exe in a folder of its own with the arguments made for that folder, and waits until the log in
        /// its subfolder logs holds the information line of the DDE server's start.
        /// </summary>
        private static void AssertInformationLogged(Func<string, string> arguments)
        {
            string folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "galteto-" + Guid.NewGuid().ToString("N"))).FullName;

            using (Process process = Start(folder, arguments(folder)))
            {
                try
                {
                    string log = Path.Combine(folder, "logs", DateTime.Now.ToString("yyyy-MM-dd") + ".clndlog");
                    DateTime deadline = DateTime.UtcNow.AddSeconds(60);

                    while (!(File.Exists(log) && File.ReadAllText(log).Contains("INFORMATION : [mnOPCDDEServer][Register]")))
                    {
                        Assert.True(DateTime.UtcNow < deadline && !process.HasExited, "no log line; exited: " + process.HasExited);
                        Thread.Sleep(200);
                    }
                }
                finally
                {
                    if (!process.HasExited) process.Kill();
                    process.WaitForExit(10000);
                    Directory.Delete(folder, true);
                }
            }
        }

        private static Process Start(string folder, string arguments)
        {
            string exe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "galteTo.exe");
            ProcessStartInfo info = new ProcessStartInfo("mono", "\"" + exe + "\" " + arguments)
            {
                WorkingDirectory = folder,
                UseShellExecute = false
            };

            // the client certificate store lies under the user's data folder.
            info.EnvironmentVariables["HOME"] = folder;
            info.EnvironmentVariables["XDG_DATA_HOME"] = Path.Combine(folder, "data");
            // its DDE service is registered in the test's folder.
            info.EnvironmentVariables["NDDE_SERVICES"] = folder;
            info.EnvironmentVariables["GALTETO_FOLDER"] = folder;
            return Process.Start(info);
        }
    }
}
