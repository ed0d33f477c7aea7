/*
 * Builds the main window entirely in code and keeps its job list in step with the job store.
 * LoadJobs rebuilds the tree on Load, after a job is saved or deleted, after each dialog closes,
 * and when a run window closes. A job run from here keeps the same BoundJob row across those
 * reloads, so its run window and RunningLocally flag survive. A bus subscription to JobStatus
 * refreshes a finished run's row on the UI thread and is dropped on FormClosed.
 */
using Melvevan.Libraries.VelviTia.ApplicationFeedback;
using Obmeno.Core;
using Obmeno.Core.Events;
using Obmeno.Core.JobProcessors;
using Obmeno.Core.Jobs;

namespace Obmeno
{
    /// <summary>
    /// The main window: the jobs of the job store in their groups (JobsTree), the notify panel, the
    /// job commands (new, edit, delete, run) and a menu that opens every other screen.
    /// </summary>
    public class frmObmeno : Form
    {
        private readonly MenuStrip mnuMain = new MenuStrip();
        private readonly NoftifyPanel ucNotify = new NoftifyPanel { Dock = DockStyle.Top, Visible = false };
        private readonly JobsTree ucJobsTree = new JobsTree { Dock = DockStyle.Fill, AutoScroll = true, EmptyListMsg = "There are no Jobs. Use Jobs > New to create one." };

        public frmObmeno()
        {
            // The licence check is read only here, so the title keeps its marker until the window
            // is created again.
            Text = Application.ProductName + (LegacyLicensingHelper.IsLicensed ? "" : " [Not Licensed]") + "   v" + Application.ProductVersion;
            ClientSize = new Size(1000, 650);
            StartPosition = FormStartPosition.CenterScreen;

            // Edit Job acts only when SelectedJob returns a BoundJob, so nothing happens with no
            // selection.
            var mnuJobs = Menu("&Jobs",
                Item("New &Backup Job...", (s, e) => NewJob(ObmenoJob.JobTypeEnum.Backup)),
                Item("New &Migration Job...", (s, e) => NewJob(ObmenoJob.JobTypeEnum.Migration)),
                Item("New Re&plication Job...", (s, e) => NewJob(ObmenoJob.JobTypeEnum.Replication)),
                new ToolStripSeparator(),
                Item("&Edit Job...", (s, e) => { if (ucJobsTree.SelectedJob() is BoundJob job) EditJob(job.BaseJob); }),
                Item("&Delete Job", (s, e) => DeleteJobs()),
                Item("&Run Job", (s, e) => RunJob()),
                Item("&Schedule Events...", (s, e) => ShowTaskEvents()),
                Item("Re&fresh", (s, e) => LoadJobs()),
                new ToolStripSeparator(),
                Item("E&xit", (s, e) => Close()));
            // Each tool opens modally through Open, which disposes it and reloads the job list
            // when it closes, so changes a tool made to jobs show at once.
            var mnuTools = Menu("&Tools",
                Item("&Restore...", (s, e) => Open(new RestoreWizard())),
                Item("E&xtract...", (s, e) => Open(new ExtractWizard())),
                Item("&Clean Up...", (s, e) => Open(new CleanUpWizard())),
                Item("&Server Utilities...", (s, e) => Open(new frmServerUtils())),
                Item("Server Connection &Test...", (s, e) => Open(new GetServerDetailsType(null))),
                Item("&Folder Browser...", (s, e) => { var frm = new frmLocalFolderBrowser(); frm.Initialize(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "", false); Open(frm); }),
                Item("Hypervisor &Explorer...", (s, e) => Open(new frmXenExplore())),
                Item("&Landscape Viewer...", (s, e) => Open(new frmLandscapeViewer())),
                Item("Lo&g Viewer...", (s, e) => ShowLog()));
            var mnuSettings = Menu("&Settings",
                Item("Saved &Servers...", (s, e) => ShowSavedServers()),
                Item("Saved &Locations...", (s, e) => ShowSavedLocations()),
                Item("&E-mail Defaults...", (s, e) => ShowEmailDefaults()),
                Item("L&icensing...", (s, e) => Open(new frmLicensing())));
            var mnuHelp = Menu("&Help", Item("&About...", (s, e) => Open(new Melvevan.Libraries.VelviTia.UI.frmAbout())));
            mnuMain.Items.AddRange(new ToolStripItem[] { mnuJobs, mnuTools, mnuSettings, mnuHelp });

            // WinForms docks in reverse order of adding. The menu, added last, takes the top edge,
            // the notify panel sits under it, and the tree fills what is left.
            Controls.Add(ucJobsTree);
            Controls.Add(ucNotify);
            Controls.Add(mnuMain);
            MainMenuStrip = mnuMain;

            Load += (s, e) => LoadJobs();
            FormClosing += frmObmeno_FormClosing;
            // The bus holds a reference to this handler. Removing it on FormClosed stops a closed
            // window from staying referenced and being called.
            EventBus.Instance.Subscribe<JobStatus>(OnJobStatus);
            FormClosed += (s, e) => EventBus.Instance.Unsubscribe<JobStatus>(OnJobStatus);
        }

