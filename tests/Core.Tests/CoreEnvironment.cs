using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using LiteDB;
using Melvevan.Libraries.VelviTia.ApplicationFeedback;
using Obmeno.Core.Jobs;
using Xunit;

namespace Obmeno.Core.Tests
{
    /// <summary>
    /// One temp folder for the whole run: the program's data folder (jobs, settings) through
    /// XDG_DATA_HOME, the simulated pool through XENAPI_STUB_POOL, the job logs through the log
    /// company folder, and a local sshd on loopback that stands for the host's SSH shell (with the xe
    /// stand-in on its PATH). It also
    /// leaves a job store of the older format (obmeno-jobs.db) for JobManager to convert when it
    /// first starts.
    /// </summary>
    public sealed class CoreEnvironment : IDisposable
    {
        public const string OLD_JOB_NAME = "Job of the older store";
        public const string GONE_LOCATION_JOB_NAME = "Job whose location is gone";

        public string Root { get; } = Path.Combine(Path.GetTempPath(), "obmeno-core-tests-" + Guid.NewGuid().ToString("N"));
        public string OldJobLocation => Path.Combine(Root, "old-location");
        public string SSHKeyFile => Path.Combine(Root, "ssh", "id_rsa");
        public int SSHPort { get; }

        private readonly Process _sshd;

        public CoreEnvironment()
        {
            Environment.SetEnvironmentVariable("XDG_DATA_HOME", Path.Combine(Root, "data"));
            Environment.SetEnvironmentVariable("XENAPI_STUB_POOL", Path.Combine(Root, "pool"));
            Logging.CompanyName = Path.Combine(Root, "logs");

            var oldJob = new ObmenoJob(ObmenoJob.JobTypeEnum.Backup) { DisplayName = OLD_JOB_NAME };
#pragma warning disable CS0618
            oldJob.Backup.BackupLocation = OldJobLocation;
#pragma warning restore CS0618
            string appPath = Melvevan.Libraries.VelviTia.General.GetApplicationPath("Melvevan", "Obmeno");
            Directory.CreateDirectory(appPath);
            // The job store's folder (made by the store only when it first starts in a process).
            Directory.CreateDirectory(Path.Combine(appPath, "jobs"));
            using (var db = new LiteDatabase("Filename=" + Path.Combine(appPath, "obmeno-jobs.db")))
                db.GetCollection<ObmenoJob>().Insert(new[] { oldJob,
                    new ObmenoJob(ObmenoJob.JobTypeEnum.Backup) { DisplayName = "Snapshot job of the older store", Backup = { SnapshotOnly = true } },
                    new ObmenoJob(ObmenoJob.JobTypeEnum.Backup) { DisplayName = GONE_LOCATION_JOB_NAME, Backup = { SavedLocationId = "gone" } } });
            // JobManager starts (and converts) here, before any test; the settings it changed are
            // saved as the desktop program saves them when it closes.
            JobManager.GetJobCount();
            Obmeno.Core.Settings.ObmenoCoreSettings.Instance.Save();

            SSHPort = FreePort();
            _sshd = StartSshd();
        }

        public static int FreePort()
        {
            var l = new TcpListener(IPAddress.Loopback, 0);
            l.Start();
            int port = ((IPEndPoint)l.LocalEndpoint).Port;
            l.Stop();
            return port;
        }

        private static void Run(string file, string args)
        {
            using (var p = Process.Start(new ProcessStartInfo(file, args) { UseShellExecute = false }))
                p.WaitForExit();
        }

        private Process StartSshd()
        {
            string dir = Path.Combine(Root, "ssh");
            Directory.CreateDirectory(dir);
            Directory.CreateDirectory("/run/sshd");
            Run("ssh-keygen", $"-q -t rsa -b 2048 -m PEM -N \"\" -f \"{dir}/host_key\"");
            Run("ssh-keygen", $"-q -t rsa -b 2048 -m PEM -N \"\" -f \"{SSHKeyFile}\"");
            File.Copy(SSHKeyFile + ".pub", Path.Combine(dir, "authorized_keys"));
            // The host's xe is the stand-in (stubs/Xe), on the PATH of the shell, acting on this run's pools.
            Directory.CreateDirectory(Path.Combine(dir, "bin"));
            File.WriteAllText(Path.Combine(dir, "bin", "xe"), $"#!/bin/sh\nexec mono \"{Path.Combine(Path.GetDirectoryName(GetType().Assembly.Location), "xe.exe")}\" \"$@\"\n");
            Run("chmod", $"+x \"{dir}/bin/xe\"");
            File.WriteAllText(Path.Combine(dir, "sshd_config"),
                $"Port {SSHPort}\nListenAddress 127.0.0.1\nListenAddress ::1\nHostKey {dir}/host_key\nPidFile {dir}/sshd.pid\n" +
                $"AuthorizedKeysFile {dir}/authorized_keys\nPermitRootLogin yes\nPasswordAuthentication no\nStrictModes no\nUsePAM no\n" +
                $"SetEnv PATH={dir}/bin:/usr/local/bin:/usr/bin:/bin XENAPI_STUB_POOL={Environment.GetEnvironmentVariable("XENAPI_STUB_POOL")}\n");
            var sshd = Process.Start(new ProcessStartInfo("/usr/sbin/sshd", $"-D -e -f \"{dir}/sshd_config\"") { UseShellExecute = false, RedirectStandardError = true });
            sshd.ErrorDataReceived += (s, e) => { };
            sshd.BeginErrorReadLine();
            for (int i = 0; i < 100; i++)
            {
                try
                {
                    using (var c = new TcpClient()) { c.Connect(IPAddress.Loopback, SSHPort); break; }
                }
                catch (SocketException) { Thread.Sleep(100); }
            }
            return sshd;
        }

        public void Dispose()
        {
            try { if (!_sshd.HasExited) _sshd.Kill(); } catch (Exception) { }
            try { Directory.Delete(Root, true); } catch (Exception) { }
        }
    }

    [CollectionDefinition("Core")]
    public class CoreCollection : ICollectionFixture<CoreEnvironment>
    {
    }
}
