/*
 * Runs a tabbed wizard form that edits the settings of a replication job held in an ObmenoJob. On
 * Load, SettingsToUIAsync copies the job into the controls and tests any stored server addresses.
 * On OK, the current page plus the VM, storage and schedule pages are validated, the schedule is
 * committed, and UIToSettings writes the controls back into the job. Pages that depend on a server
 * stay suppressed until a ServerTested handler sees success, and network mapping is built only
 * once both servers have passed. The test flags are shared between the tab-leave checks and the
 * test handlers.
 */
using Krypton.Toolkit;
using Melvevan.Libraries.VelviTia.UI;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Threading.Tasks;
using System.Windows.Forms;
using Obmeno.Core.Jobs;
using Obmeno.Core.Models;
using Obmeno.Core.Settings;

namespace Obmeno
{
    /// <summary>
    /// wizControlBar, pnlWorking, StartWork, EndWork, WarnAndRespond, WarnAboutLicense and the
    /// Check*Selection helpers are inherited from WizardBase.
    /// </summary>
    public class ReplicationWizard : WizardBase
    {
        /// <summary>
        /// The job being edited. SettingsToUIAsync reads it, and UIToSettings overwrites its fields
        /// only after OK has passed every check.
        /// </summary>
        private ObmenoJob _job;
        /// <summary>
        /// Result of the last source connection test. Null means untested or edited since the last
        /// test, true means success and false means failure. Leaving the source page needs true
        /// unless the user accepted the failure.
        /// </summary>
        private bool? _srcServerOK;
        private bool? _dstServerOK;
        /// <summary>
        /// Set when the user chose to go on past a failed or missing test. It is cleared when the
        /// server details change or when the page is left.
        /// </summary>
        private bool _srcServerAccepted;
        private bool _dstServerAccepted;
        /// <summary>
        /// Read once in the constructor. The Schedule and Email pages compare it with Professional
        /// using &lt;, so the check relies on the enum's declaration order.
        /// </summary>
        private LegacyLicensingHelper.LicenseMode _licMode = LegacyLicensingHelper.LicenseMode.None;
        /// <summary>
        /// Backing list for AvailableGroups. The setter stores the caller's own list object and
        /// sorts it in place.
        /// </summary>
        private List<string> _groups = new List<string>();

        internal ucPreProcessingOptions ucPreBackupOptions;
        internal KryptonCheckBox chkPreserveMAC;
        internal KryptonWrapLabel Label8;
        private KryptonCheckBox chkUseRetention;
        internal NumericUpDown nudRetentionCount;
        internal KryptonLabel Label7;
        internal KryptonLabel KryptonLabel4;
        internal KryptonWrapLabel Label10;
        internal KryptonCheckBox chkPreRetention;
        internal KryptonLabel lblBackupType;
        internal MasterAgeEditor ucMasterAgeEditor;
        private KryptonRadioButton koptMaxAgeDiff;
        private KryptonRadioButton koptNoDifferentials;
        private KryptonRadioButton koptMaxDifferentials;
        internal NumericUpDown nudMaxDiffFiles;
        internal KryptonLabel KryptonLabel8;
        internal NumericUpDown nudMaxConcurrency;
        internal KryptonCheckBox kchkForceMaster;
        internal ImageList il32;
        /// <summary>
        /// The order in which pages are added to tabBar.Controls is the order the wizard steps
        /// through them.
        /// </summary>
        private DotNetTabBar tabBar;
        private TabPage tpGeneral;
        private KryptonListBox lstMachines;
        private KryptonComboBox kcboGroups;
        private KryptonLabel KryptonLabel1;
        private KryptonLabel Label11;
        private KryptonTextBox txtJobName;
        private KryptonLabel KryptonLabel2;
        private KryptonLabel KryptonLabel3;
        private KryptonTextBox txtDescription;
        private TabPage tpSourceServerDetails;
        private StandardServerDetails ucSrcServerDetails;
        private TabPage tpVirtualMachineSelection;
        private VMList ucVMList;
        private TabPage tpDestServerDetails;
        private StandardServerDetails ucDestServerDetails;
        private TabPage tpStorageLocation;
        private SRList ucSRList;
        private TabPage tpNetworkMapping;
        private NetworkMappingList ucNetworkMappingList;
        private TabPage tpOptions1of2;
        private TabPage tpOptions2of2;
        private TabPage tpSchedule;
        private JobSchedule ucSchedule;
        private TabPage tpEmailOptions;
        private ucJobEmailSettings ucJobEmailSettings;
        private TabPage tpRetentionAndDiffs;
        private KryptonWrapLabel KryptonWrapLabel1;
        private KryptonCheckBox kchkUseTemporaryDelta;
        private KryptonLabel klblSourceChangedWarning;
        private KryptonLabel klblSDestChangedWarning;
        private KryptonLabel kryptonLabel5;
        internal KryptonCheckBox chkStartAfter;
        internal KryptonWrapLabel KryptonWrapLabel4;
        private IContainer components = null;

        public ReplicationWizard()
        {
            // Cached before the controls exist so the Selecting handler can compare against it at
            // any time.
            _licMode = LegacyLicensingHelper.GetLicensedMode;
            this.InitializeComponent();
            // These three pages need data from a tested server, so they start suppressed. The
            // ServerTested handlers lift the suppression.
            tabBar.Supress(tpVirtualMachineSelection);
            tabBar.Supress(tpStorageLocation);
            tabBar.Supress(tpNetworkMapping);
        }

        /// <summary>
        /// Must run before the form loads, because SettingsToUIAsync reads _job without a null
        /// check.
        /// </summary>
        public void Initialize(ObmenoJob oJob)
        {
            _job = oJob;
        }

        public List<string> AvailableGroups
        {
            get
            {
                return _groups;
            }

            // Replaces the combo's designer-supplied entries with the sorted list. The caller's
            // list object is sorted too, since the same reference is kept.
            set
            {
                _groups = value;
                _groups.Sort();
                kcboGroups.Items.Clear();
                foreach (var s in _groups)
                    kcboGroups.Items.Add(s);
            }
        }

        public ObmenoJob Job
        {
            get
            {
                return _job;
            }
        }

        public string SuggestedGroup { get; set; }

        /// <summary>
        /// Copies every job setting into the controls, then tests any stored server addresses.
        /// Setting the radio buttons and checkboxes here fires their CheckedChanged handlers, which
        /// enable controls and unsuppress pages as a side effect.
        /// </summary>
        private async Task SettingsToUIAsync()
        {
            ucPreBackupOptions.SnapshotType = _job.VMs.SnapshotType;
            ucPreBackupOptions.SnapshotRetryCount = _job.VMs.QuiesceSnapshotRetryCount;
            ucPreBackupOptions.DoNotSnapshotHalted = _job.VMs.DoNotSnapShotHalted;
            ucPreBackupOptions.ActionBeforeSnapshot = _job.VMs.VMActionBeforeSnapshotting;
            chkPreserveMAC.Checked = _job.Replication.Preserve;
            kchkUseTemporaryDelta.Checked = _job.Replication.UseTempFiles;
            chkStartAfter.Checked = _job.Replication.StartAfter;
            nudMaxConcurrency.Value = _job.Transfer.MaxConncurrentActions;

            // A null RetentionCount means retention is off. The count box then keeps its designer
            // value of 1.
            if (_job.Replication.RetentionCount != null)
            {
                chkUseRetention.Checked = true;
                nudRetentionCount.Value = _job.Replication.RetentionCount.Value;
            }
            else
            {
                chkUseRetention.Checked = false;
            }

            chkPreRetention.Checked = _job.Replication.ApplyRetentionFirst;
            // nudMaxDiffFiles has a Minimum of 1 and NumericUpDown rejects values below it, so a
            // stored 0 is shown as 1 (Math.Max(1, 0) = 1). UIToSettings will later save that 1.
            nudMaxDiffFiles.Value = Math.Max(1, _job.Replication.MaximumNoOfDifferentials.Value);
            ucMasterAgeEditor.Value = _job.Replication.MaximumAgeOfMaster;
            kchkForceMaster.Checked = _job.Replication.ForceMasterOnNextRun;

            // Options (1 of 2) is suppressed here directly because the no-differentials handler,
            // which also suppresses it, only runs when that radio's state actually changes.
            if (_job.Replication.UseDifferentialReplication)
            {
                tabBar.Supress(tpOptions1of2);
                if (_job.Replication.UseMaximumAge)
                {
                    koptMaxAgeDiff.Checked = true;
                }
                else
                {
                    koptMaxDifferentials.Checked = true;
                }
            }
            else
            {
                koptNoDifferentials.Checked = true;
            }

            ucSchedule.LoadUI(_job);

            ucJobEmailSettings.SendEmails = _job.Email.SendEmail;
            ucJobEmailSettings.EmailOnlyOnError = _job.Email.EmailOnlyOnErrors;
            ucJobEmailSettings.EmailSettings.SMTPServer = _job.Email.SMTPServer;
            ucJobEmailSettings.EmailSettings.FromAddress = _job.Email.EmailFromAddress;
            ucJobEmailSettings.EmailSettings.Port = _job.Email.EmailPort;
            ucJobEmailSettings.EmailSettings.UserName = _job.Email.EmailUserName;
            // The password is carried in its encrypted form in both directions. UIToSettings
            // copies it back the same way.
            ucJobEmailSettings.EmailSettings.EncryptedPassword = _job.Email.EmailPassword;
            ucJobEmailSettings.EmailSettings.UseSSL = _job.Email.UseSSL;
            ucJobEmailSettings.PrimaryEmailAddress = _job.Email.PrimaryEmailAddress;
            ucJobEmailSettings.SecondaryEmailAddress = _job.Email.SecondaryEmailAddress;

            kcboGroups.Text = _job.Group;
            txtJobName.Text = _job.DisplayName;
            txtDescription.Text = _job.Description;

            // The source control is given the saved server list itself.
            ucSrcServerDetails.Initialize(_job.SourceServer, ObmenoCoreSettings.Instance.SavedServers);
            // A stored address is tested at once, so an existing job can reach its dependent pages
            // without a manual Test. A job with no address leaves those pages suppressed.
            if (!String.IsNullOrEmpty(_job.SourceServer.ServerAddress))
            {
                await ucSrcServerDetails.PerformTestAsync(true);
            }

            // The destination control is given a new list built by ToList, holding the same saved
            // server entries.
            var lstDestServers = from o in ObmenoCoreSettings.Instance.SavedServers select o;
            ucDestServerDetails.Initialize(_job.Replication.DestinationServer, lstDestServers.ToList());
            if (!String.IsNullOrEmpty(_job.Replication.DestinationServer.ServerAddress))
            {
                await ucDestServerDetails.PerformTestAsync(true);
            }
        }

