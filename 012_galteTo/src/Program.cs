/*
 * Starts the UI client as a single instance per machine, guarded by a named mutex. It parses the
 * -silent, -dpath, -logLevel and -logpath options into the static m_options. Then it registers the
 * embedded license, starts the application instance with certificate auto-creation, and opens
 * MainForm from the Run callback. The mutex is released in the finally block on every exit path.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Threading;
using NormeTra.UaBase;
using System.Reflection;

namespace galteTo
{
    static class Program
    {
        /// <summary>
        /// Holds the parsed switches; defaults apply to any option that is missing or rejected.
        /// </summary>
        public class mnCommandOptions
        {
            public mnCommandOptions()
            {
                bOptSilent = false;
                stOptDPath = "";    // DDE 구성 Server Table XML Path.
                inOptLogLevel = 1;  // LOG Level.
                stOptLogPath = "";  // LOG Path.
            }

            public Boolean bOptSilent { get; set; }
            public String stOptDPath { get; set; }
            public int inOptLogLevel { get; set; }
            public String stOptLogPath { get; set; }
        }

        /// <summary>
        /// Flags are compared case-sensitively with Equals, so "-Silent" is not recognized.
        /// </summary>
        private static readonly String M_SILENT = "-silent";
        private static readonly String M_DDECFGXMLFPATH = "-dpath";
        private static readonly String M_LOGLEVEL = "-logLevel";
        private static readonly String M_LOGPATH = "-logpath";
        /// <summary>
        /// Filled in Main before the application instance starts, so code that runs later can read
        /// it.
        /// </summary>
        public static mnCommandOptions m_options;

        public static string[] CommandLineArgs { get; private set; }


        /// <summary>
        /// The main entry point for the application.
        /// </summary>
        [STAThread]
        static void Main(string[] args)
        {
            String strMutex = "ellanor.galteTo";
            // The mutex is created without initial ownership; WaitOne below tries to take it.
            Mutex runSingleInstance = new Mutex(false, strMutex);

            bool ownsMutex = false;

            try
            {
                // A timeout of 0 does not wait. AbandonedMutexException means the previous owner
                // ended without releasing, and ownership passes to this process.
                try { ownsMutex = runSingleInstance.WaitOne(0, false); }
                catch (AbandonedMutexException) { ownsMutex = true; } // abanoned by other process
                if (ownsMutex == false)
                {
                    return; // another instance of this app is currently running
                }

                // Any level above 31 (0x1F) is reset to 1.
                int ValidLogLevel = 31;
                m_options = new mnCommandOptions();

                if (args.Length > 0)
                {
                    for (int inArgsIdx = 0; inArgsIdx < args.Length; inArgsIdx++)
                    {
                        // invalid parameter.
                        string stParameter = args[inArgsIdx];
                        // Arguments that do not start with '-' are skipped, including stray
                        // values.
                        if (stParameter[0] != '-')
                        {
                            continue;
                        }

                        if (stParameter.Equals(M_SILENT))
                        {
                            m_options.bOptSilent = true;
                        }
                        else if (stParameter.Equals(M_LOGLEVEL) || stParameter.Equals(M_LOGPATH) || stParameter.Equals(M_DDECFGXMLFPATH))
                        {
                            if (inArgsIdx + 1 < args.Length)
                            {
                                string stValue = args[inArgsIdx + 1];

                                // invalid parameter.
                                if (stValue.Length < 1 || stValue[0] == '-')
                                {
                                    // A value that starts with '-' is not consumed, so the next
                                    // pass reads it as a flag.
                                    continue;
                                }

                                // Skips the value so that it is not read again as a parameter.
                                inArgsIdx++;    // next parameter.

                                if (stParameter.Equals(M_LOGLEVEL))
                                {
                                    int inLogLevel = 1;
                                    String stLogLevel = stValue;
                                    // An optional leading H or h is removed, and the rest is read
                                    // as hexadecimal. "H1F" gives 31, while "20" gives 32, which
                                    // is over the limit and becomes 1.
                                    if (String.Compare(Convert.ToString(stValue[0]), "H", true) == 0)
                                    {
                                        stLogLevel = stValue.Remove(0, 1);
                                    }

                                    try { inLogLevel = Convert.ToInt32(stLogLevel, 16); }
                                    catch (Exception) { inLogLevel = 1; } // not hexadecimal: default level

                                    if (inLogLevel > ValidLogLevel)
                                    {
                                        inLogLevel = 1;
                                    }

                                    m_options.inOptLogLevel = inLogLevel;
                                }
                                else if (stParameter.Equals(M_LOGPATH))
                                {
                                    // Environment variables are expanded before a relative path
                                    // resolves against the current working directory.
                                    m_options.stOptLogPath = System.IO.Path.GetFullPath(Environment.ExpandEnvironmentVariables(stValue));
                                }
                                else if (stParameter.Equals(M_DDECFGXMLFPATH))
                                {
                                    // Expanded and made absolute in the same way as the log path.
                                    m_options.stOptDPath = System.IO.Path.GetFullPath(Environment.ExpandEnvironmentVariables(stValue));
                                }
                            }
                        }
                    }
                }

                Application.EnableVisualStyles();
                Application.SetCompatibleTextRenderingDefault(false);

                try
                {
                    // Registers the license file embedded in this assembly under the given
                    // resource name.
                    ApplicationLicenseManager.AddProcessLicenses(Assembly.GetExecutingAssembly(), "galteTo.License.License.lic");

                    ApplicationInstance.Default.AutoCreateCertificate = true;

                    // The instance is passed as the callback state, and Run casts it back with as.
                    ApplicationInstance.Default.Start(new WaitCallback(Run), ApplicationInstance.Default);
                }
                catch (Exception ex)
                {
                    // Startup errors are shown in a dialog, and the finally block then releases
                    // the mutex.
                    ExceptionDlg.Show(null, ex);
                }
            }
            finally
            {
                // Releases only when this process owns the mutex, then closes the handle.
                if (ownsMutex)
                {
                    runSingleInstance.ReleaseMutex();
                }
                runSingleInstance.Close();
            }
        }


         /// <summary>
         /// Application.Run blocks until MainForm closes.
         /// </summary>
         [STAThread]
         static void Run(object userState)
         {
           Application.Run(new MainForm(userState as ApplicationInstance));
         }
    }
}
