/*
 * Writes a job's log as one text file under the common application data folder, in a subfolder
 * named by the job's unique id, with the file name stamped by the time the logger was built. Each
 * Log call builds one line of timestamp, level name, identifier and message, runs each of the
 * first three fields through Columnize with its width constant, and appends the line under a
 * per-instance lock. The Info, Warning, Error, Fatal and Exception helpers only choose the
 * RunStatusEnum level. Static helpers write a whole log for a given date or delete a job's log
 * folder.
 */
using Melvevan.Libraries.VelviTia.ApplicationFeedback;
using Melvevan.Libraries.VelviTia.Files;
using System;
using System.IO;
using static Obmeno.Core.Jobs.LastRun;
using Melvevan.Libraries.VelviTia.Extensions;

namespace Obmeno.Core.JobProcessors
{
    public class JobLogger : IJobLogger
    {
        #region Fields
        public const int IDENTIFIER_WIDTH = 35;
        public const int LEVEL_WIDTH = 10;
        public const int DATE_WIDTH = 21;
        public const string DATE_FORMAT = "yyyy-MM-dd HH:mm:ss";

        private readonly string _logFile;
        /// <summary>
        /// Lets only one thread of this instance write at a time, so VM processors logging in
        /// parallel don't mix their lines; another JobLogger on the same file has its own lock.
        /// </summary>
        private object _logFileLock = new object();
        #endregion

        #region Constructors

        public JobLogger(string logFileName)
        {
            // The path is fixed here from DateTime.Now, so loggers built for the same id in
            // different seconds write to different files.
            _logFile = GetLogFile(logFileName);
        }

        #endregion

        #region "Static Public Methods"

        public static string ConvertToLog(string uniqueId, DateTime date, string data)
        {
            // Names the file after the given date rather than now; AppendAllText adds to a file of
            // that same second instead of replacing it.
            string logFile = GetLogFile(uniqueId, date);
            File.AppendAllText(logFile, data);
            return logFile;
        }

        public static void CleanUpLogs(string uniqueId)
        {
            // GetLogFile creates the folder before returning, so the delete always finds it, even
            // if no log was ever written, and removes every log file of the job.
            var logFolder = Path.GetDirectoryName(GetLogFile(uniqueId));
            Directory.Delete(logFolder, true);
        }
        #endregion

        #region "Static Privates"
        private static string GetLogFile(string logFileName)
        {
            return GetLogFile(logFileName, DateTime.Now);
        }

        private static string GetLogFile(string logFileName, DateTime date)
        {
            string logFolder = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData);

            // Get the log folder, create it if missing
            logFolder = Path.Combine(logFolder, Logging.CompanyName, "Obmeno", "logs", logFileName);
            // CreateDirectory does nothing when the folder already exists, so each path lookup can
            // call it.
            Directory.CreateDirectory(logFolder);

            // With HHmmss, a time of 14:05:09 ends the name in _140509.txt; two loggers created in
            // the same second for the same id share one file.
            logFolder = Path.Combine(logFolder, $"log_{date:yyyy_MM_dd_HHmmss}.txt");
            return logFolder; // Return the Log file
        }
        #endregion

        #region Public Methods

        public string LogFile => _logFile;

        public void Log(RunStatusEnum status, string identifier, string message)
        {
            // The level column holds the enum member's name, so Info lines show
            // CompleteWithSuccess and Warning lines CompleteWithWarnings.
            string logStatus = Enum.GetName(typeof(RunStatusEnum), status);

            // Format the message with the Identifier and current date, write to stream, 
            // ensure all entries are columized
            string fullMessage = DateTime.Now.ToString(DATE_FORMAT).Columnize(DATE_WIDTH) + logStatus.Columnize(LEVEL_WIDTH) +
                                 identifier.Columnize(IDENTIFIER_WIDTH) + message;

            lock (_logFileLock)
            {
                FileHelpers.WriteLine(_logFile, fullMessage);
            }
        }

        public void Info(string identifier, string message)
        {
            Log(RunStatusEnum.CompleteWithSuccess, identifier, message);
        }

        public void Info(string message)
        {
            Log(RunStatusEnum.CompleteWithSuccess, "", message);
        }

        public void Warning(string identifier, string message)
        {
            Log(RunStatusEnum.CompleteWithWarnings, identifier, message);
        }

        public void Warning(string message)
        {
            Log(RunStatusEnum.CompleteWithWarnings, "", message);
        }

        public void Error(string identifier, string message)
        {
            Log(RunStatusEnum.CompleteWithErrors, identifier, message);
        }

        public void Error(string message)
        {
            Log(RunStatusEnum.CompleteWithErrors, "", message);
        }

        public void Fatal(string identifier, string message)
        {
            Log(RunStatusEnum.Fatal, identifier, message);
        }

        public void Fatal(string message)
        {
            Log(RunStatusEnum.Fatal, "", message);
        }

        public void Exception(string identifier, Exception ex)
        {
            // ToString spans several lines with the stack trace; joining them with " | " keeps the
            // whole exception on one log line.
            Log(RunStatusEnum.Fatal, identifier, ex.ToString().Replace(Environment.NewLine, " | "));
        }

        public void Exception(Exception ex)
        {
            Log(RunStatusEnum.Fatal, "", ex.ToString().Replace(Environment.NewLine, " | "));
        }

        #endregion Public Methods
    }
}
