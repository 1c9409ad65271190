// Stand-in for the missing NormeTra UA SDK: platform and path helpers (Utils, PlatformUtils, FilePathUtils,
// FilePathSettings) called by 018 and 020. Paths may hold %SpecialFolder% or %ENV% tokens and backslashes.
using System;
using System.Diagnostics;
using System.IO;
using System.Reflection;
using System.Text;

namespace NormeTra.UaBase
{
    #region Utils Class
    /// <summary>
    /// General helpers of the stack.
    /// </summary>
    public static class Utils
    {
        /// <summary>
        /// Starts the tick counter that keep-alive timers are spread over.
        /// </summary>
        public static void InitializeTickCounting()
        {
            lock (s_lock)
            {
                if (s_ticks == null)
                {
                    s_ticks = Stopwatch.StartNew();
                }
            }
        }

        /// <summary>
        /// Milliseconds since InitializeTickCounting (0 before).
        /// </summary>
        public static long TickCount
        {
            get
            {
                Stopwatch ticks = s_ticks;
                return (ticks != null) ? ticks.ElapsedMilliseconds : 0;
            }
        }

        private static readonly object s_lock = new object();
        private static Stopwatch s_ticks;
    }
    #endregion

    #region PlatformUtils Class
    /// <summary>
    /// Helpers that differ by platform.
    /// </summary>
    public static class PlatformUtils
    {
        /// <summary>
        /// The kinds of event log entry.
        /// </summary>
        public enum LogEntryType
        {
            Error,
            Warning,
            Information
        }

        /// <summary>
        /// True on Windows.
        /// </summary>
        public static bool IsWindows()
        {
            return Environment.OSVersion.Platform == PlatformID.Win32NT;
        }

        /// <summary>
        /// The assembly of the program (null when started by a host without one).
        /// </summary>
        public static Assembly GetEntryAssembly()
        {
            return Assembly.GetEntryAssembly();
        }

        /// <summary>
        /// The attributes of an assembly.
        /// </summary>
        public static object[] GetCustomAttributes(Assembly assembly, bool inherit)
        {
            return assembly.GetCustomAttributes(inherit);
        }

        /// <summary>
        /// The full path of the program file.
        /// </summary>
        public static string GetExecutableFileName()
        {
            Assembly assembly = GetEntryAssembly();

            if (assembly != null && !String.IsNullOrEmpty(assembly.Location))
            {
                return assembly.Location;
            }

            return Process.GetCurrentProcess().MainModule.FileName;
        }

        /// <summary>
        /// Joins path parts with the platform's separator.
        /// </summary>
        public static string CombinePath(string[] parts)
        {
            return String.Join(Path.DirectorySeparatorChar.ToString(), parts);
        }

        /// <summary>
        /// Writes an entry to the system event log. There is no event log here: the entry goes to the trace and to
        /// standard error.
        /// </summary>
        public static void WriteEventLog(object source, string message, LogEntryType type)
        {
            string text = ((source != null) ? source.GetType().Name : "NormeTra") + ": " + message;

            switch (type)
            {
                case LogEntryType.Error: TraceBase<TraceStackModuleInfo>.Error(text); break;
                case LogEntryType.Warning: TraceBase<TraceStackModuleInfo>.Warning(text); break;
                default: TraceBase<TraceStackModuleInfo>.Info(text); break;
            }

            Console.Error.WriteLine("[{0}] {1}", type, text);
        }
    }
    #endregion

    #region FilePathSettings Class
    /// <summary>
    /// How FilePathUtils resolves a path.
    /// </summary>
    public class FilePathSettings
    {
        /// <summary>
        /// Returns null instead of throwing when the path cannot be resolved.
        /// </summary>
        public bool SuppressExceptions { get; set; }

        /// <summary>
        /// Returns the absolute path of a file or directory that does not exist (else null or an exception).
        /// </summary>
        public bool ReturnValidButMissing { get; set; }
    }
    #endregion

    #region FilePathUtils Class
    /// <summary>
    /// Resolves configured file and directory paths.
    /// </summary>
    public static class FilePathUtils
    {
        /// <summary>
        /// Expands the tokens of a path and makes it absolute (relative to the working directory).
        /// </summary>
        public static string ExpandPath(string path)
        {
            if (String.IsNullOrEmpty(path))
            {
                return path;
            }

            StringBuilder builder = new StringBuilder();
            int start = 0;

            while (start < path.Length)
            {
                int open = path.IndexOf('%', start);
                int close = (open >= 0) ? path.IndexOf('%', open + 1) : -1;

                if (close < 0)
                {
                    builder.Append(path, start, path.Length - start);
                    break;
                }

                builder.Append(path, start, open - start);
                string token = path.Substring(open + 1, close - open - 1);
                builder.Append(ExpandToken(token) ?? path.Substring(open, close - open + 1));
                start = close + 1;
            }

            string result = builder.ToString();

            if (Path.DirectorySeparatorChar != '\\')
            {
                result = result.Replace('\\', Path.DirectorySeparatorChar);
            }

            return Path.GetFullPath(result);
        }

        /// <summary>
        /// Resolves a file path (see FilePathSettings for a missing file).
        /// </summary>
        public static string GetAbsoluteFilePath(string filePath, FilePathSettings settings)
        {
            return Resolve(filePath, settings, File.Exists);
        }

        /// <summary>
        /// Resolves a directory path (see FilePathSettings for a missing directory).
        /// </summary>
        public static string GetAbsoluteDirectoryPath(string directoryPath, FilePathSettings settings)
        {
            return Resolve(directoryPath, settings, Directory.Exists);
        }

        /// <summary>
        /// Replaces the characters that may not stand in a file name.
        /// </summary>
        public static string MakeValidFileName(string name)
        {
            StringBuilder builder = new StringBuilder(name ?? String.Empty);

            foreach (char invalid in Path.GetInvalidFileNameChars())
            {
                builder.Replace(invalid, '_');
            }

            return builder.Replace('\\', '_').Replace(':', '_').ToString();
        }

        private static string Resolve(string path, FilePathSettings settings, Func<string, bool> exists)
        {
            settings = settings ?? new FilePathSettings();

            try
            {
                string fullPath = ExpandPath(path);

                if (fullPath == null || exists(fullPath) || settings.ReturnValidButMissing)
                {
                    return fullPath;
                }

                throw new FileNotFoundException("Path does not exist: " + fullPath, fullPath);
            }
            catch (Exception)
            {
                if (settings.SuppressExceptions)
                {
                    return null;
                }

                throw;
            }
        }

        private static string ExpandToken(string token)
        {
            Environment.SpecialFolder folder;

            if (Enum.TryParse(token, true, out folder))
            {
                return Environment.GetFolderPath(folder, Environment.SpecialFolderOption.Create);
            }

            return Environment.GetEnvironmentVariable(token);
        }
    }
    #endregion
}