        /// <summary>
        /// The engine's status of a job run in this process: once it is complete, the job's row
        /// shows its result from the store while its run window stays open.
        /// </summary>
        private void OnJobStatus(JobStatus status)
        {
            // BeginInvoke queues the update onto the UI thread and returns at once. It needs a
            // window handle, so incomplete statuses and any that arrive before the handle exists
            // are dropped.
            if (!status.Complete || !IsHandleCreated) return;
            BeginInvoke((Action)(() =>
            {
                // Only a row flagged RunningLocally is touched, so a status for a job not started
                // here, or one already handled, changes nothing. BaseJob keeps its old value when
                // GetJob returns null.
                var job = ucJobsTree.Jobs()?.FirstOrDefault(j => j.UniqueId == status.JobUniqueId && j.RunningLocally);
                if (job == null) return;
                job.RunningLocally = false;
                job.BaseJob = JobManager.GetJob(job.UniqueId) ?? job.BaseJob;
                ucJobsTree.UpdateJobDetails(job);
            }));
        }

        private static ToolStripMenuItem Menu(string text, params ToolStripItem[] items)
        {
            var menu = new ToolStripMenuItem(text);
            menu.DropDownItems.AddRange(items);
            return menu;
        }

        private static ToolStripMenuItem Item(string text, EventHandler onClick) => new ToolStripMenuItem(text, null, onClick);

        /// <summary>
        /// Fills the job list from the job store.
        /// </summary>
        private void LoadJobs()
        {
            try
            {
                // Jobs running from this window keep their run window.
                var running = ucJobsTree.Jobs()?.Where(j => j.ProcForm != null).ToDictionary(j => j.UniqueId) ?? new Dictionary<string, BoundJob>();
                // A store job whose id matches a row with an open run window reuses that row,
                // keeping its ProcForm and RunningLocally; every other job gets a fresh BoundJob.
                // The stored job uses UniqueID, while the row uses UniqueId.
                var jobs = JobManager.GetJobs().Select(j => running.TryGetValue(j.UniqueID, out var r) ? r : new BoundJob(j)).ToList();
                ucJobsTree.PopulateTree(null, jobs);
                ucJobsTree.ExpandAll();
                // Each row then gathers its job's state and schedule (next run) in the background.
                foreach (var job in jobs) ucJobsTree.UpdateJobDetails(job);
                // A successful load clears any error the notify panel still shows from an earlier
                // failed load.
                ucNotify.Clear();
            }
            catch (Exception ex)
            {
                // The failure is shown in the notify panel and is also logged and passed to the
                // error handler; allowContinue keeps the program running.
                ucNotify.SetException(ex);
                ExceptionHelper.HandleError(ex, allowContinue: true);
            }
        }

        private void NewJob(ObmenoJob.JobTypeEnum type) => EditJob(new ObmenoJob(type));

