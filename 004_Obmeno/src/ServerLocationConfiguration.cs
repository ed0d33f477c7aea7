/*
 * Provides a user control for editing a server location: root path, sub location, domain, user
 * name and password. Callers fill it through Populate, SetSavedLocations and UpdateServerDetails,
 * and read the values back through the read-only properties. The server details stored by
 * UpdateServerDetails are used by the mount test, the mount-point listing and the remote browser,
 * so they should be set before those buttons are used. The Presets button builds a menu of saved,
 * previously used and hypervisor mount locations, each of which fills fields when clicked. The
 * sub-location context menu appends placeholder tokens to the sub path text.
 */
using Krypton.Toolkit;
using System;
using Obmeno.Core;
using Obmeno.Core.Jobs;
using Obmeno.Core.Settings;
using Obmeno.Core.LocationBrowsing;
using WindowsFormsAero.TaskDialog;

using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using System.Threading.Tasks;
using Obmeno.Core.Models;
using DiscUtils.Xva;
using Obmeno.Core.Models.MultiFSBrowser;

namespace Obmeno
{
    public partial class ServerLocationConfiguration : UserControl
    {
        /// <summary>
        /// Null until UpdateServerDetails is called; it is passed as is to ServerTools and the
        /// browser form.
        /// </summary>
        private ServerDetails _serverDetails;
        /// <summary>
        /// Either list may be null, in which case its submenu is left empty.
        /// </summary>
        private List<SavedLocation> _savedPaths;
        private List<string> _commonPaths;

        public ServerLocationConfiguration()
        {
            InitializeComponent();

            // Each component's Name is set to its property name, replacing the underscored field
            // name the designer assigned.
            cmsPath.Name = nameof(cmsPath);
            AddMachineNameToolStripMenuItem.Name = nameof(AddMachineNameToolStripMenuItem);
            AddVMMachineToolStripMenuItem.Name = nameof(AddVMMachineToolStripMenuItem);
            AddPathSeparatorToolStripMenuItem.Name = nameof(AddPathSeparatorToolStripMenuItem);
            AddJobNameToolStripMenuItem.Name = nameof(AddJobNameToolStripMenuItem);
            AddGroupNameToolStripMenuItem.Name = nameof(AddGroupNameToolStripMenuItem);
            YearToolStripMenuItem.Name = nameof(YearToolStripMenuItem);
            MonthToolStripMenuItem.Name = nameof(MonthToolStripMenuItem);
            DayToolStripMenuItem.Name = nameof(DayToolStripMenuItem);
            DayOfWeekToolStripMenuItem1.Name = nameof(DayOfWeekToolStripMenuItem1);
            DayOfYearToolStripMenuItem.Name = nameof(DayOfYearToolStripMenuItem);
            CustomDateMenuItem.Name = nameof(CustomDateMenuItem);
            cmdMountTest.Name = nameof(cmdMountTest);
        }

        /// <summary>
        /// Only references are stored. Once BuildPresetMenuAsync has filled the saved and
        /// previously used submenus, calling this again does not change them, because they are
        /// filled only while empty.
        /// </summary>
        public void SetSavedLocations(List<SavedLocation> savedPaths, List<string> commonPaths)
        {
            _savedPaths = savedPaths;
            _commonPaths = commonPaths;
        }

        /// <summary>
        /// Sets all five boxes and then recomputes whether the Test button is enabled. An empty
        /// root path disables it.
        /// </summary>
        public void Populate(string rootPath, string subPath, string domain, string username, string password)
        {
            txtRootPath.Text = rootPath;
            txtLocationSubDir.Text = subPath;
            txtLocationDomain.Text = domain;
            txtLocationUserName.Text = username;
            txtLocationPassword.Text = password;
            SetUIState();
        }

        /// <summary>
        /// Clearing the hypervisor submenu makes the next Presets click query mount points again
        /// for the new server.
        /// </summary>
        public void UpdateServerDetails(ServerDetails serverDetails)
        {
            _serverDetails = serverDetails;
            HypervisorMountsToolStripMenuItem.DropDownItems.Clear();
        }

        /// <summary>
        /// The text values are read here on the UI thread before Task.Run, because WinForms
        /// controls must not be touched from the worker thread. The sub path is not part of the
        /// test.
        /// </summary>
        public async Task<LocationTestResult> CheckPathAsync()
        {
            var userName = txtLocationUserName.Text;
            var domain = txtLocationDomain.Text;
            var password = txtLocationPassword.Text;
            var rootPath = txtRootPath.Text;
            return await Task.Run(() => ServerTools.MountTest(_serverDetails, userName, domain, password, rootPath));
        }

