/*
 * Drives the location and server-connection screens on an STA thread of their own, against an API
 * host that the class fixture starts once for all tests of the class and stops on disposal. Each
 * test builds its screens inside OnUIThread, which runs posted continuations from a private queue
 * and hands each new modal dialog to a callback before clicking its default button. The callback
 * gets the same WaitFor, so it can keep the queue moving while its dialog is open. Private fields,
 * properties and handlers are reached by name through Get and Call.
 */
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Configuration;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using BrightIdeasSoftware;
using Obmeno.API.Host;
using Obmeno.APIInteraction;
using Obmeno.Core.Models.MultiFSBrowser;
using Obmeno.Core.Settings;
using Obmeno.Core.Tests;
using Xunit;

namespace Obmeno.Desktop.Tests
{
    /// <summary>
    /// D14: a saved location added, tested (api/fs/testpath) and removed through its screens, and a
    /// folder listed by the folder browser (api/fs), against the API server started in this process
    /// as its service starts it; D13: the server connection dialog allows OK only after a passed test.
    /// </summary>
    public class LocationScreenTests : IClassFixture<LocationScreenTests.ApiServer>
    {
        /// <summary>
        /// The API server started once in this process as its service starts it, over the core
        /// tests' temp folders and sshd.
        /// </summary>
        public sealed class ApiServer : IDisposable
        {
            public CoreEnvironment Env { get; } = new CoreEnvironment();
            private readonly HostService _host = new HostService();

            public ApiServer()
            {
                // The host's settings object is found by reflection on its assembly; Port and
                // APIHostURL each take a port free at this moment, and both are written before
                // Start.
                var settings = (ApplicationSettingsBase)typeof(HostService).Assembly.GetType("Obmeno.API.Host.My.MySettings").GetProperty("Default").GetValue(null);
                settings["Port"] = CoreEnvironment.FreePort();
                settings["APIHostURL"] = "http://localhost:" + CoreEnvironment.FreePort();
                _host.Start();
                // Blocks on the connection singleton's initialisation against the host URL, so
                // every test of the class starts with it done; a false result fails the fixture.
                Assert.True(ObmenoAPIConnection.Instance.InitAsync((string)settings["APIHostURL"]).Result);
            }

            public void Dispose()
            {
                _host.Stop();
                ObmenoCoreSettings.ReloadSettings();
                Env.Dispose();
            }
        }

        private readonly CoreEnvironment _env;

        public LocationScreenTests(ApiServer server)
        {
            _env = server.Env;
            // Runs before each test: both variables point under the fixture's root, and
            // ReloadSettings comes after them so the settings are read with these values.
            Environment.SetEnvironmentVariable("XDG_DATA_HOME", Path.Combine(_env.Root, "data"));
            Environment.SetEnvironmentVariable("XENAPI_STUB_POOL", Path.Combine(_env.Root, "pool"));
            ObmenoCoreSettings.ReloadSettings();
        }

        /// <summary>
        /// Looks up an instance field of that name, public or not, and falls back to a property of
        /// the same name; a field whose value is null also falls through to the property lookup,
        /// which throws NullReferenceException when no such property exists.
        /// </summary>
        private static T Get<T>(object target, string name) =>
            (T)(target.GetType().GetField(name, BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.Instance)?.GetValue(target)
                ?? target.GetType().GetProperty(name, BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.Instance).GetValue(target));

        /// <summary>
        /// Invokes an instance method by name whatever its visibility; handlers are passed (null,
        /// EventArgs.Empty) as sender and arguments, and a name with several overloads makes
        /// GetMethod throw AmbiguousMatchException.
        /// </summary>
        private static object Call(object target, string name, params object[] args) =>
            target.GetType().GetMethod(name, BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.Instance).Invoke(target, args);

        /// <summary>
        /// Only Post is overridden: posted continuations wait in Work until WaitFor runs them on
        /// the UI thread, while Send keeps the base behaviour of running at once.
        /// </summary>
        private sealed class QueueContext : SynchronizationContext
        {
            public readonly ConcurrentQueue<Action> Work = new ConcurrentQueue<Action>();
            public override void Post(SendOrPostCallback d, object state) => Work.Enqueue(() => d(state));
        }

