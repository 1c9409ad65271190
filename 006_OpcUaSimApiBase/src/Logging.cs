using System;
using OpcUaSimApi.OpcUaContract;

namespace OpcUaSimApi.Base
{
    /// <summary>
    /// Severity of a log message. A message is logged when its level is not greater than the
    /// configured one, so the order runs from the most to the least severe.
    /// </summary>
    public enum LogLevel
    {
        Critical,
        Error,
        Warning,
        Info,
        /// <summary>
        /// The name the settings use for <see cref="Info"/>.
        /// </summary>
        Information = Info,
        Debug
    }

    [Flags]
    public enum LogOptions
    {
        None = 0,
        /// <summary>
        /// Logs the message whatever level is configured.
        /// </summary>
        AlwaysLog = 1
    }

    /// <summary>
    /// Logger of the SimApi; the simple logger part is what the OPC UA connection writes to.
    /// </summary>
    public interface ILogger : ISimpleLogger
    {
        bool ShouldLog(LogLevel logLevel, LogOptions logOptions);
        bool ShouldLog(LogLevel logLevel);
        void LogMessage(string context, string message, LogLevel logLevel, LogOptions logOptions);
        void LogMessage(string context, string message, LogLevel logLevel);
    }
}
