/*
 * Two loggers share one level filter and one entry layout: one writes to standard output, the
 * other appends to a log file with size-based rotation that keeps a single backup. Each public
 * logging call goes through LogMessage, which checks ShouldLog, takes the instance lock and passes
 * the entry to a static WriteLogMessage. Both loggers swallow every exception raised while
 * filtering, rotating or writing, so a logging failure never reaches the caller. Each entry is a
 * header line holding an ISO-8601 local timestamp, the managed thread id, the level and the
 * context, followed by the message and a dashed separator line.
 */
using System;
using System.IO;
using System.Text;
using System.Threading;
using OpcUaSimApi.Base;
using ISimpleLogger = OpcUaSimApi.OpcUaContract.ISimpleLogger;

namespace OpcUaSimApi.Adapter
{
    /// <summary>
    /// Note: LogWarning- and LogErrorMessage() are also invoked for Exceptions or expected situations (input data) e.g. OPC connection failed
    /// </summary>
    public class ConsoleLogger : ILogger, ISimpleLogger
    {
        /// <summary>
        /// May be null, in which case ShouldLog lets every level through.
        /// </summary>
        private Configuration configuration;
        /// <summary>
        /// Serialises writes from concurrent threads using this instance, so entries from different
        /// threads are not interleaved on the console.
        /// </summary>
        private readonly object mutex;

        public ConsoleLogger(Configuration configuration)
        {
            this.configuration = configuration;
            mutex = new object();
        }

        /// <summary>
        /// An entry passes if its options carry the AlwaysLog flag, if no configuration is present,
        /// or if its level is not greater than the configured LogLevel. Levels whose enum value
        /// exceeds the configured one are dropped.
        /// </summary>
        public bool ShouldLog(LogLevel logLevel, LogOptions logOptions)
        {
            return (logOptions & LogOptions.AlwaysLog) == LogOptions.AlwaysLog ||
                   configuration == null || !(logLevel > configuration.LogLevel);
        }

        /// <summary>
        /// Passes no options, so the AlwaysLog override never applies through this overload.
        /// </summary>
        public bool ShouldLog(LogLevel logLevel)
        {
            return ShouldLog(logLevel, 0);
        }

        public void LogMessage(string context, string message, LogLevel logLevel, LogOptions logOptions)
        {
            // The outer catch covers both the filter and the write, so an exception from the
            // configuration or from the console is dropped silently.
            try
            {
                if (ShouldLog(logLevel, logOptions))
                {
                    lock (mutex)
                    {
                        WriteLogMessage(context, message, logLevel);
                    }
                }
            }
            catch (Exception)
            {
                // Swallow exceptions from logging
            }
        }

        public void LogMessage(string context, string message, LogLevel logLevel)
        {
            LogMessage(context, message, logLevel, 0);
        }

        public void LogDebugMessage(string context, string message)
        {
            LogMessage(context, message, LogLevel.Debug);
        }

        public void LogInfoMessage(string context, string message)
        {
            LogMessage(context, message, LogLevel.Info);
        }

        public void LogWarningMessage(string context, string message)
        {
            LogMessage(context, message, LogLevel.Warning);
        }

        public void LogErrorMessage(string context, string message)
        {
            LogMessage(context, message, LogLevel.Error);
        }

        /// <summary>
        /// A null message leaves an empty line between the header and the separator.
        /// </summary>
        static void WriteLogMessage(string context, string message, LogLevel logLevel)
        {
            try
            {
                var newLine = "\n";
                Console.WriteLine(
                    $"[{DateTimeOffset.Now:O}] [TID:{Thread.CurrentThread.ManagedThreadId}] [{logLevel}] [{context}]" +
                    $"{newLine}{message?.Replace("\n", newLine)}" +
                    $"{newLine}------------------------------");
            }
            catch (Exception)
            {
                // Swallow exceptions from logging
            }
        }
    }

