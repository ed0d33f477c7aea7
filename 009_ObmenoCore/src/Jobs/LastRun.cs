/*
 * Records the outcome of a job's latest run (status, date, duration, log file and the machines
 * that failed), with display strings derived from each.
 */
using Melvevan.Libraries.VelviTia.Extensions;
using System;
using System.Collections.Generic;

namespace Obmeno.Core.Jobs
{
    public class LastRun
    {
        /// <summary>
        /// Values rise with severity: Unknown 0, Success 1, Info 2, Warning 4, the error level 5
        /// and the fatal level 6; RunHistoryItem.Success treats every value up to 4 as success.
        /// </summary>
        public enum RunStatusEnum
        {
            Unknown = 0,
            [Obsolete]
            Success = 1,
            Info = 2,
            Warning = 4,
            // The engine's names for the same levels. The order of the lines keeps Enum.GetName on the names above.
            CompleteWithErrors = 5,
            Error = 5,
            Fatal = 6,
            Running = Info, Complete = Info, CompleteWithSuccess = Info, CompleteWithWarnings = Warning, FatalError = Error, Exception = Fatal

        }
        public LastRun()
        {
            FailedVMs = new List<string>();
        }

        public RunStatusEnum RunStatus { get; set; }

        /// <summary>
        /// Shows Info as Success, so a Complete run (value 2) reads Success. RunStatus must hold a
        /// declared value, because Enum.GetName returns null for any other value and Replace then
        /// throws.
        /// </summary>
        public string StatusString
        { get => Enum.GetName(typeof(RunStatusEnum), RunStatus).Replace("Info", "Success"); }

        [Obsolete()]
        public string Message { get; set; }

        public DateTime ExecutionDate { get; set; }

        public string ExecutionDateString { get
            {
                string dateString;
                // MinValue is the default of an unset DateTime, so a job that never ran shows N/A.
                if (ExecutionDate == DateTime.MinValue)
                {
                    dateString = "N/A";
                }
                else
                {
                    dateString = ExecutionDate.AsAgeString(DateTime.Now, 3);
                }
                return dateString;
            }
        }

        public TimeSpan Duration { get; set; }

        public string DurationString { get => Duration.ToApproxDuration(); }

        public string LogFile { get; set; }

        public List<string> FailedVMs { get; set; }
    }
}
