/*
 * Gives the job test classes a shared setup: server details and logged-in sessions for the sample
 * pools, saved locations registered in the program settings, and a way to run a job as the
 * programs do. A test usually calls NewJob to save a job that names the sample pool as its source,
 * changes the returned object, then awaits RunAsync and asserts on the processor's status, passing
 * Log as the message so a failure shows the run's log. The shared CoreEnvironment gives the temp
 * root and SSH settings these helpers use.
 */
using System;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using Obmeno.Core.JobProcessors;
using Obmeno.Core.Jobs;
using Obmeno.Core.Settings;
using XenAPI;
using Task = System.Threading.Tasks.Task;
using Xunit;

namespace Obmeno.Core.Tests
{
    /// <summary>
    /// What the job tests share: the sample pools' servers as a job names them, saved locations,
    /// and a run as the programs run a job (BaseJobProcessor.CreateProcessor, ProcessJobAsync).
    /// </summary>
    [Collection("Core")]
    public abstract class JobTest
    {
        protected readonly CoreEnvironment _env;

        protected JobTest(CoreEnvironment env) => _env = env;

        /// <summary>
        /// The API fields point at the main sample pool unless a port such as
        /// SamplePool.ReplicaPort is given; the SSH fields come from the shared environment and the
        /// current OS user.
        /// </summary>
        protected ServerDetails SampleServer(int port = SamplePool.Port) => new ServerDetails
        {
            ServerAddress = SamplePool.Host,
            Port = port,
            UserName = SamplePool.User,
            Password = SamplePool.Password,
            SSHPort = _env.SSHPort,
            SSHUserName = Environment.UserName,
            SSHKeyFile = _env.SSHKeyFile
        };

        /// <summary>
        /// The caller owns the returned session and logs it out when done.
        /// </summary>
        protected static Session Login(int port = SamplePool.Port)
        {
            var session = new Session(SamplePool.Host, port);
            session.login_with_password(SamplePool.User, SamplePool.Password);
            return session;
        }

        /// <summary>
        /// With no rootPath, a uniquely named folder under the environment root is created on disk;
        /// a given rootPath is registered as is and no folder is created. The new GUID id is saved
        /// to the settings at once, so a job's SavedLocationId can be resolved when it runs.
        /// </summary>
        protected SavedLocation NewLocation(string rootPath = null)
        {
            var location = new SavedLocation { Id = Guid.NewGuid().ToString(), RootPath = rootPath ?? Path.Combine(_env.Root, "backups-" + Guid.NewGuid().ToString("N")) };
            if (rootPath == null) Directory.CreateDirectory(location.RootPath);
            ObmenoCoreSettings.Instance.SavedLocations.Add(location);
            ObmenoCoreSettings.Instance.Save();
            return location;
        }

        /// <summary>
        /// The job is saved to the store right away; changes the caller makes to the returned
        /// object afterwards are not saved, but RunAsync runs that object itself.
        /// </summary>
        protected ObmenoJob NewJob(ObmenoJob.JobTypeEnum type, VM vm = null)
        {
            var job = new ObmenoJob(type) { SourceServer = SampleServer() };
            if (vm != null) job.VMs.IncludedVMs.Add(new VMInfo { UUID = vm.uuid, DisplayName = vm.name_label });
            JobManager.SaveJob(job);
            return job;
        }

        /// <summary>
        /// before lets a test reach the processor after it is created and before the job starts;
        /// the processor is returned so its Status can be read after the run.
        /// </summary>
        protected static async Task<BaseJobProcessor> RunAsync(ObmenoJob job, Action<BaseJobProcessor> before = null, bool resumeFailedVMs = false)
        {
            var processor = BaseJobProcessor.CreateProcessor(job);
            before?.Invoke(processor);
            await processor.ProcessJobAsync(job, resumeFailedVMs);
            return processor;
        }

        /// <summary>
        /// Reads the whole log file named in the processor's status.
        /// </summary>
        protected static string Log(BaseJobProcessor processor) => File.ReadAllText(processor.Status.LogFile);
    }
}
