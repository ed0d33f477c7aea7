/*
 * Carries one job's progress as a bus event: per-VM statuses, retries, duration, rate, a
 * completion flag and a log file path. OverallStatus combines them. It takes the highest enum
 * value among the non-null VM statuses and raises Info to Warning when Retries is above zero. With
 * no VM statuses it uses Info. It never returns less than the Status set directly.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Melvevan.Libraries.VelviTia.GenericEventBus;
using Obmeno.Core.Events;
using static Obmeno.Core.Jobs.LastRun;
using Obmeno.Core.VMProcessors;

namespace Obmeno.Core.JobProcessors
{
    public class JobStatus : IBusEvent
    {
        public string JobUniqueId { get; set; }
        public string LastMessage { get; set; }
        /// <summary>
        /// The list is created in the constructor and only its contents change from outside;
        /// OverallStatus reads it.
        /// </summary>
        public List<VMStatus> VMStatuses { get; private set; }
        public int TotalVMs { get; set; } = 1;
        public string RestoredVMRef { get; set; }

        public RunStatusEnum OverallStatus
        {
            get
            {
                RunStatusEnum result = RunStatusEnum.Unknown;
                if (VMStatuses.Count > 0)
                {
                    result = VMStatuses.Where(x => x != null).Max(x => x.OverallStatus);
                    if (result == RunStatusEnum.Info && this.Retries > 0)
                        result = RunStatusEnum.Warning;
                }
                else
                {
                    result = RunStatusEnum.Info;
                }

                // Status acts as a floor. For example, a computed Info with Status set to a higher
                // member returns that higher member.
                return (RunStatusEnum) Math.Max((Int32) result, (Int32) Status);
            }
        }

        public RunStatusEnum Status { get; set; }

        /// <summary>
        /// Only the Info name is shown as "Success"; other names pass through unchanged.
        /// </summary>
        public string OverallStatusString =>
            Enum.GetName(typeof(RunStatusEnum), OverallStatus).Replace("Info", "Success");

        public double? OverallProgress { get; set; }

        public double? OverallRate { get; set; }

        public TimeSpan? RunDuration { get; set; }

        public int Retries { get; set; }

        public bool Complete { get; set; }

        public JobStatus()
        {
            VMStatuses = new List<VMStatus>();
        }

        public string LogFile { get; set; }
    }
}
