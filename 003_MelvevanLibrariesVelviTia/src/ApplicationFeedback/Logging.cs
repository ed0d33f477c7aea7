using System;
using Melvevan.Libraries.VelviTia.ErrorHandling;
using Microsoft.Extensions.Logging;

namespace Melvevan.Libraries.VelviTia.ApplicationFeedback
{
    /// <summary>
    /// The program log, by level. Each line goes to the library's log file (Logger.LogFile) with its
    /// level, and to ExtraLoggerMethod when one is set (the API server echoes to its console).
    /// A failure to log never reaches the caller.
    /// </summary>
    public static class Logging
    {
        /// <summary>
        /// The company folder under the common application data where the programs keep their files.
        /// </summary>
        public static string CompanyName { get; set; } = "Melvevan";

        /// <summary>Also called with every line logged.</summary>
        public static Action<LogLevel, string> ExtraLoggerMethod;

        public static string LogFile
        {
            get
            {
                try { return Logger.LogFile; }
                catch (Exception) { return null; }
            }
        }

        public static void LogDebug(string message) => Log(LogLevel.Debug, message);

        public static void LogInfo(string message) => Log(LogLevel.Information, message);

        public static void LogWarn(string message) => Log(LogLevel.Warning, message);

        public static void LogError(string message, Exception ex = null) => Log(LogLevel.Error, ex == null ? message : message + " : " + ex);

        public static void LogFatal(string message) => Log(LogLevel.Critical, message);

        public static void Log(LogLevel level, string message)
        {
            try
            {
                Logger.WriteLine(level.ToString().ToUpper().PadRight(12) + message);
            }
            catch (Exception)
            {
                // No log file (e.g. no entry assembly to name it): the line still goes to the extra logger.
            }
            ExtraLoggerMethod?.Invoke(level, message);
        }
    }
}