        /// <summary>
        /// Writes every control back into _job. It is called only from the OK handler, after all
        /// checks and the schedule commit succeed, so Cancel leaves the job's settings untouched.
        /// </summary>
        private void UIToSettings()
        {
            ucSrcServerDetails.Gather(_job.SourceServer);
            _job.Replication.Preserve = chkPreserveMAC.Checked;
            _job.Replication.UseTempFiles = kchkUseTemporaryDelta.Checked;
            // Compression is always turned off here, whatever value the job held.
            _job.VMs.ServerCompression = false;
            _job.VMs.SnapshotType = ucPreBackupOptions.SnapshotType;
            _job.VMs.QuiesceSnapshotRetryCount = ucPreBackupOptions.SnapshotRetryCount;
            _job.VMs.DoNotSnapShotHalted = ucPreBackupOptions.DoNotSnapshotHalted;
            _job.VMs.VMActionBeforeSnapshotting = ucPreBackupOptions.ActionBeforeSnapshot;
            // The explicit VM lists are emptied first. With a dynamic filter they stay empty and
            // only the filter is kept.
            _job.VMs.ClearVMLists();
            _job.VMs.UseDynamicFilter = ucVMList.UseDynamicFilter;
            _job.VMs.DynamicFilter = ucVMList.DynamicFilter;
            if (!_job.VMs.UseDynamicFilter)
            {
                foreach (var oItem in ucVMList.CheckedVMs)
                    _job.VMs.IncludedVMs.Add(new VMInfo() { DisplayName = oItem.DisplayName, UUID = oItem.UUID, ExcludedVDIs = oItem.ExcludedVDIs, ExcludeBeforeSnapshot = oItem.ExcludeBeforeSnapshot });
            }
            ucDestServerDetails.Gather(_job.Replication.DestinationServer);
            // With no storage repository selected, ?. yields null and StorageId is saved as null.
            _job.Replication.StorageId = (string)ucSRList.SelectedItem?.Tag;
            // The designer limits nudMaxConcurrency to 1–20, so the rounded value always fits an
            // int.
            _job.Transfer.MaxConncurrentActions = (int)Math.Round(nudMaxConcurrency.Value);

            // The mapping is replaced, not merged: old entries are dropped before the list
            // control's mappings are added.
            _job.Replication.NetworkMap.Clear();
            _job.Replication.NetworkMap.AddRange(ucNetworkMappingList.GetMappings());

            if (chkUseRetention.Checked)
            {
                _job.Replication.RetentionCount = (int)nudRetentionCount.Value;
            }
            else
            {
                _job.Replication.RetentionCount = null;
            }

            _job.Replication.ApplyRetentionFirst = chkPreRetention.Checked;
            _job.Replication.StartAfter = chkStartAfter.Checked;
            _job.Replication.MaximumNoOfDifferentials = (int)nudMaxDiffFiles.Value;
            _job.Replication.MaximumAgeOfMaster = ucMasterAgeEditor.Value;
            _job.Replication.ForceMasterOnNextRun = kchkForceMaster.Checked;

            // If none of the three radios is checked, the differential flags keep whatever values
            // the job held before.
            if (koptNoDifferentials.Checked)
            {
                _job.Replication.UseDifferentialReplication = false;
            }
            else if (koptMaxDifferentials.Checked)
            {
                _job.Replication.UseDifferentialReplication = true;
                _job.Replication.UseMaximumAge = false;
            }
            else if (koptMaxAgeDiff.Checked)
            {
                _job.Replication.UseDifferentialReplication = true;
                _job.Replication.UseMaximumAge = true;
            }

            _job.Email.SendEmail = ucJobEmailSettings.SendEmails;
            _job.Email.EmailOnlyOnErrors = ucJobEmailSettings.EmailOnlyOnError;
            _job.Email.PrimaryEmailAddress = ucJobEmailSettings.PrimaryEmailAddress;
            _job.Email.SecondaryEmailAddress = ucJobEmailSettings.SecondaryEmailAddress;
            _job.Email.SMTPServer = ucJobEmailSettings.EmailSettings.SMTPServer;
            _job.Email.EmailFromAddress = ucJobEmailSettings.EmailSettings.FromAddress;
            _job.Email.EmailPort = ucJobEmailSettings.EmailSettings.Port;
            _job.Email.EmailUserName = ucJobEmailSettings.EmailSettings.UserName;
            _job.Email.EmailPassword = ucJobEmailSettings.EmailSettings.EncryptedPassword;
            _job.Email.UseSSL = ucJobEmailSettings.EmailSettings.UseSSL;

            // An empty group name is stored as "Default".
            _job.Group = String.IsNullOrEmpty(kcboGroups.Text) ? "Default" : kcboGroups.Text;
            _job.DisplayName = txtJobName.Text;
            _job.Description = txtDescription.Text;
        }

        /// <summary>
        /// Mirrors the checked VMs into the list on the General page. It runs whenever General is
        /// selected and after each successful source VM listing.
        /// </summary>
        private void UpdateSelectedMachinesList()
        {
            lstMachines.Items.Clear();
            var src = ucVMList.CheckedVMs;
            foreach (VMItem oItem in src)
                lstMachines.Items.Add(oItem.DisplayName);
        }

        /// <summary>
        /// Page validation lives in the tab events, not in the button handlers.
        /// </summary>
        private void wizControl_NextClicked()
        {
            tabBar.SelectNextTab();
        }

        private void wizControl_PreviousClicked()
        {
            tabBar.SelectPrevioustTab();
        }

        /// <summary>
        /// Validates the visible page by calling the Deselecting handler with a hand-built event.
        /// It then rechecks the VM, storage and schedule pages wherever the user is, because pages
        /// the user never left were never checked.
        /// </summary>
        private async void wizControl_OKClickedAsync()
        {
            var args = new TabControlCancelEventArgs(tabBar.SelectedTab, tabBar.SelectedIndex, false, TabControlAction.Deselecting);
            // The handler is async void, but on the server pages it sets Cancel before its first
            // await, so args.Cancel is already set when this call returns.
            tabBar_Deselecting(null, args);
            if (args.Cancel)
                return;

            if (!CheckVMSelection(ucVMList, true) || !CheckSRSelection(ucSRList, true) || !CheckSchedule(ucSchedule, true))
                return;

            // A fresh replication job is created only when none was supplied, which gives
            // CommitScheduleAsync a UniqueID to use.
            if (_job == null)
            {
                _job = new ObmenoJob(ObmenoJob.JobTypeEnum.Replication);
            }

            // The schedule is committed before the job is updated. If the commit fails, the wizard
            // stays open and the job's settings stay as they were.
            if (!await ucSchedule.CommitScheduleAsync(_job.UniqueID, txtDescription.Text))
                return;

            UIToSettings();
            DialogResult = DialogResult.OK;
            this.Close();
        }