        private void SetUIState()
        {
            cmdMountTest.Enabled = !string.IsNullOrEmpty(RootPath);
        }

        private async Task<List<MountPointInfo>> GetMountsAsync()
        {
            return await Task.Run(() => ServerTools.GetMountPointPaths(_serverDetails));
        }


        /// <summary>
        /// Each submenu is built only while it has no items, so repeated Presets clicks reuse the
        /// existing entries. The hypervisor list is rebuilt only after UpdateServerDetails clears
        /// it, or when the last query returned no mounts.
        /// </summary>
        private async Task BuildPresetMenuAsync()
        {
            // Only load up the locations from the config
            if (_savedPaths is not null && SavedLocationsToolStripMenuItem.DropDownItems.Count == 0)
            {
                foreach (var savedLocation in _savedPaths)
                {
                    var tsi = new ToolStripMenuItem($"{savedLocation.RootPath}");
                    tsi.Tag = savedLocation;
                    tsi.Click += new EventHandler((s, a) =>
                    {
                        // A saved location sets the root path and the credentials but leaves the
                        // current sub location as it is.
                        var h = (SavedLocation)((ToolStripMenuItem)s).Tag;
                        txtRootPath.Text = h.RootPath;

                        txtLocationDomain.Text = h.Domain;
                        txtLocationUserName.Text = h.Username;
                        txtLocationPassword.Text = h.Password;
                    });
                    SavedLocationsToolStripMenuItem.DropDownItems.Add(tsi);
                }
            }

            // Load up locations from former backups
            if (_commonPaths is not null && PreviouslyUsedToolStripMenuItem.DropDownItems.Count == 0)
            {
                foreach (var p in _commonPaths)
                {
                    var tsi = new ToolStripMenuItem(p);
                    tsi.Tag = p;
                    tsi.Click += new EventHandler((s, a) =>
                    {
                        // A previously used path carries only the root, so the sub location and
                        // the credentials are cleared.
                        txtRootPath.Text = (string)((ToolStripMenuItem)s).Tag;
                        txtLocationSubDir.Text = "";
                        txtLocationDomain.Text = "";
                        txtLocationUserName.Text = "";
                        txtLocationPassword.Text = "";
                    });
                    PreviouslyUsedToolStripMenuItem.DropDownItems.Add(tsi);
                }
            }

            if (HypervisorMountsToolStripMenuItem.DropDownItems.Count == 0)
            {
                // Get the SRs from all hypervisors
                var lstSRMounts = await GetMountsAsync();
                foreach (var oSR in lstSRMounts)
                {
                    var tsmi = new ToolStripMenuItem(oSR.DisplayName);
                    tsmi.Click += new EventHandler((s, args) =>
                    {
                        var clickedItem = (ToolStripMenuItem)s;
                        var mountPoint = (MountPointInfo)clickedItem.Tag;
                        // Selecting a mount replaces only the root path and re-evaluates the Test
                        // button from the new text.
                        txtRootPath.Text = mountPoint.MountPoint;
                        cmdMountTest.Enabled = !string.IsNullOrEmpty(txtRootPath.Text);
                    });
                    tsmi.Tag = oSR;
                    HypervisorMountsToolStripMenuItem.DropDownItems.Add(tsmi);

                };
            }

        }

        // Property to allow/disallow appending date functionality
        public bool AllowDateMenuItem
        {
            get
            {
                return AddDateToolStripMenuItem.Enabled;
            }
            set
            {
                AddDateToolStripMenuItem.Enabled = value;
            }
        }

        // Property to return Root Path which is currently entered
        public string RootPath
        {
            get
            {
                return txtRootPath.Text;
            }
        }

        // Property to return Sub Path which is currently entered
        public string SubPath
        {
            get
            {
                return txtLocationSubDir.Text;
            }
        }

        public string Domain
        {
            get
            {
                return txtLocationDomain.Text;
            }
        }

        public string UserName
        {
            get
            {
                return txtLocationUserName.Text;
            }
        }

        public string Password
        {
            get
            {
                return txtLocationPassword.Text;
            }
        }

        // Property to return location type based on the Root Path entered
        public AccessibilityTypeEnum LocationType
        {
            // Recomputed from the current root path text on every read, so it follows any edit
            // without caching.
            get
            {
                return PathInfo.GetAccessibilityType(RootPath);
            }
        }

        /// <summary>
        /// The control that opened the menu is kept in Tag for handlers to consult. The append
        /// handlers below write through AsTextBox instead.
        /// </summary>
        private void cmsPath_Opening(object sender, CancelEventArgs e)
        {
            // So event handlers know which textbox we were called from..
            cmsPath.Tag = cmsPath.SourceControl;
        }

