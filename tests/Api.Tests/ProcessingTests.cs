/*
 * Integration tests that drive the API host end to end. ApiServer starts HostService in this
 * process with its settings pointed at free ports. The xUnit collection fixture shares it with
 * every class in the "Api" collection and disposes it after them. The processing test starts a
 * snapshot-only backup over the REST route and holds the job open with a shell-script gate so the
 * VM-status route can be read mid-run. It then releases the job and checks the hub's events and
 * the 404 that follows. The file-route test checks listing, path testing, the rejected GET form
 * and the API_KEY check.
 */
using System;
using System.Collections.Generic;
using System.Configuration;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net.Http;
using System.Text;
using System.Text.Json;
using System.Threading.Tasks;
using Obmeno.API.Host;
using Obmeno.APIInteraction;
using Obmeno.Core;
using Obmeno.Core.JobProcessors;
using Obmeno.Core.Jobs;
using static Obmeno.Core.Jobs.LastRun;
using Obmeno.Core.Models.MultiFSBrowser;
using Obmeno.Core.Tests;
using Obmeno.Core.VMProcessors;
using Xunit;

namespace Obmeno.API.Tests
{
    /// <summary>
    /// The API server started in this process as its service starts it (HostService), on free
    /// loopback ports, over the core tests' temp folders and sshd.
    /// </summary>
    public sealed class ApiServer : IDisposable
    {
        /// <summary>
        /// Created with the fixture, so the core tests' temp folders and sshd exist for every test
        /// in the collection.
        /// </summary>
        public CoreEnvironment Env { get; } = new CoreEnvironment();
        /// <summary>The URL of the ASP.NET Core app, as the programs' ObmenoAPIUrl names it.</summary>
        public string Url { get; } = "http://localhost:" + CoreEnvironment.FreePort();
        private readonly HostService _host = new HostService();

        public ApiServer()
        {
            // MySettings is reached by reflection on the host assembly and its shared Default
            // instance is changed in place. Port gets a free port of its own, separate from the
            // one in Url, and APIHostURL is set to Url, the address the tests connect to.
            var settings = (ApplicationSettingsBase)typeof(HostService).Assembly.GetType("Obmeno.API.Host.My.MySettings").GetProperty("Default").GetValue(null);
            settings["Port"] = CoreEnvironment.FreePort();
            settings["APIHostURL"] = Url;
            _host.Start();
        }

        public void Dispose()
        {
            // The host is stopped while the environment it runs over still exists, and Env is
            // disposed last.
            _host.Stop();
            Env.Dispose();
        }
    }

    /// <summary>
    /// xUnit creates this fixture once for all classes marked [Collection("Api")] and runs those
    /// classes one after another, so they share one server.
    /// </summary>
    [CollectionDefinition("Api")]
    public class ApiCollection : ICollectionFixture<ApiServer>
    {
    }

    [Collection("Api")]
    public class ProcessingTests
    {
        private readonly ApiServer _server;

        public ProcessingTests(ApiServer server) => _server = server;

        /// <summary>
        /// Polls every 100 ms, up to 600 times (about a minute). The last check turns a timeout
        /// into a failed assertion instead of letting the test go on.
        /// </summary>
        private static async Task Until(Func<bool> condition)
        {
            for (int i = 0; i < 600 && !condition(); i++) await Task.Delay(100);
            Assert.True(condition());
        }

