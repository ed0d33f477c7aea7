/*
 * Drives the desktop program's start-up and exit steps and its main window's job list, calling
 * non-public members of Program and frmObmeno through reflection. Each test instance points the
 * XDG data and config variables at a uniquely named temp folder and reloads the settings, so each
 * test starts from empty settings; Dispose reloads them again and deletes the folder. UI work runs
 * on a separate STA thread that closes any form that opens meanwhile, so dialogs shown at start-up
 * do not block the test.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using Obmeno.Core;
using Obmeno.Core.Jobs;
using Obmeno.Core.Settings;
using Xunit;

namespace Obmeno.Desktop.Tests
{
    /// <summary>
    /// The desktop program's start-up and exit (D1) and its main window's job list (D2), through
    /// Program and frmObmeno, in a temporary data and settings folder.
    /// </summary>
    public class DesktopTests : IDisposable
    {
        private readonly string _root = Path.Combine(Path.GetTempPath(), "obmeno-desktop-tests-" + Guid.NewGuid().ToString("N"));
        /// <summary>
        /// Looked up by name in the assembly that holds frmObmeno; Invoke calls its non-public
        /// static methods through this type.
        /// </summary>
        private static readonly Type Program = typeof(frmObmeno).Assembly.GetType("Obmeno.Program");

        public DesktopTests()
        {
            // Both variables are set before ReloadSettings, so the reload reads from the new
            // folders.
            Environment.SetEnvironmentVariable("XDG_DATA_HOME", Path.Combine(_root, "data"));
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(_root, "config"));
            ObmenoCoreSettings.ReloadSettings();
            // The job store makes its folder once a process; other tests may have come first.
            Directory.CreateDirectory(JobManager.JobPath);
        }

        public void Dispose()
        {
            ObmenoCoreSettings.ReloadSettings();
            // An IOException while deleting is ignored, so a leftover file does not fail the test.
            try { Directory.Delete(_root, true); } catch (IOException) { }
        }

        /// <summary>
        /// Runs on a UI thread of its own; dialogs it opens (the API server is not running here) are
        /// closed as they appear.
        /// </summary>
        private static void OnUIThread(Action action)
        {
            // The action's exception is caught on its thread and rethrown here after Join, since
            // an exception left on another thread would not reach xUnit.
            Exception error = null;
            var thread = new Thread(() =>
            {
                // After 500 ms, and every 500 ms from then on, each open form is told to close
                // through BeginInvoke, so the close runs on the form's own thread; the timer is
                // disposed once the action returns.
                using (new System.Threading.Timer(_ => { foreach (var f in Application.OpenForms.Cast<Form>().ToList()) f.BeginInvoke((Action)f.Close); }, null, 500, 500))
                    try { action(); } catch (Exception ex) { error = ex; }
            });
            // Windows Forms controls need a single-threaded apartment.
            thread.SetApartmentState(ApartmentState.STA);
            thread.Start();
            thread.Join();
            if (error != null) throw error;
        }

        /// <summary>
        /// A method name that does not exist makes GetMethod return null and the call throw.
        /// </summary>
        private static void Invoke(string method, params object[] args) =>
            Program.GetMethod(method, BindingFlags.NonPublic | BindingFlags.Static).Invoke(null, args);

        [Fact]
        public void StartUpMovesAndConvertsTheSettingsGivesIdsAndExitTrimsTheRecentLists()
        {
            // Settings of the older kind: the per-user XML file.
            string oldFile = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Melvevan", "Obmeno", "user.config");
            Directory.CreateDirectory(Path.GetDirectoryName(oldFile));
            // A minimal settings file of the older kind with a single ProductCode entry.
            File.WriteAllText(oldFile, "<?xml version=\"1.0\"?><DocumentElement><Settings><Name>ProductCode</Name><SerializedValue>OLD-CODE</SerializedValue></Settings></DocumentElement>");

            OnUIThread(() => Invoke("PerformStartupActions"));

            // Start-up removed the older file, wrote the settings as JSON (the file starts with
            // "{") and kept the product code.
            Assert.False(File.Exists(oldFile));
            Assert.StartsWith("{", File.ReadAllText(ObmenoCoreSettings.SettingsFile));
            Assert.Equal("OLD-CODE", ObmenoCoreSettings.Instance.ProductCode);

            // Saved servers and locations from before ids, and more recent paths than are kept.
            var settings = ObmenoCoreSettings.Instance;
            // An id of "0" and a null id, which the next start-up must replace with GUIDs.
            settings.SavedServers.Add(new SavedServer { Server = "localhost", Id = "0" });
            settings.SavedLocations.Add(new SavedLocation { RootPath = "/backups", Id = null });
            // Thirteen paths; after exit only the last ten remain, /store4 to /store13.
            settings.StorageLocations.AddRange(Enumerable.Range(1, 13).Select(i => "/store" + i));
            settings.Save();
            ObmenoCoreSettings.ReloadSettings();

            OnUIThread(() => Invoke("PerformStartupActions"));
            // The exit handler is called directly on the test thread with a null sender.
            Invoke("CurrentDomain_ProcessExit", null, EventArgs.Empty);
            ObmenoCoreSettings.ReloadSettings();

            settings = ObmenoCoreSettings.Instance;
            Assert.True(Guid.TryParse(settings.SavedServers.Single().Id, out _));
            Assert.True(Guid.TryParse(settings.SavedLocations.Single().Id, out _));
            Assert.Equal(Enumerable.Range(4, 10).Select(i => "/store" + i), settings.StorageLocations);
        }

        [Fact]
        public void TheMainWindowListsTheJobsOfTheStoreInTheirGroups()
        {
            // Three jobs in two groups: two in Production and one in Development.
            JobManager.SaveJob(new ObmenoJob(ObmenoJob.JobTypeEnum.Backup) { DisplayName = "Web", Group = "Production" });
            JobManager.SaveJob(new ObmenoJob(ObmenoJob.JobTypeEnum.Migration) { DisplayName = "Move", Group = "Production" });
            var agent = new ObmenoJob(ObmenoJob.JobTypeEnum.Backup) { DisplayName = "Agent", Group = "Development" };
            JobManager.SaveJob(agent);

            var shown = new Dictionary<string, List<string>>();
            OnUIThread(() =>
            {
                using (var frm = new frmObmeno())
                {
                    // LoadJobs fills the window's JobsTree from the job store.
                    typeof(frmObmeno).GetMethod("LoadJobs", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(frm, null);
                    var tree = frm.Controls.OfType<JobsTree>().Single();
                    // Job rows can sit deeper than the group row's direct children, so all
                    // descendants are searched.
                    foreach (var group in tree.Controls.OfType<JobTreeGroupRow>())
                        shown[group.Group] = Descendants(group).OfType<JobTreeJobRow>().Select(r => r.InternalId).ToList();
                }
            });

            // The keys are sorted because the order of the group rows is not part of the check.
            Assert.Equal(new[] { "Development", "Production" }, shown.Keys.OrderBy(k => k));
            Assert.Equal(new[] { agent.UniqueID }, shown["Development"]);
            Assert.Equal(2, shown["Production"].Count);
        }

        private static IEnumerable<Control> Descendants(Control control) =>
            control.Controls.Cast<Control>().SelectMany(c => new[] { c }.Concat(Descendants(c)));
    }
}