        /// <summary>
        /// All token handlers append to the end of the sub-location text, not at the caret.
        /// </summary>
        KryptonTextBox AsTextBox()
        {
            return (KryptonTextBox)txtLocationSubDir;
        }

        private void AddMachineToolStripMenuItem_Click(object sender, EventArgs e)
        {
            AsTextBox().AppendText("#VM#");
        }

        private void AddPathSeparatorToolStripMenuItem_Click(object sender, EventArgs e)
        {
            AsTextBox().AppendText("\\");
        }

        private void AddJobNameToolStripMenuItem_Click(object sender, EventArgs e)
        {
            AsTextBox().AppendText("#J#");
        }

        private void AddGroupNameToolStripMenuItemToolStripMenuItem_Click(object sender, EventArgs e)
        {
            AsTextBox().AppendText("#G#");
        }

        /// <summary>
        /// For example, choosing Year and then Path Separator on an empty box gives "%yyyy%\".
        /// </summary>
        private void YearToolStripMenuItem_Click(object sender, EventArgs e)
        {
            AsTextBox().AppendText("%yyyy%");
        }

        private void MonthToolStripMenuItem_Click(object sender, EventArgs e)
        {
            AsTextBox().AppendText("%MMM%");
        }

        private void DayToolStripMenuItem_Click(object sender, EventArgs e)
        {
            AsTextBox().AppendText("%ddd%");
        }

        private void CustomDateMenuItem_Click(object sender, EventArgs e)
        {
            AsTextBox().AppendText("%dd-MMM-yyyy hh:mm:ss%");
        }

        private void AddMachineNameToolStripMenuItem_Click(object sender, EventArgs e)
        {
            AsTextBox().AppendText("#M#");
        }

        private void DayOfYearToolStripMenuItem_Click(object sender, EventArgs e)
        {
            AsTextBox().AppendText("#dy#");
        }

        private void DayOfWeekToolStripMenuItem1_Click(object sender, EventArgs e)
        {
            AsTextBox().AppendText("#dw#");
        }

        /// <summary>
        /// As an async void handler, any exception must be caught here, since nothing awaits it.
        /// The finally block restores the cursor even when the test or the dialog throws.
        /// </summary>
        private async void cmdMountTest_ClickAsync(object sender, EventArgs e)
        {
            try
            {
                Cursor.Current = Cursors.AppStarting;
                var result = await CheckPathAsync();
                // Each test entry from the server result is copied into a TestResult carrying its
                // name, message and status. This lets the local test form display the results.
                using (var f = new frmLocalLocationTest(new PathTestResult { Tests = result.Tests.Select(t => new TestResult(t.TestName) { Message = t.Message, Status = t.Status }).ToList() }))
                {
                    f.ShowDialog(this);
                }
            }

            catch (Exception ex)
            {
                DialogProxy.ShowDialogOK("Server Error", "Error", ex.Message,CommonIcon.ShieldErrorRed);
            }
            finally
            {
                Cursor.Current = Cursors.Default;
            }
        }

        /// <summary>
        /// The menu is built first and then shown at the right edge of the root path box (x = box
        /// width, y = 0).
        /// </summary>
        private async void btnRemoreBrowse_ClickAsync(object sender, EventArgs e)
        {
            try
            {
                await this.BuildPresetMenuAsync();
                cmsLocations.Show(txtRootPath, txtRootPath.Width, 0);
            }
            catch (Exception ex)
            {
                DialogProxy.ShowDialogOK("Server Error", "Error", ex.Message, CommonIcon.ShieldErrorRed);
            }
        }

        /// <summary>
        /// The browser starts from the current field values. On OK all five fields are overwritten
        /// with its selection, and on any other result they are left unchanged.
        /// </summary>
        private void btnRemoteBrowse_Click(object sender, EventArgs e)
        {
            using (var f = new frmSFTPBrowser())
            {
                f.Initialize(_serverDetails, txtRootPath.Text, txtLocationSubDir.Text, txtLocationDomain.Text, txtLocationUserName.Text, txtLocationPassword.Text, hostOnly: false, true);
                if (f.ShowDialog() == DialogResult.OK)
                {
                    txtRootPath.Text = f.SelectedBasePath;
                    txtLocationSubDir.Text = f.SelectedSubPath;
                    txtLocationDomain.Text = f.SelectedDomain;
                    txtLocationUserName.Text = f.SelectedUserName;
                    txtLocationPassword.Text = f.SelectedPassword;
                }

            }
        }
    }
}
