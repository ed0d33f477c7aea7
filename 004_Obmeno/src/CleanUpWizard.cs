/*
 * Finds and removes leftover XenServer items through the XenAPI: snapshot VMs, old tasks and
 * orphaned or zombie VDIs. The user enters server details on the first tab and search criteria on
 * the second. Entering any of the three result tabs can trigger ScanForCleanUpItemsAsync, which
 * runs BuildSnapshotList, FindStuckTasks and FindOrphanedVDIs on a worker thread and fills the
 * three list views. The change handlers set _srcServerChanged and _needsRescan, and a successful
 * scan clears both, so the wizard rescans only after something has changed. Each Delete button
 * hands its selected rows and a per-item XenAPI action to ConfirmAndDoDeleteAsync, which asks for
 * confirmation, deletes the items one by one, reports failures together and then rescans.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Text;
using System.Threading.Tasks;
using System.Windows.Forms;
using Obmeno.Core;
using XenAPI;
using BrightIdeasSoftware;
using Melvevan.Libraries.VelviTia;
using Melvevan.Libraries.VelviTia.Extensions;
using Obmeno.Core.Settings;
using Obmeno.Core.Artifacts;
using Task = System.Threading.Tasks.Task;

namespace Obmeno
{
    public partial class CleanUpWizard : WizardBase
    {
        /// <summary>
        /// Set by every search-option handler (radio buttons, job combo, day count) and cleared at
        /// the end of a successful scan.
        /// </summary>
        private bool _needsRescan;
        private LegacyLicensingHelper.LicenseMode _licMode = LegacyLicensingHelper.LicenseMode.None;


        public CleanUpWizard()
        {
            this._licMode = LegacyLicensingHelper.GetLicensedMode;

            InitializeComponent();

            // Setting DataSource and SelectedIndex raises SelectedIndexChanged here. _loading is
            // still true at this point, so kcboJobs_SelectedIndexChanged does not force "Created
            // by Job" on.
            this.kcboJobs.DataSource = Core.JobManager.GetJobs().OrderBy(j => j.DisplayName).ToList();
            this.kcboJobs.DisplayMember = "DisplayName";
            this.kcboJobs.ValueMember = "UniqueId";

            if (this.kcboJobs.Items.Count > 0)
                this.kcboJobs.SelectedIndex = 0;

            // The designer shows OK; hiding it leaves Cancel as the button that closes the dialog.
            this.wizControlBar.OKVisible = false;

        }

        /// <summary>
        /// totalSnaps receives the number of snapshots before any filter, for the "Found X of Y"
        /// label. selectedJobValue is the job's UniqueId, which is matched against snapshot tags.
        /// On an exception, an error dialog is shown and an empty list is returned.
        /// </summary>
        private List<SnapshotItem> BuildSnapshotList(ref int totalSnaps, object selectedJobValue)
        {
            var ret = new List<SnapshotItem>();

            Session oSession = new Session(this.ucServerDetails.Server, this.ucServerDetails.Port);
            try
            {

                oSession.login_with_password(this.ucServerDetails.Username, this.ucServerDetails.Password);
                var s = VM.get_all_records(oSession);

                // This query is deferred. Each enumeration (Count below and ToList at the end)
                // re-runs it, including one VM.get_tags call per snapshot, so the session must
                // stay logged in until ToList has run. The logout is in finally for this reason.
                var vms = from kvp in s
                          where kvp.Value.is_a_snapshot == true
                          orderby kvp.Value.name_label
                          select new SnapshotItem()
                                 {
                                     DisplayName = kvp.Value.name_label,
                                     Created = kvp.Value.snapshot_time.ToLocalTime(),
                                     Age = (DateTime.Now.Subtract(kvp.Value.snapshot_time.ToLocalTime()).AsTimeString(true, true)),
                                     Description = kvp.Value.name_description,
                                     Tags = VM.get_tags(oSession, kvp.Key),
                                     Ref = kvp.Key,
                                 };

                // The count is taken before the filters are chained on. For example, 40 snapshots
                // on the host with 7 passing the filters gives "Found 7 of 40 snapshots".
                totalSnaps = vms.Count();

                #region Apply Filters

                // Each option group adds at most one Where clause, and the groups combine as AND.
                // A "Don't Care" choice adds nothing.
                if (this.koptOwnerIsObmeno.Checked)
                {
                    vms = vms.Where(vm => vm.Tags.Contains("owned_by_obmeno"));
                }
                else if (this.koptOwnerLikelyObmeno.Checked)
                {
                    // The name test ignores case, so both "Obmeno-Daily" and "OBMENO-daily" pass.
                    // A tagged snapshot passes whatever its name.
                    vms = vms.Where(vm => vm.DisplayName.ToLower().StartsWith("obmeno-") || vm.Tags.Contains("owned_by_obmeno"));
                }

                if(this.koptJobSelected.Checked)
                {
                    // With "Created by Job" checked but no job available in the combo, the job
                    // filter is skipped rather than matching nothing.
                    if(selectedJobValue!=null)
                    {
                        vms = vms.Where(vm => vm.Tags.Contains((string)selectedJobValue));
                    }
                }

                // The comparisons are strict. A snapshot exactly 30.0 days old is kept out of
                // "Older than 30 Days", while one 30.2 days old is included.
                if(this.koptAge30Days.Checked)
                {
                    vms = vms.Where(vm => DateTime.Now.Subtract(vm.Created).TotalDays>30);
                }
                else if (this.koptAge90Days.Checked)
                {
                    vms = vms.Where(vm => DateTime.Now.Subtract(vm.Created).TotalDays > 90);
                }
                else if (this.koptAge1Year.Checked)
                {
                    vms = vms.Where(vm => DateTime.Now.Subtract(vm.Created).TotalDays > 365);
                }
                else if (this.koptAgeNDays.Checked)
                {
                    // knudNDays is limited to 1..10000 and defaults to 14, so "Older than 'N'
                    // Days" at its default keeps snapshots older than 14 days.
                    vms = vms.Where(vm => DateTime.Now.Subtract(vm.Created).TotalDays > (double)this.knudNDays.Value);
                }

                if(this.koptPurposeGenericObmeno.Checked)
                {
                    vms = vms.Where(vm => Helpers.IsArtifact(Helpers.ArtifactTemplateTypeEnum.UserBackup, vm.DisplayName));
                }
                else if(this.koptPurposeTruDiff.Checked)
                {
                    vms = vms.Where(vm => Helpers.IsArtifact(Helpers.ArtifactTemplateTypeEnum.DifferentialMaster, vm.DisplayName));
                }
                else if (this.koptPurposeLegacyDifferentials.Checked)
                {
                    vms = vms.Where(vm => Helpers.IsArtifact(Helpers.ArtifactTemplateTypeEnum.LegacyDeDupeMaster, vm.DisplayName));
                }
                else if(this.koptPurposeSnapshotBackup.Checked)
                {
                    vms = vms.Where(vm => Helpers.IsArtifact(Helpers.ArtifactTemplateTypeEnum.SnapshotBackup, vm.DisplayName));
                }


                #endregion

                ret = vms.ToList();

            }
            catch (Exception ex)
            {
                DialogProxy.ShowOK("The follow error occured.", "Error", ex.ToString(), MessageBoxIcon.Error);
            }
            finally
            {
                oSession.logout();
            }

            return ret;
        }

        /// <summary>
        /// Returns two kinds of VDI in one list. "Orphan" VDIs have no VBDs and are neither tools
        /// ISOs nor read-only. "Zombie" VDIs have a VBD that also belongs to a control-domain VM.
        /// Only the ownership option is applied here, and only to orphans; the age, job and purpose
        /// options do not affect VDIs.
        /// </summary>
        private List<VDIItem> FindOrphanedVDIs()
        {
            this.StartWork();

            #region Build the List of VDIs
            Session oSession = new Session(this.ucServerDetails.Server, this.ucServerDetails.Port);
            oSession.login_with_password(this.ucServerDetails.Username, this.ucServerDetails.Password);

            // Gathers every VBD reference held by control-domain VMs, for the zombie test below.
            List<XenRef<VBD>> controlDomainVBDs = (from v in VM.get_all_records(oSession) where v.Value.is_control_domain == true select v.Value).SelectMany(x => x.VBDs).ToList();

            var vdis = VDI.get_all_records(oSession);

            var vdiRefs1 = from t in vdis
                           where t.Value.VBDs.Count == 0 && 
                                        t.Value.is_tools_iso == false && 
                                        t.Value.read_only == false
                           select t;
            var vdiRefs2  = from t in vdis
                           where t.Value.VBDs.Intersect(controlDomainVBDs).Any()
                           select t;

            if (this.koptOwnerIsObmeno.Checked)
            {
                vdiRefs1 = vdiRefs1.Where(v => v.Value.tags.Contains("owned_by_obmeno"));
            }
            else if (this.koptOwnerLikelyObmeno.Checked)
            {
                // The "likely" test is broader for VDIs than for snapshots. It accepts a
                // lower-cased name starting with "xackupdelta-", a description containing "obmeno"
                // in any case, or the ownership tag.
                vdiRefs1 = vdiRefs1.Where(v => v.Value.name_label.ToLower().StartsWith("xackupdelta-") || v.Value.name_description.ToLower().Contains("obmeno") || v.Value.tags.Contains("owned_by_obmeno"));
            }

            // Orphans come first in the returned list, followed by zombies, each group sorted by
            // name inside MakeVDIItems.
            var VdiItems = this.MakeVDIItems(vdiRefs1, "Orphan");
            VdiItems.AddRange(this.MakeVDIItems(vdiRefs2, "Zombie"));

            oSession.logout();
            #endregion

            this.EndWork();

            return VdiItems;
        }

        private List<VDIItem> MakeVDIItems(IEnumerable<KeyValuePair<XenRef<VDI>, VDI>> vdiRefs, string state)
        {
            var VdiItems = (from t in vdiRefs
                            orderby t.Value.name_label
                            select new VDIItem()
                            {
                                DisplayName = t.Value.name_label,
                                Description = t.Value.name_description,
                                UUID = t.Value.uuid,
                                Size = t.Value.virtual_size.AsByteString(),
                                Used = t.Value.physical_utilisation.AsByteString(),
                                State = state,
                                Ref = t.Key,
                            });

            return VdiItems.ToList();
        }


        private List<TaskItem> FindStuckTasks()
        {
            this.StartWork();

            #region Build that list of tasks
            Session oSession = new Session(this.ucServerDetails.Server, this.ucServerDetails.Port);
            oSession.login_with_password(this.ucServerDetails.Username, this.ucServerDetails.Password);

            var tasks = XenAPI.Task.get_all_records(oSession);
            // Only tasks whose name begins with "Obmeno" (case-sensitive) and that were created
            // more than 5 days ago are listed.
            var taskItems = (from t in tasks
                            where t.Value.name_label.StartsWith("Obmeno") && DateTime.Now.Subtract(t.Value.created).TotalDays > 5
                            orderby t.Value.name_label
                            select new TaskItem()
                            {
                                DisplayName = t.Value.name_label,
                                Created = t.Value.created.ToLocalTime(),
                                Age = (DateTime.Now.Subtract(t.Value.created.ToLocalTime()).AsTimeString(true, true)),
                                Description = t.Value.name_description,

                                Status = ((int)t.Value.status).ToString(),
                                Ref = t.Key,
                            });

            var ret = taskItems.ToList();

            oSession.logout();
            #endregion

            this.EndWork();

            return ret;
        }
        /// <summary>
        /// Runs on the UI thread except for the Task.Run block. All three delete buttons are
        /// disabled while scanning. On failure the buttons are re-enabled and the flags stay set,
        /// so the next entry to a result tab tries again.
        /// </summary>
        private async Task ScanForCleanUpItemsAsync()
        {
            this.StartWork();

            var obmenoTasks = new List<TaskItem>();
            int totalSnaps = 0;
            var cleanUpItems = new List<SnapshotItem>();
            var orphVDIs = new List<VDIItem>();

            // The combo's selected value is read here on the UI thread and passed into
            // BuildSnapshotList as a plain value.
            object selectedJob = this.kcboJobs.SelectedValue;

            this.tsbDeleteVMs.Enabled = false;
            this.tsbDeleteTasks.Enabled = false;
            this.tsbDeleteVDIs.Enabled = false;

            try
            {
                await Task.Run(() =>
                {
                    // The three searches run one after another on the same worker thread, each
                    // opening its own session.
                    cleanUpItems = this.BuildSnapshotList(ref totalSnaps, selectedJob);
                    obmenoTasks = this.FindStuckTasks();
                    orphVDIs = this.FindOrphanedVDIs();
                });
            }
            catch (Exception ex)
            {
                DialogProxy.ShowOK("The follow error occured.", "Error", ex.ToString(), MessageBoxIcon.Error);
                this.tsbDeleteVMs.Enabled = true;
                this.tsbDeleteTasks.Enabled = true;
                this.tsbDeleteVDIs.Enabled = true;
                this.EndWork();
                return;
            }

            this.lvSnapShots.PopulateObjects(cleanUpItems, this.olvcName);
            this.lvTasks.PopulateObjects(obmenoTasks, this.olvcName);
            this.lvVDIs.PopulateObjects(orphVDIs, this.olvcName);

            this.lblSnapshots.Text = $"Snapshot Clean Up [Found {cleanUpItems?.Count} of {totalSnaps} snapshots]";
            this.lblTasks.Text = $"Task Clean Up found {obmenoTasks?.Count} that are older than 5 days]";
            this.lblVDIs.Text = $"Found {orphVDIs?.Count} orphaned / zombie VDIs";

            // Resets the progress bars left over from a previous delete, since
            // ConfirmAndDoDeleteAsync ends with a rescan.
            this.pbSnapshotDeletion.Value = 0;
            this.pbTaskDeletion.Value = 0;
            this.pbVDIDeletion.Value = 0;

            this.tsbDeleteVMs.Enabled = true;
            this.tsbDeleteTasks.Enabled = true;
            this.tsbDeleteVDIs.Enabled = true;

            // Clearing both flags means switching between the Snapshots, Tasks and VDIs tabs
            // afterwards does not rescan until a server detail or search option changes.
            this._needsRescan = false;
            this._srcServerChanged = false;

            this.EndWork();
        }

        private void wizControl_NextClicked()
        {
            this.tabBar.SelectNextTab();
        }

        private void wizControl_PreviousClicked()
        {
            this.tabBar.SelectPrevioustTab();
        }

        private void wizControl_CancelClicked()
        {
            this.DialogResult = DialogResult.Cancel;
            this.Close();
        }

        /// <summary>
        /// Stays true through the constructor so the initial combo selection is not treated as a
        /// user choice.
        /// </summary>
        private bool _loading = true;
        private void CleanUpWizard_Load(object sender, EventArgs e)
        {
            this.ucServerDetails.Initialize(ObmenoCoreSettings.Instance.SavedServers);
            this._loading = false;
        }

        /// <summary>
        /// Starts true so the first visit to any result tab always triggers a scan.
        /// </summary>
        private bool _srcServerChanged = true;
        private async void tabBar_Selecting(object sender, TabControlCancelEventArgs e)
        {
            if (e.TabPage == this.tpSnapshots || e.TabPage == this.tpTasks || e.TabPage == this.tpVDIs)
            {
                if (this._srcServerChanged || this._needsRescan)
                {
                    this.lblSnapshots.Text = "Searching for Snapshots...";
                    this.lblTasks.Text = "Searching for Tasks...";
                    this.lblVDIs.Text = "Searching for VDIs...";
                    await this.ScanForCleanUpItemsAsync();
                }
            }

            // Previous is disabled on the first tab and Next on the last tab (VDIs).
            wizControlBar.PreviousEnabled = (e.TabPage != this.tpServerDetails);
            wizControlBar.NextEnabled = e.TabPage != this.tpVDIs;
        }

        private bool _serverDetailsChecked;
        /// <summary>
        /// Leaving the server tab is cancelled at first while the connection is tested
        /// asynchronously. If the test passes, the flag is set and SelectNextTab is called, which
        /// raises Deselecting again; this time the check is skipped and the move happens. The flag
        /// is then cleared, so the next departure from the server tab is tested again. If the test
        /// fails, the user stays on the server tab.
        /// </summary>
        private async void tabBar_Deselecting(object sender, TabControlCancelEventArgs e)
        {
            if (e.TabPage == this.tpServerDetails && !this._serverDetailsChecked)
            {
                e.Cancel = true;
                this.Cursor = Cursors.WaitCursor;
                bool ok = await this.ucServerDetails.IsServerConnectionOKAsync(false);
                this.Cursor = Cursors.Default;
                if (ok)
                {
                    this._serverDetailsChecked = true;
                    this.tabBar.SelectNextTab();
                    this._serverDetailsChecked = false;
                }
            }
        }

        private void ucServerDetails_ServerDetailsChanged()
        {
            this._srcServerChanged = true;
        }


        private void lvSnapShots_SelectionChanged(object sender, EventArgs e)
        {
            this.tsbDeleteVMs.Enabled = this.lvSnapShots.SelectedIndices.Count > 0;
        }

        private void koptAgeNDays_CheckedChanged(object sender, EventArgs e)
        {
            this.knudNDays.Enabled = this.koptAgeNDays.Checked;
        }

        /// <summary>
        /// Asks once for confirmation; choosing No does nothing. Each item is cast to T, then
        /// xenAction runs on one shared session. A failure is recorded and the loop continues to
        /// the next item. The progress bar advances only on success: with 5 items and 2 failures it
        /// stops at 3 of 5. The lists are then refreshed by a full rescan.
        /// </summary>
        private async Task ConfirmAndDoDeleteAsync<T>(IList items, string itemName, ToolStripProgressBar pb, Action<Session, string> xenAction) where T: BaseItem
        {
            var sbErrors = new StringBuilder();

            var sMsg = "By clicking 'Yes' you agree to remove the selected items. Please only continue if you are sure you no longer need these items.";
            var result = DialogProxy.ShowYesNo($"Are you sure you wish to remove {items.Count} {itemName}s.", "Confirm Remove", sMsg, MessageBoxIcon.Warning);
            if(result==DialogResult.Yes)
            {
                this.StartWork();

                Session oSession = new Session(ucServerDetails.Server, ucServerDetails.Port);
                oSession.login_with_password(ucServerDetails.Username, ucServerDetails.Password);

                pb.Maximum = items.Count;

                foreach(T item in items)
                {
                    try
                    {
                        xenAction(oSession, item.Ref);

                        pb.Increment(1);
                        // The loop runs on the UI thread, so DoEvents lets the progress bar
                        // repaint between deletions.
                        Application.DoEvents();
                    }
                    catch (Exception ex)
                    {
                        sbErrors.AppendLine($"Failed to delete [{item.DisplayName}] reason : {ex.Message}. This {itemName} could not be removed.");
                    }
                }

                oSession.logout();

                if(sbErrors.Length>0)
                {
                    DialogProxy.ShowOK("Error occured","Some " + itemName + "s could not be removed", sbErrors.ToString(), MessageBoxIcon.Warning);
                }
                await this.ScanForCleanUpItemsAsync();
                this.EndWork();
            }
        }

        private async void tsbDeleteVMs_Click(object sender, EventArgs e)
        {
            await this.ConfirmAndDoDeleteAsync<SnapshotItem>(this.lvSnapShots.SelectedObjects, "Snapshot", this.pbSnapshotDeletion, (s, r) =>
            {
                VM vm = VM.get_record(s, r);

                Melvevan.Libraries.VelviTia.ApplicationFeedback.Logging.LogInfo($"Removing VM {vm.name_label} [{vm.uuid}]");
                
                // XenAPITools.KillVMAndStorage receives the snapshot's VM reference.
                XenAPITools.KillVMAndStorage(s, r, true);
            });
        }


        private async void tsbDeleteVDIs_Click(object sender, EventArgs e)
        {
            await this.ConfirmAndDoDeleteAsync<VDIItem>(this.lvVDIs.SelectedObjects, "VDI", this.pbVDIDeletion, (s, r) =>
            {
                VDI vdi = XenAPI.VDI.get_record(s, r);

                Melvevan.Libraries.VelviTia.ApplicationFeedback.Logging.LogInfo($"Searching for VBDs attached to VDI {vdi.name_label} [{vdi.uuid}]");

                // Every VBD is force-unplugged and destroyed before the VDI itself is destroyed.
                foreach (XenRef<VBD> vbdRef in vdi.VBDs)
                {
                    Melvevan.Libraries.VelviTia.ApplicationFeedback.Logging.LogInfo($"\tUnplugging and Destroying VBD ref: {vbdRef}");
                    XenAPI.VBD.unplug_force(s, vbdRef);
                    XenAPI.VBD.destroy(s, vbdRef);
                }

                Melvevan.Libraries.VelviTia.ApplicationFeedback.Logging.LogInfo($"Destroying VDI {vdi.name_label} [{vdi.uuid}]");

                XenAPI.VDI.destroy(s, r);
            });
        }

        private async void tsbDeleteTasks_Click(object sender, EventArgs e)
        {
            await this.ConfirmAndDoDeleteAsync<TaskItem>(this.lvTasks.SelectedObjects, "Task", this.pbTaskDeletion, (s,r)=>
            {
                Melvevan.Libraries.VelviTia.ApplicationFeedback.Logging.LogInfo("Removing Task ref:" + r);
                XenAPI.Task.destroy(s, r);
            });
        }

        /// <summary>
        /// Shared CheckedChanged handler for every search-option radio button. Both the button
        /// being cleared and the one being checked raise it, and either way the next result-tab
        /// visit will rescan.
        /// </summary>
        private void koptOwnerIsObmeno_CheckedChanged(object sender, EventArgs e)
        {
            this._needsRescan = true;
        }

        private void kcboJobs_SelectedIndexChanged(object sender, EventArgs e)
        {
            // When the user picks a job, "Created by Job" is checked automatically, except for the
            // initial selection made in the constructor.
            if (!this._loading)
                this.koptJobSelected.Checked = true;

            this._needsRescan = true;
        }

        private void knudNDays_ValueChanged(object sender, EventArgs e)
        {
            this._needsRescan = true;
        }
    }
}
