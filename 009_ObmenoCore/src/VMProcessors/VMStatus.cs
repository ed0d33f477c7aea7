/*
 * Tracks the live progress of one machine within a job: which machine, its percentage, bytes,
 * durations, rates and status, and a last message. Each instance keeps its job UUID and stopwatch
 * for its whole life, and Prepare resets the per-machine figures so the same instance can be
 * pointed at the next machine.
 */
using Obmeno.Core.Jobs;
using System;
using System.Diagnostics;

namespace Obmeno.Core.VMProcessors
{
    public class VMStatus
    {
        public string JobUUID { get; private set; }
        public string VMUUID { get; set; }
        public string MachineName { get; set; }
        public double? Percentage { get; set; }
        public long BytesProcessed { get; set; }

        public TimeSpan? Duration { get; set; }
        public TimeSpan? EstimatedDuration { get; set; }
        public double? Rate { get; set; }
        public double? AverageRate { get; set; }

        public bool IsRunning { get; set; } = false;
        public bool IsRetry { get; set; } = false;
        public LastRun.RunStatusEnum OverallStatus { get; set; } = LastRun.RunStatusEnum.Unknown;

        /// <summary>
        /// This message can be used in the course of processing to provide basic information about progress, errors and warnings.
        /// </summary>
        public string LastMessage { get; set; }

        public double MinutesSinceDataRead { get; set; } = 0;
        public string ArtifactName { get; set; }

        /// <summary>
        /// Created in the constructor but not started; Prepare neither resets nor restarts it.
        /// </summary>
        public Stopwatch StopWatch { get; internal set; }

        public VMStatus(string jobUUID)
        {
            JobUUID = jobUUID;
            StopWatch = new Stopwatch();
        }

        /// <summary>
        /// Leaves IsRunning, IsRetry, OverallStatus, LastMessage, MinutesSinceDataRead and
        /// ArtifactName unchanged, so those must be reset separately. Called without arguments, it
        /// sets the UUID and the name to empty strings, not null.
        /// </summary>
        public void Prepare(string sForVMUUID = "", string sForMachine = "")
        {
            VMUUID = sForVMUUID;
            MachineName = sForMachine;
            Percentage = null;
            BytesProcessed = 0;
            Duration = null;
            EstimatedDuration = null;
            Rate = null;
            AverageRate = null;
        }

    }
}
