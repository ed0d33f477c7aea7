/*
 * Immutable holder pairing a job with the flag to resume its failed VMs; ResumeFailedJobs carries
 * the resumeFailedVMs value.
 */
using Obmeno.Core.Jobs;

namespace Obmeno.Core.JobProcessors
{
    public class ProcessorArgs
    {
        public ProcessorArgs(ObmenoJob obmenoJob, bool resumeFailedVMs)
        {
            Job = obmenoJob;
            ResumeFailedJobs = resumeFailedVMs;
        }

        public ObmenoJob Job { get; private set; }

        public bool ResumeFailedJobs { get; private set; }
    }
}
