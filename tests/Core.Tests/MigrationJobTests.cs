/*
 * Runs migration and replication jobs from the main sample pool to the replica pool and checks the
 * results through separate sessions on both pools. Each test copies a sample VM under a fresh name
 * so it works on a VM of its own, saves a job for it, sets the destination on the job object, and
 * runs it several times, changing settings between runs. The helpers find VMs and networks by name
 * label, so the checks rely on the names the jobs give their copies.
 */
using System.Collections.Generic;
using System.Linq;
using Obmeno.Core.Jobs;
using XenAPI;
using Task = System.Threading.Tasks.Task;
using Xunit;
using static Obmeno.Core.Jobs.LastRun;

namespace Obmeno.Core.Tests
{
    /// <summary>
    /// Migration and replication from the sample pool (localhost:8580) to the replica pool
    /// (localhost:8581).
    /// </summary>
    public class MigrationJobTests : JobTest
    {
        public MigrationJobTests(CoreEnvironment env) : base(env) { }

        /// <summary>
        /// Single throws when no network, or more than one, has that name label.
        /// </summary>
        private static string NetworkUUID(Session session, string name) => Network.get_all_records(session).Values.Single(n => n.name_label == name).uuid;

        /// <summary>
        /// Returns null when no VM has the name, which the tests use to check that a VM is gone;
        /// Single throws if the name is shared. opaque_ref is set on the record because
        /// SamplePool's disk helpers read it.
        /// </summary>
        private static VM Find(Session session, string name)
        {
            var refs = VM.get_by_name_label(session, name);
            if (refs.Count == 0) return null;
            var vm = VM.get_record(session, refs.Single());
            vm.opaque_ref = refs.Single();
            return vm;
        }

        /// <summary>
        /// Finds the VM's VIF on the given device and returns the name label of its network; Single
        /// fails when the VM has no VIF or several on that device.
        /// </summary>
        private static string NetworkOf(Session session, VM vm, string device) =>
            Network.get_record(session, vm.VIFs.Select(r => VIF.get_record(session, r)).Single(v => v.device == device).network).name_label;

        [Fact]
        public async Task AMigrationCopiesTheVMToTheOtherPoolWithItsNetworksMappedAndLeavesOrRemovesTheSource()
        {
            var source = Login();
            var dest = Login(SamplePool.ReplicaPort);
            var vm = SamplePool.CopyVM(source, "Web Server", "Migration Source");
            // The source's disk bytes, read before any run, are what the copy's disk must equal.
            byte[] disk = SamplePool.DiskBytes(source, vm);
            var job = NewJob(ObmenoJob.JobTypeEnum.Migration, vm);
            job.Migrate.DestinationServer = SampleServer(SamplePool.ReplicaPort);
            // Maps the source's eth0 network to the replica's internal network; the checks below
            // expect both interfaces of the copy, devices 0 and 1, to end up there.
            job.Migrate.NetworkMap.Add(new NetworkMapping
            {
                SrcNetworkUUID = NetworkUUID(source, "Pool-wide network associated with eth0"),
                DestNetworkUUID = NetworkUUID(dest, "Internal network")
            });

            var processor = await RunAsync(job);

            Assert.True(processor.Status.OverallStatus == RunStatusEnum.Info, Log(processor));
            var copy = Find(dest, "Migrated#Migration Source");
            Assert.Equal(disk, SamplePool.DiskBytes(dest, copy));
            Assert.Equal("Internal network", NetworkOf(dest, copy, "0"));
            Assert.Equal("Internal network", NetworkOf(dest, copy, "1"));
            // Without the shutdown and delete options the source VM is left in place.
            Assert.NotNull(Find(source, "Migration Source"));

            // A migration that fails keeps the earlier copy.
            job.Migrate.StorageId = System.Guid.NewGuid().ToString();
            // An unknown StorageId makes this run fail; the copy from the first run must then
            // still exist, under the "[Existing]" prefix with its uuid unchanged.
            processor = await RunAsync(job);
            Assert.NotEqual(RunStatusEnum.Info, processor.Status.OverallStatus);
            Assert.Equal(copy.uuid, Find(dest, "[Existing] Migrated#Migration Source").uuid);
            // Clearing StorageId lets the next run succeed again.
            job.Migrate.StorageId = "";

            // With both options set, the run must leave a new copy on the destination (a different
            // uuid from the first) and no source VM.
            job.Migrate.ShutdownSourceMachine = job.Migrate.DeleteSourceMachine = true;
            processor = await RunAsync(job);

            Assert.True(processor.Status.OverallStatus == RunStatusEnum.Info, Log(processor));
            Assert.NotEqual(copy.uuid, Find(dest, "Migrated#Migration Source").uuid);
            Assert.Null(Find(source, "Migration Source"));
            source.logout();
            dest.logout();
        }

        [Fact]
        public async Task AReplicationCreatesTheReplicaThenUpdatesItFromADeltaAndKeepsTheRetentionCount()
        {
            var source = Login();
            var dest = Login(SamplePool.ReplicaPort);
            var vm = SamplePool.CopyVM(source, "Debian Small", "Replication Source");
            // A VM on the replica pool named like an older replica, so that with RetentionCount 1
            // the run has an old replica to drop; the check below finds a single replica whose
            // uuid differs from this one.
            var old = SamplePool.CopyVM(source, "Debian Small", "Replicated-Replication Source~0101010000", dest);
            var job = NewJob(ObmenoJob.JobTypeEnum.Replication, vm);
            job.Replication.DestinationServer = SampleServer(SamplePool.ReplicaPort);
            job.Replication.UseDifferentialReplication = true;
            job.Replication.RetentionCount = 1;

            var processor = await RunAsync(job);

            Assert.True(processor.Status.OverallStatus == RunStatusEnum.Info, Log(processor));
            var replicas = VM.get_all_records(dest).Values.Where(v => v.name_label.StartsWith("Replicated-Replication Source~")).ToList();
            var replica = Find(dest, replicas.Single().name_label);
            Assert.NotEqual(old.uuid, replica.uuid);
            Assert.True(replica.is_a_template);
            Assert.Equal(SamplePool.DiskBytes(source, vm), SamplePool.DiskBytes(dest, replica));
            // The run leaves exactly one snapshot on the source whose name starts with
            // OBMENO-MASTER~ and the job's id.
            Assert.Single(VM.get_snapshots(source, vm.opaque_ref).Select(r => VM.get_record(source, r)), s => s.name_label.StartsWith("OBMENO-MASTER~" + job.UniqueID));

            // Writes DifferentialBackupTests.Change at offset 6 MiB into the source's first disk,
            // giving the second run a change to send.
            SamplePool.WriteDisk(source, vm, 6 * SamplePool.MiB, DifferentialBackupTests.Change);
            processor = await RunAsync(job);

            Assert.True(processor.Status.OverallStatus == RunStatusEnum.Info, Log(processor));
            var updated = Find(dest, replica.name_label);
            // The second run updates the same replica in place: same uuid, other_config
            // "Obmeno-Delta" set to "1", and a disk equal to the changed source.
            Assert.Equal(replica.uuid, updated.uuid);
            Assert.Equal("1", updated.other_config["Obmeno-Delta"]);
            Assert.Equal(SamplePool.DiskBytes(source, vm), SamplePool.DiskBytes(dest, updated));
            source.logout();
            dest.logout();
        }
    }
}