        /// <summary>
        /// Runs on a UI thread of its own whose awaits come back through a queue that WaitFor works
        /// off; each modal dialog is handed once to dialog, then answered with its default button.
        /// </summary>
        private static void OnUIThread(Action<Func<Func<bool>, bool>> action, Action<Form, Func<Func<bool>, bool>> dialog)
        {
            Exception error = null;
            var thread = new Thread(() =>
            {
                // Turned off so that creating controls does not replace the queue context with the
                // Windows Forms one.
                WindowsFormsSynchronizationContext.AutoInstall = false;
                var queue = new QueueContext();
                SynchronizationContext.SetSynchronizationContext(queue);
                // Each modal form enters seen on its first tick, so a nested tick raised by
                // DoEvents inside the callback never hands the same dialog over twice.
                var seen = new HashSet<Form>();
                var timer = new System.Windows.Forms.Timer { Interval = 200 };
                timer.Tick += (s, e) =>
                {
                    foreach (var f in Application.OpenForms.Cast<Form>().Where(f => f.Modal && seen.Add(f)).ToList())
                    {
                        dialog(f, WaitFor);
                        // A dialog the callback already closed is left alone; one still shown gets
                        // its AcceptButton clicked, and a form without one is not clicked.
                        if (f.Visible) (f.AcceptButton as IButtonControl)?.PerformClick();
                    }
                };
                timer.Start();
                bool WaitFor(Func<bool> condition)
                {
                    // Gives the condition up to 60 seconds; each round drains the posted work,
                    // lets pending window messages run and sleeps 50 ms, and the final check is
                    // returned, so false means time ran out.
                    var end = DateTime.Now.AddSeconds(60);
                    while (!condition() && DateTime.Now < end)
                    {
                        while (queue.Work.TryDequeue(out var work)) work();
                        Application.DoEvents();
                        Thread.Sleep(50);
                    }
                    return condition();
                }
                // The exception is kept rather than thrown so the timer is still disposed and the
                // thread ends; the calling thread rethrows it with the original as inner
                // exception.
                try { action(WaitFor); } catch (Exception ex) { error = ex; }
                timer.Dispose();
            });
            thread.SetApartmentState(ApartmentState.STA);
            thread.Start();
            thread.Join();
            if (error != null) throw new Exception(error.Message, error);
        }

