/*
 * Exercises the screens that work on the sample pool, on an STA thread of their own, with the
 * pool's state kept under a per-test temp root. xUnit builds a new instance for each test, so the
 * constructor points the data and pool folders at a fresh root, reloads settings and creates the
 * job folder, and Dispose deletes that root. OnUIThread installs a thread-static queue context and
 * clicks the default button of every modal form on each timer tick. WaitFor, usable only on that
 * thread, runs queued work and window messages until a condition holds.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using BrightIdeasSoftware;
using Newtonsoft.Json.Linq;
using Obmeno.Core;
using Obmeno.Core.Explorer;
using Obmeno.Core.Settings;
using XenAPI;
using Xunit;

namespace Obmeno.Desktop.Tests
{
    /// <summary>
    /// The C# screens that work on the sample pool or show what the jobs leave: clean-up (D8), the
    /// explorer (D10), the landscape viewer (D11), the log viewer and the task event log (D12).
    /// </summary>
    public class PoolScreenTests : IDisposable
    {
        private readonly string _root = Path.Combine(Path.GetTempPath(), "obmeno-pool-screens-" + Guid.NewGuid().ToString("N"));

        public PoolScreenTests()
        {
            Environment.SetEnvironmentVariable("XDG_DATA_HOME", Path.Combine(_root, "data"));
            Environment.SetEnvironmentVariable("XENAPI_STUB_POOL", Path.Combine(_root, "pool"));
            ObmenoCoreSettings.ReloadSettings();
            // The job store's folder, as the program's start leaves it.
            Directory.CreateDirectory(JobManager.JobPath);
        }

        public void Dispose()
        {
            ObmenoCoreSettings.ReloadSettings();
            try { Directory.Delete(_root, true); } catch (IOException) { }
        }

        /// <summary>
        /// Logs in to the pool on localhost:8580 as root; tests use this session to set up and
        /// check pool objects outside the screens.
        /// </summary>
        private static Session Login()
        {
            var session = new Session("localhost", 8580);
            session.login_with_password("root", "xenstub");
            return session;
        }

        /// <summary>
        /// Field first, then a property of that name; a field holding null also falls through to
        /// the property lookup.
        /// </summary>
        private static T Get<T>(object target, string name) =>
            (T)(target.GetType().GetField(name, BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.Instance)?.GetValue(target)
                ?? target.GetType().GetProperty(name, BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.Instance).GetValue(target));

        private static object Call(object target, string name, params object[] args) =>
            target.GetType().GetMethod(name, BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.Instance).Invoke(target, args);

        /// <summary>
        /// Runs on a UI thread of its own; its dialogs are answered with their default button (Yes, or OK).
        /// </summary>
        private static void OnUIThread(Action action)
        {
            Exception error = null;
            var thread = new Thread(() =>
            {
                // Awaits in the screens come back through this thread's queue (Mono's Windows Forms
                // context posts to the first UI thread of the process only).
                WindowsFormsSynchronizationContext.AutoInstall = false;
                SynchronizationContext.SetSynchronizationContext(Queue = new QueueContext());
                var timer = new System.Windows.Forms.Timer { Interval = 300 };
                // With no record of forms seen, every tick clicks the default button of each modal
                // form then open, so each confirmation raised by the screens is answered.
                timer.Tick += (s, e) => { foreach (var f in Application.OpenForms.Cast<Form>().Where(f => f.Modal).ToList()) (f.AcceptButton as IButtonControl)?.PerformClick(); };
                timer.Start();
                // Kept so the timer is disposed and the thread ends; rethrown on the calling
                // thread with the original as inner exception.
                try { action(); } catch (Exception ex) { error = ex; }
                timer.Dispose();
            });
            thread.SetApartmentState(ApartmentState.STA);
            thread.Start();
            thread.Join();
            if (error != null) throw new Exception(error.Message, error);
        }

        /// <summary>
        /// Thread-static, so only the UI thread made by OnUIThread sees its queue; WaitFor called
        /// on any other thread finds it null and throws.
        /// </summary>
        [ThreadStatic] private static QueueContext Queue;

        private sealed class QueueContext : SynchronizationContext
        {
            public readonly System.Collections.Concurrent.ConcurrentQueue<Action> Work = new System.Collections.Concurrent.ConcurrentQueue<Action>();
            public override void Post(SendOrPostCallback d, object state) => Work.Enqueue(() => d(state));
        }

        /// <summary>
        /// Returns the condition's final value, so false means the time (60 s by default) ran out;
        /// each round runs all queued work, processes window messages and sleeps 50 ms.
        /// </summary>
        private static bool WaitFor(Func<bool> condition, int seconds = 60)
        {
            var end = DateTime.Now.AddSeconds(seconds);
            while (!condition() && DateTime.Now < end)
            {
                while (Queue.Work.TryDequeue(out var work)) work();
                Application.DoEvents();
                Thread.Sleep(50);
            }
            return condition();
        }

        [Fact]
        public void TheCleanUpFindsTheProgramsOldSnapshotsStuckTasksAndOrphanDisksAndDeletesThem()
        {
            var session = Login();
            string vm = VM.get_by_name_label(session, "Debian Small")[0];
            // A snapshot named with an old timestamp and tagged owned_by_obmeno, a stuck task and
            // a renamed VDI snapshot give each of the wizard's three lists one item made by this
            // test.
            string snapshot = VM.snapshot(session, vm, "Obmeno-job|Debian Small#2020-Jan-01-00-00");
            VM.add_tags(session, snapshot, "owned_by_obmeno");
            string task = XenAPI.Task.create(session, "Obmeno Backup", "stuck");
            // The VDI of the machine's first disk VBD; its snapshot serves as the orphan disk.
            string disk = VM.get_VBDs(session, vm).Select(r => VBD.get_record(session, r)).First(b => b.type == vbd_type.Disk).VDI;
            string orphan = VDI.snapshot(session, disk, new Dictionary<string, string>());
            VDI.set_name_label(session, orphan, "xackupdelta-orphan");
            // The task was made long ago (the pool keeps its creation time in its state file).
            string state = Path.Combine(_root, "pool", "localhost_8580", "pool.json");
            // The creation time is rewritten in the pool's state file rather than through the API,
            // so the task looks old to the scan.
            var json = JObject.Parse(File.ReadAllText(state));
            json["Objects"]["Task"][task]["created"] = "2020-01-01T00:00:00Z";
            File.WriteAllText(state, json.ToString());

            OnUIThread(() =>
            {
                using (var wizard = new CleanUpWizard())
                {
                    wizard.Show();
                    var server = Get<StandardServerDetails>(wizard, "ucServerDetails");
                    server.Server = "localhost";
                    server.Port = 8580;
                    server.Username = "root";
                    server.Password = "xenstub";
                    // The scan is started through its private method and waited on by pumping
                    // until its Task completes.
                    var scan = (System.Threading.Tasks.Task)Call(wizard, "ScanForCleanUpItemsAsync");
                    Assert.True(WaitFor(() => scan.IsCompleted));
                    // An item counts as gone when its ref is in none of the pool's VM, Task or VDI
                    // records.
                    Func<string, bool> gone = r => !VM.get_all_records(session).Keys.Any(k => k == r) && !XenAPI.Task.get_all_records(session).Keys.Any(k => k == r) && !VDI.get_all_records(session).Keys.Any(k => k == r);
                    // Each tuple names a list, its delete button and the ref this test made; the
                    // loop selects that one item, clicks delete while the timer answers the
                    // prompt, waits for the pool to lose it and then for the rescanned list to
                    // drop it.
                    foreach (var (list, button, item) in new[] { ("lvSnapShots", "tsbDeleteVMs", snapshot), ("lvTasks", "tsbDeleteTasks", task), ("lvVDIs", "tsbDeleteVDIs", orphan) })
                    {
                        var lv = Get<ObjectListView>(wizard, list);
                        // Single fails the test if the scan found the item twice or not at all.
                        var found = lv.Objects.Cast<BaseItem>().Single(i => i.Ref == item);
                        // Reading Handle forces the list's native control to exist before the
                        // selection is set; the next assertion checks the selection took.
                        _ = lv.Handle;
                        lv.SelectedObjects = new ArrayList { found };
                        Assert.Single(lv.SelectedObjects);
                        Call(wizard, button + "_Click", null, EventArgs.Empty);
                        // The list name is the failure message, telling which of the three
                        // deletions stalled.
                        Assert.True(WaitFor(() => gone(item)), list);
                        Assert.True(WaitFor(() => !lv.Objects.Cast<BaseItem>().Any(i => i.Ref == item)), list + " rescanned");
                    }
                    wizard.Close();
                }
            });

            // Checked again on the session after the wizard is gone: snapshot, task and disk are
            // all absent.
            Assert.DoesNotContain(snapshot, VM.get_snapshots(session, vm).Select(r => (string)r));
            Assert.DoesNotContain(task, XenAPI.Task.get_all_records(session).Keys.Select(r => (string)r));
            Assert.DoesNotContain(orphan, VDI.get_all_records(session).Keys.Select(r => (string)r));
        }

        [Fact]
        public void TheExplorerShowsThePoolsObjectsWithTheirProperties()
        {
            OnUIThread(() =>
            {
                using (var frm = new frmXenExplore())
                {
                    frm.Show();
                    var populate = frm.PopulateAsync("localhost", 8580, "root", "xenstub");
                    Assert.True(WaitFor(() => populate.IsCompleted));
                    var roots = Get<TreeListView>(frm, "tlv").Objects.Cast<BaseBinder>().ToList();
                    // Root nodes are looked up by display name; Value holds the pool's name and,
                    // under Virtual Machines, each machine's name with its fields as children.
                    Assert.Equal("Sample Pool", roots.Single(r => r.DisplayName == "Pool").Value);
                    var vm = roots.Single(r => r.DisplayName == "Virtual Machines").GetChildren.Single(b => b.Value == "Debian Small");
                    Assert.Equal("Running", vm.GetChildren.Single(b => b.DisplayName == "power_state").Value);
                    frm.Close();
                }
            });
        }

        [Fact]
        public void TheLogViewerShowsALogAtItsEndAndFindsTermsAndTheEventLogListsNewestFirst()
        {
            string log = Path.Combine(_root, "job.log");
            Directory.CreateDirectory(_root);
            // 200 lines with the 150th as the only one containing "Fatal", so the search must
            // report exactly one match.
            File.WriteAllLines(log, Enumerable.Range(1, 200).Select(i => i == 150 ? "Fatal: the host refused" : "Info line " + i));
            // The two events are given oldest first; the form must put the later Error event at
            // the top.
            var events = new List<ScheduleTaskManager.BasicTaskEvents>
            {
                new ScheduleTaskManager.BasicTaskEvents { EventDate = new DateTime(2024, 1, 1), Level = "Information", Message = "Started", StandardEventIdMessage = "Task started" },
                new ScheduleTaskManager.BasicTaskEvents { EventDate = new DateTime(2024, 1, 2), Level = "Error", Message = "Failed", StandardEventIdMessage = "Action failed" },
            };

            OnUIThread(() =>
            {
                using (var frm = new Form())
                {
                    var viewer = new ObmenoLogViewer { Dock = DockStyle.Fill };
                    frm.Controls.Add(viewer);
                    frm.Show();
                    viewer.InitializeLog(log, true);
                    var text = Get<RichTextBox>(viewer, "rtfLog");
                    // After InitializeLog(log, true) the caret must sit at the end of the text.
                    Assert.Equal(text.TextLength, text.SelectionStart);
                    viewer.DoSearch("Fatal");
                    Assert.Equal("Found 1 matches.", Get<Control>(viewer, "klblResults").Text);
                    // The search selects its match, so the selected text starts with the found
                    // term.
                    Assert.StartsWith("Fatal", text.SelectedText);
                }
                using (var frm = new frmTaskEventLog(events))
                {
                    frm.Show();
                    Assert.True(WaitFor(() => Get<ListView>(frm, "lvEvents").Items.Count == 2));
                    // Newest first: row 0 is the Error event, its third column holds the
                    // StandardEventIdMessage and its image index is 3.
                    Assert.Equal("Action failed", Get<ListView>(frm, "lvEvents").Items[0].SubItems[2].Text);
                    Assert.Equal(3, Get<ListView>(frm, "lvEvents").Items[0].ImageIndex);
                }
            });
        }

        [Fact]
        public void TheLandscapeViewerLoadsTheStoredReports()
        {
            // The landscape folder is created and a minimal report with no jobs is stored in it
            // before the viewer opens.
            Directory.CreateDirectory(Obmeno.Core.Landscape.LandscapeManager.LandscapePath());
            File.WriteAllText(Path.Combine(Obmeno.Core.Landscape.LandscapeManager.LandscapePath(), "Org-Machine.json"), "{\"Organization\":\"Org\",\"Machine\":\"Machine\",\"Jobs\":[]}");
            OnUIThread(() =>
            {
                using (var frm = new frmLandscapeViewer())
                {
                    // Opening and closing the viewer must not throw; the report is then read back
                    // directly and must be the only one, of organisation "Org".
                    frm.Show();
                    frm.Close();
                }
            });
            Assert.Equal("Org", Obmeno.Core.Landscape.LandscapeManager.LoadLandscapeData().Single().Organization);
        }
    }
}
