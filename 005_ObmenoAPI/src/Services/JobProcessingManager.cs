using System;
using System.Collections.Generic;
using System.Threading.Tasks;
using Microsoft.AspNetCore.SignalR;
using Obmeno.API.Hubs;
using Obmeno.Core;
using Obmeno.Core.JobProcessors;
using Obmeno.Core.Jobs;

namespace Obmeno.API.Services
{
    /// <summary>
    /// The running job processors of this server, by job unique id. One instance serves both
    /// stacks: the ASP.NET Core controllers (through DI), 006's SignalR 2 hub (its
    /// Main.ExecutingJobs is Processors) and the Web API routes (Helpers.RunningJobs). A processor
    /// leaves the store when its job completes.
    /// </summary>
    public class JobProcessingManager
    {
        public static JobProcessingManager Instance { get; } = new JobProcessingManager();

        public Dictionary<string, BaseJobProcessor> Processors { get; } = new Dictionary<string, BaseJobProcessor>();

        /// <summary>
        /// Set when the ASP.NET Core app starts; the events of the jobs started here go to its
        /// clients through it.
        /// </summary>
        public IHubContext<ProcessingHub, IProcessingHub> HubContext { get; set; }

        public BaseJobProcessor GetProcessorForJob(string uniqueId)
        {
            lock (Processors)
                return Processors.TryGetValue(uniqueId, out var proc) ? proc : null;
        }

        /// <summary>
        /// Runs the job on another thread and returns its processor, or null when no job has the
        /// id. A job that runs here already is refused with an InvalidOperationException.
        /// </summary>
        public BaseJobProcessor StartJob(string uniqueId, bool forceLockedJobs, bool resumeFailedVMs)
        {
            ObmenoJob job = JobManager.GetJob(uniqueId);
            if (job is null) return null;
            var proc = BaseJobProcessor.CreateProcessor(job);
            lock (Processors)
            {
                if (Processors.ContainsKey(uniqueId))
                    throw new InvalidOperationException($"The Job with Unique Id [{uniqueId}] is running already");
                Processors.Add(uniqueId, proc);
            }
            proc.Started += (s, status) => HubContext?.Clients.All.Started(status);
            proc.Update += (s, status) => HubContext?.Clients.All.Update(status);
            proc.Abort += (s, status) => HubContext?.Clients.All.Aborted(status);
            proc.VMStarted += (s, vmStatus) => HubContext?.Clients.All.VMStarted(vmStatus);
            proc.VMProgress += (s, vmStatus) => HubContext?.Clients.All.VMUpdate(vmStatus);
            proc.VMComplete += (s, vmStatus) => HubContext?.Clients.All.VMComplete(vmStatus);
            proc.Complete += (s, status) =>
            {
                lock (Processors) Processors.Remove(uniqueId);
                HubContext?.Clients.All.Complete(status);
            };
            Task.Run(() => proc.ProcessJobAsync(job, resumeFailedVMs, forceLockedJobs));
            return proc;
        }

        /// <summary>
        /// Asks the running job to abort; false when no job runs under the id.
        /// </summary>
        public bool StopJob(string uniqueId)
        {
            var proc = GetProcessorForJob(uniqueId);
            if (proc is null) return false;
            proc.Aborted = true;
            return true;
        }
    }
}
