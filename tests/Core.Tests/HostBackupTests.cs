/*
 * Runs a backup and a restore whose transfers go through the host's shell over SSH, and a backup
 * to a CIFS location the host cannot mount. Each test lists the /mnt/obmeno-* folders before and
 * after the run, so any mount left behind fails it. The tests also search the job log for the
 * commands the host ran. AsMountPoint turns a local folder into a path relative to the login's
 * home, which the location treats as a mount point.
 */
using System;
using System.IO;
using System.Linq;
using System.Text;
using Obmeno.Core.Jobs;
using XenAPI;
using Task = System.Threading.Tasks.Task;
using Xunit;
using static Obmeno.Core.Jobs.LastRun;

namespace Obmeno.Core.Tests
{
    /// <summary>
    /// Backups through the host: the host's shell (the local sshd of CoreEnvironment) mounts the
    /// location, fetches the export with curl and keeps the files, and its xe detaches the disks
    /// that the job leaves out.
    /// </summary>
    public class HostBackupTests : JobTest
    {
        public HostBackupTests(CoreEnvironment env) : base(env) { }

        /// <summary>
        /// A folder of this machine as the host's shell names it from the login's home folder: a
        /// location that the host mounts (a path without a leading '/' is a mount point on this system).
        /// </summary>
        private static string AsMountPoint(string folder)
        {
            // Reads the current user's home folder from the sixth field of /etc/passwd. First
            // throws if the user has no entry there.
            string home = File.ReadLines("/etc/passwd").Select(l => l.Split(':')).First(f => f[0] == Environment.UserName)[5];
            // The trailing '/' makes the result relative to the home folder itself, and unescaping
            // undoes the Uri escaping of spaces and similar characters. Example: home /root and
            // folder /tmp/x/share give ../tmp/x/share.
            return Uri.UnescapeDataString(new Uri(home.TrimEnd('/') + "/").MakeRelativeUri(new Uri(folder)).ToString());
        }

        /// <summary>
        /// The job's mount points appear under /mnt with the obmeno- prefix, as the curl command
        /// checked below shows.
        /// </summary>
        private static string[] Mounts() => Directory.GetDirectories("/mnt", "obmeno-*");

        [Fact]
        public async Task ABackupThroughTheHostMountsTheLocationWithTheSettingsTemplateLeavesExcludedDisksOutAndIsRestoredThroughTheHost()
        {
            var session = Login();
            var vm = SamplePool.CopyVM(session, "Web Server", "Host Backup Source");
            string share = Path.Combine(_env.Root, "share-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(share);
            var location = NewLocation(AsMountPoint(share));
            var job = NewJob(ObmenoJob.JobTypeEnum.Backup, vm);
            job.Backup.SavedLocationId = location.Id;
            // The disks are sorted by userdevice, so disks[1] is the VM's second disk. Its VDI
            // uuid goes on the exclusion list.
            var disks = vm.VBDs.Select(r => VBD.get_record(session, r)).OrderBy(b => b.userdevice).Select(b => VDI.get_record(session, b.VDI).uuid).ToList();
            job.VMs.IncludedVMs[0].ExcludedVDIs.Add(disks[1]);
            var mounts = Mounts();
            // The job fills %remotepath and %mountpointpath. A bind mount lets the host's shell
            // mount a plain local folder. The settings are saved so the run reads the new
            // template.
            Settings.ObmenoCoreSettings.Instance.MountOther = "mount --bind \"%remotepath\" %mountpointpath";
            Settings.ObmenoCoreSettings.Instance.Save();

            var processor = await RunAsync(job);

            Assert.True(processor.Status.OverallStatus == RunStatusEnum.Info, Log(processor));
            Assert.Contains("Mounting Backup Location with mount --bind", Log(processor));
            // The backup file is named after the VM, followed by '#'.
            string file = Directory.GetFiles(share, vm.name_label + "#*.xva").Single();
            byte[] backup = File.ReadAllBytes(file);
            // Each sample disk carries its own marker text. The first disk's marker is present and
            // the second's absent, which shows the excluded disk was left out.
            Assert.True(SamplePool.Contains(backup, Encoding.ASCII.GetBytes("Sample disk 0 of Web Server")));
            Assert.False(SamplePool.Contains(backup, Encoding.ASCII.GetBytes("Sample disk 1 of Web Server")));
            Assert.Equal(mounts, Mounts());
            // The excluded disk was detached through the host's xe before the export.
            Assert.Contains("Removing VBD", Log(processor));

            var restore = NewJob(ObmenoJob.JobTypeEnum.Restore);
            // The restore reads from the location's root. Its upload runs with curl from the
            // host's /mnt mount, as the log check below shows.
            restore.Restore.BasePath = location.RootPath;
            restore.Restore.ObmenoFileName = Path.GetFileName(file);
            restore.Restore.RestoredVMName = "Restored through the host";
            processor = await RunAsync(restore);

            Assert.True(processor.Status.OverallStatus == RunStatusEnum.Info, Log(processor));
            Assert.Contains("curl -H 'Transfer-Encoding:' -k -T '/mnt/obmeno-", Log(processor));
            var restored = VM.get_record(session, processor.Status.RestoredVMRef);
            // The record takes its reference from the run's status before SamplePool.DiskBytes and
            // the VBD check use it.
            restored.opaque_ref = processor.Status.RestoredVMRef;
            Assert.Equal("Restored through the host", restored.name_label);
            Assert.Equal(SamplePool.DiskBytes(session, vm), SamplePool.DiskBytes(session, restored));
            // Only one VBD, because the excluded disk was never in the backup.
            Assert.Single(restored.VBDs);
            Assert.Equal(mounts, Mounts());
            session.logout();
        }

        [Fact]
        public async Task ACIFSLocationThatTheHostCannotMountEndsTheJobWithoutShowingThePassword()
        {
            var session = Login();
            var vm = VM.get_record(session, VM.get_by_name_label(session, "Web Server").Single());
            session.logout();
            // A CIFS share on loopback that the host's shell cannot mount, so the job must end
            // Fatal at the mount step.
            var location = NewLocation("//127.0.0.1/backups");
            // The backslash splits the login into a domain and a user name, which the log shows as
            // separate domain= and username= options.
            location.Username = @"OFFICE\backup";
            location.Password = "S3cret!pw";
            // Saved after the credentials are set, so the run sees them.
            Settings.ObmenoCoreSettings.Instance.Save();
            var job = NewJob(ObmenoJob.JobTypeEnum.Backup, vm);
            job.Backup.SavedLocationId = location.Id;
            var mounts = Mounts();

            var processor = await RunAsync(job);

            Assert.Equal(RunStatusEnum.Fatal, processor.Status.OverallStatus);
            string log = Log(processor);
            Assert.Contains("Failed to mount the required location", log);
            Assert.Contains("mount -t cifs \"//127.0.0.1/backups/\"", log);
            // The password is masked with one X per character. The next line checks that the real
            // value appears nowhere in the log.
            Assert.Contains("username=\"backup\",password=\"XXXXXXXXX\",domain=\"OFFICE\"", log);
            Assert.DoesNotContain("S3cret!pw", log);
            Assert.Equal(mounts, Mounts());
        }
    }
}