        /// <summary>
        /// Closes without calling UIToSettings, so any edits in the controls are discarded.
        /// </summary>
        private void wizControl_CancelClicked()
        {
            DialogResult = DialogResult.Cancel;
            this.Close();
        }

        /// <summary>
        /// Async void: Load returns at the first server test's await, and the form is shown while
        /// the tests finish.
        /// </summary>
        private async void MigrationWizard_LoadAsync(object sender, EventArgs e)
        {
            await SettingsToUIAsync();
        }

        private void chkUseRetention_CheckedChanged(object sender, EventArgs e)
        {
            nudRetentionCount.Enabled = chkUseRetention.Checked;
        }

        /// <summary>
        /// Start After is enabled only when differentials are off. Choosing any differential mode
        /// disables it and suppresses Options (1 of 2) again.
        /// </summary>
        private void koptNoDifferentials_CheckedChanged(object sender, EventArgs e)
        {
            if (koptNoDifferentials.Checked)
            {
                nudMaxDiffFiles.Enabled = false;
                ucMasterAgeEditor.Enabled = false;
                kchkForceMaster.Enabled = false;
                chkStartAfter.Enabled = true;
                tabBar.Unsupress(tpOptions1of2, tpRetentionAndDiffs);
            }
            else
            {
                tabBar.Supress(tpOptions1of2);
                chkStartAfter.Enabled = false;
            }
        }

        /// <summary>
        /// Enables the count limit and disables the age limit. Force Master is enabled in both
        /// differential modes.
        /// </summary>
        private void koptMaxDifferentials_CheckedChanged(object sender, EventArgs e)
        {
            if (koptMaxDifferentials.Checked)
            {
                nudMaxDiffFiles.Enabled = true;
                ucMasterAgeEditor.Enabled = false;
                kchkForceMaster.Enabled = true;
            }
        }

        private void koptMaxAgeDiff_CheckedChanged(object sender, EventArgs e)
        {
            if (koptMaxAgeDiff.Checked)
            {
                nudMaxDiffFiles.Enabled = false;
                ucMasterAgeEditor.Enabled = true;
                kchkForceMaster.Enabled = true;
            }
        }

        /// <summary>
        /// Runs before a page becomes current. Entering General refreshes the machine list, and the
        /// Schedule and Email pages apply the license checks.
        /// </summary>
        private void tabBar_SelectingAsync(object sender, TabControlCancelEventArgs e)
        {
            if (e.TabPage == tpGeneral)
            {
                UpdateSelectedMachinesList();
            }
            else if (e.TabPage == tpVirtualMachineSelection)
            {
            }
            else if (e.TabPage == tpStorageLocation)
            {
            }
            else if (e.TabPage == tpNetworkMapping)
            {
            }
            else if (e.TabPage == tpSchedule)
            {
                // Below Professional the Schedule page still opens, with a warning only. On the
                // Email page, sending is also forced off.
                if (_licMode < LegacyLicensingHelper.LicenseMode.Professional)
                {
                    WarnAboutLicense("Scheduling is only available in the Professional or above versions of {0}.");
                }
            }
            else if (e.TabPage == tpEmailOptions)
            {
                ucJobEmailSettings.EmailSettings.ShowDefaultsButton = true;
                if (_licMode < LegacyLicensingHelper.LicenseMode.Professional)
                {
                    ucJobEmailSettings.SendEmails = false;
                    WarnAboutLicense("Emailing is only available in the Professional or above versions of {0}.");
                }
            }

            // Next and Previous are refreshed on every selection so the bar matches the position
            // of the new page.
            wizControlBar.NextEnabled = !tabBar.IsOnLastPage();
            wizControlBar.PreviousEnabled = !tabBar.IsOnFirstPage();
        }

        /// <summary>
        /// Returns as soon as it sets e.Cancel or reaches an await, so the cancel decision must be
        /// made before any await.
        /// </summary>
        private async void tabBar_Deselecting(object sender, TabControlCancelEventArgs e)
        {
            if (e.TabPage == tpSourceServerDetails)
            {
                // `!= true` holds both for null (untested) and for false (failed).
                if (_srcServerOK != true && !_srcServerAccepted)
                {
                    // The event returns at the first await, so the tab is held here; once the test
                    // passes, or the user chooses to continue anyway, the next attempt leaves the
                    // tab. Continuing anyway holds for that one attempt.
                    e.Cancel = true;
                    XenServerTestResult result = await ucSrcServerDetails.PerformTestAsync(true, true);
                    _srcServerAccepted = WarnAndRespond("Connection Error", result, true);
                }
                else _srcServerAccepted = false;
            }
            else if (e.TabPage == tpDestServerDetails)
            {
                // Same hold-and-retest sequence as the source page, run against the destination
                // details.
                if (_dstServerOK != true && !_dstServerAccepted)
                {
                    e.Cancel = true;
                    XenServerTestResult result = await ucDestServerDetails.PerformTestAsync(true);
                    _dstServerAccepted = WarnAndRespond("Connection Error", result, true);
                }
                else _dstServerAccepted = false;
            }
            else if (e.TabPage == tpVirtualMachineSelection)
            {
                // CheckVMSelection and CheckSRSelection are also called by the OK handler, for
                // pages the user never leaves.
                e.Cancel = !CheckVMSelection(ucVMList, true);
            }
            else if (e.TabPage == tpStorageLocation)
            {
                e.Cancel = !CheckSRSelection(ucSRList, true);
            }
            else if (e.TabPage == tpSchedule)
            {
                if (!ucSchedule.IsSetupValid())
                {
                    DialogProxy.ShowOK("Invalid Schedule", "Error", "The Schedule settings do not appear to be correct. If you have selected 'Weekly' Backups, make sure at least one day is selected.", MessageBoxIcon.Error);
                    e.Cancel = true;
                }
            }
            else if (e.TabPage == tpEmailOptions)
            {
                if (!ucJobEmailSettings.ValidateSettings())
                    e.Cancel = true;
            }
        }

        /// <summary>
        /// Any edit to the source details voids the last test. The state returns to untested, the
        /// pages that depend on the source are suppressed, and the warning is shown; the condition
        /// is always true here because the flag was just set to null.
        /// </summary>
        private void ucSrcServerDetails_ServerDetailsChanged()
        {
            _srcServerOK = null;
            _srcServerAccepted = false;
            tabBar.Supress(tpVirtualMachineSelection);
            tabBar.Supress(tpNetworkMapping);
            klblSourceChangedWarning.Visible = _srcServerOK != true;
        }

        /// <summary>
        /// Destination counterpart of the source handler. Network mapping depends on both servers,
        /// so an edit to either one suppresses it.
        /// </summary>
        private void ucDestServerDetails_ServerDetailsChanged()
        {
            _dstServerOK = null;
            _dstServerAccepted = false;
            tabBar.Supress(tpStorageLocation);
            tabBar.Supress(tpNetworkMapping);
            klblSDestChangedWarning.Visible = _dstServerOK != true;
        }

        /// <summary>
        /// The whole form is disabled while a test email is sent. It is re-enabled when sending
        /// ends, whatever the status.
        /// </summary>
        private void ucJobEmailSettings_SendingEmail()
        {
            Enabled = false;
        }

        private void ucJobEmailSettings_SendingComplete(bool status, string message)
        {
            Enabled = true;
        }

        /// <summary>
        /// Records the source test result. On success it lists VMs using the job's included VMs and
        /// filter, then unlocks the VM and destination pages. Network mapping is built here only if
        /// the destination has already passed; otherwise the destination handler builds it on its
        /// own success.
        /// </summary>
        private async void ucSrcServerDetails_ServerTested(XenServerTestResult result)
        {
            _srcServerOK = result.Status == XenServerTestResult.ResultStatus.Success;
            klblSourceChangedWarning.Visible = _srcServerOK != true;
            if (_srcServerOK == true)
            {
                StartWork();
                await ucVMList.ListVMsAsync(ucSrcServerDetails.GetServerDetails(), _job.VMs.IncludedVMs, _job.VMs.DynamicFilter, _job.VMs.FailOnNoVMs);
                UpdateSelectedMachinesList();
                tabBar.Unsupress(tpVirtualMachineSelection, tpDestServerDetails);
                EndWork();
                if (_dstServerOK == true)
                {
                    StartWork();
                    await ucNetworkMappingList.BuildDefaultMappingAsync(ucSrcServerDetails.GetServerDetails(), ucDestServerDetails.GetServerDetails(), true, _job.Replication.NetworkMap);
                    tabBar.Unsupress(tpNetworkMapping, tpStorageLocation);
                    EndWork();
                }
            }

            // Matches the StartWork made when the test started. Each inner block pairs its own
            // calls, so a success with both servers OK makes three StartWork and three EndWork
            // calls.
            EndWork();
        }