        [Fact]
        public void ALocationIsAddedTestedAndRemovedAndTheFolderBrowserListsItsFolders()
        {
            // The folder holds a subfolder, a text file and an empty .xva file, and the browser is
            // expected to list only "Debian Small" and "sub".
            string folder = Path.Combine(_env.Root, "backups");
            Directory.CreateDirectory(Path.Combine(folder, "sub"));
            File.WriteAllText(Path.Combine(folder, "notes.txt"), "not a backup");
            File.WriteAllText(Path.Combine(folder, "Debian Small.xva"), "");
            PathTestResult tested = null;
            List<string> listed = null;
            string[] backupRow = null;

            OnUIThread(waitFor =>
            {
                using (var frm = new Form())
                using (var uc = new ucSavedLocations { Dock = DockStyle.Fill })
                {
                    frm.Controls.Add(uc);
                    frm.Show();
                    uc.Initialize();
                    // The add handler opens the edit dialog modally; the dialog callback below
                    // fills and confirms it, so by the next line exactly one saved location has
                    // this root path.
                    Call(uc, "kbtnAdd_Click", null, EventArgs.Empty);
                    var location = ObmenoCoreSettings.Instance.SavedLocations.Single(l => l.RootPath == folder);
                    Assert.True(Guid.TryParse(location.Id, out _));
                    Assert.True(location.IsLocalFileSystem);
                    Assert.Contains(location, Get<ObjectListView>(uc, "olvSavedLocations").Objects.Cast<SavedLocation>());

                    // The remove handler acts on the list's selection, so the new location is
                    // selected first.
                    Get<ObjectListView>(uc, "olvSavedLocations").SelectedObject = location;
                    Call(uc, "kbtnRemove_Click", null, EventArgs.Empty);
                    Assert.DoesNotContain(location, ObmenoCoreSettings.Instance.SavedLocations);
                }

                using (var browser = new frmLocalFolderBrowser())
                {
                    browser.Initialize(folder, "", false);
                    browser.Show();
                    var lv = Get<ListView>(Get<ucFileBrowser>(browser, "ucSSHBrowser"), "lvBrowse");
                    Assert.True(waitFor(() => lv.Items.Count > 0));
                    listed = lv.Items.Cast<ListViewItem>().Select(i => i.Text).ToList();
                    backupRow = lv.Items.Cast<ListViewItem>().Single(i => i.Text == "Debian Small").SubItems.Cast<ListViewItem.ListViewSubItem>().Select(c => c.Text).Take(3).ToArray();
                    Assert.Equal(folder, browser.SelectedBasePath);
                }
            }, (f, waitFor) =>
            {
                // Only the edit dialog is worked on; any other modal form just gets its default
                // button from the timer.
                if (!(f is frmSavedLocationEdit edit)) return;
                // The control bar shows its buttons left to right as designed: OK, then Cancel.
                var bar = Get<WizardControlBar>(edit, "wizControl");
                Assert.True(Get<Control>(bar, "kbtnOK").Left < Get<Control>(bar, "kbtnCancel").Left);
                var location = Get<LocalLocationConfiguration>(edit, "ucLocation");
                location.RootPath = folder;
                // Any continuations the path test posts wait in the queue, so it can complete only
                // while waitFor runs them.
                var test = location.CheckPathAsync(true);
                Assert.True(waitFor(() => test.IsCompleted));
                tested = test.Result;
                // The result form is built but never shown; its list must hold one row per test
                // result.
                using (var result = new frmLocalLocationTest(tested))
                    Assert.Equal(tested.Tests.Count, Get<ListView>(Get<Control>(result, "ucLocationTest"), "lvResults").Items.Count);
                // Confirms through the OK handler directly; if that closes the dialog, the timer
                // clicks nothing more.
                Call(edit, "wizControl_OKClicked");
            });

            Assert.True(tested.Success);
            Assert.Contains(tested.Tests, t => t.TestName.StartsWith("Write test") && t.Status == true);
            // After the removal the saved settings file must no longer mention the folder.
            Assert.DoesNotContain(folder, File.ReadAllText(ObmenoCoreSettings.SettingsFile));
            Assert.Equal(new[] { "Debian Small", "sub" }, listed.OrderBy(n => n, StringComparer.Ordinal));
            // Name, Type, Ext, as the columns read.
            Assert.Equal(new[] { "Debian Small", "Backup", ".xva" }, backupRow);
        }
    
        [Fact]
        public void TheServerConnectionDialogAllowsOKOnlyAfterAPassedTest()
        {
            var server = new Obmeno.Core.Jobs.ServerDetails { ServerAddress = "localhost", Port = 8580, UserName = "root", Password = "wrong",
                SSHPort = _env.SSHPort, SSHUserName = Environment.UserName, SSHKeyFile = _env.SSHKeyFile };
            var results = new List<bool>();
            OnUIThread(waitFor =>
            {
                using (var frm = new GetServerDetailsType(server))
                {
                    frm.Show();
                    var details = Get<StandardServerDetails>(frm, "serverDetails");
                    // OKEnabled is read after each completed test: the wrong password must leave
                    // OK disabled and the right one enable it, giving false then true.
                    foreach (var password in new[] { "wrong", "xenstub" })
                    {
                        details.Password = password;
                        var test = details.PerformTestAsync(true, true);
                        Assert.True(waitFor(() => test.IsCompleted));
                        results.Add(Get<DialogControlBar>(frm, "dlgControl").OKEnabled);
                    }
                    // GetServerDetails must hand back the password of the last, passed test.
                    Assert.Equal("xenstub", ((Obmeno.Core.Jobs.ServerDetails)Call(frm, "GetServerDetails")).Password);
                }
            }, (f, waitFor) => { });
            Assert.Equal(new[] { false, true }, results);
        }
    }
}
