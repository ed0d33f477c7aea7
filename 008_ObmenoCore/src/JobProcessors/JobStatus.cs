/*
 * Holds a job's progress, timing, log details and per-VM statuses, and derives one overall
 * severity from them. OverallStatus takes the worst non-null VM status, lifts a plain Info result
 * to Warning when retries happened, and never reports below the job-level Status.
 */
using System;
using System.Collections.Generic;
using System.Linq;

using Obmeno.Core.VMProcessors;

namespace Obmeno.Core.JobProcessors
{
    public class JobStatus
    {
        public JobStatus()
        {
            // Created here and settable only inside the class, so OverallStatus can read Count
            // without a null check.
            VMStatuses = new List<VMStatus>();
        }

        /// <summary>
        /// UIDs of VMs that have just been restored by this job
        /// </summary>
        public string RestoredVMRef { get; set; }

        /// <summary>
        /// 0-100, percentage progress overall
        /// </summary>
        public double? OverallProgress { get; set; }

        public double? OverallRate { get; set; }

        public TimeSpan? RunDuration { get; set; }

        public int TotalVMs { get; set; } = 1;

        /// <summary>
        /// which job is this status related to?
        /// </summary>
        public string JobUniqueId { get; set; }

        public LogStatusEnum OverallStatus
        {
            get
            {
                LogStatusEnum _result = LogStatusEnum.Unknown;

                if (VMStatuses.Count > 0)
                {
                    // Where drops null entries; if every entry is null the sequence is empty and
                    // Max throws InvalidOperationException.
                    _result = VMStatuses.Where(x => x != null).Max(x => x.OverallStatus);
                    if (_result == LogStatusEnum.Info && Retries > 0)
                        _result = LogStatusEnum.Warning;
                }
                else
                {
                    _result = LogStatusEnum.Info;
                }

                // Example: worst VM Info with Retries 2 gives Warning (4), then a job Status of
                // Error (5) wins.
                return (LogStatusEnum)Math.Max((int)_result, (int)Status);
            }
        }

        /// <summary>
        /// Applies to the job level (non-vm specific statuses)
        /// </summary>
        public LogStatusEnum Status { get; set; }

        public string OverallStatusString => Enum.GetName(typeof(LogStatusEnum), OverallStatus)
            .Replace("Info", "Success");

        public string LastMessage { get; set; }

        public string LogFile { get; set; }

        public int Retries { get; set; }

        public List<VMStatus> VMStatuses { get; private set; }
    }

    /// <summary>
    /// Higher numbers rank worse because OverallStatus compares by value: Info 2, Warning 4, Error
    /// 5, Fatal 6.
    /// </summary>
    public enum LogStatusEnum
    {
        Unknown,
        [Obsolete]
        Success,
        Info,
        Warning = 4,
        Error,
        Fatal
    }
}
