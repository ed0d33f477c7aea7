using System.IO;
using System.Linq;
using System.Threading.Tasks;
using Obmeno.Core.Jobs;
using Obmeno.Core.Settings;
using Xunit;

namespace Obmeno.Core.Tests
{
    public class JobStoreTests : JobTest
    {
        public JobStoreTests(CoreEnvironment env) : base(env) { }

        [Fact]
        public async Task AJobIsSavedListedLoadedClonedLockedAndUnlocked()
        {
            var job = new ObmenoJob(ObmenoJob.JobTypeEnum.Migration) { DisplayName = "Store test" };
            JobManager.SaveJob(job);

            Assert.Contains(JobManager.GetJobs(ObmenoJob.JobTypeEnum.Migration), j => j.UniqueID == job.UniqueID);
            Assert.DoesNotContain(JobManager.GetJobs(ObmenoJob.JobTypeEnum.Restore), j => j.UniqueID == job.UniqueID);
            Assert.Equal("Store test", JobManager.GetJob(job.UniqueID).DisplayName);

            var clone = JobManager.CloneJob(JobManager.GetJob(job.UniqueID));
            Assert.NotEqual(job.UniqueID, clone.UniqueID);
            Assert.Equal("Clone of Store test", JobManager.GetJob(clone.UniqueID).DisplayName);

            JobManager.LockJob(job.UniqueID, JobManager.LockReasonEnum.Editing);
            Assert.True(JobManager.IsJobLocked(job.UniqueID));
            // A run refused by the lock leaves the lock to the one who holds it.
            var refused = await RunAsync(JobManager.GetJob(job.UniqueID));
            Assert.Contains("already in the Locked State", Log(refused));
            Assert.True(JobManager.IsJobLocked(job.UniqueID));
            Assert.True(JobManager.UnlockJob(job.UniqueID));
            Assert.False(JobManager.IsJobLocked(job.UniqueID));

            // Saving a restore job, whose temp folder is unset, leaves no empty temp file behind.
            string[] TempFiles() => Directory.GetFiles(Path.GetTempPath(), "tmp*.tmp");
            var before = TempFiles();
            JobManager.SaveJob(new ObmenoJob(ObmenoJob.JobTypeEnum.Restore) { DisplayName = "Store test restore" });
            Assert.Empty(TempFiles().Except(before));
        }

        [Fact]
        public async Task AJobOfTheOlderStoreIsConvertedWithItsLocationSavedAndRuns()
        {
            var job = JobManager.GetJobs().Single(j => j.DisplayName == CoreEnvironment.OLD_JOB_NAME);

            Assert.True(File.Exists(JobManager.OldJobsDatabase + ".old"));
            Assert.False(File.Exists(JobManager.OldJobsDatabase));
            var location = ObmenoCoreSettings.Instance.SavedLocations.Single(l => l.Id == job.Backup.SavedLocationId);
            Assert.Equal(_env.OldJobLocation, location.RootPath);
            // The older store gave the job's empty task lists back as null: the job still runs to its end.
            job.SourceServer = SampleServer();
            var session = Login();
            var vm = XenAPI.VM.get_all_records(session).Values.First(v => v.name_label == "Debian Small");
            session.logout();
            job.VMs.IncludedVMs.Add(new VMInfo { UUID = vm.uuid, DisplayName = vm.name_label });
            var processor = await RunAsync(job);
            Assert.True(processor.Status.OverallStatus == LastRun.RunStatusEnum.Info, Log(processor));
            Assert.Single(Directory.GetFiles(_env.OldJobLocation, "Debian Small#*.xva"));

            // No location is made from an empty path: a job whose location is gone still ends with the code's own message.
            Assert.DoesNotContain(ObmenoCoreSettings.Instance.SavedLocations, l => string.IsNullOrEmpty(l.RootPath));
            var gone = JobManager.GetJobs().Single(j => j.DisplayName == CoreEnvironment.GONE_LOCATION_JOB_NAME);
            Assert.Equal("The Job refers to a Saved Location that does not exist.", Assert.Throws<System.ApplicationException>(() => JobProcessors.BaseJobProcessor.CreateProcessor(gone)).Message);
        }
    }
}
