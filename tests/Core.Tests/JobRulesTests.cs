/*
 * SnapshotJob gives a quick job on the pool's Build Agent VM. Script writes executable shell
 * scripts and returns them as serialized ObmenoTask entries for SetTasks. Each test runs the job
 * through RunAsync, several times on the same object where state must carry over. The checks cover
 * the processor status, the job log, the job stored in JobManager and the files written on disk.
 * After every test, no job may stay locked and no snapshot or partial file may remain.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using CommonLicensing.Lib;
using Melvevan.Libraries.VelviTia.ApplicationFeedback;
using Obmeno.Core.JobProcessors;
using Obmeno.Core.Jobs;
using XenAPI;
using Task = System.Threading.Tasks.Task;
using Xunit;
using static Obmeno.Core.Jobs.LastRun;

namespace Obmeno.Core.Tests
{
    /// <summary>
    /// What every job does around its VMs: the before and after tasks, the completion e-mail, the
    /// licence, retries of a VM that failed and an abort.
    /// </summary>
    public class JobRulesTests : JobTest
    {
        public JobRulesTests(CoreEnvironment env) : base(env) { }

        /// <summary>
        /// A snapshot-only job writes no backup file, so it needs no location. The retry test later
        /// switches this off and adds one.
        /// </summary>
        private ObmenoJob SnapshotJob()
        {
            var session = Login();
            var vm = VM.get_record(session, VM.get_by_name_label(session, "Build Agent").Single());
            session.logout();
            var job = NewJob(ObmenoJob.JobTypeEnum.Backup, vm);
            job.Backup.SnapshotOnly = true;
            job.Backup.RetentionCount = 1;
            return job;
        }

        private string Script(string folder, string name, string body)
        {
            string file = Path.Combine(folder, name);
            File.WriteAllText(file, "#!/bin/sh\n" + body + "\n");
            // The chmod is started but not waited for. The pause below gives it time to finish
            // before the task can run.
            new System.Diagnostics.Process { StartInfo = { FileName = "chmod", Arguments = "+x \"" + file + "\"", UseShellExecute = false } }.Start();
            System.Threading.Thread.Sleep(100);
            // The scripts write order.txt by a relative path, so WorkingFolder decides where it
            // lands. WaitForCompletion makes the job wait for each script, which the order check
            // relies on.
            return new ObmenoTask { Process = file, WorkingFolder = folder, WaitForCompletion = true }.Serialize();
        }

        [Fact]
        public async Task TasksRunInOrderAroundTheJobAndTheEmailIsSentOnlyOnErrorsWhenTheJobSaysSo()
        {
            string folder = Path.Combine(_env.Root, "tasks-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(folder);
            string order = Path.Combine(folder, "order.txt");
            var job = SnapshotJob();
            // The flag true makes these the before tasks and false the after tasks. The expected
            // order first, failing, after follows from this; the missing script writes nothing.
            job.SetTasks(new List<string>
            {
                Script(folder, "first.sh", "echo first >> order.txt"),
                Script(folder, "failing.sh", "echo failing >> order.txt; exit 3"),
                new ObmenoTask { Process = Path.Combine(folder, "missing.sh"), WaitForCompletion = true }.Serialize(),
            }, true);
            job.SetTasks(new List<string> { Script(folder, "after.sh", "echo after >> order.txt") }, false);
            job.Email = new EmailDetails
            {
                SendEmail = true, SMTPServer = "localhost", UseSSL = false,
                EmailFromAddress = "obmeno@example.com", PrimaryEmailAddress = "admin@example.com;ops@example.com"
            };
            // Port 0 lets the mail drop take a free port, which is copied into the job after the
            // start. Each message it receives becomes a file in mail.Folder.
            using (var mail = SmtpStandIn.MailDrop.Start(0, Path.Combine(folder, "mail")))
            {
                job.Email.EmailPort = mail.Port;

                var processor = await RunAsync(job);

                // A before task exiting with code 3 and a missing one do not lower the status
                // below Info. They are only logged.
                Assert.True(processor.Status.OverallStatus == RunStatusEnum.Info, Log(processor));
                Assert.Equal(new[] { "first", "failing", "after" }, File.ReadAllLines(order));
                Assert.Contains("failing.sh Exited with code = 3", Log(processor));
                // The launch failure of the missing script is checked in the program log file that
                // Logging writes.
                Assert.Contains("Launching [" + Path.Combine(folder, "missing.sh") + "] caused", File.ReadAllText(Logging.LogFile));
                string message = File.ReadAllText(Directory.GetFiles(mail.Folder).Single());
                Assert.Contains("Subject: Obmeno SUCCESS. The job [" + job.DisplayName + "] has completed with status [Success]", message);
                Assert.Contains("To: admin@example.com", message);
                // Two addresses written with ';', as the settings screens take them, both get the mail.
                Assert.Contains("To: admin@example.com, ops@example.com", message);
                // The mail body carries the job log.
                Assert.Contains("Executing 'Before' Processes", message);

                // With EmailOnlyOnErrors set, a successful run sends nothing, so the folder still
                // holds a single message.
                job.Email.EmailOnlyOnErrors = true;
                processor = await RunAsync(job);
                Assert.Single(Directory.GetFiles(mail.Folder));

                // A free port with nothing listening makes the pool connection fail. The run ends
                // Fatal and, being an error, sends a mail.
                job.SourceServer.Port = CoreEnvironment.FreePort();
                processor = await RunAsync(job);
                Assert.Equal(RunStatusEnum.Fatal, processor.Status.OverallStatus);
                // The last file by name is taken as the newest message.
                message = File.ReadAllText(Directory.GetFiles(mail.Folder).OrderBy(f => f).Last());
                Assert.Contains("Subject: Obmeno FATAL.", message);
                Assert.Contains("Priority: urgent", message);
            }
        }

        [Fact]
        public async Task AJobRunsUnlicensedAsTheEngineDecidesAndTheRefusingLicenceServerGrantsNothing()
        {
            // Sets a device id function only when none is set, keeping any existing one.
            LicensingManager.GetDeviceGUIDMethod = LicensingManager.GetDeviceGUIDMethod ?? (() => Environment.MachineName);
            int port = CoreEnvironment.FreePort();
            using (var server = LicenceServerStandIn.RefusingLicenceServer.Start(port))
            {
                var processor = await RunAsync(SnapshotJob());

                Assert.True(processor.Status.OverallStatus == RunStatusEnum.Info, Log(processor));
                // The job reaches Info without a single request reaching the licence server.
                Assert.Empty(server.Requests);

                var manager = new LicensingManager("localhost", port);
                // A direct activation against the refusing server fails with no value. It leaves
                // no licence info, no valid licence and no licence file behind.
                var activation = manager.ActivateLicense("SERIAL-1", "Obmeno");
                Assert.False(activation.Success);
                Assert.Null(activation.Value);
                Assert.Empty(manager.FindMostRecentLicenseInfo(5));
                Assert.False(LicensingManager.GetLicenseInformation("Obmeno").IsValid);
                Assert.False(File.Exists(LicensingManager.GetFullLicenseFileName("Obmeno")));
            }
        }

        [Fact]
        public async Task AVMThatFailsIsTriedThreeTimesAndReportedWithItsErrorThenAResumeRunsItAlone()
        {
            var location = NewLocation();
            var job = SnapshotJob();
            var session = Login();
            var other = VM.get_record(session, VM.get_by_name_label(session, "Web Server").Single());
            session.logout();
            // Web Server is added as a second VM, so the run has one VM that succeeds beside the
            // failing one.
            job.VMs.IncludedVMs.Add(new VMInfo { UUID = other.uuid, DisplayName = other.name_label });
            job.Backup.SnapshotOnly = false;
            job.Backup.SavedLocationId = location.Id;
            job.Backup.BackupSubLocation = "#VM#";
            string failing = job.VMs.IncludedVMs[0].UUID;
            // A file takes the name of Build Agent's folder under "#VM#". That folder cannot be
            // made, so Build Agent fails with an IOException while Web Server backs up.
            string blocker = Path.Combine(location.RootPath, "Build Agent");
            File.WriteAllText(blocker, "a file where the VM's folder goes");

            var processor = await RunAsync(job);

            // The failing VM is tried three times, each try adds a log line, and the job ends
            // Fatal.
            Assert.Equal(3, processor.Status.Retries);
            Assert.Equal(RunStatusEnum.Fatal, processor.Status.OverallStatus);
            Assert.Equal(3, Log(processor).Split('\n').Count(l => l.Contains("A Virtual Machine [Build Agent] failed to backup correctly, it will be added to the Retry list.")));
            Assert.Contains("System.IO.IOException", Log(processor));
            Assert.Single(Directory.GetFiles(Path.Combine(location.RootPath, "Web Server"), "*.xva"));
            // The stored job lists only the failing VM's uuid, and the resumed run below reads
            // that list.
            Assert.Equal(new[] { failing }, JobManager.GetJob(job.UniqueID).LastRun.FailedVMs);

            // A resumed run takes the failed VM alone; a success on its retry is reported as a warning.
            processor = await RunAsync(job, p => p.VMComplete += (s, status) => { if (File.Exists(blocker)) File.Delete(blocker); }, true);

            // Only the failed VM runs. The hook deletes the blocking file once a VM completes, so
            // the first try fails, the retry succeeds, and Retries is 1.
            Assert.Equal(new[] { failing }, processor.Status.VMStatuses.Select(v => v.VMUUID));
            Assert.Equal(1, processor.Status.Retries);
            Assert.Equal(RunStatusEnum.Warning, processor.Status.OverallStatus);
            // The blocker's path is now a folder holding the new backup.
            Assert.Single(Directory.GetFiles(blocker, "*.xva"));
            var stored = JobManager.GetJob(job.UniqueID);
            Assert.Empty(stored.LastRun.FailedVMs);
            // Once the retry succeeds, the stored run keeps the Warning status and no failed VMs.
            Assert.Equal(RunStatusEnum.Warning, stored.LastRun.RunStatus);
        }

        [Fact]
        public async Task AnAbortedJobStopsRemovesItsSnapshotAndSaysAborted()
        {
            var session = Login();
            var vm = SamplePool.CopyVM(session, "Debian Small", "Aborted Source");
            // A disk that does not compress, so that the aborted (compressed) transfer is cut short part way.
            var noise = new byte[8 * SamplePool.MiB];
            // The fixed seed gives the same noise on every run.
            new Random(1).NextBytes(noise);
            SamplePool.WriteDisk(session, vm, 0, noise);
            var location = NewLocation();
            var job = NewJob(ObmenoJob.JobTypeEnum.Backup, vm);
            job.Backup.SavedLocationId = location.Id;
            bool abortRaised = false;

            // The abort is requested from the progress handler when the backup file starts being
            // generated, so the run is cut off during the transfer.
            void AbortAtTransfer(BaseJobProcessor p) => p.VMProgress += (s, status) => { if (status.LastMessage?.StartsWith("Generating Backup File") == true) p.Aborted = true; };
            var processor = await RunAsync(job, p =>
            {
                AbortAtTransfer(p);
                p.Abort += (s, status) => abortRaised = true;
            });

            Assert.True(abortRaised);
            Assert.True(processor.Aborted);
            Assert.Contains("USER REQUESTED ABORT", Log(processor));
            Assert.Contains("Processes are not being launched because the Job was aborted by the user.", Log(processor));
            // An aborted VM is not retried.
            Assert.Equal(0, processor.Status.Retries);
            // No partial file is left anywhere in the location.
            Assert.Empty(Directory.GetFiles(location.RootPath, "*", SearchOption.AllDirectories));
            // The snapshot taken for the export is removed.
            Assert.Empty(VM.get_snapshots(session, vm.opaque_ref));
            // The job lock is released, so the repeated runs below can start.
            Assert.False(JobManager.IsJobLocked(job.UniqueID));

            // Aborted again and again, the process that serves the transfers lives on (through the
            // collections that finalize what they left) and the job then runs to the end.
            for (int i = 0; i < 5; i++) await RunAsync(job, AbortAtTransfer);
            // Allocates 50 MiB of short-lived arrays, then forces a collection and waits for
            // finalizers. The objects the aborted runs left are finalized before the last run.
            for (int i = 0; i < 50; i++) GC.KeepAlive(new byte[SamplePool.MiB]);
            GC.Collect();
            GC.WaitForPendingFinalizers();
            // After all the aborts, a full run must still reach Info.
            Assert.Equal(RunStatusEnum.Info, (await RunAsync(job)).Status.OverallStatus);
            session.logout();
        }
    }
}
