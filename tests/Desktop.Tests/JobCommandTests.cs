/*
 * Drives the main window through a replication job's whole life: the window's edit command opens
 * the replication wizard, a callback queued beforehand fills the wizard once its lists have loaded
 * and presses OK, then the test waits for the job's next run time, runs it from the window, waits
 * for the result and deletes it. Non-public fields, properties and methods of the forms are
 * reached by reflection through Get, Set and Call. All UI work happens on an STA thread with its
 * own synchronization context and a timer that drains that context and presses the accept button
 * of modal forms. Once the thread ends, the test checks the job as saved, that the store and the
 * scheduler no longer hold it, and that the replica pool has the new VM.
 */
using System;
using System.Collections;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Threading.Tasks;
using System.Windows.Forms;
using Melvevan.Libraries.VelviTia.Enums;
using Obmeno.Core;
using Obmeno.Core.Jobs;
using Obmeno.Core.Tests;
using Xunit;

namespace Obmeno.Desktop.Tests
{
    /// <summary>
    /// The main window's job commands (D2) on a replication job (D5): made in the replication wizard
    /// from the window's edit command with a weekly schedule (D15), listed with its next run, run in
    /// the run window (its row then shows the result), and deleted with its schedule.
    /// </summary>
    [Collection("Core")]
    public class JobCommandTests
    {
        private readonly CoreEnvironment _env;

        public JobCommandTests(CoreEnvironment env) { _env = env; }

        /// <summary>
        /// Login details of the given sample pool, with SSH details from the shared environment and
        /// the current OS user.
        /// </summary>
        private ServerDetails Server(int port) => new ServerDetails { ServerAddress = "localhost", Port = port, UserName = "root", Password = "xenstub",
            SSHPort = _env.SSHPort, SSHUserName = Environment.UserName, SSHKeyFile = _env.SSHKeyFile };

        /// <summary>
        /// Tries a non-public instance field first, then a property, public or not; a name that is
        /// neither makes GetProperty return null and the call throw.
        /// </summary>
        private static object Get(object target, string name) =>
            target.GetType().GetField(name, BindingFlags.NonPublic | BindingFlags.Instance)?.GetValue(target)
            ?? target.GetType().GetProperty(name, BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.Instance).GetValue(target);

        /// <summary>
        /// Reaches public properties only.
        /// </summary>
        private static void Set(object target, string name, object value) => target.GetType().GetProperty(name).SetValue(target, value);

        private static object Call(object target, string name, params object[] args) =>
            target.GetType().GetMethod(name, BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.Instance).Invoke(target, args);

        private static IEnumerable<Control> Descendants(Control control) =>
            control.Controls.Cast<Control>().SelectMany(c => new[] { c }.Concat(Descendants(c)));

        /// <summary>
        /// Polls for up to 120 seconds, pumping messages between checks so the UI thread's timer
        /// and queued work keep running; returns the condition's last value for the caller to
        /// assert.
        /// </summary>
        private static bool WaitFor(Func<bool> condition)
        {
            var end = DateTime.Now.AddSeconds(120);
            while (!condition() && DateTime.Now < end) { Application.DoEvents(); Thread.Sleep(50); }
            return condition();
        }

        /// <summary>
        /// Takes the awaits of the thread's screens back to it (Mono posts those of its own context
        /// to the first UI thread of the process only).
        /// </summary>
        private sealed class QueueContext : SynchronizationContext
        {
            /// <summary>
            /// Post only queues the callback; Run executes the queued callbacks on the thread that
            /// calls it, here the UI thread on each timer tick.
            /// </summary>
            private readonly ConcurrentQueue<Action> _work = new ConcurrentQueue<Action>();
            public override void Post(SendOrPostCallback d, object state) => _work.Enqueue(() => d(state));
            public void Run() { while (_work.TryDequeue(out var work)) work(); }
        }

        /// <summary>
        /// Runs on a UI thread of its own; its message boxes are answered with their default button.
        /// </summary>
        private static void OnUIThread(Action action)
        {
            Exception error = null;
            var thread = new Thread(() =>
            {
                // With AutoInstall off, Windows Forms does not replace the queue context when the
                // first control is created; the old value is restored at the end.
                bool autoInstall = WindowsFormsSynchronizationContext.AutoInstall;
                WindowsFormsSynchronizationContext.AutoInstall = false;
                var queue = new QueueContext();
                SynchronizationContext.SetSynchronizationContext(queue);
                var timer = new System.Windows.Forms.Timer { Interval = 50 };
                timer.Tick += (s, e) =>
                {
                    queue.Run();
                    // Each tick runs the queued continuations, then clicks the accept button of
                    // every modal form that has one. The forms are copied to a list first because
                    // a click can close a form and change OpenForms.
                    foreach (var f in Application.OpenForms.Cast<Form>().Where(f => f.Modal && f.AcceptButton != null).ToList()) f.AcceptButton.PerformClick();
                };
                timer.Start();
                try { action(); } catch (Exception ex) { error = ex; }
                timer.Dispose();
                WindowsFormsSynchronizationContext.AutoInstall = autoInstall;
            });
            thread.SetApartmentState(ApartmentState.STA);
            thread.Start();
            thread.Join();
            // Wrapped in a new exception with the original as inner, so the UI thread's stack
            // trace is kept.
            if (error != null) throw new Exception(error.Message, error);
        }