        /// <summary>
        /// Mirror of the source handler. On success it lists the destination's storage
        /// repositories, passing the job's StorageId, and unlocks the storage and VM pages.
        /// </summary>
        private async void ucDestServerDetails_ServerTested(XenServerTestResult result)
        {
            _dstServerOK = result.Status == XenServerTestResult.ResultStatus.Success;
            klblSDestChangedWarning.Visible = _dstServerOK != true;
            if (_dstServerOK == true)
            {
                StartWork();
                await ucSRList.ListSRsAsync(ucDestServerDetails.GetServerDetails(), "", _job.Replication.StorageId);
                tabBar.Unsupress(tpStorageLocation, tpVirtualMachineSelection);
                EndWork();
                if (_srcServerOK == true)
                {
                    StartWork();
                    await ucNetworkMappingList.BuildDefaultMappingAsync(ucSrcServerDetails.GetServerDetails(), ucDestServerDetails.GetServerDetails(), true, _job.Replication.NetworkMap);
                    tabBar.Unsupress(tpNetworkMapping, tpStorageLocation);
                    EndWork();
                }
            }

            EndWork();
        }

        private void ucSrcServerDetails_ServerTestStarted()
        {
            StartWork();
        }

        private void ucDestServerDetails_ServerTestStarted()
        {
            StartWork();
        }

        /// <summary>
        /// Disposes the designer container, then always runs the base Dispose, even if the first
        /// step throws.
        /// </summary>
        [System.Diagnostics.DebuggerNonUserCode]
        protected override void Dispose(bool disposing)
        {
            try
            {
                if (disposing && components != null)
                {
                    components.Dispose();
                }
            }
            finally
            {
                base.Dispose(disposing);
            }
        }

