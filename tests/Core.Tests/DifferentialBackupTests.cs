/*
 * Runs differential backup jobs against copies of a sample VM, then checks which files land in the
 * VM's folder and which master snapshots stay on the pool. DiffJob builds the job. MasterSnapshots
 * finds the job's masters by a name prefix that carries the job's UniqueID. AgeSet renames a set's
 * snapshot and files to another set id. Each test calls RunAsync several times on the same job,
 * with SamplePool.WriteDisk between runs, so every run builds on the files and snapshots the
 * previous run left.
 */
using System;
using System.IO;
using System.Linq;
using System.Text;
using Ionic.Zip;
using Obmeno.Core.Jobs;
using XenAPI;
using Task = System.Threading.Tasks.Task;
using Xunit;
using static Obmeno.Core.Jobs.LastRun;

namespace Obmeno.Core.Tests
{
    /// <summary>
    /// The differential backups: TrueDiff (a master .x2m and a master snapshot kept on the pool,
    /// then .x2d deltas of the changed blocks) and the legacy .xmaster/.xdiff pair made with xdelta3.
    /// </summary>
    public class DifferentialBackupTests : JobTest
    {
        public DifferentialBackupTests(CoreEnvironment env) : base(env) { }

        internal static readonly byte[] Change = Encoding.ASCII.GetBytes(string.Concat(Enumerable.Repeat("Written by the guest after the master. ", 100)));

        private ObmenoJob DiffJob(VM vm, bool legacy, string locationId)
        {
            // Every differential job here saves to a saved location by id. The tests then look for
            // the files in Path.Combine(RootPath, vm.name_label), one folder per VM.
            var job = NewJob(ObmenoJob.JobTypeEnum.Backup, vm);
            job.Backup.PerformDifferentialBackup = true;
            job.Backup.LegacyDifferentialBackup = legacy;
            job.Backup.SavedLocationId = locationId;
            job.Backup.BackupSubLocation = "#VM#";
            return job;
        }

        /// <summary>
        /// The match is on the name prefix, not on the obmeno_master tag, so only this job's
        /// snapshots count. The callers' Single() therefore asserts exactly one master per job.
        /// </summary>
        private static VM[] MasterSnapshots(Session session, VM vm, ObmenoJob job) =>
            VM.get_snapshots(session, vm.opaque_ref).Select(r => VM.get_record(session, r)).Where(s => s.name_label.StartsWith("OBMENO-MASTER~" + job.UniqueID)).ToArray();

        /// <summary>
        /// Dates the set (its master snapshot and files) back, as if it had been made long ago.
        /// </summary>
        private static void AgeSet(Session session, VM vm, ObmenoJob job, string folder, string oldSetId)
        {
            // Single() throws if the job has no master or more than one, so AgeSet only fits a
            // state with one live set.
            var master = MasterSnapshots(session, vm, job).Single();
            // The set id is the last '~' field of the master's name. The set's files carry the
            // same id, and the pattern "*~" + setId + "*" catches the .x2m and any "~NNN.x2d"
            // deltas.
            string setId = master.name_label.Split('~').Last();
            // The record from get_record supplies only the uuid and the name. The reference used
            // for the rename comes from get_by_uuid.
            VM.set_name_label(session, VM.get_by_uuid(session, master.uuid), master.name_label.Replace(setId, oldSetId));
            foreach (var file in Directory.GetFiles(folder, "*~" + setId + "*"))
                File.Move(file, file.Replace(setId, oldSetId));
        }

