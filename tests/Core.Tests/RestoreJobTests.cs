/*
 * Backs up a copied sample VM with a backup job in standard, differential or legacy differential
 * mode, then restores one written file with a restore job and compares the restored VM's first
 * disk with the source's bytes. The differential tests run the backup twice around a write to the
 * source disk, so the file restored is the delta and the expected bytes are those after the write.
 * The backup job is kept in a field and reused within a test, which works because xUnit makes a
 * new instance of the class for each test.
 */
using System.IO;
using System.Linq;
using Obmeno.Core.Jobs;
using XenAPI;
using Task = System.Threading.Tasks.Task;
using Xunit;
using static Obmeno.Core.Jobs.LastRun;

namespace Obmeno.Core.Tests
{
    /// <summary>
    /// Restores of the backups the jobs write, each as a new VM on the pool whose disk holds the
    /// bytes the source had at that backup.
    /// </summary>
    public class RestoreJobTests : JobTest
    {
        public RestoreJobTests(CoreEnvironment env) : base(env) { }

        /// <summary>
        /// Runs the backup job (made on the first call) and gives the folder of its files.
        /// </summary>
        private async System.Threading.Tasks.Task<string> BackupAsync(VM vm, bool differential, bool legacy)
        {
            // The first call makes the job with a new saved location; later calls rerun the same
            // job so its second backup lands beside the first. differential and legacy are read
            // only on the first call.
            if (_job == null)
            {
                _job = NewJob(ObmenoJob.JobTypeEnum.Backup, vm);
                _job.Backup.SavedLocationId = NewLocation().Id;
                _job.Backup.PerformDifferentialBackup = differential;
                _job.Backup.LegacyDifferentialBackup = legacy;
            }
            var processor = await RunAsync(_job);
            Assert.True(processor.Status.OverallStatus == RunStatusEnum.Info, Log(processor));
            string root = Obmeno.Core.Settings.ObmenoCoreSettings.Instance.SavedLocations.Single(l => l.Id == _job.Backup.SavedLocationId).RootPath;
            // The files are either in one subfolder of the location or in its root: DefaultIfEmpty
            // gives the root when there is no subfolder, and Single fails if there are several.
            return Directory.GetDirectories(root).DefaultIfEmpty(root).Single();
        }

        private ObmenoJob _job;

        /// <summary>
        /// Restores the file into a new VM named after it, then checks that exactly one VM has that
        /// name, that it is the ref the processor reports, that it is not a template, and that its
        /// first disk equals disk.
        /// </summary>
        private async Task AssertRestoredAsync(Session session, string file, byte[] disk)
        {
            var job = NewJob(ObmenoJob.JobTypeEnum.Restore);
            job.Restore.BasePath = Path.GetDirectoryName(file);
            job.Restore.ObmenoFileName = Path.GetFileName(file);
            job.Restore.RestoredVMName = "Restored " + Path.GetFileName(file);

            var processor = await RunAsync(job);

            Assert.True(processor.Status.OverallStatus == RunStatusEnum.Info, Log(processor));
            string restored = VM.get_by_name_label(session, job.Restore.RestoredVMName).Single();
            Assert.Equal(restored, processor.Status.RestoredVMRef);
            var vm = VM.get_record(session, restored);
            vm.opaque_ref = restored;
            Assert.False(vm.is_a_template);
            Assert.Equal(disk, SamplePool.DiskBytes(session, vm));
        }

        [Fact]
        public async Task AStandardBackupIsRestoredAsANewVMWithTheSameDisk()
        {
            var session = Login();
            var vm = SamplePool.CopyVM(session, "Debian Small", "Standard Restore Source");
            string folder = await BackupAsync(vm, false, false);

            // The disk is read after the backup; the copied VM is halted and nothing writes to it
            // in between.
            await AssertRestoredAsync(session, Directory.GetFiles(folder, "*.xva").Single(), SamplePool.DiskBytes(session, vm));
            session.logout();
        }

        [Fact]
        public async Task ATrueDiffSetIsRestoredToTheStateOfItsDelta()
        {
            var session = Login();
            var vm = SamplePool.CopyVM(session, "Debian Small", "TrueDiff Restore Source");
            string folder = await BackupAsync(vm, true, false);
            SamplePool.WriteDisk(session, vm, 6 * SamplePool.MiB, DifferentialBackupTests.Change);
            await BackupAsync(vm, true, false);

            // The expected bytes are read after the write, so restoring the .x2d file must bring
            // the disk to the state of the second backup.
            await AssertRestoredAsync(session, Directory.GetFiles(folder, "*.x2d").Single(), SamplePool.DiskBytes(session, vm));
            session.logout();
        }

        [Fact]
        public async Task ALegacyMasterAndDiffAreRestoredToTheStateOfTheDiff()
        {
            var session = Login();
            var vm = SamplePool.CopyVM(session, "Debian Small", "Legacy Restore Source");
            string folder = await BackupAsync(vm, true, true);
            SamplePool.WriteDisk(session, vm, 6 * SamplePool.MiB, DifferentialBackupTests.Change);
            await BackupAsync(vm, true, true);

            // As above, with the legacy format's .xdiff file from the second backup.
            await AssertRestoredAsync(session, Directory.GetFiles(folder, "*.xdiff").Single(), SamplePool.DiskBytes(session, vm));
            session.logout();
        }
    }
}
