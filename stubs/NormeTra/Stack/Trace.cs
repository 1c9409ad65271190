// Stand-in for the missing NormeTra UA SDK: the trace (TraceBase, TraceBase<T>, TraceModuleInfo,
// TraceStackModuleInfo) that 018 and 019 write to. ApplyGlobalSettings takes the configuration's TraceSettings;
// the lines go to the configured trace file.
using System;
using System.Globalization;
using System.IO;
using NormeTra.UaSchema;

namespace NormeTra.UaBase
{
    #region TraceModuleInfo Classes
    /// <summary>
    /// Names a module that writes to the trace.
    /// </summary>
    public abstract class TraceModuleInfo
    {
        /// <summary>
        /// The module name used in the trace settings.
        /// </summary>
        public abstract string ModuleName { get; }
    }

    /// <summary>
    /// The module of the stack (configuration, certificates, transport).
    /// </summary>
    public class TraceStackModuleInfo : TraceModuleInfo
    {
        public override string ModuleName
        {
            get { return "NormeTra.Stack"; }
        }
    }
    #endregion

    #region TraceBase Class
    /// <summary>
    /// The global trace settings and the trace file.
    /// </summary>
    public class TraceBase
    {
        /// <summary>
        /// Applies the trace settings of the application configuration: master switch, level, modules and file.
        /// </summary>
        /// <param name="settings">The settings (null switches the trace off).</param>
        /// <param name="silent">If true, a trace file that cannot be made switches the file off instead of throwing.</param>
        public static void ApplyGlobalSettings(TraceSettings settings, bool silent)
        {
            lock (s_lock)
            {
                s_settings = settings;
                s_traceFile = null;

                if (settings == null || !settings.MasterTraceEnabled || String.IsNullOrEmpty(settings.TraceFile))
                {
                    return;
                }

                try
                {
                    string path = FilePathUtils.GetAbsoluteFilePath(settings.TraceFile, new FilePathSettings() { ReturnValidButMissing = true });
                    Directory.CreateDirectory(Path.GetDirectoryName(path));
                    s_traceFile = path;
                }
                catch (Exception)
                {
                    if (!silent)
                    {
                        throw;
                    }
                }
            }
        }

        /// <summary>
        /// True if the module traces at the level.
        /// </summary>
        internal static bool IsEnabled(string moduleName, TraceLevel level)
        {
            TraceSettings settings = s_settings;

            if (settings == null || !settings.MasterTraceEnabled || level > settings.DefaultTraceLevel)
            {
                return false;
            }

            if (settings.ModuleSettings == null || settings.ModuleSettings.Length == 0)
            {
                return true;
            }

            foreach (ModuleTraceSettings module in settings.ModuleSettings)
            {
                if (module != null && module.ModuleName == moduleName)
                {
                    return true;
                }
            }

            return false;
        }

        /// <summary>
        /// Writes a line to the trace file if the module traces at the level.
        /// </summary>
        internal static void Write(string moduleName, TraceLevel level, Exception exception, string format, object[] args)
        {
            if (!IsEnabled(moduleName, level))
            {
                return;
            }

            string message = (args != null && args.Length > 0) ? String.Format(CultureInfo.InvariantCulture, format, args) : format;

            if (exception != null)
            {
                message += " " + exception.GetType().Name + ": " + exception.Message;
            }

            string line = String.Format(CultureInfo.InvariantCulture, "{0:yyyy-MM-dd HH:mm:ss.fff} [{1}] {2}: {3}", DateTime.Now, level, moduleName, message);

            lock (s_lock)
            {
                if (s_traceFile != null)
                {
                    File.AppendAllText(s_traceFile, line + Environment.NewLine);
                }
            }
        }

        private static readonly object s_lock = new object();
        private static TraceSettings s_settings;
        private static string s_traceFile;
    }
    #endregion

    #region TraceBase<T> Class
    /// <summary>
    /// Writes the trace of one module.
    /// </summary>
    public class TraceBase<T> : TraceBase where T : TraceModuleInfo, new()
    {
        public static bool IncludeError
        {
            get { return IsEnabled(s_module.ModuleName, TraceLevel.Error); }
        }

        public static bool IncludeInfo
        {
            get { return IsEnabled(s_module.ModuleName, TraceLevel.Info); }
        }

        public static bool IncludeProgramFlow
        {
            get { return IsEnabled(s_module.ModuleName, TraceLevel.ProgramFlow); }
        }

        public static bool IncludeInterfaceCall
        {
            get { return IsEnabled(s_module.ModuleName, TraceLevel.InterfaceCall); }
        }

        public static bool IncludeData
        {
            get { return IsEnabled(s_module.ModuleName, TraceLevel.Data); }
        }

        public static void Error(StatusCode error)
        {
            Write(s_module.ModuleName, TraceLevel.Error, error.InnerException, error.ToString(true), null);
        }

        public static void Error(string format, params object[] args)
        {
            Write(s_module.ModuleName, TraceLevel.Error, null, format, args);
        }

        public static void Error(Exception exception, string format, params object[] args)
        {
            Write(s_module.ModuleName, TraceLevel.Error, exception, format, args);
        }

        public static void Warning(string format, params object[] args)
        {
            Write(s_module.ModuleName, TraceLevel.Warning, null, format, args);
        }

        public static void Warning(Exception exception, string format, params object[] args)
        {
            Write(s_module.ModuleName, TraceLevel.Warning, exception, format, args);
        }

        public static void Info(string format, params object[] args)
        {
            Write(s_module.ModuleName, TraceLevel.Info, null, format, args);
        }

        public static void ProgramFlow(string format, params object[] args)
        {
            Write(s_module.ModuleName, TraceLevel.ProgramFlow, null, format, args);
        }

        public static void InterfaceCall(string format, params object[] args)
        {
            Write(s_module.ModuleName, TraceLevel.InterfaceCall, null, format, args);
        }

        public static void Data(string format, params object[] args)
        {
            Write(s_module.ModuleName, TraceLevel.Data, null, format, args);
        }

        private static readonly T s_module = new T();
    }
    #endregion
}