    /// <summary>
    /// Note: LogWarning- and LogErrorMessage() are also invoked for Exceptions or expected situations (input data) e.g. OPC connection failed
    /// </summary>
    public class FileLogger : ILogger, ISimpleLogger
    {
        /// <summary>
        /// May be null; the file path is then taken from Misc.GetLogFilePath(null), and the size
        /// limit falls back to Configuration.DefaultLogMaxSize.
        /// </summary>
        private Configuration configuration;
        /// <summary>
        /// The lock covers rotation and append together, so one thread cannot move the file away
        /// while another thread of this instance is appending to it.
        /// </summary>
        private readonly object mutex;

        public FileLogger(Configuration configuration)
        {
            this.configuration = configuration;
            mutex = new object();
        }

        public bool ShouldLog(LogLevel logLevel, LogOptions logOptions)
        {
            return (logOptions & LogOptions.AlwaysLog) == LogOptions.AlwaysLog ||
                   configuration == null || !(logLevel > configuration.LogLevel);
        }

        public bool ShouldLog(LogLevel logLevel)
        {
            return ShouldLog(logLevel, 0);
        }

        public void LogMessage(string context, string message, LogLevel logLevel, LogOptions logOptions)
        {
            try
            {
                if (ShouldLog(logLevel, logOptions))
                {
                    lock (mutex)
                    {
                        // The path and the limit are read from the configuration on every call.
                        // LogMaxSize counts megabytes, so a value of 10 becomes 10 * 1024 * 1024 =
                        // 10,485,760 bytes.
                        var logFilePath = Misc.GetLogFilePath(configuration?.Name);
                        var maxLogFileSize = configuration?.LogMaxSize ?? Configuration.DefaultLogMaxSize;
                        var maxLogFileSizeInByte = maxLogFileSize * 1024ul * 1024ul;

                        try
                        {
                            // A limit of zero turns rotation off. Once the file exceeds the limit,
                            // the old .bak is deleted and the current file is renamed to .bak, so
                            // at most one backup exists and the next write starts a new file. The
                            // size is checked before writing, so a file can pass the limit by one
                            // entry. When no log exists yet, FileInfo.Length throws
                            // FileNotFoundException and rotation is skipped. Any other IO error
                            // falls to the outer catch, and the entry is lost.
                            if (0ul < maxLogFileSizeInByte && (ulong)new FileInfo(logFilePath).Length > maxLogFileSizeInByte)
                            {
                                var bakLogFilePath = logFilePath + ".bak";
                                File.Delete(bakLogFilePath);
                                File.Move(logFilePath, bakLogFilePath);
                            }
                        }
                        catch (FileNotFoundException)
                        {
                            // Nothing to backup
                        }

                        WriteLogMessage(logFilePath, context, message, logLevel);
                    }
                }
            }
            catch (Exception)
            {
                // Swallow exceptions from logging
            }
        }

        public void LogMessage(string context, string message, LogLevel logLevel)
        {
            LogMessage(context, message, logLevel, 0);
        }

        public void LogDebugMessage(string context, string message)
        {
            LogMessage(context, message, LogLevel.Debug);
        }

        public void LogInfoMessage(string context, string message)
        {
            LogMessage(context, message, LogLevel.Info);
        }

        public void LogWarningMessage(string context, string message)
        {
            LogMessage(context, message, LogLevel.Warning);
        }

        public void LogErrorMessage(string context, string message)
        {
            LogMessage(context, message, LogLevel.Error);
        }

        /// <summary>
        /// FileMode.Append creates the file if it is missing. The parameterless UTF8Encoding writes
        /// no byte-order mark, so repeated appends add no BOM in mid-file. Each "\n" in the message
        /// is replaced by the writer's NewLine.
        /// </summary>
        static void WriteLogMessage(string logFilePath, string context, string message, LogLevel logLevel)
        {
            try
            {
                using (var fileStream = new FileStream(logFilePath, FileMode.Append))
                {
                    using (var writer = new StreamWriter(fileStream, new UTF8Encoding()))
                    {
                        writer.WriteLine($"[{DateTimeOffset.Now:O}] [TID:{Thread.CurrentThread.ManagedThreadId}] [{logLevel}] [{context}]" +
                                         $"{writer.NewLine}{message?.Replace("\n", writer.NewLine)}" +
                                         $"{writer.NewLine}------------------------------");
                    }
                }
            }
            catch (Exception)
            {
                // Swallow exceptions from logging
            }
        }
    }
}
