/*
 * Appends tab-separated trace lines to a shared log file, but only when the registry setting read
 * on first construction enables logging. Callers wrap a method body in using (new Logger()).
 * Construction then logs an Entering line naming the calling class and method, Dispose logs the
 * Exiting line, and WriteLog adds lines in between. Each write holds a named mutex, so writers in
 * other threads or processes that use the same name append one line at a time.
 */
using Mileria.IndustrialCloud.Entities;
using Mileria.IndustrialCloud.Environments;
using Mileria.IndustrialCloud.Services;
using System;
using System.Diagnostics;
using System.IO;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Text;
using System.Threading;

namespace Mileria.IndustrialCloud
{
    internal class Logger : IDisposable
    {
        private readonly string methodName = string.Empty;
        private readonly string className = string.Empty;
        private static readonly string MutexName = "IndustrialCloudLibraryLog";
        /// <summary>
        /// Static, so the registry check runs once per process and its answer applies to every
        /// later instance.
        /// </summary>
        private static bool enableLog = false;
        private static bool initialized = false;

        public enum LogType
        {
            Information,
            Warning,
            Error
        };

        public Logger([CallerMemberName] string methodName = "")
        {
            if (!initialized)
            {
                enableLog = RegistryEntity.IsLibraryLoggingEnabled();
                initialized = true;
            }
            if (enableLog)
            {
                this.methodName = methodName;
                // Frame 1 is the method that called this constructor. Its declaring type fills the
                // class part of each line; when that cannot be resolved, only the method name is
                // logged.
                var stackFrame = new StackFrame(1, false);
                if ((stackFrame != null) && (stackFrame.GetMethod() != null))
                {
                    var callerMethod = stackFrame.GetMethod();

                    if ((callerMethod != null) && (callerMethod.DeclaringType != null) && (callerMethod.DeclaringType.FullName != null))
                    {
                        className = callerMethod.DeclaringType.FullName;
                    }
                }
                WriteLog("===> Entering", LogType.Information);
            }
        }

        public void Dispose()
        {
            if (enableLog)
            {
                WriteLog("<=== Exiting", LogType.Information);
            }
        }

        /// <summary>
        /// The line's fields, in order, are the timestamp, the level, the Elvivia type label, the
        /// window handle as eight hex digits (0x1A2B prints 00001A2B), the literal cs,
        /// Class.Method, and then the message.
        /// </summary>
        public void WriteLog(string message, LogType type = LogType.Error)
        {
            if (enableLog)
            {
                Mutex mutex = null;
                try
                {
                    mutex = new Mutex(false, MutexName);
                    mutex.WaitOne();
                    var messageStringBuilder = new StringBuilder();
                    messageStringBuilder.Append($"[{DateTime.Now:yyyy-MM-dd HH:mm:ss}]\t");
                    messageStringBuilder.Append(GetTypeString(type) + "\t");
                    // An exception from these lookups drops the line silently through the catch
                    // below. For example, ElviviaService.GetInstance throws NotSupportedException
                    // for an unknown type.
                    messageStringBuilder.Append(ElviviaService.GetInstance().GetElviviaTypeString() + "\t");
                    messageStringBuilder.Append(Mileria.IndustrialCloud.Environments.ApplicationEnvironment.GetInstance().Hwnd.ToString("X8") + "\t");
                    messageStringBuilder.Append("cs" + "\t");
                    if (string.IsNullOrEmpty(className))
                    {
                        messageStringBuilder.Append(methodName + "\t");
                    }
                    else
                    {
                        messageStringBuilder.Append(className + "." + methodName + "\t");
                    }
                    messageStringBuilder.Append(message);

                    // The file is opened for append and closed again for each line, so nothing
                    // stays open between writes.
                    using (var writer = new StreamWriter(FilePathCollection.GetInstance().LogFilePath, true))
                    {
                        writer.WriteLine(messageStringBuilder.ToString());
                    }
                }
                catch (Exception)
                {
                    //ignore errors
                }
                finally
                {
                    if (mutex != null)
                    {
                        mutex.ReleaseMutex();
                        mutex.Dispose();
                    }
                }
            }
        }

        /// <summary>
        /// Any value other than Information or Warning maps to "error", including undefined casts.
        /// </summary>
        private static string GetTypeString(LogType type)
        {
            string typeString;
            switch (type)
            {
                case LogType.Information:
                    typeString = "information";
                    break;

                case LogType.Warning:
                    typeString = "warning";
                    break;

                default:
                    typeString = "error";
                    break;
            }

            return typeString;
        }
    }
}
