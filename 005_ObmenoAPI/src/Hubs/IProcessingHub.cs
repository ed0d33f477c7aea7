/*
 * Declares asynchronous notifications: job-level events carrying a JobStatus, VM-level events
 * carrying a VMStatus, and an integer Result.
 */
using System.Threading.Tasks;
using Obmeno.Core.JobProcessors;
using Obmeno.Core.VMProcessors;

namespace Obmeno.API.Hubs
{
    public interface IProcessingHub
    {
        Task Result(int result);
        Task Update(JobStatus jobStatus);
        Task Complete(JobStatus jobStatus);
        Task Started(JobStatus jobStatus);
        Task Aborted(JobStatus jobStatus);

        Task VMUpdate(VMStatus vmStatus);
        Task VMComplete(VMStatus vmStatus);
        Task VMStarted(VMStatus vmStatus);
    }
}
