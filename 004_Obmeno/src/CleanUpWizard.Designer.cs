using System.Runtime.CompilerServices;

namespace Obmeno
{
    public partial class CleanUpWizard
    {
        internal System.Windows.Forms.ContextMenuStrip cmsLocations;
        internal System.Windows.Forms.ToolStripMenuItem BrowseLocalFileSystemToolStripMenuItem;
        internal System.Windows.Forms.ToolStripMenuItem BrowseServerLocationToolStripMenuItem;
        private StandardServerDetails ucServerDetails;
        private BrightIdeasSoftware.ObjectListView lvSnapShots;
        private BrightIdeasSoftware.OLVColumn olvcName;
        internal BrightIdeasSoftware.OLVColumn olvcDescr;
        internal BrightIdeasSoftware.OLVColumn olvcCreated;
        internal BrightIdeasSoftware.OLVColumn olvcAge;
        private Krypton.Toolkit.KryptonRadioButton _koptAge1Year;
        private Krypton.Toolkit.KryptonRadioButton _koptAge90Days;
        private Krypton.Toolkit.KryptonRadioButton _koptAge30Days;
        private Krypton.Toolkit.KryptonRadioButton _koptOwnerLikelyObmeno;
        private Krypton.Toolkit.KryptonRadioButton _koptOwnerIsObmeno;
        private Krypton.Toolkit.KryptonRadioButton _koptJobDontCare;
        private Krypton.Toolkit.KryptonComboBox _kcboJobs;
        private Krypton.Toolkit.KryptonRadioButton _koptJobSelected;
        private Krypton.Toolkit.KryptonRadioButton _koptAgeDontCare;
        private Krypton.Toolkit.KryptonRadioButton _koptOwnerDontCare;
        private Krypton.Toolkit.KryptonRadioButton _koptPurposeDontCare;
        private Krypton.Toolkit.KryptonRadioButton _koptPurposeSnapshotBackup;
        private Krypton.Toolkit.KryptonRadioButton _koptPurposeTruDiff;
        private Krypton.Toolkit.KryptonRadioButton _koptPurposeGenericObmeno;
        internal System.Windows.Forms.ToolStrip tssVMs;
        private System.Windows.Forms.ToolStripButton _tsbDeleteVMs;
        private Krypton.Toolkit.KryptonRadioButton _koptPurposeLegacyDifferentials;
        internal System.Windows.Forms.ToolStripProgressBar pbSnapshotDeletion;
        internal System.Windows.Forms.ToolStripLabel ToolStripLabel1;
        internal System.Windows.Forms.ImageList il32;
        private Melvevan.Libraries.VelviTia.UI.DotNetTabBar _tabBar;
        internal System.Windows.Forms.TabPage tpServerDetails;
        internal System.Windows.Forms.TabPage tpSnapshotOptions;
        internal System.Windows.Forms.TabPage tpSnapshots;
        internal System.Windows.Forms.Label lblSnapshots;
        private Krypton.Toolkit.KryptonNumericUpDown _knudNDays;
        private Krypton.Toolkit.KryptonRadioButton _koptAgeNDays;
        internal System.Windows.Forms.Panel Panel2;
        internal Krypton.Toolkit.KryptonLabel Label14;
        internal System.Windows.Forms.Panel Panel4;
        internal Krypton.Toolkit.KryptonLabel KryptonLabel2;
        internal Krypton.Toolkit.KryptonWrapLabel KryptonWrapLabel5;
        internal System.Windows.Forms.Panel Panel5;
        internal Krypton.Toolkit.KryptonWrapLabel KryptonWrapLabel10;
        internal Krypton.Toolkit.KryptonWrapLabel KryptonWrapLabel9;
        internal Krypton.Toolkit.KryptonWrapLabel KryptonWrapLabel8;
        internal Krypton.Toolkit.KryptonWrapLabel KryptonWrapLabel7;
        internal Krypton.Toolkit.KryptonWrapLabel KryptonWrapLabel6;
        internal Krypton.Toolkit.KryptonLabel KryptonLabel3;
        internal System.Windows.Forms.Panel Panel3;
        internal Krypton.Toolkit.KryptonWrapLabel KryptonWrapLabel4;
        internal Krypton.Toolkit.KryptonWrapLabel KryptonWrapLabel3;
        internal Krypton.Toolkit.KryptonLabel KryptonLabel1;
        internal Krypton.Toolkit.KryptonWrapLabel KryptonWrapLabel1;
        internal Krypton.Toolkit.KryptonWrapLabel KryptonWrapLabel2;
        internal Krypton.Toolkit.KryptonWrapLabel Label10;
        internal System.Windows.Forms.TabPage tpTasks;
        internal System.Windows.Forms.TabPage tpVDIs;
        internal System.Windows.Forms.Label lblTasks;
        internal BrightIdeasSoftware.ObjectListView lvVDIs;
        private BrightIdeasSoftware.OLVColumn OlvColumn5;
        internal BrightIdeasSoftware.OLVColumn OlvColumn8;
        internal System.Windows.Forms.Label lblVDIs;
        internal BrightIdeasSoftware.OLVColumn OlvColumn11;
        internal BrightIdeasSoftware.OLVColumn OlvColumn12;
        internal BrightIdeasSoftware.OLVColumn OlvColumn10;
        internal BrightIdeasSoftware.ObjectListView lvTasks;
        private BrightIdeasSoftware.OLVColumn OlvColumn1;
        internal BrightIdeasSoftware.OLVColumn OlvColumn2;
        internal BrightIdeasSoftware.OLVColumn OlvColumn3;
        internal BrightIdeasSoftware.OLVColumn OlvColumn4;
        internal BrightIdeasSoftware.OLVColumn OlvColumn9;
        internal System.Windows.Forms.ToolStrip tsTasks;
        private System.Windows.Forms.ToolStripButton _tsbDeleteTasks;
        internal System.Windows.Forms.ToolStripProgressBar pbTaskDeletion;
        internal System.Windows.Forms.ToolStripLabel ToolStripLabel2;
        internal System.Windows.Forms.ToolStrip tsVDI;
        private System.Windows.Forms.ToolStripButton _tsbDeleteVDIs;
        internal System.Windows.Forms.ToolStripProgressBar pbVDIDeletion;
        internal System.Windows.Forms.ToolStripLabel ToolStripLabel3;
        private BrightIdeasSoftware.OLVColumn olvColumn6;
        private System.Windows.Forms.TableLayoutPanel tlpOptions;

        private System.ComponentModel.IContainer components = null;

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

