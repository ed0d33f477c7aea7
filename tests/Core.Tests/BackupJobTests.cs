/*
 * Runs backup jobs through the JobTest helpers against the simulated pool and checks what they
 * leave behind: exported .xva files and their retention, tagged snapshots and their retention, and
 * a fatal outcome when the server cannot be reached. Each test saves its job with JobManager
 * before RunAsync. It then reads the run's status and log file and the job's stored LastRun.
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
using static Obmeno.Core.Jobs.LastRun;

namespace Obmeno.Core.Tests
{
    /// <summary>
    /// Backup jobs run as the programs run them (BaseJobProcessor.CreateProcessor, ProcessJobAsync)
    /// against the sample pool of the XenAPI stand-in.
    /// </summary>
    public class BackupJobTests : JobTest
    {
        public BackupJobTests(CoreEnvironment env) : base(env) { }

        private static VM SampleVM(Session session)
        {
            // Takes the first record that is not a template, snapshot or control domain. Its
            // reference is the dictionary key, so it is copied into the record for later calls
            // such as VM.snapshot.
            var kvp = VM.get_all_records(session).First(x => !x.Value.is_a_template && !x.Value.is_a_snapshot && !x.Value.is_control_domain);
            kvp.Value.opaque_ref = kvp.Key;
            return kvp.Value;
        }

        private ObmenoJob BackupJob(VM vm)
        {
            var job = NewJob(ObmenoJob.JobTypeEnum.Backup, vm);
            // With two earlier backups already present, a count of 2 means the new one pushes one
            // out: 2 seeded + 1 new = 3, so the oldest is removed.
            job.Backup.RetentionCount = 2;
            JobManager.SaveJob(job);
            return job;
        }

        [Fact]
        public async Task AStandardBackupWritesTheVMsDisksAndKeepsTheRetentionCount()
        {
            var session = Login();
            VM vm = SampleVM(session);
            byte[] disk = SamplePool.DiskBytes(session, vm);
            session.logout();
            var location = NewLocation();
            string label = vm.name_label;
            // The seeds use the label#date form that the job's own files match (label#*.xva), so
            // retention counts them. Their content does not matter.
            string oldest = Path.Combine(location.RootPath, label + "#2020-Jan-01-00-00.xva");
            string older = Path.Combine(location.RootPath, label + "#2020-Jan-02-00-00.xva");
            File.WriteAllText(oldest, "old");
            File.WriteAllText(older, "old");

            var job = BackupJob(vm);
            job.Backup.SavedLocationId = location.Id;
            var processor = await RunAsync(job);

            Assert.True(processor.Status.OverallStatus == RunStatusEnum.Info, File.ReadAllText(processor.Status.LogFile));
            var files = Directory.GetFiles(location.RootPath, label + "#*.xva");
            // Two remain: the newer seed and the new backup, which is picked out below as the file
            // that is not the seed.
            Assert.Equal(2, files.Length);
            Assert.False(File.Exists(oldest), File.ReadAllText(processor.Status.LogFile) + string.Join(";", files));
            string backup = files.Single(f => f != older);
            // The export must contain bytes taken from the VM's disk before the run.
            Assert.True(SamplePool.Contains(File.ReadAllBytes(backup), SamplePool.FirstData(disk)));
            Assert.Equal(RunStatusEnum.Info, JobManager.GetJob(job.UniqueID).LastRun.RunStatus);
            // The job's lock must be released once the run ends, whatever it did.
            Assert.False(JobManager.IsJobLocked(job.UniqueID));
        }

        [Fact]
        public async Task ASnapshotOnlyJobLeavesATaggedSnapshotAndRemovesTheOldest()
        {
            var session = Login();
            VM vm = SampleVM(session);
            var job = BackupJob(vm);
            job.Backup.SnapshotOnly = true;
            // Seed snapshots carry the same Obmeno-<id>|<label>#<date> name the job gives its own,
            // so retention treats them as the job's.
            string oldest = VM.snapshot(session, vm.opaque_ref, "Obmeno-" + job.UniqueID + "|" + vm.name_label + "#2020-Jan-01-00-00");
            string older = VM.snapshot(session, vm.opaque_ref, "Obmeno-" + job.UniqueID + "|" + vm.name_label + "#2020-Jan-02-00-00");

            var processor = await RunAsync(job);

            Assert.True(processor.Status.OverallStatus == RunStatusEnum.Info, File.ReadAllText(processor.Status.LogFile));
            var snapshots = VM.get_snapshots(session, vm.opaque_ref).Select(r => VM.get_record(session, r)).Where(s => s.name_label.Contains(job.UniqueID)).ToList();
            // 2 seeds + 1 new = 3, minus the oldest = 2.
            Assert.Equal(2, snapshots.Count);
            Assert.False(snapshots.Any(s => s.name_label.EndsWith("2020-Jan-01-00-00")), File.ReadAllText(processor.Status.LogFile));
            var taken = snapshots.Single(s => !s.name_label.EndsWith("2020-Jan-02-00-00"));
            Assert.Contains(job.UniqueID, taken.tags);
            Assert.Contains("owned_by_obmeno", taken.tags);

            // A retention count of 0 keeps every snapshot, before and after the new one is taken.
            job.Backup.RetentionCount = 0;
            job.Backup.ApplyRetentionFirst = true;
            processor = await RunAsync(job);
            Assert.True(processor.Status.OverallStatus == RunStatusEnum.Info, File.ReadAllText(processor.Status.LogFile));
            // The count rises from 2 to 3, because retention 0 removes nothing even when it is
            // applied before the snapshot.
            Assert.Equal(3, VM.get_snapshots(session, vm.opaque_ref).Count(r => VM.get_record(session, r).name_label.Contains(job.UniqueID)));
            session.logout();
        }

        [Fact]
        public async Task ABackupWhoseServerCannotBeReachedEndsFatalWithALogLine()
        {
            var location = NewLocation(Path.Combine(_env.Root, "unreached"));
            var job = new ObmenoJob(ObmenoJob.JobTypeEnum.Backup);
            // A freshly chosen free port with nothing serving it, so the job fails when it
            // connects.
            job.SourceServer = new ServerDetails { ServerAddress = "127.0.0.1", Port = CoreEnvironment.FreePort(), UserName = "root", Password = "none" };
            job.Backup.SavedLocationId = location.Id;
            JobManager.SaveJob(job);

            var processor = await RunAsync(job);

            Assert.Equal(RunStatusEnum.Fatal, processor.Status.OverallStatus);
            Assert.True(processor.Status.Complete);
            // The log must hold a Fatal line naming the address, so the failure can be traced from
            // the log alone.
            Assert.Contains(File.ReadAllLines(processor.Status.LogFile), l => l.Contains("Fatal") && l.Contains("127.0.0.1"));
            Assert.Equal(RunStatusEnum.Fatal, JobManager.GetJob(job.UniqueID).LastRun.RunStatus);
        }
    }
}