        [Fact]
        public async Task AJobStartedThroughTheProcessingRouteRunsToCompletionWhileTheHubReportsIt()
        {
            // The session is only needed to find the "Build Agent" VM on the first sample pool and
            // read its uuid and label.
            var session = new XenAPI.Session("localhost", 8580);
            session.login_with_password("root", "xenstub");
            var vm = XenAPI.VM.get_record(session, XenAPI.VM.get_by_name_label(session, "Build Agent").Single());
            session.logout();
            var job = new ObmenoJob(ObmenoJob.JobTypeEnum.Backup)
            {
                SourceServer = new ServerDetails { ServerAddress = "localhost", Port = 8580, UserName = "root", Password = "xenstub", SSHPort = _server.Env.SSHPort, SSHUserName = Environment.UserName, SSHKeyFile = _server.Env.SSHKeyFile }
            };
            job.Backup.SnapshotOnly = true;
            job.VMs.IncludedVMs.Add(new VMInfo { UUID = vm.uuid, DisplayName = vm.name_label });
            // The 'After' process waits for a file, so the job still runs while its VM statuses are read.
            string gate = Path.Combine(_server.Env.Root, "gate-" + job.UniqueID);
            Directory.CreateDirectory(gate);
            string script = Path.Combine(gate, "after.sh");
            File.WriteAllText(script, "#!/bin/sh\ntouch waiting\nwhile [ ! -f go ]; do sleep 0.1; done\n");
            // The script is started directly as the task's process, so it needs the execute bit.
            // Waiting for chmod ensures the bit is set before the job can run it.
            Process.Start(new ProcessStartInfo("chmod", "+x \"" + script + "\"") { UseShellExecute = false }).WaitForExit();
            job.SetTasks(new List<string> { new ObmenoTask { Process = script, WorkingFolder = gate, WaitForCompletion = true }.Serialize() }, false);
            // Saved before the route is called, because the route names the job only by its
            // UniqueID.
            JobManager.SaveJob(job);

            var api = ObmenoAPIConnection.Instance;
            Assert.True(await api.InitAsync(_server.Url));
            JobStatus started = null, complete = null;
            int updates = 0;
            // Handlers are attached before the POST so JobStart is not missed. Each filters on
            // this job's id because ObmenoAPIConnection.Instance is shared by every test.
            api.JobStart += (s, st) => { if (st.JobUniqueId == job.UniqueID) started = st; };
            api.JobUpdate += (s, st) => { if (st.JobUniqueId == job.UniqueID) updates++; };
            api.JobComplete += (s, st) => { if (st.JobUniqueId == job.UniqueID) complete = st; };
            string error = null;

            // A null body is posted. The two false values travel as path segments of the route.
            await RESTHelpers.ExecutePost<string>(api.HTTPClient, $"api/processing/{job.UniqueID}/{false}/{false}", null, e => error = e);
            Assert.Null(error);
            await Until(() => File.Exists(Path.Combine(gate, "waiting")));
            List<VMStatus> statuses = null;
            // Read while the script blocks, so the job still has a processor and must report
            // exactly the one included VM.
            await RESTHelpers.ExecuteGet<List<VMStatus>>(api.HTTPClient, "api/vmprocessing/" + job.UniqueID, (s, l) => statuses = l, e => error = e);
            Assert.Equal(vm.uuid, Assert.Single(statuses).VMUUID);
            File.WriteAllText(Path.Combine(gate, "go"), "");

            await Until(() => complete != null);
            Assert.NotNull(started);
            Assert.True(updates > 0);
            Assert.True(complete.Complete);
            Assert.Equal(RunStatusEnum.Info, complete.OverallStatus);
            // Once complete the job has no processor: 404 with the message.
            await RESTHelpers.ExecuteGet<List<VMStatus>>(api.HTTPClient, "api/vmprocessing/" + job.UniqueID, null, e => error = e);
            // error receives the text of the failed response, here the 404's message.
            Assert.Equal($"There is no Processor for Job with Unique Id [{job.UniqueID}]", error);
        }

        /// <summary>
        /// The path travels in a JSON BrowseCredentials body, serialized with System.Text.Json's
        /// defaults, which keep the property name Path as declared.
        /// </summary>
        private static StringContent Body(string path) =>
            new StringContent(JsonSerializer.Serialize(new BrowseCredentials { Path = path }), Encoding.UTF8, "application/json");

        [Fact]
        public async Task TheFileRoutesListAFolderAndTestAPathForTheKeyTheClientsSend()
        {
            string folder = Path.Combine(_server.Env.Root, "browse");
            Directory.CreateDirectory(Path.Combine(folder, "sub"));
            File.WriteAllText(Path.Combine(folder, "a.txt"), "a");
            var api = ObmenoAPIConnection.Instance;
            Assert.True(await api.InitAsync(_server.Url));
            string error = null;

            FileSystemEntries entries = null;
            await RESTHelpers.ExecutePost<FileSystemEntries>(api.HTTPClient, "api/fs", (s, e) => entries = e, e => error = e, Body(folder));
            Assert.Null(error);
            // Names are sorted before comparing, so the test does not depend on the listing order.
            Assert.Equal(new[] { "a.txt", "sub" }, entries.Items.Select(i => i.Name).OrderBy(n => n));
            Assert.True(entries.Items.Single(i => i.Name == "sub").IsFolder);
            // Credentials in a query string are not taken: a GET lists nothing.
            entries = null;
            await RESTHelpers.ExecuteGet<FileSystemEntries>(api.HTTPClient, "api/fs?Path=" + Uri.EscapeDataString(folder), (s, e) => entries = e, e => error = e);
            Assert.Null(entries);
            Assert.NotNull(error);

            PathTestResult test = null;
            await RESTHelpers.ExecutePost<PathTestResult>(api.HTTPClient, "api/fs/testpath", (s, r) => test = r, e => error = e, Body(folder));
            // The result's ToString() is the assertion message, so a failed check shows what the
            // path test reported.
            Assert.True(test.Success, test.ToString());
            await RESTHelpers.ExecutePost<PathTestResult>(api.HTTPClient, "api/fs/testpath", (s, r) => test = r, e => error = e, Body(Path.Combine(folder, "missing")));
            Assert.False(test.Success, test.ToString());

            using (var client = RESTHelpers.GetHTTPClient(_server.Url))
            {
                // Remove comes first because Add on a header that already exists appends a second
                // value instead of replacing it. A wrong key, rather than a missing one, is what
                // gets checked.
                client.DefaultRequestHeaders.Remove("API_KEY");
                client.DefaultRequestHeaders.Add("API_KEY", "another key");
                await RESTHelpers.ExecutePost<FileSystemEntries>(client, "api/fs", null, e => error = e, Body(folder));
                Assert.Equal("The API_KEY header is missing or not valid", error);
            }
        }
    }
}
