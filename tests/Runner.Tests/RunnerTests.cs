/*
 * Runs the job runner executable under Mono as a child process, against an API host started in
 * this process once for the "Runner" collection and stopped when the collection ends. BackupJob
 * stores a saved location and a backup job through the core settings and job store. Run copies the
 * runner to a folder of its own, rewrites its configured API URL, and returns its exit code with
 * standard output and error combined. The tests expect exit code 0 and printed progress for a
 * finished backup, and exit code 1 with a message for each failure.
 */
using System;
using System.Configuration;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using Obmeno.API.Host;
using Obmeno.Core;
using Obmeno.Core.Jobs;
using Obmeno.Core.Settings;
using Obmeno.Core.Tests;
using Xunit;

namespace Obmeno.JobRunner.Tests
{
    /// <summary>
    /// The API server started in this process as its service starts it (HostService), on free
    /// loopback ports, over the core tests' temp folders and sshd; and the job runner run as a
    /// program (mono Obmeno.JobRunner.exe -u id).
    /// </summary>
    public sealed class RunnerServer : IDisposable
    {
        public CoreEnvironment Env { get; } = new CoreEnvironment();
        public string Url { get; } = "http://localhost:" + CoreEnvironment.FreePort();
        private readonly HostService _host = new HostService();

        public RunnerServer()
        {
            // The host settings get Url as APIHostURL and another port, free at this moment, as
            // Port, both before Start.
            var settings = (ApplicationSettingsBase)typeof(HostService).Assembly.GetType("Obmeno.API.Host.My.MySettings").GetProperty("Default").GetValue(null);
            settings["Port"] = CoreEnvironment.FreePort();
            settings["APIHostURL"] = Url;
            _host.Start();
        }

        /// <summary>
        /// Runs the runner with its ObmenoAPIUrl set to the url; its exit code and what it printed.
        /// It runs from a folder of its own (its assemblies found through MONO_PATH) that holds no
        /// Obmeno.API.exe, so that a runner that finds no server starts none.
        /// </summary>
        public (int ExitCode, string Output) Run(string url, string args)
        {
            string bin = Path.GetDirectoryName(typeof(RunnerServer).Assembly.Location);
            // A new folder per run, so runs never share a copied executable or config.
            string exe = Path.Combine(Env.Root, "runner-" + Guid.NewGuid().ToString("N"), "Obmeno.JobRunner.exe");
            Directory.CreateDirectory(Path.GetDirectoryName(exe));
            File.Copy(Path.Combine(bin, "Obmeno.JobRunner.exe"), exe);
            // The pattern captures everything up to the opening quote of the ObmenoAPIUrl value
            // and ${1} puts it back, so only the value text is replaced by url.
            File.WriteAllText(exe + ".config", Regex.Replace(File.ReadAllText(Path.Combine(bin, "Obmeno.JobRunner.exe.config")),
                "(key=\"ObmenoAPIUrl\" value=\")[^\"]*", "${1}" + url));
            var psi = new ProcessStartInfo("mono", $"\"{exe}\" {args}")
            {
                UseShellExecute = false, RedirectStandardInput = true, RedirectStandardOutput = true, RedirectStandardError = true
            };
            // MONO_PATH lets the copied executable load its assemblies from the test's bin folder.
            psi.EnvironmentVariables["MONO_PATH"] = bin;
            var output = new StringBuilder();
            using (var p = new Process { StartInfo = psi })
            {
                // Output and error lines arrive on other threads, so each append and the final
                // read take the lock; e.Data is null at end of stream, which appends an empty
                // line.
                DataReceivedEventHandler add = (s, e) => { lock (output) output.AppendLine(e.Data); };
                p.OutputDataReceived += add;
                p.ErrorDataReceived += add;
                p.Start();
                // Closing standard input at once means any read of input by the runner sees end of
                // stream instead of waiting.
                p.StandardInput.Close();
                p.BeginOutputReadLine();
                p.BeginErrorReadLine();
                // Waits three minutes, then kills; the second, untimed WaitForExit also waits
                // until the redirected streams are read to their end, before the exit code is
                // read.
                if (!p.WaitForExit(180000)) p.Kill();
                p.WaitForExit();
                lock (output) return (p.ExitCode, output.ToString());
            }
        }