        [Fact]
        public async Task ATrueDiffBackupKeepsAMasterThenWritesTheChangedBlocksAndFollowsTheMasterRules()
        {
            var session = Login();
            var vm = SamplePool.CopyVM(session, "Debian Small", "TrueDiff Source");
            var location = NewLocation();
            string folder = Path.Combine(location.RootPath, vm.name_label);
            var job = DiffJob(vm, false, location.Id);

            // First run: no master exists yet, so it takes the master snapshot and writes the
            // .x2m.
            var processor = await RunAsync(job);

            Assert.True(processor.Status.OverallStatus == RunStatusEnum.Info, Log(processor));
            var master = MasterSnapshots(session, vm, job).Single();
            Assert.Contains("obmeno_master", master.tags);
            string x2m = Directory.GetFiles(folder, "*.x2m").Single();
            // The .x2m name is the VM name, '~' and the set id from the snapshot name, which ties
            // the file to its snapshot.
            Assert.EndsWith(vm.name_label + "~" + master.name_label.Split('~').Last() + ".x2m", x2m);

            // Writes Change at 6 MiB into the disk, away from the file-system blocks at its start,
            // so the next run has one changed region to ship.
            SamplePool.WriteDisk(session, vm, 6 * SamplePool.MiB, Change);
            processor = await RunAsync(job);

            Assert.True(processor.Status.OverallStatus == RunStatusEnum.Info, Log(processor));
            // The same uuid shows that the second run reused the master instead of taking a new
            // one.
            Assert.Equal(master.uuid, MasterSnapshots(session, vm, job).Single().uuid);
            string x2d = Directory.GetFiles(folder, "*.x2d").Single();
            // A set's first delta is named after its master plus "~000".
            Assert.Equal(Path.GetFileNameWithoutExtension(x2m) + "~000.x2d", Path.GetFileName(x2d));
            using (var zip = ZipFile.Read(x2d))
            using (var delta = new MemoryStream())
            {
                zip.Entries.Single().Extract(delta);
                Assert.True(SamplePool.Contains(delta.ToArray(), Change));
                // The blocks that did not change (the file system at the disk's start) are left out.
                Assert.False(SamplePool.Contains(delta.ToArray(), Encoding.ASCII.GetBytes("README  TXT")));
            }

            // A master older than the maximum age is replaced by a new set.
            AgeSet(session, vm, job, folder, "0101010000");
            // With the set renamed to an older id, turning the maximum age on makes this run start
            // a new set.
            job.Backup.UseMaximumAge = true;
            processor = await RunAsync(job);

            Assert.True(processor.Status.OverallStatus == RunStatusEnum.Info, Log(processor));
            Assert.NotEqual(master.uuid, MasterSnapshots(session, vm, job).Single().uuid);
            // The aged set's .x2m stays on disk beside the new one, giving two.
            Assert.Equal(2, Directory.GetFiles(folder, "*.x2m").Length);

            // A forced master replaces a young one once; the oldest set goes beyond the retention count.
            AgeSet(session, vm, job, folder, "0201010000");
            job.Backup.UseMaximumAge = false;
            // ForceMasterOnNextRun is cleared by the run in the stored job. The check reads it
            // back through JobManager.GetJob, not from the local object.
            job.Backup.ForceMasterOnNextRun = true;
            processor = await RunAsync(job);

            Assert.True(processor.Status.OverallStatus == RunStatusEnum.Info, Log(processor));
            Assert.False(JobManager.GetJob(job.UniqueID).Backup.ForceMasterOnNextRun);
            // The renamed master is gone, replaced by the forced new one.
            Assert.DoesNotContain("0201010000", MasterSnapshots(session, vm, job).Single().name_label);
            // Two files remain: the .x2m of the renamed second set and the new .x2m. The first
            // set, its .x2m and .x2d alike, is removed. The ordinal sort puts the renamed set
            // first.
            var sets = Directory.GetFiles(folder).Select(Path.GetFileName).OrderBy(f => f).ToArray();
            Assert.Equal(2, sets.Length);
            Assert.StartsWith(vm.name_label + "~0201010000.x2m", sets[0]);
            session.logout();
        }

        [Fact]
        public async Task ALegacyDifferentialBackupWritesAMasterThenAnXDeltaDiffAndANewSetPastTheDiffLimit()
        {
            var session = Login();
            var vm = SamplePool.CopyVM(session, "Debian Small", "Legacy Source");
            var location = NewLocation();
            string folder = Path.Combine(location.RootPath, vm.name_label);
            var job = DiffJob(vm, true, location.Id);
            // Even without a sub-location, the files are still looked for in the folder named
            // after the VM.
            job.Backup.BackupSubLocation = null;
            // One diff per set, so the third run below must begin set ".01".
            job.Backup.MaximumNoOfDifferentials = 1;
            // With server compression off, the master is stored raw, so its bytes can be searched
            // for the file-system text below.
            job.VMs.ServerCompression = false;

            var processor = await RunAsync(job);

            Assert.True(processor.Status.OverallStatus == RunStatusEnum.Info, Log(processor));
            // ".00" marks the first set.
            string master = Directory.GetFiles(folder, "*.00.xmaster").Single();
            Assert.True(SamplePool.Contains(File.ReadAllBytes(master), Encoding.ASCII.GetBytes("README  TXT")));

            SamplePool.WriteDisk(session, vm, 6 * SamplePool.MiB, Change);
            processor = await RunAsync(job);

            Assert.True(processor.Status.OverallStatus == RunStatusEnum.Info, Log(processor));
            string diff = Directory.GetFiles(folder, "*.00.xdiff").Single();
            // A diff under a quarter of the master's size shows it holds only the change, not the
            // whole disk.
            Assert.True(new FileInfo(diff).Length < new FileInfo(master).Length / 4, Log(processor));
            Assert.Empty(Directory.GetFiles(folder, "*.processing"));

            // Third run: the set already has its one allowed diff, so a new master ".01" is
            // written.
            processor = await RunAsync(job);

            Assert.True(processor.Status.OverallStatus == RunStatusEnum.Info, Log(processor));
            Assert.Single(Directory.GetFiles(folder, "*.01.xmaster"));
            session.logout();
        }
    }
}