        [Fact]
        public void AReplicationJobIsMadeScheduledListedRunAndDeletedFromTheMainWindow()
        {
            var session = new XenAPI.Session("localhost", 8580);
            session.login_with_password("root", "xenstub");
            var web = XenAPI.VM.get_all_records(session).Values.Single(v => v.name_label == "Web Server");
            var job = new ObmenoJob(ObmenoJob.JobTypeEnum.Replication) { SourceServer = Server(8580), DisplayName = "Replicate web" };
            job.Replication.DestinationServer = Server(8581);
            job.VMs.IncludedVMs.Add(new VMInfo { UUID = web.uuid, DisplayName = web.name_label });
            // The start date is set three days earlier and the schedule runs weekly on Mondays;
            // the test expects the listed next run to equal this time exactly.
            var nextRun = new DateTime(2030, 1, 7, 8, 0, 0);
            BoundJob listed = null;

            OnUIThread(() =>
            {
                using (var frm = new frmObmeno())
                {
                    frm.Show();
                    var tree = frm.Controls.OfType<JobsTree>().Single();
                    // Queued before EditJob is called; it waits, yielding every 100 ms, until a
                    // ReplicationWizard is open and its storage list and network mappings are
                    // filled.
                    frm.BeginInvoke(new Action(async () =>
                    {
                        ReplicationWizard wizard;
                        while ((wizard = Application.OpenForms.OfType<ReplicationWizard>().FirstOrDefault()) == null
                               || ((ListView)Get(wizard, "ucSRList")).Items.Count == 0 || ((NetworkMappingList)Get(wizard, "ucNetworkMappingList")).GetMappings().Count == 0)
                            await Task.Delay(100);
                        // The wizard shows the job's single VM checked.
                        Assert.Single(((VMList)Get(wizard, "ucVMList")).CheckedVMs);
                        ((ListView)Get(wizard, "ucSRList")).Items[0].Selected = true;
                        var schedule = Get(wizard, "ucSchedule");
                        Set(Get(schedule, "chkRunOnSchedule"), "Checked", true);
                        Set(Get(schedule, "cboSchedUserName"), "SelectedIndex", 1);
                        Set(Get(schedule, "tbsPeriod"), "SelectedTab", Get(schedule, "tpWeekly"));
                        Set(Get(schedule, "ucWeeklySchedule"), "DaysOfWeek", DaysOfWeekEnum.Monday);
                        Set(Get(schedule, "kdtpStartDate"), "Value", nextRun.AddDays(-3));
                        Set(Get(schedule, "kdtpStartTime"), "Value", nextRun);
                        // Calls the wizard's OK handler; the task it returns is not awaited.
                        Call(wizard, "wizControl_OKClickedAsync");
                    }));
                    Call(frm, "EditJob", job);

                    // The tree's entry for the job, kept in an outer variable so its BaseJob can
                    // still be read after the UI thread ends.
                    listed = ((List<BoundJob>)Call(tree, "Jobs")).Single(j => j.UniqueId == job.UniqueID);
                    // NextRunString is the failure message, so a wrong time shows what the row
                    // lists.
                    Assert.True(WaitFor(() => listed.NextRun == nextRun), listed.NextRunString);

                    // A left mouse-up on the job's row selects it; RunJob and DeleteJobs act on
                    // the selection.
                    Call(Descendants(tree).OfType<JobTreeJobRow>().Single(r => r.InternalId == job.UniqueID), "OnMouseUp", new MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0));
                    Call(frm, "RunJob");
                    // RunJob opens a run window for the job, held in ProcForm.
                    Assert.NotNull(listed.ProcForm);
                    Assert.True(WaitFor(() => !listed.RunningLocally), "The run did not complete");
                    // Once the run has finished, the entry's result is "Success".
                    Assert.Equal("Success", listed.LastRunResult);
                    listed.ProcForm.Close();

                    Call(Descendants(tree).OfType<JobTreeJobRow>().Single(r => r.InternalId == job.UniqueID), "OnMouseUp", new MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0));
                    Call(frm, "DeleteJobs");
                    // Deleting takes the job out of the tree's list.
                    Assert.DoesNotContain((List<BoundJob>)Call(tree, "Jobs"), j => j.UniqueId == job.UniqueID);
                }
            });

            // The job as the wizard saved it, still on the entry after the store has dropped it.
            var saved = listed.BaseJob;
            Assert.Equal(8581, saved.Replication.DestinationServer.Port);
            // The wizard filled in two network mappings without the test setting any.
            Assert.Equal(2, saved.Replication.NetworkMap.Count);
            Assert.Null(JobManager.GetJob(job.UniqueID));
            // Deleting the job also removed its scheduled task.
            Assert.Null(ScheduleTaskManager.GetBasicTaskInfo(job.UniqueID));
            var dest = new XenAPI.Session("localhost", 8581);
            dest.login_with_password("root", "xenstub");
            // The run left a VM on the replica pool named "Replicated-Web Server~…" that is not a
            // template.
            Assert.Contains(XenAPI.VM.get_all_records(dest).Values, v => v.name_label.StartsWith("Replicated-Web Server~") && !v.is_a_template);
        }
    }
}