        public void Dispose()
        {
            _host.Stop();
            Env.Dispose();
        }
    }

    [CollectionDefinition("Runner")]
    public class RunnerCollection : ICollectionFixture<RunnerServer>
    {
    }

    [Collection("Runner")]
    public class RunnerTests
    {
        private readonly RunnerServer _server;

        public RunnerTests(RunnerServer server) => _server = server;

        /// <summary>A backup job of the machine on the sample pool, to a new saved location.</summary>
        private ObmenoJob BackupJob(string vmUuid, string vmName, out string folder)
        {
            folder = Path.Combine(_server.Env.Root, "backups-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(folder);
            var location = new SavedLocation { Id = Guid.NewGuid().ToString(), RootPath = folder };
            // Written to the settings file so the separate runner process can find the location by
            // its Id.
            ObmenoCoreSettings.Instance.SavedLocations.Add(location);
            ObmenoCoreSettings.Instance.Save();
            var job = new ObmenoJob(ObmenoJob.JobTypeEnum.Backup)
            {
                SourceServer = new ServerDetails { ServerAddress = "localhost", Port = 8580, UserName = "root", Password = "xenstub", SSHPort = _server.Env.SSHPort, SSHUserName = Environment.UserName, SSHKeyFile = _server.Env.SSHKeyFile }
            };
            job.VMs.IncludedVMs.Add(new VMInfo { UUID = vmUuid, DisplayName = vmName });
            job.Backup.SavedLocationId = location.Id;
            // Stored in the job store, so "-u" with its UniqueID names it.
            JobManager.SaveJob(job);
            return job;
        }

        [Fact]
        public void ABackupJobRunsToItsEndWhileTheRunnerPrintsItsProgress()
        {
            var session = new XenAPI.Session("localhost", 8580);
            session.login_with_password("root", "xenstub");
            // Looks up the sample machine's uuid and name through a session of its own, logged out
            // before the run.
            var vm = XenAPI.VM.get_record(session, XenAPI.VM.get_by_name_label(session, "Debian Small").Single());
            session.logout();
            var job = BackupJob(vm.uuid, vm.name_label, out string folder);

            var (code, output) = _server.Run(_server.Url, "-u " + job.UniqueID);

            // The runner's output is the failure message.
            Assert.True(code == 0, output);
            Assert.Contains("Starting VM Debian Small", output);
            Assert.Contains("| Debian Small | 100% |", output);
            Assert.Contains("Result : Success", output);
            // Exactly one .xva named after the machine followed by '#' must end up in the
            // location's folder.
            Assert.Single(Directory.GetFiles(folder, "Debian Small#*.xva"));
        }

        [Fact]
        public void AFailedJobAnUnknownJobAndAServerThatDoesNotAnswerEndWithAMessageAndAFailureCode()
        {
            // A machine that the pool does not have: the job runs, and fails.
            var job = BackupJob(Guid.NewGuid().ToString(), "Missing", out _);
            var (code, output) = _server.Run(_server.Url, "-u " + job.UniqueID);
            Assert.True(code == 1 && output.Contains("Result : Fatal"), output);

            (code, output) = _server.Run(_server.Url, "-u no-such-job");
            Assert.True(code == 1 && output.Contains("There is no Job with Unique Id [no-such-job]"), output);

            (code, output) = _server.Run("http://localhost:" + CoreEnvironment.FreePort(), "-u " + job.UniqueID);
            Assert.True(code == 1 && output.Contains("Obmeno API failure"), output);
        }
    }
}