        [System.Diagnostics.DebuggerStepThrough]
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(CleanUpWizard));
            this.ucServerDetails = new StandardServerDetails();
            this._koptPurposeLegacyDifferentials = new Krypton.Toolkit.KryptonRadioButton();
            this._koptPurposeDontCare = new Krypton.Toolkit.KryptonRadioButton();
            this._koptPurposeSnapshotBackup = new Krypton.Toolkit.KryptonRadioButton();
            this._koptPurposeTruDiff = new Krypton.Toolkit.KryptonRadioButton();
            this._koptPurposeGenericObmeno = new Krypton.Toolkit.KryptonRadioButton();
            this._koptJobDontCare = new Krypton.Toolkit.KryptonRadioButton();
            this._kcboJobs = new Krypton.Toolkit.KryptonComboBox();
            this._koptJobSelected = new Krypton.Toolkit.KryptonRadioButton();
            this._koptAgeDontCare = new Krypton.Toolkit.KryptonRadioButton();
            this._koptAge1Year = new Krypton.Toolkit.KryptonRadioButton();
            this._koptAge90Days = new Krypton.Toolkit.KryptonRadioButton();
            this._koptAge30Days = new Krypton.Toolkit.KryptonRadioButton();
            this._koptOwnerDontCare = new Krypton.Toolkit.KryptonRadioButton();
            this._koptOwnerLikelyObmeno = new Krypton.Toolkit.KryptonRadioButton();
            this._koptOwnerIsObmeno = new Krypton.Toolkit.KryptonRadioButton();
            this.lvSnapShots = new BrightIdeasSoftware.ObjectListView();
            this.olvcName = new BrightIdeasSoftware.OLVColumn();
            this.olvcCreated = new BrightIdeasSoftware.OLVColumn();
            this.olvcAge = new BrightIdeasSoftware.OLVColumn();
            this.olvcDescr = new BrightIdeasSoftware.OLVColumn();
            this.tssVMs = new System.Windows.Forms.ToolStrip();
            this._tsbDeleteVMs = new System.Windows.Forms.ToolStripButton();
            this.pbSnapshotDeletion = new System.Windows.Forms.ToolStripProgressBar();
            this.ToolStripLabel1 = new System.Windows.Forms.ToolStripLabel();
            this.cmsLocations = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.BrowseLocalFileSystemToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.BrowseServerLocationToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.il32 = new System.Windows.Forms.ImageList(this.components);
            this._tabBar = new Melvevan.Libraries.VelviTia.UI.DotNetTabBar();
            this.tpServerDetails = new System.Windows.Forms.TabPage();
            this.tpSnapshotOptions = new System.Windows.Forms.TabPage();
            this.tlpOptions = new System.Windows.Forms.TableLayoutPanel();
            this.Panel2 = new System.Windows.Forms.Panel();
            this.KryptonWrapLabel1 = new Krypton.Toolkit.KryptonWrapLabel();
            this.Label14 = new Krypton.Toolkit.KryptonLabel();
            this.KryptonWrapLabel2 = new Krypton.Toolkit.KryptonWrapLabel();
            this.Label10 = new Krypton.Toolkit.KryptonWrapLabel();
            this.Panel5 = new System.Windows.Forms.Panel();
            this.KryptonWrapLabel10 = new Krypton.Toolkit.KryptonWrapLabel();
            this.KryptonWrapLabel9 = new Krypton.Toolkit.KryptonWrapLabel();
            this.KryptonWrapLabel8 = new Krypton.Toolkit.KryptonWrapLabel();
            this.KryptonWrapLabel7 = new Krypton.Toolkit.KryptonWrapLabel();
            this.KryptonWrapLabel6 = new Krypton.Toolkit.KryptonWrapLabel();
            this.KryptonLabel3 = new Krypton.Toolkit.KryptonLabel();
            this.Panel4 = new System.Windows.Forms.Panel();
            this.KryptonLabel2 = new Krypton.Toolkit.KryptonLabel();
            this.KryptonWrapLabel5 = new Krypton.Toolkit.KryptonWrapLabel();
            this.Panel3 = new System.Windows.Forms.Panel();
            this.KryptonWrapLabel4 = new Krypton.Toolkit.KryptonWrapLabel();
            this.KryptonWrapLabel3 = new Krypton.Toolkit.KryptonWrapLabel();
            this._knudNDays = new Krypton.Toolkit.KryptonNumericUpDown();
            this.KryptonLabel1 = new Krypton.Toolkit.KryptonLabel();
            this._koptAgeNDays = new Krypton.Toolkit.KryptonRadioButton();
            this.tpSnapshots = new System.Windows.Forms.TabPage();
            this.lblSnapshots = new System.Windows.Forms.Label();
            this.tpTasks = new System.Windows.Forms.TabPage();
            this.lvTasks = new BrightIdeasSoftware.ObjectListView();
            this.OlvColumn1 = new BrightIdeasSoftware.OLVColumn();
            this.OlvColumn2 = new BrightIdeasSoftware.OLVColumn();
            this.OlvColumn3 = new BrightIdeasSoftware.OLVColumn();
            this.OlvColumn4 = new BrightIdeasSoftware.OLVColumn();
            this.OlvColumn9 = new BrightIdeasSoftware.OLVColumn();
            this.tsTasks = new System.Windows.Forms.ToolStrip();
            this._tsbDeleteTasks = new System.Windows.Forms.ToolStripButton();
            this.pbTaskDeletion = new System.Windows.Forms.ToolStripProgressBar();
            this.ToolStripLabel2 = new System.Windows.Forms.ToolStripLabel();
            this.lblTasks = new System.Windows.Forms.Label();
            this.tpVDIs = new System.Windows.Forms.TabPage();
            this.lvVDIs = new BrightIdeasSoftware.ObjectListView();
            this.OlvColumn5 = new BrightIdeasSoftware.OLVColumn();
            this.olvColumn6 = new BrightIdeasSoftware.OLVColumn();
            this.OlvColumn10 = new BrightIdeasSoftware.OLVColumn();
            this.OlvColumn11 = new BrightIdeasSoftware.OLVColumn();
            this.OlvColumn12 = new BrightIdeasSoftware.OLVColumn();
            this.OlvColumn8 = new BrightIdeasSoftware.OLVColumn();
            this.lblVDIs = new System.Windows.Forms.Label();
            this.tsVDI = new System.Windows.Forms.ToolStrip();
            this._tsbDeleteVDIs = new System.Windows.Forms.ToolStripButton();
            this.pbVDIDeletion = new System.Windows.Forms.ToolStripProgressBar();
            this.ToolStripLabel3 = new System.Windows.Forms.ToolStripLabel();
            ((System.ComponentModel.ISupportInitialize)(this._kcboJobs)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.lvSnapShots)).BeginInit();
            this.tssVMs.SuspendLayout();
            this.cmsLocations.SuspendLayout();
            this._tabBar.SuspendLayout();
            this.tpServerDetails.SuspendLayout();
            this.tpSnapshotOptions.SuspendLayout();
            this.tlpOptions.SuspendLayout();
            this.Panel2.SuspendLayout();
            this.Panel5.SuspendLayout();
            this.Panel4.SuspendLayout();
            this.Panel3.SuspendLayout();
            this.tpSnapshots.SuspendLayout();
            this.tpTasks.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.lvTasks)).BeginInit();
            this.tsTasks.SuspendLayout();
            this.tpVDIs.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.lvVDIs)).BeginInit();
            this.tsVDI.SuspendLayout();
            this.SuspendLayout();

            this.wizControlBar.CancelVisible = true;
            this.wizControlBar.Location = new System.Drawing.Point(0, 515);
            this.wizControlBar.Margin = new System.Windows.Forms.Padding(5, 3, 5, 3);
            this.wizControlBar.MinimumSize = new System.Drawing.Size(537, 37);
            this.wizControlBar.OKVisible = true;
            this.wizControlBar.Size = new System.Drawing.Size(910, 37);
            this.wizControlBar.PreviousClicked += new WizardControlBar.PreviousClickedEventHandler(this.wizControl_PreviousClicked);
            this.wizControlBar.NextClicked += new WizardControlBar.NextClickedEventHandler(this.wizControl_NextClicked);
            this.wizControlBar.CancelClicked += new WizardControlBar.CancelClickedEventHandler(this.wizControl_CancelClicked);

            this.pnlWorking.Location = new System.Drawing.Point(399, 339);
            this.pnlWorking.Margin = new System.Windows.Forms.Padding(3, 3, 3, 3);

            this.ucServerDetails.Dock = System.Windows.Forms.DockStyle.Top;
            this.ucServerDetails.Location = new System.Drawing.Point(3, 3);
            this.ucServerDetails.Margin = new System.Windows.Forms.Padding(4, 3, 4, 3);
            this.ucServerDetails.Name = "ucServerDetails";
            this.ucServerDetails.Password = "";
            this.ucServerDetails.Port = 80;
            this.ucServerDetails.Server = "";
            this.ucServerDetails.Silent = false;
            this.ucServerDetails.Size = new System.Drawing.Size(696, 278);
            this.ucServerDetails.SSHKeyFile = "";
            this.ucServerDetails.SSHPassphrase = "";
            this.ucServerDetails.SSHPassword = "";
            this.ucServerDetails.SSHPort = 22;
            this.ucServerDetails.SSHUsername = "";
            this.ucServerDetails.TabIndex = 2;
            this.ucServerDetails.Username = "";
            this.ucServerDetails.ServerDetailsChanged += new StandardServerDetails.ServerDetailsChangedEventHandler(this.ucServerDetails_ServerDetailsChanged);

            this._koptPurposeLegacyDifferentials.LabelStyle = Krypton.Toolkit.LabelStyle.SuperTip;
            this._koptPurposeLegacyDifferentials.Location = new System.Drawing.Point(3, 124);
            this._koptPurposeLegacyDifferentials.Name = "_koptPurposeLegacyDifferentials";
            this._koptPurposeLegacyDifferentials.Size = new System.Drawing.Size(233, 26);
            this._koptPurposeLegacyDifferentials.TabIndex = 15;
            this._koptPurposeLegacyDifferentials.Values.Text = "Legacy De-Deupe Master Snapshots";
            this._koptPurposeLegacyDifferentials.CheckedChanged += new System.EventHandler(this.koptOwnerIsObmeno_CheckedChanged);

            this._koptPurposeDontCare.Checked = true;
            this._koptPurposeDontCare.LabelStyle = Krypton.Toolkit.LabelStyle.SuperTip;
            this._koptPurposeDontCare.Location = new System.Drawing.Point(3, 218);
            this._koptPurposeDontCare.Name = "_koptPurposeDontCare";
            this._koptPurposeDontCare.Size = new System.Drawing.Size(86, 26);
            this._koptPurposeDontCare.TabIndex = 14;
            this._koptPurposeDontCare.Values.Text = "Don't Care";
            this._koptPurposeDontCare.CheckedChanged += new System.EventHandler(this.koptOwnerIsObmeno_CheckedChanged);

            this._koptPurposeSnapshotBackup.LabelStyle = Krypton.Toolkit.LabelStyle.SuperTip;
            this._koptPurposeSnapshotBackup.Location = new System.Drawing.Point(3, 171);
            this._koptPurposeSnapshotBackup.Name = "_koptPurposeSnapshotBackup";
            this._koptPurposeSnapshotBackup.Size = new System.Drawing.Size(160, 26);
            this._koptPurposeSnapshotBackup.TabIndex = 13;
            this._koptPurposeSnapshotBackup.Values.Text = "Snapshot Only Backups";
            this._koptPurposeSnapshotBackup.CheckedChanged += new System.EventHandler(this.koptOwnerIsObmeno_CheckedChanged);

            this._koptPurposeTruDiff.LabelStyle = Krypton.Toolkit.LabelStyle.SuperTip;
            this._koptPurposeTruDiff.Location = new System.Drawing.Point(3, 75);
            this._koptPurposeTruDiff.Name = "_koptPurposeTruDiff";
            this._koptPurposeTruDiff.Size = new System.Drawing.Size(197, 26);
            this._koptPurposeTruDiff.TabIndex = 12;
            this._koptPurposeTruDiff.Values.Text = "Differential Master Snapshots";
            this._koptPurposeTruDiff.CheckedChanged += new System.EventHandler(this.koptOwnerIsObmeno_CheckedChanged);

            this._koptPurposeGenericObmeno.LabelStyle = Krypton.Toolkit.LabelStyle.SuperTip;
            this._koptPurposeGenericObmeno.Location = new System.Drawing.Point(3, 24);
            this._koptPurposeGenericObmeno.Name = "_koptPurposeGenericObmeno";
            this._koptPurposeGenericObmeno.Size = new System.Drawing.Size(177, 26);
            this._koptPurposeGenericObmeno.TabIndex = 11;
            this._koptPurposeGenericObmeno.Values.Text = "Generic Obmeno Snapshots";
            this._koptPurposeGenericObmeno.CheckedChanged += new System.EventHandler(this.koptOwnerIsObmeno_CheckedChanged);

            this._koptJobDontCare.Checked = true;
            this._koptJobDontCare.LabelStyle = Krypton.Toolkit.LabelStyle.SuperTip;
            this._koptJobDontCare.Location = new System.Drawing.Point(3, 116);
            this._koptJobDontCare.Name = "_koptJobDontCare";
            this._koptJobDontCare.Size = new System.Drawing.Size(86, 26);
            this._koptJobDontCare.TabIndex = 9;
            this._koptJobDontCare.Values.Text = "Don't Care";
            this._koptJobDontCare.CheckedChanged += new System.EventHandler(this.koptOwnerIsObmeno_CheckedChanged);

            this._kcboJobs.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable;
            this._kcboJobs.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this._kcboJobs.DropDownWidth = 244;
            this._kcboJobs.IntegralHeight = false;
            this._kcboJobs.Location = new System.Drawing.Point(20, 53);
            this._kcboJobs.Name = "_kcboJobs";
            this._kcboJobs.Size = new System.Drawing.Size(260, 21);
            this._kcboJobs.StateCommon.ComboBox.Content.TextH = Krypton.Toolkit.PaletteRelativeAlign.Near;
            this._kcboJobs.TabIndex = 6;
            this._kcboJobs.SelectedIndexChanged += new System.EventHandler(this.kcboJobs_SelectedIndexChanged);

            this._koptJobSelected.LabelStyle = Krypton.Toolkit.LabelStyle.SuperTip;
            this._koptJobSelected.Location = new System.Drawing.Point(3, 26);
            this._koptJobSelected.Name = "_koptJobSelected";
            this._koptJobSelected.Size = new System.Drawing.Size(111, 26);
            this._koptJobSelected.TabIndex = 5;
            this._koptJobSelected.Values.Text = "Created by Job";
            this._koptJobSelected.CheckedChanged += new System.EventHandler(this.koptOwnerIsObmeno_CheckedChanged);

            this._koptAgeDontCare.Checked = true;
            this._koptAgeDontCare.LabelStyle = Krypton.Toolkit.LabelStyle.SuperTip;
            this._koptAgeDontCare.Location = new System.Drawing.Point(6, 171);
            this._koptAgeDontCare.Name = "_koptAgeDontCare";
            this._koptAgeDontCare.Size = new System.Drawing.Size(86, 26);
            this._koptAgeDontCare.TabIndex = 8;
            this._koptAgeDontCare.Values.Text = "Don't Care";
            this._koptAgeDontCare.CheckedChanged += new System.EventHandler(this.koptOwnerIsObmeno_CheckedChanged);

            this._koptAge1Year.LabelStyle = Krypton.Toolkit.LabelStyle.SuperTip;
            this._koptAge1Year.Location = new System.Drawing.Point(6, 139);
            this._koptAge1Year.Name = "_koptAge1Year";
            this._koptAge1Year.Size = new System.Drawing.Size(126, 26);
            this._koptAge1Year.TabIndex = 6;
            this._koptAge1Year.Values.Text = "Older than 1 Year";
            this._koptAge1Year.CheckedChanged += new System.EventHandler(this.koptOwnerIsObmeno_CheckedChanged);

            this._koptAge90Days.LabelStyle = Krypton.Toolkit.LabelStyle.SuperTip;
            this._koptAge90Days.Location = new System.Drawing.Point(6, 107);
            this._koptAge90Days.Name = "_koptAge90Days";
            this._koptAge90Days.Size = new System.Drawing.Size(135, 26);
            this._koptAge90Days.TabIndex = 5;
            this._koptAge90Days.Values.Text = "Older than 90 Days";
            this._koptAge90Days.CheckedChanged += new System.EventHandler(this.koptOwnerIsObmeno_CheckedChanged);

            this._koptAge30Days.LabelStyle = Krypton.Toolkit.LabelStyle.SuperTip;
            this._koptAge30Days.Location = new System.Drawing.Point(6, 75);
            this._koptAge30Days.Name = "_koptAge30Days";
            this._koptAge30Days.Size = new System.Drawing.Size(135, 26);
            this._koptAge30Days.TabIndex = 4;
            this._koptAge30Days.Values.Text = "Older than 30 Days";
            this._koptAge30Days.CheckedChanged += new System.EventHandler(this.koptOwnerIsObmeno_CheckedChanged);

            this._koptOwnerDontCare.LabelStyle = Krypton.Toolkit.LabelStyle.SuperTip;
            this._koptOwnerDontCare.Location = new System.Drawing.Point(6, 155);
            this._koptOwnerDontCare.Name = "_koptOwnerDontCare";
            this._koptOwnerDontCare.Size = new System.Drawing.Size(86, 26);
            this._koptOwnerDontCare.TabIndex = 7;
            this._koptOwnerDontCare.Values.Text = "Don't Care";
            this._koptOwnerDontCare.CheckedChanged += new System.EventHandler(this.koptOwnerIsObmeno_CheckedChanged);

            this._koptOwnerLikelyObmeno.Checked = true;
            this._koptOwnerLikelyObmeno.LabelStyle = Krypton.Toolkit.LabelStyle.SuperTip;
            this._koptOwnerLikelyObmeno.Location = new System.Drawing.Point(6, 87);
            this._koptOwnerLikelyObmeno.Name = "_koptOwnerLikelyObmeno";
            this._koptOwnerLikelyObmeno.Size = new System.Drawing.Size(204, 26);
            this._koptOwnerLikelyObmeno.TabIndex = 6;
            this._koptOwnerLikelyObmeno.Values.Text = "Likely to be Created by Obmeno";
            this._koptOwnerLikelyObmeno.CheckedChanged += new System.EventHandler(this.koptOwnerIsObmeno_CheckedChanged);

            this._koptOwnerIsObmeno.LabelStyle = Krypton.Toolkit.LabelStyle.SuperTip;
            this._koptOwnerIsObmeno.Location = new System.Drawing.Point(3, 26);
            this._koptOwnerIsObmeno.Name = "_koptOwnerIsObmeno";
            this._koptOwnerIsObmeno.Size = new System.Drawing.Size(211, 26);
            this._koptOwnerIsObmeno.TabIndex = 5;
            this._koptOwnerIsObmeno.Values.Text = "Known to be Created by Obmeno";
            this._koptOwnerIsObmeno.CheckedChanged += new System.EventHandler(this.koptOwnerIsObmeno_CheckedChanged);

            this.lvSnapShots.AllColumns.Add(this.olvcName);
            this.lvSnapShots.AllColumns.Add(this.olvcCreated);
            this.lvSnapShots.AllColumns.Add(this.olvcAge);
            this.lvSnapShots.AllColumns.Add(this.olvcDescr);
            this.lvSnapShots.CellEditUseWholeCell = false;
            this.lvSnapShots.CheckedAspectName = "Included";
            this.lvSnapShots.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.olvcName,
            this.olvcCreated,
            this.olvcAge,
            this.olvcDescr});
            this.lvSnapShots.Cursor = System.Windows.Forms.Cursors.Default;
            this.lvSnapShots.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lvSnapShots.FullRowSelect = true;
            this.lvSnapShots.HideSelection = false;
            this.lvSnapShots.Location = new System.Drawing.Point(3, 28);
            this.lvSnapShots.Name = "lvSnapShots";
            this.lvSnapShots.RowHeight = 24;
            this.lvSnapShots.SelectColumnsOnRightClick = false;
            this.lvSnapShots.SelectColumnsOnRightClickBehaviour = BrightIdeasSoftware.ObjectListView.ColumnSelectBehaviour.None;
            this.lvSnapShots.ShowFilterMenuOnRightClick = false;
            this.lvSnapShots.ShowGroups = false;
            this.lvSnapShots.ShowImagesOnSubItems = true;
            this.lvSnapShots.Size = new System.Drawing.Size(595, 429);
            this.lvSnapShots.TabIndex = 39;
            this.lvSnapShots.TintSortColumn = true;
            this.lvSnapShots.UseCellFormatEvents = true;
            this.lvSnapShots.UseCompatibleStateImageBehavior = false;
            this.lvSnapShots.UseFiltering = true;
            this.lvSnapShots.UseHyperlinks = true;
            this.lvSnapShots.View = System.Windows.Forms.View.Details;
            this.lvSnapShots.SelectionChanged += new System.EventHandler(this.lvSnapShots_SelectionChanged);

            this.olvcName.AspectName = "DisplayName";
            this.olvcName.Text = "Name";
            this.olvcName.Width = 238;

            this.olvcCreated.AspectName = "Created";
            this.olvcCreated.Text = "Created";

            this.olvcAge.AspectName = "Age";
            this.olvcAge.Text = "Age (Days)";
            this.olvcAge.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;

            this.olvcDescr.AspectName = "Description";
            this.olvcDescr.Text = "Description";
            this.olvcDescr.Width = 254;

            this.tssVMs.AutoSize = false;
            this.tssVMs.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.tssVMs.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.tssVMs.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.tssVMs.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this._tsbDeleteVMs,
            this.pbSnapshotDeletion,
            this.ToolStripLabel1});
            this.tssVMs.Location = new System.Drawing.Point(3, 457);
            this.tssVMs.Name = "tssVMs";
            this.tssVMs.Size = new System.Drawing.Size(595, 34);
            this.tssVMs.TabIndex = 40;
            this.tssVMs.Text = "ToolStrip1";

            this._tsbDeleteVMs.Enabled = false;
            this._tsbDeleteVMs.Image = ((System.Drawing.Image)(resources.GetObject("_tsbDeleteVMs.Image")));
            this._tsbDeleteVMs.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this._tsbDeleteVMs.ImageTransparentColor = System.Drawing.Color.Magenta;
            this._tsbDeleteVMs.Name = "_tsbDeleteVMs";
            this._tsbDeleteVMs.Padding = new System.Windows.Forms.Padding(0, 0, 5, 0);
            this._tsbDeleteVMs.Size = new System.Drawing.Size(73, 31);
            this._tsbDeleteVMs.Text = "Delete";
            this._tsbDeleteVMs.Click += new System.EventHandler(this.tsbDeleteVMs_Click);

            this.pbSnapshotDeletion.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
            this.pbSnapshotDeletion.Name = "pbSnapshotDeletion";
            this.pbSnapshotDeletion.Padding = new System.Windows.Forms.Padding(8);
            this.pbSnapshotDeletion.Size = new System.Drawing.Size(286, 31);

            this.ToolStripLabel1.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
            this.ToolStripLabel1.Name = "ToolStripLabel1";
            this.ToolStripLabel1.Size = new System.Drawing.Size(52, 31);
            this.ToolStripLabel1.Text = "Progress";

            this.cmsLocations.Font = new System.Drawing.Font("Segoe UI", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World);
            this.cmsLocations.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.BrowseLocalFileSystemToolStripMenuItem,
            this.BrowseServerLocationToolStripMenuItem});
            this.cmsLocations.Name = "cmsLocations";
            this.cmsLocations.Size = new System.Drawing.Size(277, 48);

            this.BrowseLocalFileSystemToolStripMenuItem.Name = "BrowseLocalFileSystemToolStripMenuItem";
            this.BrowseLocalFileSystemToolStripMenuItem.Size = new System.Drawing.Size(276, 22);
            this.BrowseLocalFileSystemToolStripMenuItem.Text = "Local File System";

            this.BrowseServerLocationToolStripMenuItem.Name = "BrowseServerLocationToolStripMenuItem";
            this.BrowseServerLocationToolStripMenuItem.Size = new System.Drawing.Size(276, 22);
            this.BrowseServerLocationToolStripMenuItem.Text = "Browse NFS, CIFS or Server File System";

            this.il32.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("il32.ImageStream")));
            this.il32.TransparentColor = System.Drawing.Color.Transparent;
            this.il32.Images.SetKeyName(0, "backup-general.png");
            this.il32.Images.SetKeyName(1, "backup-prebackupopts.png");
            this.il32.Images.SetKeyName(2, "Camera-01.png");
            this.il32.Images.SetKeyName(3, "Task-02.png");
            this.il32.Images.SetKeyName(4, "Disk-HDD-2.png");

            this._tabBar.Alignment = System.Windows.Forms.TabAlignment.Left;
            this._tabBar.ChevronHeight = 16;
            this._tabBar.Controls.Add(this.tpServerDetails);
            this._tabBar.Controls.Add(this.tpSnapshotOptions);
            this._tabBar.Controls.Add(this.tpSnapshots);
            this._tabBar.Controls.Add(this.tpTasks);
            this._tabBar.Controls.Add(this.tpVDIs);
            this._tabBar.Dock = System.Windows.Forms.DockStyle.Fill;
            this._tabBar.DrawBorders = true;
            this._tabBar.ImageList = this.il32;
            this._tabBar.ItemSize = new System.Drawing.Size(50, 200);
            this._tabBar.Location = new System.Drawing.Point(0, 10);
            this._tabBar.Multiline = true;
            this._tabBar.Name = "_tabBar";
            this._tabBar.SelectedIndex = 0;
            this._tabBar.Size = new System.Drawing.Size(910, 505);
            this._tabBar.SizeMode = System.Windows.Forms.TabSizeMode.Fixed;
            this._tabBar.TabIndex = 20;
            this._tabBar.UnderlineSelectedTab = true;
            this._tabBar.Selecting += new System.Windows.Forms.TabControlCancelEventHandler(this.tabBar_Selecting);
            this._tabBar.Deselecting += new System.Windows.Forms.TabControlCancelEventHandler(this.tabBar_Deselecting);

            this.tpServerDetails.BackColor = System.Drawing.Color.White;
            this.tpServerDetails.Controls.Add(this.ucServerDetails);
            this.tpServerDetails.ImageIndex = 0;
            this.tpServerDetails.Location = new System.Drawing.Point(204, 4);
            this.tpServerDetails.Name = "tpServerDetails";
            this.tpServerDetails.Padding = new System.Windows.Forms.Padding(3, 3, 3, 3);
            this.tpServerDetails.Size = new System.Drawing.Size(702, 497);
            this.tpServerDetails.TabIndex = 0;
            this.tpServerDetails.Text = "Server ";

            this.tpSnapshotOptions.BackColor = System.Drawing.Color.White;
            this.tpSnapshotOptions.Controls.Add(this.tlpOptions);
            this.tpSnapshotOptions.ImageIndex = 1;
            this.tpSnapshotOptions.Location = new System.Drawing.Point(204, 4);
            this.tpSnapshotOptions.Name = "tpSnapshotOptions";
            this.tpSnapshotOptions.Padding = new System.Windows.Forms.Padding(3, 3, 3, 3);
            this.tpSnapshotOptions.Size = new System.Drawing.Size(601, 491);
            this.tpSnapshotOptions.TabIndex = 1;
            this.tpSnapshotOptions.Text = "Search Options";

            this.tlpOptions.AutoSize = true;
            this.tlpOptions.ColumnCount = 2;
            this.tlpOptions.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
            this.tlpOptions.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
            this.tlpOptions.Controls.Add(this.Panel2, 0, 0);
            this.tlpOptions.Controls.Add(this.Panel5, 1, 1);
            this.tlpOptions.Controls.Add(this.Panel4, 1, 0);
            this.tlpOptions.Controls.Add(this.Panel3, 0, 1);
            this.tlpOptions.Location = new System.Drawing.Point(3, 3);
            this.tlpOptions.Name = "tlpOptions";
            this.tlpOptions.RowCount = 2;
            this.tlpOptions.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.tlpOptions.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.tlpOptions.Size = new System.Drawing.Size(622, 492);
            this.tlpOptions.TabIndex = 22;

            this.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.Panel2.Controls.Add(this.KryptonWrapLabel1);
            this.Panel2.Controls.Add(this.Label14);
            this.Panel2.Controls.Add(this.KryptonWrapLabel2);
            this.Panel2.Controls.Add(this.Label10);
            this.Panel2.Controls.Add(this._koptOwnerDontCare);
            this.Panel2.Controls.Add(this._koptOwnerIsObmeno);
            this.Panel2.Controls.Add(this._koptOwnerLikelyObmeno);
            this.Panel2.Location = new System.Drawing.Point(3, 3);
            this.Panel2.Name = "Panel2";
            this.Panel2.Padding = new System.Windows.Forms.Padding(0, 0, 0, 5);
            this.Panel2.Size = new System.Drawing.Size(320, 211);
            this.Panel2.TabIndex = 20;

            this.KryptonWrapLabel1.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.KryptonWrapLabel1.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Italic);
            this.KryptonWrapLabel1.ForeColor = System.Drawing.Color.FromArgb(30, 57, 91);
            this.KryptonWrapLabel1.LabelStyle = Krypton.Toolkit.LabelStyle.ItalicControl;
            this.KryptonWrapLabel1.Location = new System.Drawing.Point(21, 184);
            this.KryptonWrapLabel1.Name = "KryptonWrapLabel1";
            this.KryptonWrapLabel1.Size = new System.Drawing.Size(271, 15);
            this.KryptonWrapLabel1.Text = "No ownership criteria will be applied to the search.";

            this.Label14.Dock = System.Windows.Forms.DockStyle.Top;
            this.Label14.LabelStyle = Krypton.Toolkit.LabelStyle.BoldControl;
            this.Label14.Location = new System.Drawing.Point(0, 0);
            this.Label14.Name = "Label14";
            this.Label14.Size = new System.Drawing.Size(318, 20);
            this.Label14.TabIndex = 19;
            this.Label14.Values.Text = "Ownership";

            this.KryptonWrapLabel2.AutoSize = false;
            this.KryptonWrapLabel2.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Italic);
            this.KryptonWrapLabel2.ForeColor = System.Drawing.Color.FromArgb(30, 57, 91);
            this.KryptonWrapLabel2.LabelStyle = Krypton.Toolkit.LabelStyle.ItalicControl;
            this.KryptonWrapLabel2.Location = new System.Drawing.Point(21, 116);
            this.KryptonWrapLabel2.Name = "KryptonWrapLabel2";
            this.KryptonWrapLabel2.Size = new System.Drawing.Size(286, 36);
            this.KryptonWrapLabel2.Text = "Searches for items that have a name matching something that Obmeno would use.";

            this.Label10.AutoSize = false;
            this.Label10.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Italic);
            this.Label10.ForeColor = System.Drawing.Color.FromArgb(30, 57, 91);
            this.Label10.LabelStyle = Krypton.Toolkit.LabelStyle.ItalicControl;
            this.Label10.Location = new System.Drawing.Point(18, 52);
            this.Label10.Name = "Label10";
            this.Label10.Size = new System.Drawing.Size(301, 32);
            this.Label10.Text = "Will detect items that have been explicitly tagged as owned by Obmeno.";

            this.Panel5.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.Panel5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.Panel5.Controls.Add(this.KryptonWrapLabel10);
            this.Panel5.Controls.Add(this.KryptonWrapLabel9);
            this.Panel5.Controls.Add(this.KryptonWrapLabel8);
            this.Panel5.Controls.Add(this.KryptonWrapLabel7);
            this.Panel5.Controls.Add(this.KryptonWrapLabel6);
            this.Panel5.Controls.Add(this._koptPurposeLegacyDifferentials);
            this.Panel5.Controls.Add(this.KryptonLabel3);
            this.Panel5.Controls.Add(this._koptPurposeGenericObmeno);
            this.Panel5.Controls.Add(this._koptPurposeDontCare);
            this.Panel5.Controls.Add(this._koptPurposeSnapshotBackup);
            this.Panel5.Controls.Add(this._koptPurposeTruDiff);
            this.Panel5.Location = new System.Drawing.Point(329, 220);
            this.Panel5.Name = "Panel5";
            this.Panel5.Padding = new System.Windows.Forms.Padding(0, 0, 0, 5);
            this.Panel5.Size = new System.Drawing.Size(289, 269);
            this.Panel5.TabIndex = 21;

            this.KryptonWrapLabel10.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.KryptonWrapLabel10.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Italic);
            this.KryptonWrapLabel10.ForeColor = System.Drawing.Color.FromArgb(30, 57, 91);
            this.KryptonWrapLabel10.LabelStyle = Krypton.Toolkit.LabelStyle.ItalicControl;
            this.KryptonWrapLabel10.Location = new System.Drawing.Point(20, 153);
            this.KryptonWrapLabel10.Name = "KryptonWrapLabel10";
            this.KryptonWrapLabel10.Size = new System.Drawing.Size(245, 15);
            this.KryptonWrapLabel10.Text = "Snapshots used for Legacy De-Dupe backups";

            this.KryptonWrapLabel9.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.KryptonWrapLabel9.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Italic);
            this.KryptonWrapLabel9.ForeColor = System.Drawing.Color.FromArgb(30, 57, 91);
            this.KryptonWrapLabel9.LabelStyle = Krypton.Toolkit.LabelStyle.ItalicControl;
            this.KryptonWrapLabel9.Location = new System.Drawing.Point(20, 104);
            this.KryptonWrapLabel9.Name = "KryptonWrapLabel9";
            this.KryptonWrapLabel9.Size = new System.Drawing.Size(283, 15);
            this.KryptonWrapLabel9.Text = "Master snapshots used for True Differential purposes";

            this.KryptonWrapLabel8.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.KryptonWrapLabel8.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Italic);
            this.KryptonWrapLabel8.ForeColor = System.Drawing.Color.FromArgb(30, 57, 91);
            this.KryptonWrapLabel8.LabelStyle = Krypton.Toolkit.LabelStyle.ItalicControl;
            this.KryptonWrapLabel8.Location = new System.Drawing.Point(20, 53);
            this.KryptonWrapLabel8.Name = "KryptonWrapLabel8";
            this.KryptonWrapLabel8.Size = new System.Drawing.Size(187, 15);
            this.KryptonWrapLabel8.Text = "Backups, Migrations or Replication";

            this.KryptonWrapLabel7.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.KryptonWrapLabel7.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Italic);
            this.KryptonWrapLabel7.ForeColor = System.Drawing.Color.FromArgb(30, 57, 91);
            this.KryptonWrapLabel7.LabelStyle = Krypton.Toolkit.LabelStyle.ItalicControl;
            this.KryptonWrapLabel7.Location = new System.Drawing.Point(20, 200);
            this.KryptonWrapLabel7.Name = "KryptonWrapLabel7";
            this.KryptonWrapLabel7.Size = new System.Drawing.Size(217, 15);
            this.KryptonWrapLabel7.Text = "Snapshots used for 'Snapshot Only' Jobs";

            this.KryptonWrapLabel6.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.KryptonWrapLabel6.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Italic);
            this.KryptonWrapLabel6.ForeColor = System.Drawing.Color.FromArgb(30, 57, 91);
            this.KryptonWrapLabel6.LabelStyle = Krypton.Toolkit.LabelStyle.ItalicControl;
            this.KryptonWrapLabel6.Location = new System.Drawing.Point(20, 247);
            this.KryptonWrapLabel6.Name = "KryptonWrapLabel6";
            this.KryptonWrapLabel6.Size = new System.Drawing.Size(259, 15);
            this.KryptonWrapLabel6.Text = "No purpose criteria will be applied to the search.";

            this.KryptonLabel3.Dock = System.Windows.Forms.DockStyle.Top;
            this.KryptonLabel3.LabelStyle = Krypton.Toolkit.LabelStyle.BoldControl;
            this.KryptonLabel3.Location = new System.Drawing.Point(0, 0);
            this.KryptonLabel3.Name = "KryptonLabel3";
            this.KryptonLabel3.Size = new System.Drawing.Size(287, 20);
            this.KryptonLabel3.TabIndex = 19;
            this.KryptonLabel3.Values.Text = "Purpose";

            this.Panel4.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.Panel4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.Panel4.Controls.Add(this._koptJobDontCare);
            this.Panel4.Controls.Add(this.KryptonLabel2);
            this.Panel4.Controls.Add(this._koptJobSelected);
            this.Panel4.Controls.Add(this.KryptonWrapLabel5);
            this.Panel4.Controls.Add(this._kcboJobs);
            this.Panel4.Location = new System.Drawing.Point(329, 3);
            this.Panel4.Name = "Panel4";
            this.Panel4.Padding = new System.Windows.Forms.Padding(0, 0, 0, 5);
            this.Panel4.Size = new System.Drawing.Size(289, 211);
            this.Panel4.TabIndex = 21;

            this.KryptonLabel2.Dock = System.Windows.Forms.DockStyle.Top;
            this.KryptonLabel2.LabelStyle = Krypton.Toolkit.LabelStyle.BoldControl;
            this.KryptonLabel2.Location = new System.Drawing.Point(0, 0);
            this.KryptonLabel2.Name = "KryptonLabel2";
            this.KryptonLabel2.Size = new System.Drawing.Size(287, 20);
            this.KryptonLabel2.TabIndex = 19;
            this.KryptonLabel2.Values.Text = "For Job";

            this.KryptonWrapLabel5.AutoSize = false;
            this.KryptonWrapLabel5.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Italic);
            this.KryptonWrapLabel5.ForeColor = System.Drawing.Color.FromArgb(30, 57, 91);
            this.KryptonWrapLabel5.LabelStyle = Krypton.Toolkit.LabelStyle.ItalicControl;
            this.KryptonWrapLabel5.Location = new System.Drawing.Point(20, 77);
            this.KryptonWrapLabel5.Name = "KryptonWrapLabel5";
            this.KryptonWrapLabel5.Size = new System.Drawing.Size(260, 32);
            this.KryptonWrapLabel5.Text = "Only Snapshots that are known to be created by the specified Job will be searched";

            this.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.Panel3.Controls.Add(this.KryptonWrapLabel4);
            this.Panel3.Controls.Add(this.KryptonWrapLabel3);
            this.Panel3.Controls.Add(this._knudNDays);
            this.Panel3.Controls.Add(this.KryptonLabel1);
            this.Panel3.Controls.Add(this._koptAgeNDays);
            this.Panel3.Controls.Add(this._koptAge30Days);
            this.Panel3.Controls.Add(this._koptAge1Year);
            this.Panel3.Controls.Add(this._koptAgeDontCare);
            this.Panel3.Controls.Add(this._koptAge90Days);
            this.Panel3.Location = new System.Drawing.Point(3, 220);
            this.Panel3.Name = "Panel3";
            this.Panel3.Padding = new System.Windows.Forms.Padding(0, 0, 0, 5);
            this.Panel3.Size = new System.Drawing.Size(320, 229);
            this.Panel3.TabIndex = 21;

            this.KryptonWrapLabel4.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.KryptonWrapLabel4.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Italic);
            this.KryptonWrapLabel4.ForeColor = System.Drawing.Color.FromArgb(30, 57, 91);
            this.KryptonWrapLabel4.LabelStyle = Krypton.Toolkit.LabelStyle.ItalicControl;
            this.KryptonWrapLabel4.Location = new System.Drawing.Point(17, 53);
            this.KryptonWrapLabel4.Name = "KryptonWrapLabel4";
            this.KryptonWrapLabel4.Size = new System.Drawing.Size(198, 15);
            this.KryptonWrapLabel4.Text = "Specify a custom Age for your search";

            this.KryptonWrapLabel3.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.KryptonWrapLabel3.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Italic);
            this.KryptonWrapLabel3.ForeColor = System.Drawing.Color.FromArgb(30, 57, 91);
            this.KryptonWrapLabel3.LabelStyle = Krypton.Toolkit.LabelStyle.ItalicControl;
            this.KryptonWrapLabel3.Location = new System.Drawing.Point(21, 200);
            this.KryptonWrapLabel3.Name = "KryptonWrapLabel3";
            this.KryptonWrapLabel3.Size = new System.Drawing.Size(237, 15);
            this.KryptonWrapLabel3.Text = "No age criteria will be applied to the search.";

            this._knudNDays.Enabled = false;
            this._knudNDays.Location = new System.Drawing.Point(150, 26);
            this._knudNDays.Maximum = new decimal(new int[] { 10000, 0, 0, 0 });
            this._knudNDays.Minimum = new decimal(new int[] { 1, 0, 0, 0 });
            this._knudNDays.Name = "_knudNDays";
            this._knudNDays.Size = new System.Drawing.Size(99, 22);
            this._knudNDays.TabIndex = 10;
            this._knudNDays.Value = new decimal(new int[] { 14, 0, 0, 0 });
            this._knudNDays.ValueChanged += new System.EventHandler(this.knudNDays_ValueChanged);

            this.KryptonLabel1.Dock = System.Windows.Forms.DockStyle.Top;
            this.KryptonLabel1.LabelStyle = Krypton.Toolkit.LabelStyle.BoldControl;
            this.KryptonLabel1.Location = new System.Drawing.Point(0, 0);
            this.KryptonLabel1.Name = "KryptonLabel1";
            this.KryptonLabel1.Size = new System.Drawing.Size(318, 20);
            this.KryptonLabel1.TabIndex = 19;
            this.KryptonLabel1.Values.Text = "Snapshot Age";

            this._koptAgeNDays.LabelStyle = Krypton.Toolkit.LabelStyle.SuperTip;
            this._koptAgeNDays.Location = new System.Drawing.Point(6, 24);
            this._koptAgeNDays.Name = "_koptAgeNDays";
            this._koptAgeNDays.Size = new System.Drawing.Size(138, 26);
            this._koptAgeNDays.TabIndex = 9;
            this._koptAgeNDays.Values.Text = "Older than 'N' Days";
            this._koptAgeNDays.CheckedChanged += new System.EventHandler(this.koptOwnerIsObmeno_CheckedChanged);
            this._koptAgeNDays.CheckedChanged += new System.EventHandler(this.koptAgeNDays_CheckedChanged);

            this.tpSnapshots.BackColor = System.Drawing.Color.White;
            this.tpSnapshots.Controls.Add(this.lvSnapShots);
            this.tpSnapshots.Controls.Add(this.tssVMs);
            this.tpSnapshots.Controls.Add(this.lblSnapshots);
            this.tpSnapshots.ImageIndex = 2;
            this.tpSnapshots.Location = new System.Drawing.Point(204, 4);
            this.tpSnapshots.Name = "tpSnapshots";
            this.tpSnapshots.Padding = new System.Windows.Forms.Padding(3, 0, 3, 0);
            this.tpSnapshots.Size = new System.Drawing.Size(601, 491);
            this.tpSnapshots.TabIndex = 13;
            this.tpSnapshots.Text = "Snapshots";

            this.lblSnapshots.BackColor = System.Drawing.SystemColors.Info;
            this.lblSnapshots.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.lblSnapshots.Dock = System.Windows.Forms.DockStyle.Top;
            this.lblSnapshots.Image = ((System.Drawing.Image)(resources.GetObject("lblSnapshots.Image")));
            this.lblSnapshots.ImageAlign = System.Drawing.ContentAlignment.TopLeft;
            this.lblSnapshots.Location = new System.Drawing.Point(3, 0);
            this.lblSnapshots.Name = "lblSnapshots";
            this.lblSnapshots.Padding = new System.Windows.Forms.Padding(2);
            this.lblSnapshots.Size = new System.Drawing.Size(595, 28);
            this.lblSnapshots.TabIndex = 41;
            this.lblSnapshots.Text = "Searching for Snapshots...";
            this.lblSnapshots.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;

            this.tpTasks.BackColor = System.Drawing.Color.White;
            this.tpTasks.Controls.Add(this.lvTasks);
            this.tpTasks.Controls.Add(this.tsTasks);
            this.tpTasks.Controls.Add(this.lblTasks);
            this.tpTasks.ImageIndex = 3;
            this.tpTasks.Location = new System.Drawing.Point(204, 4);
            this.tpTasks.Name = "tpTasks";
            this.tpTasks.Padding = new System.Windows.Forms.Padding(3, 0, 3, 0);
            this.tpTasks.Size = new System.Drawing.Size(601, 491);
            this.tpTasks.TabIndex = 14;
            this.tpTasks.Text = "Tasks";

            this.lvTasks.AllColumns.Add(this.OlvColumn1);
            this.lvTasks.AllColumns.Add(this.OlvColumn2);
            this.lvTasks.AllColumns.Add(this.OlvColumn3);
            this.lvTasks.AllColumns.Add(this.OlvColumn4);
            this.lvTasks.AllColumns.Add(this.OlvColumn9);
            this.lvTasks.CellEditUseWholeCell = false;
            this.lvTasks.CheckedAspectName = "Included";
            this.lvTasks.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.OlvColumn1,
            this.OlvColumn2,
            this.OlvColumn3,
            this.OlvColumn4,
            this.OlvColumn9});
            this.lvTasks.Cursor = System.Windows.Forms.Cursors.Default;
            this.lvTasks.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lvTasks.FullRowSelect = true;
            this.lvTasks.HideSelection = false;
            this.lvTasks.Location = new System.Drawing.Point(3, 28);
            this.lvTasks.Name = "lvTasks";
            this.lvTasks.RowHeight = 24;
            this.lvTasks.SelectColumnsOnRightClick = false;
            this.lvTasks.SelectColumnsOnRightClickBehaviour = BrightIdeasSoftware.ObjectListView.ColumnSelectBehaviour.None;
            this.lvTasks.ShowFilterMenuOnRightClick = false;
            this.lvTasks.ShowGroups = false;
            this.lvTasks.ShowImagesOnSubItems = true;
            this.lvTasks.Size = new System.Drawing.Size(595, 429);
            this.lvTasks.TabIndex = 44;
            this.lvTasks.TintSortColumn = true;
            this.lvTasks.UseCellFormatEvents = true;
            this.lvTasks.UseCompatibleStateImageBehavior = false;
            this.lvTasks.UseFiltering = true;
            this.lvTasks.UseHyperlinks = true;
            this.lvTasks.View = System.Windows.Forms.View.Details;

            this.OlvColumn1.AspectName = "DisplayName";
            this.OlvColumn1.Text = "Name";
            this.OlvColumn1.Width = 238;

            this.OlvColumn2.AspectName = "Created";
            this.OlvColumn2.Text = "Created";

            this.OlvColumn3.AspectName = "Age";
            this.OlvColumn3.Text = "Age (Days)";
            this.OlvColumn3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;

            this.OlvColumn4.AspectName = "Description";
            this.OlvColumn4.Text = "Description";
            this.OlvColumn4.Width = 254;

            this.OlvColumn9.AspectName = "Status";
            this.OlvColumn9.Text = "Status";

            this.tsTasks.AutoSize = false;
            this.tsTasks.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.tsTasks.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.tsTasks.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.tsTasks.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this._tsbDeleteTasks,
            this.pbTaskDeletion,
            this.ToolStripLabel2});
            this.tsTasks.Location = new System.Drawing.Point(3, 457);
            this.tsTasks.Name = "tsTasks";
            this.tsTasks.Size = new System.Drawing.Size(595, 34);
            this.tsTasks.TabIndex = 45;
            this.tsTasks.Text = "ToolStrip1";

            this._tsbDeleteTasks.Enabled = false;
            this._tsbDeleteTasks.Image = ((System.Drawing.Image)(resources.GetObject("_tsbDeleteTasks.Image")));
            this._tsbDeleteTasks.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this._tsbDeleteTasks.ImageTransparentColor = System.Drawing.Color.Magenta;
            this._tsbDeleteTasks.Name = "_tsbDeleteTasks";
            this._tsbDeleteTasks.Padding = new System.Windows.Forms.Padding(0, 0, 5, 0);
            this._tsbDeleteTasks.Size = new System.Drawing.Size(73, 31);
            this._tsbDeleteTasks.Text = "Delete";
            this._tsbDeleteTasks.Click += new System.EventHandler(this.tsbDeleteTasks_Click);

            this.pbTaskDeletion.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
            this.pbTaskDeletion.Name = "pbTaskDeletion";
            this.pbTaskDeletion.Padding = new System.Windows.Forms.Padding(8);
            this.pbTaskDeletion.Size = new System.Drawing.Size(286, 31);

            this.ToolStripLabel2.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
            this.ToolStripLabel2.Name = "ToolStripLabel2";
            this.ToolStripLabel2.Size = new System.Drawing.Size(52, 31);
            this.ToolStripLabel2.Text = "Progress";

            this.lblTasks.BackColor = System.Drawing.SystemColors.Info;
            this.lblTasks.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.lblTasks.Dock = System.Windows.Forms.DockStyle.Top;
            this.lblTasks.Image = ((System.Drawing.Image)(resources.GetObject("lblTasks.Image")));
            this.lblTasks.ImageAlign = System.Drawing.ContentAlignment.TopLeft;
            this.lblTasks.Location = new System.Drawing.Point(3, 0);
            this.lblTasks.Name = "lblTasks";
            this.lblTasks.Padding = new System.Windows.Forms.Padding(2);
            this.lblTasks.Size = new System.Drawing.Size(595, 28);
            this.lblTasks.TabIndex = 43;
            this.lblTasks.Text = "Searching for Tasks...";
            this.lblTasks.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;

            this.tpVDIs.BackColor = System.Drawing.Color.White;
            this.tpVDIs.Controls.Add(this.lvVDIs);
            this.tpVDIs.Controls.Add(this.lblVDIs);
            this.tpVDIs.Controls.Add(this.tsVDI);
            this.tpVDIs.ImageIndex = 4;
            this.tpVDIs.Location = new System.Drawing.Point(204, 4);
            this.tpVDIs.Name = "tpVDIs";
            this.tpVDIs.Padding = new System.Windows.Forms.Padding(3, 0, 3, 0);
            this.tpVDIs.Size = new System.Drawing.Size(601, 491);
            this.tpVDIs.TabIndex = 15;
            this.tpVDIs.Text = "VDIs";

            this.lvVDIs.AllColumns.Add(this.OlvColumn5);
            this.lvVDIs.AllColumns.Add(this.olvColumn6);
            this.lvVDIs.AllColumns.Add(this.OlvColumn10);
            this.lvVDIs.AllColumns.Add(this.OlvColumn11);
            this.lvVDIs.AllColumns.Add(this.OlvColumn12);
            this.lvVDIs.AllColumns.Add(this.OlvColumn8);
            this.lvVDIs.CellEditUseWholeCell = false;
            this.lvVDIs.CheckedAspectName = "Included";
            this.lvVDIs.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.OlvColumn5,
            this.olvColumn6,
            this.OlvColumn10,
            this.OlvColumn11,
            this.OlvColumn12,
            this.OlvColumn8});
            this.lvVDIs.Cursor = System.Windows.Forms.Cursors.Default;
            this.lvVDIs.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lvVDIs.FullRowSelect = true;
            this.lvVDIs.HideSelection = false;
            this.lvVDIs.Location = new System.Drawing.Point(3, 28);
            this.lvVDIs.Name = "lvVDIs";
            this.lvVDIs.RowHeight = 24;
            this.lvVDIs.SelectColumnsOnRightClick = false;
            this.lvVDIs.SelectColumnsOnRightClickBehaviour = BrightIdeasSoftware.ObjectListView.ColumnSelectBehaviour.None;
            this.lvVDIs.ShowFilterMenuOnRightClick = false;
            this.lvVDIs.ShowGroups = false;
            this.lvVDIs.ShowImagesOnSubItems = true;
            this.lvVDIs.Size = new System.Drawing.Size(595, 429);
            this.lvVDIs.TabIndex = 43;
            this.lvVDIs.TintSortColumn = true;
            this.lvVDIs.UseCellFormatEvents = true;
            this.lvVDIs.UseCompatibleStateImageBehavior = false;
            this.lvVDIs.UseFiltering = true;
            this.lvVDIs.UseHyperlinks = true;
            this.lvVDIs.View = System.Windows.Forms.View.Details;

            this.OlvColumn5.AspectName = "DisplayName";
            this.OlvColumn5.Text = "Name";
            this.OlvColumn5.Width = 238;

            this.olvColumn6.AspectName = "State";
            this.olvColumn6.Text = "State";
            this.olvColumn6.Width = 91;

            this.OlvColumn10.AspectName = "UUID";
            this.OlvColumn10.Text = "UUID";

            this.OlvColumn11.AspectName = "Size";
            this.OlvColumn11.Text = "Size";

            this.OlvColumn12.AspectName = "Used";
            this.OlvColumn12.Text = "Used";

            this.OlvColumn8.AspectName = "Description";
            this.OlvColumn8.Text = "Description";
            this.OlvColumn8.Width = 254;

            this.lblVDIs.BackColor = System.Drawing.SystemColors.Info;
            this.lblVDIs.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.lblVDIs.Dock = System.Windows.Forms.DockStyle.Top;
            this.lblVDIs.Image = ((System.Drawing.Image)(resources.GetObject("lblVDIs.Image")));
            this.lblVDIs.ImageAlign = System.Drawing.ContentAlignment.TopLeft;
            this.lblVDIs.Location = new System.Drawing.Point(3, 0);
            this.lblVDIs.Name = "lblVDIs";
            this.lblVDIs.Padding = new System.Windows.Forms.Padding(2);
            this.lblVDIs.Size = new System.Drawing.Size(595, 28);
            this.lblVDIs.TabIndex = 42;
            this.lblVDIs.Text = "Searching for VDIs...";
            this.lblVDIs.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;

            this.tsVDI.AutoSize = false;
            this.tsVDI.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.tsVDI.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.tsVDI.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.tsVDI.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this._tsbDeleteVDIs,
            this.pbVDIDeletion,
            this.ToolStripLabel3});
            this.tsVDI.Location = new System.Drawing.Point(3, 457);
            this.tsVDI.Name = "tsVDI";
            this.tsVDI.Size = new System.Drawing.Size(595, 34);
            this.tsVDI.TabIndex = 46;
            this.tsVDI.Text = "ToolStrip1";

            this._tsbDeleteVDIs.Enabled = false;
            this._tsbDeleteVDIs.Image = ((System.Drawing.Image)(resources.GetObject("_tsbDeleteVDIs.Image")));
            this._tsbDeleteVDIs.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this._tsbDeleteVDIs.ImageTransparentColor = System.Drawing.Color.Magenta;
            this._tsbDeleteVDIs.Name = "_tsbDeleteVDIs";
            this._tsbDeleteVDIs.Padding = new System.Windows.Forms.Padding(0, 0, 5, 0);
            this._tsbDeleteVDIs.Size = new System.Drawing.Size(73, 31);
            this._tsbDeleteVDIs.Text = "Delete";
            this._tsbDeleteVDIs.Click += new System.EventHandler(this.tsbDeleteVDIs_Click);

            this.pbVDIDeletion.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
            this.pbVDIDeletion.Name = "pbVDIDeletion";
            this.pbVDIDeletion.Padding = new System.Windows.Forms.Padding(8);
            this.pbVDIDeletion.Size = new System.Drawing.Size(286, 31);

            this.ToolStripLabel3.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
            this.ToolStripLabel3.Name = "ToolStripLabel3";
            this.ToolStripLabel3.Size = new System.Drawing.Size(52, 31);
            this.ToolStripLabel3.Text = "Progress";

            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(910, 552);
            this.Controls.Add(this._tabBar);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.Margin = new System.Windows.Forms.Padding(5, 3, 5, 3);
            this.MaximizeBox = false;
            this.MinimumSize = new System.Drawing.Size(825, 586);
            this.Name = "CleanUpWizard";
            this.ShowIcon = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Obmeno Clean Up Wizard";
            this.Load += new System.EventHandler(this.CleanUpWizard_Load);
            this.Controls.SetChildIndex(this.pnlWorking, 0);
            this.Controls.SetChildIndex(this.wizControlBar, 0);
            this.Controls.SetChildIndex(this._tabBar, 0);
            ((System.ComponentModel.ISupportInitialize)(this._kcboJobs)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.lvSnapShots)).EndInit();
            this.tssVMs.ResumeLayout(false);
            this.tssVMs.PerformLayout();
            this.cmsLocations.ResumeLayout(false);
            this._tabBar.ResumeLayout(false);
            this.tpServerDetails.ResumeLayout(false);
            this.tpSnapshotOptions.ResumeLayout(false);
            this.tpSnapshotOptions.PerformLayout();
            this.tlpOptions.ResumeLayout(false);
            this.Panel2.ResumeLayout(false);
            this.Panel2.PerformLayout();
            this.Panel5.ResumeLayout(false);
            this.Panel5.PerformLayout();
            this.Panel4.ResumeLayout(false);
            this.Panel4.PerformLayout();
            this.Panel3.ResumeLayout(false);
            this.Panel3.PerformLayout();
            this.tpSnapshots.ResumeLayout(false);
            this.tpTasks.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.lvTasks)).EndInit();
            this.tsTasks.ResumeLayout(false);
            this.tsTasks.PerformLayout();
            this.tpVDIs.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.lvVDIs)).EndInit();
            this.tsVDI.ResumeLayout(false);
            this.tsVDI.PerformLayout();
            this.ResumeLayout(false);
        }

        internal Krypton.Toolkit.KryptonRadioButton koptAge1Year
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get { return _koptAge1Year; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_koptAge1Year != null)
                    _koptAge1Year.CheckedChanged -= koptOwnerIsObmeno_CheckedChanged;
                _koptAge1Year = value;
                if (_koptAge1Year != null)
                    _koptAge1Year.CheckedChanged += koptOwnerIsObmeno_CheckedChanged;
            }
        }

        internal Krypton.Toolkit.KryptonRadioButton koptAge90Days
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get { return _koptAge90Days; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_koptAge90Days != null)
                    _koptAge90Days.CheckedChanged -= koptOwnerIsObmeno_CheckedChanged;
                _koptAge90Days = value;
                if (_koptAge90Days != null)
                    _koptAge90Days.CheckedChanged += koptOwnerIsObmeno_CheckedChanged;
            }
        }

        internal Krypton.Toolkit.KryptonRadioButton koptAge30Days
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get { return _koptAge30Days; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_koptAge30Days != null)
                    _koptAge30Days.CheckedChanged -= koptOwnerIsObmeno_CheckedChanged;
                _koptAge30Days = value;
                if (_koptAge30Days != null)
                    _koptAge30Days.CheckedChanged += koptOwnerIsObmeno_CheckedChanged;
            }
        }

        internal Krypton.Toolkit.KryptonRadioButton koptOwnerLikelyObmeno
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get { return _koptOwnerLikelyObmeno; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_koptOwnerLikelyObmeno != null)
                    _koptOwnerLikelyObmeno.CheckedChanged -= koptOwnerIsObmeno_CheckedChanged;
                _koptOwnerLikelyObmeno = value;
                if (_koptOwnerLikelyObmeno != null)
                    _koptOwnerLikelyObmeno.CheckedChanged += koptOwnerIsObmeno_CheckedChanged;
            }
        }

        internal Krypton.Toolkit.KryptonRadioButton koptOwnerIsObmeno
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get { return _koptOwnerIsObmeno; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_koptOwnerIsObmeno != null)
                    _koptOwnerIsObmeno.CheckedChanged -= koptOwnerIsObmeno_CheckedChanged;
                _koptOwnerIsObmeno = value;
                if (_koptOwnerIsObmeno != null)
                    _koptOwnerIsObmeno.CheckedChanged += koptOwnerIsObmeno_CheckedChanged;
            }
        }

        internal Krypton.Toolkit.KryptonRadioButton koptJobDontCare
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get { return _koptJobDontCare; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_koptJobDontCare != null)
                    _koptJobDontCare.CheckedChanged -= koptOwnerIsObmeno_CheckedChanged;
                _koptJobDontCare = value;
                if (_koptJobDontCare != null)
                    _koptJobDontCare.CheckedChanged += koptOwnerIsObmeno_CheckedChanged;
            }
        }

        internal Krypton.Toolkit.KryptonComboBox kcboJobs
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get { return _kcboJobs; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_kcboJobs != null)
                    _kcboJobs.SelectedIndexChanged -= kcboJobs_SelectedIndexChanged;
                _kcboJobs = value;
                if (_kcboJobs != null)
                    _kcboJobs.SelectedIndexChanged += kcboJobs_SelectedIndexChanged;
            }
        }

        internal Krypton.Toolkit.KryptonRadioButton koptJobSelected
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get { return _koptJobSelected; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_koptJobSelected != null)
                    _koptJobSelected.CheckedChanged -= koptOwnerIsObmeno_CheckedChanged;
                _koptJobSelected = value;
                if (_koptJobSelected != null)
                    _koptJobSelected.CheckedChanged += koptOwnerIsObmeno_CheckedChanged;
            }
        }

        internal Krypton.Toolkit.KryptonRadioButton koptAgeDontCare
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get { return _koptAgeDontCare; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_koptAgeDontCare != null)
                    _koptAgeDontCare.CheckedChanged -= koptOwnerIsObmeno_CheckedChanged;
                _koptAgeDontCare = value;
                if (_koptAgeDontCare != null)
                    _koptAgeDontCare.CheckedChanged += koptOwnerIsObmeno_CheckedChanged;
            }
        }

        internal Krypton.Toolkit.KryptonRadioButton koptOwnerDontCare
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get { return _koptOwnerDontCare; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_koptOwnerDontCare != null)
                    _koptOwnerDontCare.CheckedChanged -= koptOwnerIsObmeno_CheckedChanged;
                _koptOwnerDontCare = value;
                if (_koptOwnerDontCare != null)
                    _koptOwnerDontCare.CheckedChanged += koptOwnerIsObmeno_CheckedChanged;
            }
        }

        internal Krypton.Toolkit.KryptonRadioButton koptPurposeDontCare
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get { return _koptPurposeDontCare; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_koptPurposeDontCare != null)
                    _koptPurposeDontCare.CheckedChanged -= koptOwnerIsObmeno_CheckedChanged;
                _koptPurposeDontCare = value;
                if (_koptPurposeDontCare != null)
                    _koptPurposeDontCare.CheckedChanged += koptOwnerIsObmeno_CheckedChanged;
            }
        }

        internal Krypton.Toolkit.KryptonRadioButton koptPurposeSnapshotBackup
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get { return _koptPurposeSnapshotBackup; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_koptPurposeSnapshotBackup != null)
                    _koptPurposeSnapshotBackup.CheckedChanged -= koptOwnerIsObmeno_CheckedChanged;
                _koptPurposeSnapshotBackup = value;
                if (_koptPurposeSnapshotBackup != null)
                    _koptPurposeSnapshotBackup.CheckedChanged += koptOwnerIsObmeno_CheckedChanged;
            }
        }

        internal Krypton.Toolkit.KryptonRadioButton koptPurposeTruDiff
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get { return _koptPurposeTruDiff; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_koptPurposeTruDiff != null)
                    _koptPurposeTruDiff.CheckedChanged -= koptOwnerIsObmeno_CheckedChanged;
                _koptPurposeTruDiff = value;
                if (_koptPurposeTruDiff != null)
                    _koptPurposeTruDiff.CheckedChanged += koptOwnerIsObmeno_CheckedChanged;
            }
        }

        internal Krypton.Toolkit.KryptonRadioButton koptPurposeGenericObmeno
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get { return _koptPurposeGenericObmeno; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_koptPurposeGenericObmeno != null)
                    _koptPurposeGenericObmeno.CheckedChanged -= koptOwnerIsObmeno_CheckedChanged;
                _koptPurposeGenericObmeno = value;
                if (_koptPurposeGenericObmeno != null)
                    _koptPurposeGenericObmeno.CheckedChanged += koptOwnerIsObmeno_CheckedChanged;
            }
        }

        internal System.Windows.Forms.ToolStripButton tsbDeleteVMs
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get { return _tsbDeleteVMs; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_tsbDeleteVMs != null)
                    _tsbDeleteVMs.Click -= tsbDeleteVMs_Click;
                _tsbDeleteVMs = value;
                if (_tsbDeleteVMs != null)
                    _tsbDeleteVMs.Click += tsbDeleteVMs_Click;
            }
        }

        internal Krypton.Toolkit.KryptonRadioButton koptPurposeLegacyDifferentials
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get { return _koptPurposeLegacyDifferentials; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_koptPurposeLegacyDifferentials != null)
                    _koptPurposeLegacyDifferentials.CheckedChanged -= koptOwnerIsObmeno_CheckedChanged;
                _koptPurposeLegacyDifferentials = value;
                if (_koptPurposeLegacyDifferentials != null)
                    _koptPurposeLegacyDifferentials.CheckedChanged += koptOwnerIsObmeno_CheckedChanged;
            }
        }

        internal Melvevan.Libraries.VelviTia.UI.DotNetTabBar tabBar
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get { return _tabBar; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_tabBar != null)
                {
                    _tabBar.Selecting -= tabBar_Selecting;
                    _tabBar.Deselecting -= tabBar_Deselecting;
                }
                _tabBar = value;
                if (_tabBar != null)
                {
                    _tabBar.Selecting += tabBar_Selecting;
                    _tabBar.Deselecting += tabBar_Deselecting;
                }
            }
        }

        internal Krypton.Toolkit.KryptonNumericUpDown knudNDays
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get { return _knudNDays; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_knudNDays != null)
                    _knudNDays.ValueChanged -= knudNDays_ValueChanged;
                _knudNDays = value;
                if (_knudNDays != null)
                    _knudNDays.ValueChanged += knudNDays_ValueChanged;
            }
        }

        internal Krypton.Toolkit.KryptonRadioButton koptAgeNDays
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get { return _koptAgeNDays; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_koptAgeNDays != null)
                {
                    _koptAgeNDays.CheckedChanged -= koptOwnerIsObmeno_CheckedChanged;
                    _koptAgeNDays.CheckedChanged -= koptAgeNDays_CheckedChanged;
                }
                _koptAgeNDays = value;
                if (_koptAgeNDays != null)
                {
                    _koptAgeNDays.CheckedChanged += koptOwnerIsObmeno_CheckedChanged;
                    _koptAgeNDays.CheckedChanged += koptAgeNDays_CheckedChanged;
                }
            }
        }

        internal System.Windows.Forms.ToolStripButton tsbDeleteTasks
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get { return _tsbDeleteTasks; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_tsbDeleteTasks != null)
                    _tsbDeleteTasks.Click -= tsbDeleteTasks_Click;
                _tsbDeleteTasks = value;
                if (_tsbDeleteTasks != null)
                    _tsbDeleteTasks.Click += tsbDeleteTasks_Click;
            }
        }

        internal System.Windows.Forms.ToolStripButton tsbDeleteVDIs
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get { return _tsbDeleteVDIs; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_tsbDeleteVDIs != null)
                    _tsbDeleteVDIs.Click -= tsbDeleteVDIs_Click;
                _tsbDeleteVDIs = value;
                if (_tsbDeleteVDIs != null)
                    _tsbDeleteVDIs.Click += tsbDeleteVDIs_Click;
            }
        }
    }
}