        /// <summary>
        /// Opens the job's wizard and saves the job it returns through the job store.
        /// </summary>
        private void EditJob(ObmenoJob job)
        {
            ObmenoJob result = null;
            // Groups are asked of the tree only once it holds a job list; before that the wizard
            // gets an empty list.
            var groups = ucJobsTree.Jobs() == null ? new List<string>() : ucJobsTree.Groups();
            // The backup and migration wizards take a second Initialize argument, passed as null.
            // Any other job type opens nothing and leaves result null.
            switch (job.JobType)
            {
                case ObmenoJob.JobTypeEnum.Backup:
                    using (var wizard = new JobWizard { AvailableGroups = groups })
                    {
                        wizard.Initialize(job, null);
                        if (wizard.ShowDialog(this) == DialogResult.OK) result = wizard.Job;
                    }
                    break;
                case ObmenoJob.JobTypeEnum.Migration:
                    using (var wizard = new MigrationWizard { AvailableGroups = groups })
                    {
                        wizard.Initialize(job, null);
                        if (wizard.ShowDialog(this) == DialogResult.OK) result = wizard.Job;
                    }
                    break;
                case ObmenoJob.JobTypeEnum.Replication:
                    using (var wizard = new ReplicationWizard { AvailableGroups = groups })
                    {
                        wizard.Initialize(job);
                        if (wizard.ShowDialog(this) == DialogResult.OK) result = wizard.Job;
                    }
                    break;
            }
            // A cancelled wizard leaves result null, so neither the store nor the list is touched.
            if (result != null)
            {
                JobManager.SaveJob(result);
                LoadJobs();
            }
        }

        private void DeleteJobs()
        {
            var jobs = ucJobsTree.SelectedJobs();
            if (jobs.Count == 0) return;
            // One running job in the selection blocks the whole delete, and nothing is removed.
            if (jobs.Any(j => j.IsRunning))
            {
                DialogProxy.ShowOK("A selected Job is running", "Delete Job", "Running jobs must be completed or aborted before they can be deleted.", MessageBoxIcon.Information);
                return;
            }
            if (DialogProxy.ShowYesNo($"Delete {jobs.Count} Job(s)?", "Delete Job", string.Join(Environment.NewLine, jobs.Select(j => j.DisplayName)), MessageBoxIcon.Question) != DialogResult.Yes) return;
            // Each job's schedule is removed along with its stored record, and the list reloads
            // once for the whole batch.
            foreach (var job in jobs)
            {
                ScheduleTaskManager.RemoveSchedule(job.UniqueId);
                JobManager.DeleteJob(job.UniqueId);
            }
            LoadJobs();
        }

        /// <summary>
        /// Runs the selected job in its run window (the job's ProcForm while it is open).
        /// </summary>
        private void RunJob()
        {
            var job = ucJobsTree.SelectedJob();
            if (job == null) return;
            // An open run window is brought forward instead of starting a second run of the same
            // job.
            if (job.ProcForm != null)
            {
                job.ProcForm.Activate();
                return;
            }
            var frm = new ObmenoJobRunner.frmProcessing(job.UniqueId);
            // The row holds the window and RunningLocally from here on. LoadJobs keeps this row
            // across reloads, and OnJobStatus clears the flag when the run reports complete.
            job.ProcForm = frm;
            job.RunningLocally = true;
            // On close, the row drops its window and flag, and the reload shows the stored result
            // of the run.
            frm.FormClosed += (s, e) =>
            {
                job.ProcForm = null;
                job.RunningLocally = false;
                LoadJobs();
            };
            ucJobsTree.UpdateJobDetails(job);
            frm.Show(this);
        }

        private void ShowTaskEvents()
        {
            var job = ucJobsTree.SelectedJob();
            // With no job selected, the event window opens with an empty list.
            Open(new frmTaskEventLog(job == null ? new List<ScheduleTaskManager.BasicTaskEvents>() : ScheduleTaskManager.GetTaskEvents(job.UniqueId)));
        }

