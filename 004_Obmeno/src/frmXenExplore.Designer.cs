namespace Obmeno
{
    public partial class frmXenExplore
    {
        [System.Diagnostics.DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            try
            {
                if (disposing && components is not null)
                {
                    _fontBold?.Dispose();
                    _fontItalic?.Dispose();
                    components.Dispose();
                }
            }
            finally
            {
                base.Dispose(disposing);
            }
        }

        // Required by the Windows Form Designer
        private System.ComponentModel.IContainer components = null;

        // NOTE: The following procedure is required by the Windows Form Designer
        // It can be modified using the Windows Form Designer.  
        // Do not modify it using the code editor.
        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmXenExplore));
            this.msMain = new System.Windows.Forms.MenuStrip();
            this.FileToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.CloseToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.kbtnPopulate = new Krypton.Toolkit.KryptonButton();
            this.ucXenServerDetails = new Obmeno.StandardServerDetails();
            this.tlv = new BrightIdeasSoftware.TreeListView();
            this.colName = new BrightIdeasSoftware.OLVColumn();
            this.colValue = new BrightIdeasSoftware.OLVColumn();
            this.colDescr = new BrightIdeasSoftware.OLVColumn();
            this.colType = new BrightIdeasSoftware.OLVColumn();
            this.colUUID = new BrightIdeasSoftware.OLVColumn();
            this.cmsMain = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.CopyValueToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.RefreshToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.il16 = new System.Windows.Forms.ImageList(this.components);
            this.pg = new System.Windows.Forms.PropertyGrid();
            this.spMain = new System.Windows.Forms.SplitContainer();
            this.tssMain = new System.Windows.Forms.ToolStrip();
            this.tsbTest = new System.Windows.Forms.ToolStripButton();
            this.tsbPopulate = new System.Windows.Forms.ToolStripButton();
            this.tsbRefresh = new System.Windows.Forms.ToolStripButton();
            this.tslblJobStatus = new System.Windows.Forms.ToolStripLabel();
            this.pnlWorking.SuspendLayout();
            this.msMain.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.tlv)).BeginInit();
            this.cmsMain.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.spMain)).BeginInit();
            this.spMain.Panel1.SuspendLayout();
            this.spMain.Panel2.SuspendLayout();
            this.spMain.SuspendLayout();
            this.tssMain.SuspendLayout();
            this.SuspendLayout();
            // 
            // lblPleaseWait
            // 
            this.lblPleaseWait.Values.Text = "Please Wait";
            // 
            // msMain
            // 
            this.msMain.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point);
            this.msMain.Items.AddRange(new System.Windows.Forms.ToolStripItem[] { this.FileToolStripMenuItem });
            this.msMain.Location = new System.Drawing.Point(0, 0);
            this.msMain.Name = "msMain";
            this.msMain.Padding = new System.Windows.Forms.Padding(7, 7, 0, 7);
            this.msMain.Size = new System.Drawing.Size(1136, 33);
            this.msMain.TabIndex = 15;
            this.msMain.Text = "MenuStrip1";
            // 
            // FileToolStripMenuItem
            // 
            this.FileToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] { this.CloseToolStripMenuItem });
            this.FileToolStripMenuItem.Name = "FileToolStripMenuItem";
            this.FileToolStripMenuItem.Size = new System.Drawing.Size(37, 19);
            this.FileToolStripMenuItem.Text = "&File";
            // 
            // CloseToolStripMenuItem
            // 
            this.CloseToolStripMenuItem.Image = ((System.Drawing.Image)(resources.GetObject("CloseToolStripMenuItem.Image")));
            this.CloseToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.CloseToolStripMenuItem.Name = "CloseToolStripMenuItem";
            this.CloseToolStripMenuItem.Size = new System.Drawing.Size(119, 38);
            this.CloseToolStripMenuItem.Text = "Close";
            this.CloseToolStripMenuItem.Click += new System.EventHandler(this.CloseToolStripMenuItem_Click);
            // 
            // kbtnPopulate
            // 
            this.kbtnPopulate.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.kbtnPopulate.CornerRoundingRadius = -1F;
            this.kbtnPopulate.Location = new System.Drawing.Point(150, 292);
            this.kbtnPopulate.Margin = new System.Windows.Forms.Padding(4, 3, 4, 3);
            this.kbtnPopulate.Name = "kbtnPopulate";
            this.kbtnPopulate.Size = new System.Drawing.Size(90, 25);
            this.kbtnPopulate.TabIndex = 45;
            this.kbtnPopulate.Values.Image = ((System.Drawing.Image)(resources.GetObject("kbtnPopulate.Values.Image")));
            this.kbtnPopulate.Values.Text = "Populate";
            this.kbtnPopulate.Click += new System.EventHandler(this.kbtnPopulate_Click);
            // 
            // ucXenServerDetails
            // 
            this.ucXenServerDetails.BackColor = System.Drawing.Color.White;
            this.ucXenServerDetails.Dock = System.Windows.Forms.DockStyle.Top;
            this.ucXenServerDetails.Location = new System.Drawing.Point(2, 13);
            this.ucXenServerDetails.Margin = new System.Windows.Forms.Padding(6, 3, 6, 3);
            this.ucXenServerDetails.Name = "ucXenServerDetails";
            this.ucXenServerDetails.Password = "";
            this.ucXenServerDetails.Port = 80;
            this.ucXenServerDetails.Server = "";
            this.ucXenServerDetails.Silent = false;
            this.ucXenServerDetails.Size = new System.Drawing.Size(342, 307);
            this.ucXenServerDetails.SSHKeyFile = "";
            this.ucXenServerDetails.SSHPassphrase = "";
            this.ucXenServerDetails.SSHPassword = "";
            this.ucXenServerDetails.SSHPort = 22;
            this.ucXenServerDetails.SSHUsername = "";
            this.ucXenServerDetails.TabIndex = 18;
            this.ucXenServerDetails.Username = "";
            // 
            // tlv
            // 
            this.tlv.AllColumns.Add(this.colName);
            this.tlv.AllColumns.Add(this.colValue);
            this.tlv.AllColumns.Add(this.colDescr);
            this.tlv.AllColumns.Add(this.colType);
            this.tlv.AllColumns.Add(this.colUUID);
            this.tlv.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.tlv.CellEditUseWholeCell = false;
            this.tlv.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] { this.colName, this.colValue, this.colDescr, this.colUUID });
            this.tlv.ContextMenuStrip = this.cmsMain;
            this.tlv.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tlv.FullRowSelect = true;
            this.tlv.GridLines = true;
            this.tlv.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable;
            this.tlv.Location = new System.Drawing.Point(2, 2);
            this.tlv.Margin = new System.Windows.Forms.Padding(5, 6, 5, 6);
            this.tlv.Name = "tlv";
            this.tlv.RowHeight = 24;
            this.tlv.ShowGroups = false;
            this.tlv.Size = new System.Drawing.Size(781, 643);
            this.tlv.SmallImageList = this.il16;
            this.tlv.TabIndex = 1;
            this.tlv.UseCompatibleStateImageBehavior = false;
            this.tlv.UseFilterIndicator = true;
            this.tlv.UseFiltering = true;
            this.tlv.View = System.Windows.Forms.View.Details;
            this.tlv.VirtualMode = true;
            this.tlv.Expanded += new System.EventHandler<BrightIdeasSoftware.TreeBranchExpandedEventArgs>(this.tlv_Expanded);
            this.tlv.Collapsed += new System.EventHandler<BrightIdeasSoftware.TreeBranchCollapsedEventArgs>(this.tlv_Collapsed);
            this.tlv.FormatRow += new System.EventHandler<BrightIdeasSoftware.FormatRowEventArgs>(this.tlv_FormatRow);
            // 
            // colName
            // 
            this.colName.AspectName = "DisplayName";
            this.colName.Hideable = false;
            this.colName.ImageAspectName = "ImageIndex";
            this.colName.IsEditable = false;
            this.colName.MinimumWidth = 190;
            this.colName.Text = "Name";
            this.colName.Width = 190;
            // 
            // colValue
            // 
            this.colValue.AspectName = "Value";
            this.colValue.Hideable = false;
            this.colValue.IsEditable = false;
            this.colValue.Text = "Value";
            this.colValue.Width = 326;
            // 
            // colDescr
            // 
            this.colDescr.AspectName = "Description";
            this.colDescr.IsEditable = false;
            this.colDescr.Text = "Description";
            this.colDescr.Width = 313;
            // 
            // colType
            // 
            this.colType.AspectName = "DataType";
            this.colType.DisplayIndex = 3;
            this.colType.IsEditable = false;
            this.colType.IsVisible = false;
            this.colType.Text = "Type";
            this.colType.Width = 161;
            // 
            // colUUID
            // 
            this.colUUID.AspectName = "UUID";
            this.colUUID.IsEditable = false;
            this.colUUID.Text = "UUID";
            // 
            // cmsMain
            // 
            this.cmsMain.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point);
            this.cmsMain.Items.AddRange(new System.Windows.Forms.ToolStripItem[] { this.CopyValueToolStripMenuItem, this.ToolStripSeparator1, this.RefreshToolStripMenuItem });
            this.cmsMain.Name = "_cmsMain";
            this.cmsMain.Size = new System.Drawing.Size(134, 54);
            this.cmsMain.Opening += new System.ComponentModel.CancelEventHandler(this.cmsMain_Opening);
            // 
            // CopyValueToolStripMenuItem
            // 
            this.CopyValueToolStripMenuItem.Name = "CopyValueToolStripMenuItem";
            this.CopyValueToolStripMenuItem.Size = new System.Drawing.Size(133, 22);
            this.CopyValueToolStripMenuItem.Text = "Copy Value";
            this.CopyValueToolStripMenuItem.Click += new System.EventHandler(this.CopyValueToolStripMenuItem_Click);
            // 
            // ToolStripSeparator1
            // 
            this.ToolStripSeparator1.Name = "ToolStripSeparator1";
            this.ToolStripSeparator1.Size = new System.Drawing.Size(130, 6);
            // 
            // RefreshToolStripMenuItem
            // 
            this.RefreshToolStripMenuItem.Image = ((System.Drawing.Image)(resources.GetObject("RefreshToolStripMenuItem.Image")));
            this.RefreshToolStripMenuItem.Name = "RefreshToolStripMenuItem";
            this.RefreshToolStripMenuItem.Size = new System.Drawing.Size(133, 22);
            this.RefreshToolStripMenuItem.Text = "Refresh";
            this.RefreshToolStripMenuItem.Click += new System.EventHandler(this.RefreshToolStripMenuItem_Click);
            // 
            // il16
            // 
            this.il16.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit;
            this.il16.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("il16.ImageStream")));
            this.il16.TransparentColor = System.Drawing.Color.Transparent;
            this.il16.Images.SetKeyName(0, "xenobject-2-16.png");
            this.il16.Images.SetKeyName(1, "list-16.png");
            this.il16.Images.SetKeyName(2, "prop-16.png");
            this.il16.Images.SetKeyName(3, "attention-icon.png");
            this.il16.Images.SetKeyName(4, "pool-3-16.png");
            this.il16.Images.SetKeyName(5, "host-16.png");
            this.il16.Images.SetKeyName(6, "sr-16.png");
            this.il16.Images.SetKeyName(7, "vm-template.png");
            this.il16.Images.SetKeyName(8, "vdi-16.png");
            this.il16.Images.SetKeyName(9, "vm-running-16.png");
            this.il16.Images.SetKeyName(10, "vm-hlated-16.png");
            this.il16.Images.SetKeyName(11, "vm-suspended-16.png");
            this.il16.Images.SetKeyName(12, "host-updates-16.png");
            this.il16.Images.SetKeyName(13, "host-maint-16.png");
            this.il16.Images.SetKeyName(14, "sr-default-16.png");
            // 
            // pg
            // 
            this.pg.Dock = System.Windows.Forms.DockStyle.Right;
            this.pg.Location = new System.Drawing.Point(525, 2);
            this.pg.Margin = new System.Windows.Forms.Padding(4, 3, 4, 3);
            this.pg.Name = "pg";
            this.pg.SelectedObject = this.tlv;
            this.pg.Size = new System.Drawing.Size(258, 643);
            this.pg.TabIndex = 2;
            this.pg.Visible = false;
            // 
            // spMain
            // 
            this.spMain.Cursor = System.Windows.Forms.Cursors.VSplit;
            this.spMain.Dock = System.Windows.Forms.DockStyle.Fill;
            this.spMain.FixedPanel = System.Windows.Forms.FixedPanel.Panel1;
            this.spMain.Location = new System.Drawing.Point(0, 79);
            this.spMain.Name = "spMain";
            // 
            // spMain.Panel1
            // 
            this.spMain.Panel1.Controls.Add(this.kbtnPopulate);
            this.spMain.Panel1.Controls.Add(this.ucXenServerDetails);
            this.spMain.Panel1.Cursor = System.Windows.Forms.Cursors.Default;
            this.spMain.Panel1.Padding = new System.Windows.Forms.Padding(2, 13, 2, 2);
            // 
            // spMain.Panel2
            // 
            this.spMain.Panel2.Controls.Add(this.pg);
            this.spMain.Panel2.Controls.Add(this.tlv);
            this.spMain.Panel2.Padding = new System.Windows.Forms.Padding(2, 2, 2, 2);
            this.spMain.Size = new System.Drawing.Size(1136, 647);
            this.spMain.SplitterDistance = 346;
            this.spMain.SplitterWidth = 5;
            this.spMain.TabIndex = 27;
            // 
            // tssMain
            // 
            this.tssMain.AutoSize = false;
            this.tssMain.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point);
            this.tssMain.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.tssMain.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsbTest,
            this.tsbPopulate,
            this.tsbRefresh,
            this.tslblJobStatus});
            this.tssMain.Location = new System.Drawing.Point(0, 33);
            this.tssMain.Name = "tssMain";
            this.tssMain.Size = new System.Drawing.Size(1136, 46);
            this.tssMain.TabIndex = 29;
            this.tssMain.Text = "ToolStrip1";
            // 
            // tsbTest
            // 
            this.tsbTest.Image = ((System.Drawing.Image)(resources.GetObject("tsbTest.Image")));
            this.tsbTest.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.tsbTest.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.tsbTest.Name = "tsbTest";
            this.tsbTest.Padding = new System.Windows.Forms.Padding(0, 0, 5, 0);
            this.tsbTest.Size = new System.Drawing.Size(52, 43);
            this.tsbTest.Text = "Test";
            this.tsbTest.Click += new System.EventHandler(this.tsbTest_Click);
            // 
            // tsbPopulate
            // 
            this.tsbPopulate.Image = ((System.Drawing.Image)(resources.GetObject("tsbPopulate.Image")));
            this.tsbPopulate.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.tsbPopulate.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.tsbPopulate.Name = "tsbPopulate";
            this.tsbPopulate.Padding = new System.Windows.Forms.Padding(0, 0, 5, 0);
            this.tsbPopulate.Size = new System.Drawing.Size(79, 43);
            this.tsbPopulate.Text = "Populate";
            this.tsbPopulate.Click += new System.EventHandler(this.tsbPopulate_Click);
            // 
            // tsbRefresh
            // 
            this.tsbRefresh.Image = ((System.Drawing.Image)(resources.GetObject("tsbRefresh.Image")));
            this.tsbRefresh.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.tsbRefresh.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.tsbRefresh.Name = "tsbRefresh";
            this.tsbRefresh.Padding = new System.Windows.Forms.Padding(0, 0, 5, 0);
            this.tsbRefresh.Size = new System.Drawing.Size(71, 43);
            this.tsbRefresh.Text = "Refresh";
            this.tsbRefresh.Click += new System.EventHandler(this.tsbRefresh_Click);
            // 
            // tslblJobStatus
            // 
            this.tslblJobStatus.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
            this.tslblJobStatus.Image = ((System.Drawing.Image)(resources.GetObject("tslblJobStatus.Image")));
            this.tslblJobStatus.Name = "tslblJobStatus";
            this.tslblJobStatus.Size = new System.Drawing.Size(126, 43);
            this.tslblJobStatus.Text = "Waiting for Status...";
            this.tslblJobStatus.ToolTipText = "Job Server Status";
            // 
            // frmXenExplore
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(7F, 15F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(1136, 726);
            this.Controls.Add(this.spMain);
            this.Controls.Add(this.tssMain);
            this.Controls.Add(this.msMain);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Margin = new System.Windows.Forms.Padding(5, 3, 5, 3);
            this.Name = "frmXenExplore";
            this.Text = "Hypervisor Explorer";
            this.WindowState = System.Windows.Forms.FormWindowState.Maximized;
            this.Load += new System.EventHandler(this.frmXenExplore_Load);
            this.Controls.SetChildIndex(this.msMain, 0);
            this.Controls.SetChildIndex(this.tssMain, 0);
            this.Controls.SetChildIndex(this.pnlWorking, 0);
            this.Controls.SetChildIndex(this.spMain, 0);
            this.pnlWorking.ResumeLayout(false);
            this.pnlWorking.PerformLayout();
            this.msMain.ResumeLayout(false);
            this.msMain.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.tlv)).EndInit();
            this.cmsMain.ResumeLayout(false);
            this.spMain.Panel1.ResumeLayout(false);
            this.spMain.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.spMain)).EndInit();
            this.spMain.ResumeLayout(false);
            this.tssMain.ResumeLayout(false);
            this.tssMain.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        internal System.Windows.Forms.MenuStrip msMain;
        internal System.Windows.Forms.ToolStripMenuItem FileToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem CloseToolStripMenuItem;
        private Krypton.Toolkit.KryptonButton kbtnPopulate;
        private BrightIdeasSoftware.TreeListView tlv;
        internal BrightIdeasSoftware.OLVColumn colName;
        internal BrightIdeasSoftware.OLVColumn colValue;
        internal BrightIdeasSoftware.OLVColumn colDescr;
        internal BrightIdeasSoftware.OLVColumn colType;
        internal BrightIdeasSoftware.OLVColumn colUUID;
        internal System.Windows.Forms.ImageList il16;
        private System.Windows.Forms.ContextMenuStrip cmsMain;
        private System.Windows.Forms.ToolStripMenuItem CopyValueToolStripMenuItem;
        internal System.Windows.Forms.PropertyGrid pg;
        internal System.Windows.Forms.ToolStripSeparator ToolStripSeparator1;
        private System.Windows.Forms.ToolStripMenuItem RefreshToolStripMenuItem;

        private StandardServerDetails ucXenServerDetails;
        private System.Windows.Forms.SplitContainer spMain;
        internal System.Windows.Forms.ToolStrip tssMain;
        private System.Windows.Forms.ToolStripButton tsbTest;
        private System.Windows.Forms.ToolStripButton tsbPopulate;
        private System.Windows.Forms.ToolStripButton tsbRefresh;
        internal System.Windows.Forms.ToolStripSeparator ToolStripSeparator8;
        private System.Windows.Forms.ToolStripButton tsbCollapseGroups;
        private System.Windows.Forms.ToolStripButton tsbExpandGroups;
        internal System.Windows.Forms.ToolStripLabel tslblJobStatus;
        internal System.Windows.Forms.ToolStripSeparator ToolStripSeparator13;
    }
}