        /// <summary>
        /// Designer layout: it builds every control and sets the defaults (concurrency 3 within
        /// 1–20, retention and differential counts 1 within 1–10000, snapshot retries 2). It wires
        /// the handlers above and adds the pages to tabBar in wizard order. The Groups combo's
        /// fixed entries are replaced once AvailableGroups is set.
        /// </summary>
        [System.Diagnostics.DebuggerStepThrough]
        private void InitializeComponent()
        {
            components = new Container();
            ComponentResourceManager resources = new ComponentResourceManager(typeof(ReplicationWizard));
            kchkForceMaster = new KryptonCheckBox();
            ucMasterAgeEditor = new MasterAgeEditor();
            koptMaxAgeDiff = new KryptonRadioButton();
            lblBackupType = new KryptonLabel();
            koptNoDifferentials = new KryptonRadioButton();
            Label10 = new KryptonWrapLabel();
            koptMaxDifferentials = new KryptonRadioButton();
            chkPreRetention = new KryptonCheckBox();
            KryptonLabel4 = new KryptonLabel();
            chkUseRetention = new KryptonCheckBox();
            nudMaxDiffFiles = new NumericUpDown();
            nudRetentionCount = new NumericUpDown();
            Label7 = new KryptonLabel();
            ucPreBackupOptions = new ucPreProcessingOptions();
            KryptonLabel8 = new KryptonLabel();
            nudMaxConcurrency = new NumericUpDown();
            chkPreserveMAC = new KryptonCheckBox();
            Label8 = new KryptonWrapLabel();
            il32 = new ImageList(components);
            tabBar = new DotNetTabBar();
            tpGeneral = new TabPage();
            lstMachines = new KryptonListBox();
            kcboGroups = new KryptonComboBox();
            kryptonLabel5 = new KryptonLabel();
            Label11 = new KryptonLabel();
            txtJobName = new KryptonTextBox();
            KryptonLabel2 = new KryptonLabel();
            KryptonLabel3 = new KryptonLabel();
            txtDescription = new KryptonTextBox();
            tpSourceServerDetails = new TabPage();
            klblSourceChangedWarning = new KryptonLabel();
            ucSrcServerDetails = new StandardServerDetails();
            tpDestServerDetails = new TabPage();
            klblSDestChangedWarning = new KryptonLabel();
            ucDestServerDetails = new StandardServerDetails();
            tpVirtualMachineSelection = new TabPage();
            ucVMList = new VMList();
            tpStorageLocation = new TabPage();
            ucSRList = new SRList();
            tpNetworkMapping = new TabPage();
            ucNetworkMappingList = new NetworkMappingList();
            tpRetentionAndDiffs = new TabPage();
            tpOptions1of2 = new TabPage();
            tpOptions2of2 = new TabPage();
            chkStartAfter = new KryptonCheckBox();
            KryptonWrapLabel4 = new KryptonWrapLabel();
            KryptonWrapLabel1 = new KryptonWrapLabel();
            kchkUseTemporaryDelta = new KryptonCheckBox();
            tpSchedule = new TabPage();
            ucSchedule = new JobSchedule();
            tpEmailOptions = new TabPage();
            this.ucJobEmailSettings = new ucJobEmailSettings();
            KryptonLabel1 = new KryptonLabel();
            ((ISupportInitialize)nudMaxDiffFiles).BeginInit();
            ((ISupportInitialize)nudRetentionCount).BeginInit();
            ((ISupportInitialize)nudMaxConcurrency).BeginInit();
            tabBar.SuspendLayout();
            tpGeneral.SuspendLayout();
            ((ISupportInitialize)kcboGroups).BeginInit();
            tpSourceServerDetails.SuspendLayout();
            tpDestServerDetails.SuspendLayout();
            tpVirtualMachineSelection.SuspendLayout();
            tpStorageLocation.SuspendLayout();
            tpNetworkMapping.SuspendLayout();
            tpRetentionAndDiffs.SuspendLayout();
            tpOptions1of2.SuspendLayout();
            tpOptions2of2.SuspendLayout();
            tpSchedule.SuspendLayout();
            tpEmailOptions.SuspendLayout();
            SuspendLayout();
            //
            // wizControlBar
            //
            wizControlBar.CancelVisible = true;
            wizControlBar.Location = new Point(0, 669);
            wizControlBar.Margin = new Padding(6, 3, 6, 3);
            wizControlBar.MinimumSize = new Size(626, 43);
            wizControlBar.OKVisible = true;
            wizControlBar.Size = new Size(1068, 43);
            wizControlBar.PreviousClicked += wizControl_PreviousClicked;
            wizControlBar.NextClicked += wizControl_NextClicked;
            wizControlBar.OKClicked += wizControl_OKClickedAsync;
            wizControlBar.CancelClicked += wizControl_CancelClicked;
            //
            // pnlWorking
            //
            pnlWorking.Location = new Point(542, 393);
            pnlWorking.Margin = new Padding(4, 3, 4, 3);
            pnlWorking.Size = new Size(428, 85);
            //
            // kchkForceMaster
            //
            kchkForceMaster.Location = new Point(30, 381);
            kchkForceMaster.Margin = new Padding(4, 3, 4, 3);
            kchkForceMaster.Name = "kchkForceMaster";
            kchkForceMaster.Size = new Size(215, 20);
            kchkForceMaster.TabIndex = 87;
            kchkForceMaster.Values.Text = "Force Master Creation on Next Run";
            //
            // ucMasterAgeEditor
            //
            ucMasterAgeEditor.BackColor = Color.White;
            ucMasterAgeEditor.Location = new Point(52, 321);
            ucMasterAgeEditor.Margin = new Padding(5, 3, 5, 3);
            ucMasterAgeEditor.Name = "ucMasterAgeEditor";
            ucMasterAgeEditor.Size = new Size(407, 32);
            ucMasterAgeEditor.TabIndex = 2;
            ucMasterAgeEditor.Value = TimeSpan.Parse("00:00:00");
            //
            // koptMaxAgeDiff
            //
            koptMaxAgeDiff.Location = new Point(30, 291);
            koptMaxAgeDiff.Margin = new Padding(4, 3, 4, 3);
            koptMaxAgeDiff.Name = "koptMaxAgeDiff";
            koptMaxAgeDiff.Size = new Size(157, 20);
            koptMaxAgeDiff.TabIndex = 22;
            koptMaxAgeDiff.Values.Text = "Maximum Age of Master";
            koptMaxAgeDiff.CheckedChanged += koptMaxAgeDiff_CheckedChanged;
            //
            // lblBackupType
            //
            lblBackupType.LabelStyle = LabelStyle.NormalControl;
            lblBackupType.Location = new Point(4, 160);
            lblBackupType.Margin = new Padding(4, 3, 4, 3);
            lblBackupType.Name = "lblBackupType";
            lblBackupType.Size = new Size(77, 20);
            lblBackupType.TabIndex = 85;
            lblBackupType.Values.Text = "Differential";
            //
            // koptNoDifferentials
            //
            koptNoDifferentials.Location = new Point(30, 190);
            koptNoDifferentials.Margin = new Padding(4, 3, 4, 3);
            koptNoDifferentials.Name = "koptNoDifferentials";
            koptNoDifferentials.Size = new Size(166, 20);
            koptNoDifferentials.TabIndex = 21;
            koptNoDifferentials.Values.Text = "No Differential Replication";
            koptNoDifferentials.CheckedChanged += koptNoDifferentials_CheckedChanged;
            //
            // Label10
            //
            Label10.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            Label10.AutoSize = false;
            Label10.Font = new Font("Segoe UI", 9f, FontStyle.Italic, GraphicsUnit.Point);
            Label10.ForeColor = Color.FromArgb(30, 57, 91);
            Label10.LabelStyle = LabelStyle.BoldControl;
            Label10.Location = new Point(51, 98);
            Label10.Margin = new Padding(4, 0, 4, 0);
            Label10.Name = "Label10";
            Label10.Size = new Size(465, 46);
            Label10.Text = "Use this option when space is at a premium or your storage medium has built in retention. It will remove old backups before creating the new one.";
            //
            // koptMaxDifferentials
            //
            koptMaxDifferentials.Location = new Point(30, 223);
            koptMaxDifferentials.Margin = new Padding(4, 3, 4, 3);
            koptMaxDifferentials.Name = "koptMaxDifferentials";
            koptMaxDifferentials.Size = new Size(209, 20);
            koptMaxDifferentials.TabIndex = 20;
            koptMaxDifferentials.Values.Text = "Maximum Differential Replications";
            koptMaxDifferentials.CheckedChanged += koptMaxDifferentials_CheckedChanged;
            //
            // chkPreRetention
            //
            chkPreRetention.Location = new Point(30, 67);
            chkPreRetention.Margin = new Padding(4, 3, 4, 3);
            chkPreRetention.Name = "chkPreRetention";
            chkPreRetention.Size = new Size(248, 20);
            chkPreRetention.TabIndex = 83;
            chkPreRetention.Values.Text = "Apply retention rules BEFORE processing. ";
            //
            // KryptonLabel4
            //
            KryptonLabel4.LabelStyle = LabelStyle.NormalControl;
            KryptonLabel4.Location = new Point(4, 3);
            KryptonLabel4.Margin = new Padding(4, 3, 4, 3);
            KryptonLabel4.Name = "KryptonLabel4";
            KryptonLabel4.Size = new Size(68, 20);
            KryptonLabel4.TabIndex = 78;
            KryptonLabel4.Values.Text = "Retention";
            //
            // chkUseRetention
            //
            chkUseRetention.Location = new Point(30, 33);
            chkUseRetention.Margin = new Padding(4, 3, 4, 3);
            chkUseRetention.Name = "chkUseRetention";
            chkUseRetention.Size = new Size(58, 20);
            chkUseRetention.TabIndex = 72;
            chkUseRetention.Values.Text = "Retain";
            chkUseRetention.CheckedChanged += chkUseRetention_CheckedChanged;
            //
            // nudMaxDiffFiles
            //
            nudMaxDiffFiles.Enabled = false;
            nudMaxDiffFiles.Location = new Point(52, 253);
            nudMaxDiffFiles.Margin = new Padding(4, 3, 4, 3);
            nudMaxDiffFiles.Maximum = new decimal(new int[] { 10000, 0, 0, 0 });
            nudMaxDiffFiles.Minimum = new decimal(new int[] { 1, 0, 0, 0 });
            nudMaxDiffFiles.Name = "nudMaxDiffFiles";
            nudMaxDiffFiles.Size = new Size(70, 23);
            nudMaxDiffFiles.TabIndex = 15;
            nudMaxDiffFiles.Value = new decimal(new int[] { 1, 0, 0, 0 });
            //
            // nudRetentionCount
            //
            nudRetentionCount.Enabled = false;
            nudRetentionCount.Location = new Point(105, 32);
            nudRetentionCount.Margin = new Padding(4, 3, 4, 3);
            nudRetentionCount.Maximum = new decimal(new int[] { 10000, 0, 0, 0 });
            nudRetentionCount.Minimum = new decimal(new int[] { 1, 0, 0, 0 });
            nudRetentionCount.Name = "nudRetentionCount";
            nudRetentionCount.Size = new Size(70, 23);
            nudRetentionCount.TabIndex = 69;
            nudRetentionCount.Value = new decimal(new int[] { 1, 0, 0, 0 });
            //
            // Label7
            //
            Label7.Location = new Point(182, 33);
            Label7.Margin = new Padding(4, 3, 4, 3);
            Label7.Name = "Label7";
            Label7.Size = new Size(193, 20);
            Label7.TabIndex = 70;
            Label7.Values.Text = "Copies of the Replicated Machine";
            //
            // ucPreBackupOptions
            //
            ucPreBackupOptions.ActionBeforeSnapshot = VMSettings.eVMActionBeforeSnapshotting.None;
            ucPreBackupOptions.BackColor = Color.White;
            ucPreBackupOptions.Dock = DockStyle.Fill;
            ucPreBackupOptions.DoNotSnapshotHalted = false;
            ucPreBackupOptions.Location = new Point(4, 3);
            ucPreBackupOptions.Margin = new Padding(4, 3, 4, 3);
            ucPreBackupOptions.Name = "ucPreBackupOptions";
            ucPreBackupOptions.Size = new Size(852, 644);
            ucPreBackupOptions.SnapshotRetryCount = 2;
            ucPreBackupOptions.SnapshotType = VMSettings.eSnapshotType.Normal;
            ucPreBackupOptions.TabIndex = 3;
            //
            // KryptonLabel8
            //
            KryptonLabel8.LabelStyle = LabelStyle.NormalControl;
            KryptonLabel8.Location = new Point(7, 387);
            KryptonLabel8.Margin = new Padding(4, 3, 4, 3);
            KryptonLabel8.Name = "KryptonLabel8";
            KryptonLabel8.Size = new Size(210, 20);
            KryptonLabel8.TabIndex = 94;
            KryptonLabel8.Values.Text = "Maximum concurrent Replications";
            //
            // nudMaxConcurrency
            //
            nudMaxConcurrency.Location = new Point(259, 387);
            nudMaxConcurrency.Margin = new Padding(4, 3, 4, 3);
            nudMaxConcurrency.Maximum = new decimal(new int[] { 20, 0, 0, 0 });
            nudMaxConcurrency.Minimum = new decimal(new int[] { 1, 0, 0, 0 });
            nudMaxConcurrency.Name = "nudMaxConcurrency";
            nudMaxConcurrency.Size = new Size(77, 23);
            nudMaxConcurrency.TabIndex = 93;
            nudMaxConcurrency.ThousandsSeparator = true;
            nudMaxConcurrency.Value = new decimal(new int[] { 3, 0, 0, 0 });
            //
            // chkPreserveMAC
            //
            chkPreserveMAC.LabelStyle = LabelStyle.NormalControl;
            chkPreserveMAC.Location = new Point(7, 7);
            chkPreserveMAC.Margin = new Padding(4, 3, 4, 3);
            chkPreserveMAC.Name = "chkPreserveMAC";
            chkPreserveMAC.Size = new Size(254, 20);
            chkPreserveMAC.TabIndex = 81;
            chkPreserveMAC.Values.Text = "Preserve MAC Addresses on Replication";
            //
            // Label8
            //
            Label8.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            Label8.AutoSize = false;
            Label8.Font = new Font("Segoe UI", 9f, FontStyle.Italic, GraphicsUnit.Point);
            Label8.ForeColor = Color.FromArgb(30, 57, 91);
            Label8.LabelStyle = LabelStyle.BoldControl;
            Label8.Location = new Point(27, 33);
            Label8.Margin = new Padding(4, 0, 4, 0);
            Label8.Name = "Label8";
            Label8.Size = new Size(789, 35);
            Label8.Text = "If checked, the MAC Address of the Source machine will be preserved in the destination.";
            //
            // il32
            //
            il32.ColorDepth = ColorDepth.Depth32Bit;
            il32.ImageStream = (ImageListStreamer)resources.GetObject("il32.ImageStream");
            il32.TransparentColor = Color.Transparent;
            il32.Images.SetKeyName(0, "backup-general.png");
            il32.Images.SetKeyName(1, "Xen_hypervisor_logo_black_32.png");
            il32.Images.SetKeyName(2, "backup-vm.png");
            il32.Images.SetKeyName(3, "migrate-repo.png");
            il32.Images.SetKeyName(4, "Migrate-NetMapping.png");
            il32.Images.SetKeyName(5, "backup-diffret.png");
            il32.Images.SetKeyName(6, "backup-prebackupopts.png");
            il32.Images.SetKeyName(7, "migrate-settings3.png");
            il32.Images.SetKeyName(8, "backup-schedule.png");
            il32.Images.SetKeyName(9, "backup-emailopts.png");
            //
            // tabBar
            //
            tabBar.Alignment = TabAlignment.Left;
            tabBar.ChevronHeight = 16;
            tabBar.Controls.Add(tpGeneral);
            tabBar.Controls.Add(tpSourceServerDetails);
            tabBar.Controls.Add(tpDestServerDetails);
            tabBar.Controls.Add(tpVirtualMachineSelection);
            tabBar.Controls.Add(tpStorageLocation);
            tabBar.Controls.Add(tpNetworkMapping);
            tabBar.Controls.Add(tpRetentionAndDiffs);
            tabBar.Controls.Add(tpOptions1of2);
            tabBar.Controls.Add(tpOptions2of2);
            tabBar.Controls.Add(tpSchedule);
            tabBar.Controls.Add(tpEmailOptions);
            tabBar.Dock = DockStyle.Fill;
            tabBar.ImageList = il32;
            tabBar.ItemSize = new Size(50, 200);
            tabBar.Location = new Point(0, 14);
            tabBar.Margin = new Padding(4, 3, 4, 3);
            tabBar.Multiline = true;
            tabBar.Name = "tabBar";
            tabBar.SelectedIndex = 0;
            tabBar.Size = new Size(1068, 655);
            tabBar.SizeMode = TabSizeMode.Fixed;
            tabBar.TabIndex = 17;
            tabBar.UnderlineSelectedTab = true;
            tabBar.Selecting += tabBar_SelectingAsync;
            tabBar.Deselecting += tabBar_Deselecting;
            //
            // tpGeneral
            //
            tpGeneral.BackColor = Color.White;
            tpGeneral.Controls.Add(lstMachines);
            tpGeneral.Controls.Add(kcboGroups);
            tpGeneral.Controls.Add(kryptonLabel5);
            tpGeneral.Controls.Add(Label11);
            tpGeneral.Controls.Add(txtJobName);
            tpGeneral.Controls.Add(KryptonLabel2);
            tpGeneral.Controls.Add(KryptonLabel3);
            tpGeneral.Controls.Add(txtDescription);
            tpGeneral.ImageIndex = 0;
            tpGeneral.Location = new Point(204, 4);
            tpGeneral.Margin = new Padding(4, 3, 4, 3);
            tpGeneral.Name = "tpGeneral";
            tpGeneral.Padding = new Padding(4, 3, 4, 3);
            tpGeneral.Size = new Size(860, 647);
            tpGeneral.TabIndex = 12;
            tpGeneral.Text = "General";
            //
            // lstMachines
            //
            lstMachines.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            lstMachines.FormattingEnabled = true;
            lstMachines.Location = new Point(98, 107);
            lstMachines.Margin = new Padding(4, 3, 4, 3);
            lstMachines.Name = "lstMachines";
            lstMachines.Size = new Size(743, 183);
            lstMachines.TabIndex = 80;
            //
            // kcboGroups
            //
            kcboGroups.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            kcboGroups.DrawMode = DrawMode.OwnerDrawVariable;
            kcboGroups.DropDownWidth = 377;
            kcboGroups.FormattingEnabled = true;
            kcboGroups.IntegralHeight = false;
            kcboGroups.Items.AddRange(new object[] { "Common Internet File System (CIFS)", "Network File System (NFS)", "Storage Repositories (ISO or EXT)", "Mount Points" });
            kcboGroups.Location = new Point(98, 12);
            kcboGroups.Margin = new Padding(4, 3, 4, 3);
            kcboGroups.Name = "kcboGroups";
            kcboGroups.Size = new Size(743, 21);
            kcboGroups.StateCommon.ComboBox.Content.TextH = PaletteRelativeAlign.Near;
            kcboGroups.TabIndex = 79;
            //
            // kryptonLabel5
            //
            kryptonLabel5.LabelStyle = LabelStyle.NormalControl;
            kryptonLabel5.Location = new Point(7, 12);
            kryptonLabel5.Margin = new Padding(4, 3, 4, 3);
            kryptonLabel5.Name = "kryptonLabel5";
            kryptonLabel5.Size = new Size(47, 20);
            kryptonLabel5.TabIndex = 69;
            kryptonLabel5.Values.Text = "Group";
            //
            // Label11
            //
            Label11.LabelStyle = LabelStyle.NormalControl;
            Label11.Location = new Point(7, 43);
            Label11.Margin = new Padding(4, 3, 4, 3);
            Label11.Name = "Label11";
            Label11.Size = new Size(69, 20);
            Label11.TabIndex = 69;
            Label11.Values.Text = "Job Name";
            //
            // txtJobName
            //
            txtJobName.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            txtJobName.Location = new Point(98, 42);
            txtJobName.Margin = new Padding(4, 3, 4, 3);
            txtJobName.Name = "txtJobName";
            txtJobName.Size = new Size(743, 23);
            txtJobName.TabIndex = 70;
            //
            // KryptonLabel2
            //
            KryptonLabel2.LabelStyle = LabelStyle.NormalControl;
            KryptonLabel2.Location = new Point(7, 106);
            KryptonLabel2.Margin = new Padding(4, 3, 4, 3);
            KryptonLabel2.Name = "KryptonLabel2";
            KryptonLabel2.Size = new Size(65, 20);
            KryptonLabel2.TabIndex = 73;
            KryptonLabel2.Values.Text = "Machines";
            //
            // KryptonLabel3
            //
            KryptonLabel3.LabelStyle = LabelStyle.NormalControl;
            KryptonLabel3.Location = new Point(7, 76);
            KryptonLabel3.Margin = new Padding(4, 3, 4, 3);
            KryptonLabel3.Name = "KryptonLabel3";
            KryptonLabel3.Size = new Size(77, 20);
            KryptonLabel3.TabIndex = 71;
            KryptonLabel3.Values.Text = "Description";
            //
            // txtDescription
            //
            txtDescription.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            txtDescription.Location = new Point(98, 75);
            txtDescription.Margin = new Padding(4, 3, 4, 3);
            txtDescription.Name = "txtDescription";
            txtDescription.Size = new Size(743, 23);
            txtDescription.TabIndex = 72;
            //
            // tpSourceServerDetails
            //
            tpSourceServerDetails.BackColor = Color.White;
            tpSourceServerDetails.Controls.Add(klblSourceChangedWarning);
            tpSourceServerDetails.Controls.Add(ucSrcServerDetails);
            tpSourceServerDetails.ImageIndex = 1;
            tpSourceServerDetails.Location = new Point(204, 4);
            tpSourceServerDetails.Margin = new Padding(4, 3, 4, 3);
            tpSourceServerDetails.Name = "tpSourceServerDetails";
            tpSourceServerDetails.Padding = new Padding(4, 3, 4, 3);
            tpSourceServerDetails.Size = new Size(860, 650);
            tpSourceServerDetails.TabIndex = 0;
            tpSourceServerDetails.Text = "Source Server ";
            //
            // klblSourceChangedWarning
            //
            klblSourceChangedWarning.LabelStyle = LabelStyle.GroupBoxCaption;
            klblSourceChangedWarning.Location = new Point(119, 342);
            klblSourceChangedWarning.Margin = new Padding(4, 3, 4, 3);
            klblSourceChangedWarning.Name = "klblSourceChangedWarning";
            klblSourceChangedWarning.Size = new Size(477, 26);
            klblSourceChangedWarning.StateCommon.ShortText.TextV = PaletteRelativeAlign.Center;
            klblSourceChangedWarning.TabIndex = 76;
            klblSourceChangedWarning.Values.Image = (Image)resources.GetObject("klblSourceChangedWarning.Values.Image");
            klblSourceChangedWarning.Values.Text = "You must 'Test' your server connection before you can configure all options.";
            //
            // ucSrcServerDetails
            //
            ucSrcServerDetails.BackColor = Color.White;
            ucSrcServerDetails.Dock = DockStyle.Top;
            ucSrcServerDetails.Location = new Point(4, 3);
            ucSrcServerDetails.Margin = new Padding(5, 3, 5, 3);
            ucSrcServerDetails.Name = "ucSrcServerDetails";
            ucSrcServerDetails.Password = "";
            ucSrcServerDetails.Port = 80;
            ucSrcServerDetails.Server = "";
            ucSrcServerDetails.Silent = false;
            ucSrcServerDetails.Size = new Size(852, 321);
            ucSrcServerDetails.SSHKeyFile = "";
            ucSrcServerDetails.SSHPassphrase = "";
            ucSrcServerDetails.SSHPassword = "";
            ucSrcServerDetails.SSHPort = 22;
            ucSrcServerDetails.SSHUsername = "";
            ucSrcServerDetails.TabIndex = 3;
            ucSrcServerDetails.Username = "";
            ucSrcServerDetails.ServerDetailsChanged += ucSrcServerDetails_ServerDetailsChanged;
            ucSrcServerDetails.ServerTestStarted += ucSrcServerDetails_ServerTestStarted;
            ucSrcServerDetails.ServerTested += ucSrcServerDetails_ServerTested;
            //
            // tpDestServerDetails
            //
            tpDestServerDetails.BackColor = Color.White;
            tpDestServerDetails.Controls.Add(klblSDestChangedWarning);
            tpDestServerDetails.Controls.Add(ucDestServerDetails);
            tpDestServerDetails.ImageIndex = 1;
            tpDestServerDetails.Location = new Point(204, 4);
            tpDestServerDetails.Margin = new Padding(4, 3, 4, 3);
            tpDestServerDetails.Name = "tpDestServerDetails";
            tpDestServerDetails.Padding = new Padding(4, 3, 4, 3);
            tpDestServerDetails.Size = new Size(860, 650);
            tpDestServerDetails.TabIndex = 13;
            tpDestServerDetails.Text = "Destination Server";
            //
            // klblSDestChangedWarning
            //
            klblSDestChangedWarning.LabelStyle = LabelStyle.GroupBoxCaption;
            klblSDestChangedWarning.Location = new Point(119, 340);
            klblSDestChangedWarning.Margin = new Padding(4, 3, 4, 3);
            klblSDestChangedWarning.Name = "klblSDestChangedWarning";
            klblSDestChangedWarning.Size = new Size(477, 26);
            klblSDestChangedWarning.StateCommon.ShortText.TextV = PaletteRelativeAlign.Center;
            klblSDestChangedWarning.TabIndex = 77;
            klblSDestChangedWarning.Values.Image = (Image)resources.GetObject("klblSDestChangedWarning.Values.Image");
            klblSDestChangedWarning.Values.Text = "You must 'Test' your server connection before you can configure all options.";
            //
            // ucDestServerDetails
            //
            ucDestServerDetails.BackColor = Color.White;
            ucDestServerDetails.Dock = DockStyle.Top;
            ucDestServerDetails.Location = new Point(4, 3);
            ucDestServerDetails.Margin = new Padding(5, 3, 5, 3);
            ucDestServerDetails.Name = "ucDestServerDetails";
            ucDestServerDetails.Password = "";
            ucDestServerDetails.Port = 80;
            ucDestServerDetails.Server = "";
            ucDestServerDetails.Silent = false;
            ucDestServerDetails.Size = new Size(852, 324);
            ucDestServerDetails.SSHKeyFile = "";
            ucDestServerDetails.SSHPassphrase = "";
            ucDestServerDetails.SSHPassword = "";
            ucDestServerDetails.SSHPort = 22;
            ucDestServerDetails.SSHUsername = "";
            ucDestServerDetails.TabIndex = 4;
            ucDestServerDetails.Username = "";
            ucDestServerDetails.ServerDetailsChanged += ucDestServerDetails_ServerDetailsChanged;
            ucDestServerDetails.ServerTestStarted += ucDestServerDetails_ServerTestStarted;
            ucDestServerDetails.ServerTested += ucDestServerDetails_ServerTested;
            //
            // tpVirtualMachineSelection
            //
            tpVirtualMachineSelection.BackColor = SystemColors.Control;
            tpVirtualMachineSelection.Controls.Add(ucVMList);
            tpVirtualMachineSelection.ImageIndex = 2;
            tpVirtualMachineSelection.Location = new Point(204, 4);
            tpVirtualMachineSelection.Margin = new Padding(4, 3, 4, 3);
            tpVirtualMachineSelection.Name = "tpVirtualMachineSelection";
            tpVirtualMachineSelection.Padding = new Padding(4, 3, 4, 3);
            tpVirtualMachineSelection.Size = new Size(860, 650);
            tpVirtualMachineSelection.TabIndex = 1;
            tpVirtualMachineSelection.Text = "Virtual Machine Selection";
            //
            // ucVMList
            //
            ucVMList.BackColor = Color.White;
            ucVMList.Dock = DockStyle.Fill;
            ucVMList.Location = new Point(4, 3);
            ucVMList.Margin = new Padding(4, 3, 4, 3);
            ucVMList.Name = "ucVMList";
            ucVMList.Size = new Size(852, 644);
            ucVMList.TabIndex = 41;
            //
            // tpStorageLocation
            //
            tpStorageLocation.BackColor = Color.White;
            tpStorageLocation.Controls.Add(ucSRList);
            tpStorageLocation.ImageIndex = 3;
            tpStorageLocation.Location = new Point(204, 4);
            tpStorageLocation.Margin = new Padding(4, 3, 4, 3);
            tpStorageLocation.Name = "tpStorageLocation";
            tpStorageLocation.Padding = new Padding(4, 3, 4, 3);
            tpStorageLocation.Size = new Size(860, 647);
            tpStorageLocation.TabIndex = 2;
            tpStorageLocation.Text = "Storage Location";
            //
            // ucSRList
            //
            ucSRList.BackColor = SystemColors.Control;
            ucSRList.Dock = DockStyle.Fill;
            ucSRList.Location = new Point(4, 3);
            ucSRList.Margin = new Padding(5, 3, 5, 3);
            ucSRList.Name = "ucSRList";
            ucSRList.Size = new Size(852, 641);
            ucSRList.TabIndex = 1;
            //
            // tpNetworkMapping
            //
            tpNetworkMapping.BackColor = Color.White;
            tpNetworkMapping.Controls.Add(ucNetworkMappingList);
            tpNetworkMapping.ImageIndex = 4;
            tpNetworkMapping.Location = new Point(204, 4);
            tpNetworkMapping.Margin = new Padding(4, 3, 4, 3);
            tpNetworkMapping.Name = "tpNetworkMapping";
            tpNetworkMapping.Padding = new Padding(4, 3, 4, 3);
            tpNetworkMapping.Size = new Size(860, 650);
            tpNetworkMapping.TabIndex = 4;
            tpNetworkMapping.Text = "Network Mapping";
            //
            // ucNetworkMappingList
            //
            ucNetworkMappingList.BackColor = SystemColors.Control;
            ucNetworkMappingList.Dock = DockStyle.Fill;
            ucNetworkMappingList.Location = new Point(4, 3);
            ucNetworkMappingList.Margin = new Padding(5, 3, 5, 3);
            ucNetworkMappingList.Name = "ucNetworkMappingList";
            ucNetworkMappingList.Size = new Size(852, 644);
            ucNetworkMappingList.TabIndex = 2;
            //
            // tpRetentionAndDiffs
            //
            tpRetentionAndDiffs.BackColor = Color.White;
            tpRetentionAndDiffs.Controls.Add(kchkForceMaster);
            tpRetentionAndDiffs.Controls.Add(KryptonLabel4);
            tpRetentionAndDiffs.Controls.Add(ucMasterAgeEditor);
            tpRetentionAndDiffs.Controls.Add(Label7);
            tpRetentionAndDiffs.Controls.Add(koptMaxAgeDiff);
            tpRetentionAndDiffs.Controls.Add(nudRetentionCount);
            tpRetentionAndDiffs.Controls.Add(lblBackupType);
            tpRetentionAndDiffs.Controls.Add(nudMaxDiffFiles);
            tpRetentionAndDiffs.Controls.Add(koptNoDifferentials);
            tpRetentionAndDiffs.Controls.Add(chkUseRetention);
            tpRetentionAndDiffs.Controls.Add(Label10);
            tpRetentionAndDiffs.Controls.Add(chkPreRetention);
            tpRetentionAndDiffs.Controls.Add(koptMaxDifferentials);
            tpRetentionAndDiffs.ImageIndex = 5;
            tpRetentionAndDiffs.Location = new Point(204, 4);
            tpRetentionAndDiffs.Margin = new Padding(4, 3, 4, 3);
            tpRetentionAndDiffs.Name = "tpRetentionAndDiffs";
            tpRetentionAndDiffs.Size = new Size(860, 650);
            tpRetentionAndDiffs.TabIndex = 14;
            tpRetentionAndDiffs.Text = "Retention and Differentials";
            //
            // tpOptions1of2
            //
            tpOptions1of2.Controls.Add(ucPreBackupOptions);
            tpOptions1of2.ImageIndex = 6;
            tpOptions1of2.Location = new Point(204, 4);
            tpOptions1of2.Margin = new Padding(4, 3, 4, 3);
            tpOptions1of2.Name = "tpOptions1of2";
            tpOptions1of2.Padding = new Padding(4, 3, 4, 3);
            tpOptions1of2.Size = new Size(860, 650);
            tpOptions1of2.TabIndex = 6;
            tpOptions1of2.Text = "Options (1 of 2)";
            tpOptions1of2.UseVisualStyleBackColor = true;
            //
            // tpOptions2of2
            //
            tpOptions2of2.BackColor = Color.White;
            tpOptions2of2.Controls.Add(chkStartAfter);
            tpOptions2of2.Controls.Add(KryptonWrapLabel4);
            tpOptions2of2.Controls.Add(KryptonWrapLabel1);
            tpOptions2of2.Controls.Add(kchkUseTemporaryDelta);
            tpOptions2of2.Controls.Add(KryptonLabel8);
            tpOptions2of2.Controls.Add(chkPreserveMAC);
            tpOptions2of2.Controls.Add(nudMaxConcurrency);
            tpOptions2of2.Controls.Add(Label8);
            tpOptions2of2.ImageIndex = 7;
            tpOptions2of2.Location = new Point(204, 4);
            tpOptions2of2.Margin = new Padding(4, 3, 4, 3);
            tpOptions2of2.Name = "tpOptions2of2";
            tpOptions2of2.Padding = new Padding(4, 3, 4, 3);
            tpOptions2of2.Size = new Size(860, 650);
            tpOptions2of2.TabIndex = 7;
            tpOptions2of2.Text = "Options (2 of 2)";
            //
            // chkStartAfter
            //
            chkStartAfter.LabelStyle = LabelStyle.NormalControl;
            chkStartAfter.Location = new Point(7, 213);
            chkStartAfter.Margin = new Padding(4, 3, 4, 3);
            chkStartAfter.Name = "chkStartAfter";
            chkStartAfter.Size = new Size(154, 20);
            chkStartAfter.TabIndex = 101;
            chkStartAfter.Values.Text = "Start After Replication";
            //
            // KryptonWrapLabel4
            //
            KryptonWrapLabel4.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            KryptonWrapLabel4.AutoSize = false;
            KryptonWrapLabel4.Font = new Font("Segoe UI", 9f, FontStyle.Italic, GraphicsUnit.Point);
            KryptonWrapLabel4.ForeColor = Color.FromArgb(30, 57, 91);
            KryptonWrapLabel4.LabelStyle = LabelStyle.BoldControl;
            KryptonWrapLabel4.Location = new Point(29, 240);
            KryptonWrapLabel4.Margin = new Padding(4, 0, 4, 0);
            KryptonWrapLabel4.Name = "KryptonWrapLabel4";
            KryptonWrapLabel4.Size = new Size(786, 76);
            KryptonWrapLabel4.Text = "Starts the VM after it has been successfully restored. This may result in duplicate machine on your Network if Preserve MAC Address is used.\r\n\r\nThis CANNOT be used on Differential Replications.";
            //
            // KryptonWrapLabel1
            //
            KryptonWrapLabel1.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            KryptonWrapLabel1.AutoSize = false;
            KryptonWrapLabel1.Font = new Font("Segoe UI", 9f, FontStyle.Italic, GraphicsUnit.Point);
            KryptonWrapLabel1.ForeColor = Color.FromArgb(30, 57, 91);
            KryptonWrapLabel1.LabelStyle = LabelStyle.BoldControl;
            KryptonWrapLabel1.Location = new Point(27, 111);
            KryptonWrapLabel1.Margin = new Padding(4, 0, 4, 0);
            KryptonWrapLabel1.Name = "KryptonWrapLabel1";
            KryptonWrapLabel1.Size = new Size(789, 102);
            KryptonWrapLabel1.Text = resources.GetString("KryptonWrapLabel1.Text");
            //
            // kchkUseTemporaryDelta
            //
            kchkUseTemporaryDelta.LabelStyle = LabelStyle.NormalControl;
            kchkUseTemporaryDelta.Location = new Point(7, 84);
            kchkUseTemporaryDelta.Margin = new Padding(4, 3, 4, 3);
            kchkUseTemporaryDelta.Name = "kchkUseTemporaryDelta";
            kchkUseTemporaryDelta.Size = new Size(139, 20);
            kchkUseTemporaryDelta.TabIndex = 98;
            kchkUseTemporaryDelta.Values.Text = "Use Temporary files";
            //
            // tpSchedule
            //
            tpSchedule.Controls.Add(ucSchedule);
            tpSchedule.ImageIndex = 8;
            tpSchedule.Location = new Point(204, 4);
            tpSchedule.Margin = new Padding(4, 3, 4, 3);
            tpSchedule.Name = "tpSchedule";
            tpSchedule.Padding = new Padding(4, 3, 4, 3);
            tpSchedule.Size = new Size(860, 650);
            tpSchedule.TabIndex = 10;
            tpSchedule.Text = "Schedule";
            tpSchedule.UseVisualStyleBackColor = true;
            //
            // ucSchedule
            //
            ucSchedule.BackColor = Color.White;
            ucSchedule.Dock = DockStyle.Fill;
            ucSchedule.Font = new Font("Segoe UI", 8.25f, FontStyle.Regular, GraphicsUnit.Point);
            ucSchedule.Location = new Point(4, 3);
            ucSchedule.Margin = new Padding(4, 3, 4, 3);
            ucSchedule.Name = "ucSchedule";
            ucSchedule.Size = new Size(852, 644);
            ucSchedule.TabIndex = 1;
            //
            // tpEmailOptions
            //
            tpEmailOptions.BackColor = Color.White;
            tpEmailOptions.Controls.Add(this.ucJobEmailSettings);
            tpEmailOptions.ImageIndex = 9;
            tpEmailOptions.Location = new Point(204, 4);
            tpEmailOptions.Margin = new Padding(4, 3, 4, 3);
            tpEmailOptions.Name = "tpEmailOptions";
            tpEmailOptions.Padding = new Padding(4, 3, 4, 3);
            tpEmailOptions.Size = new Size(860, 650);
            tpEmailOptions.TabIndex = 11;
            tpEmailOptions.Text = "Email Options";
            //
            // ucJobEmailSettings
            //
            this.ucJobEmailSettings.BackColor = Color.White;
            this.ucJobEmailSettings.Dock = DockStyle.Fill;
            this.ucJobEmailSettings.EmailOnlyOnError = false;
            this.ucJobEmailSettings.Location = new Point(4, 3);
            this.ucJobEmailSettings.Margin = new Padding(5, 3, 5, 3);
            this.ucJobEmailSettings.Name = "ucJobEmailSettings";
            this.ucJobEmailSettings.Padding = new Padding(6, 8, 0, 0);
            this.ucJobEmailSettings.PrimaryEmailAddress = "";
            this.ucJobEmailSettings.SecondaryEmailAddress = "";
            this.ucJobEmailSettings.SendEmails = true;
            this.ucJobEmailSettings.Size = new Size(852, 644);
            this.ucJobEmailSettings.TabIndex = 47;
            this.ucJobEmailSettings.SendingEmail += ucJobEmailSettings_SendingEmail;
            this.ucJobEmailSettings.SendingComplete += ucJobEmailSettings_SendingComplete;
            //
            // KryptonLabel1
            //
            KryptonLabel1.LabelStyle = LabelStyle.NormalControl;
            KryptonLabel1.Location = new Point(6, 8);
            KryptonLabel1.Name = "KryptonLabel1";
            KryptonLabel1.Size = new Size(47, 20);
            KryptonLabel1.TabIndex = 75;
            KryptonLabel1.Values.Text = "Group";
            //
            // ReplicationWizard
            //
            AutoScaleDimensions = new SizeF(7f, 15f);
            AutoScaleMode = AutoScaleMode.Font;
            ClientSize = new Size(1068, 712);
            Controls.Add(tabBar);
            FormBorderStyle = FormBorderStyle.FixedSingle;
            Margin = new Padding(6, 3, 6, 3);
            MaximizeBox = false;
            Name = "ReplicationWizard";
            ShowIcon = false;
            StartPosition = FormStartPosition.CenterParent;
            Text = "Replication Job Wizard";
            Load += MigrationWizard_LoadAsync;
            Controls.SetChildIndex(pnlWorking, 0);
            Controls.SetChildIndex(wizControlBar, 0);
            Controls.SetChildIndex(tabBar, 0);
            ((ISupportInitialize)nudMaxDiffFiles).EndInit();
            ((ISupportInitialize)nudRetentionCount).EndInit();
            ((ISupportInitialize)nudMaxConcurrency).EndInit();
            tabBar.ResumeLayout(false);
            tpGeneral.ResumeLayout(false);
            tpGeneral.PerformLayout();
            ((ISupportInitialize)kcboGroups).EndInit();
            tpSourceServerDetails.ResumeLayout(false);
            tpSourceServerDetails.PerformLayout();
            tpDestServerDetails.ResumeLayout(false);
            tpDestServerDetails.PerformLayout();
            tpVirtualMachineSelection.ResumeLayout(false);
            tpStorageLocation.ResumeLayout(false);
            tpNetworkMapping.ResumeLayout(false);
            tpRetentionAndDiffs.ResumeLayout(false);
            tpRetentionAndDiffs.PerformLayout();
            tpOptions1of2.ResumeLayout(false);
            tpOptions2of2.ResumeLayout(false);
            tpOptions2of2.PerformLayout();
            tpSchedule.ResumeLayout(false);
            tpEmailOptions.ResumeLayout(false);
            ResumeLayout(false);
        }
    }
}
