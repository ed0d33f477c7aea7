using static Obmeno.Core.Jobs.LastRun;

namespace Obmeno.Core.JobProcessors
{
    /// <summary>
    /// The job log that the VM processors and XenAPITools write to (JobLogger implements it).
    /// </summary>
    public interface IJobLogger
    {
        string LogFile { get; }

        void Log(RunStatusEnum status, string identifier, string message);
    }
}