        private void ShowLog()
        {
            var viewer = new ObmenoLogViewer { Dock = DockStyle.Fill };
            var frm = new Form { Text = "Log Viewer", ClientSize = new Size(900, 600) };
            frm.Controls.Add(viewer);
            // The selected job's last run log, else the program's own log.
            string log = ucJobsTree.SelectedJob()?.BaseJob.LastRun?.LogFile;
            // File.Exists is false for a null path, so with no selection, no last run or a missing
            // file the program's own log opens. Loading waits until the form is shown.
            frm.Shown += (s, e) => viewer.InitializeLog(File.Exists(log) ? log : Logging.LogFile, true);
            Open(frm);
        }

        private void ShowSavedServers()
        {
            var uc = new ucSavedServers { Dock = DockStyle.Fill };
            uc.Initialize();
            Open(Host("Saved Servers", uc));
        }

        private void ShowSavedLocations()
        {
            var uc = new ucSavedLocations { Dock = DockStyle.Fill };
            uc.Initialize();
            Open(Host("Saved Locations", uc));
        }

        /// <summary>
        /// The default mail server details that new jobs start from; kept when the window closes.
        /// </summary>
        private void ShowEmailDefaults()
        {
            var settings = My.MySettings.Default;
            // Convert.ToInt32 turns the stored port into the control's int. The password is handed
            // over only in its encrypted form.
            var uc = new ucEmailDefaults { Dock = DockStyle.Fill, SMTPServer = settings.DefaultSMTPServer, FromAddress = settings.DefaultFromAddress,
                Port = Convert.ToInt32(settings.DefaultEmailPort), UserName = settings.DefaultEmailUserName, EncryptedPassword = settings.DefaultEmailPassword, UseSSL = settings.DefaultEmailUseSSL };
            var frm = Host("E-mail Defaults", uc);
            // The values are copied back and saved on FormClosed whatever closes the window; this
            // dialog has no cancel path.
            frm.FormClosed += (s, e) =>
            {
                settings.DefaultSMTPServer = uc.SMTPServer;
                settings.DefaultFromAddress = uc.FromAddress;
                settings.DefaultEmailPort = uc.Port;
                settings.DefaultEmailUserName = uc.UserName;
                settings.DefaultEmailPassword = uc.EncryptedPassword;
                settings.DefaultEmailUseSSL = uc.UseSSL;
                settings.Save();
            };
            Open(frm);
        }

        private static Form Host(string title, Control content)
        {
            var frm = new Form { Text = title, ClientSize = new Size(800, 500), StartPosition = FormStartPosition.CenterParent };
            frm.Controls.Add(content);
            return frm;
        }

        /// <summary>
        /// An exception while showing the form is reported, not rethrown. The job list reloads
        /// either way.
        /// </summary>
        private void Open(Form frm)
        {
            try
            {
                using (frm) frm.ShowDialog(this);
            }
            catch (Exception ex)
            {
                ExceptionHelper.HandleError(ex, allowContinue: true);
            }
            LoadJobs();
        }

        /// <summary>
        /// Closing asks first, and is refused while a job runs from this window.
        /// </summary>
        private void frmObmeno_FormClosing(object sender, FormClosingEventArgs e)
        {
            // A Windows shutdown or a Task Manager close goes through without the running-job
            // check or the prompt.
            if (e.CloseReason == CloseReason.WindowsShutDown || e.CloseReason == CloseReason.TaskManagerClosing) return;
            int running = ucJobsTree.Jobs()?.Count(j => j.IsRunning) ?? 0;
            if (running > 0)
            {
                DialogProxy.ShowOK($"There are {running} Job(s) still running", "Obmeno is busy", "Running jobs must be completed or Aborted before the application can be Closed", MessageBoxIcon.Information);
                e.Cancel = true;
            }
            else if (DialogProxy.ShowYesNo("Closing Obmeno", "Confirm", "Are you sure you wish to exit the application?", MessageBoxIcon.Information) != DialogResult.Yes)
                e.Cancel = true;
        }
    }
}
