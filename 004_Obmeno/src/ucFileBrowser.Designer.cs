namespace Obmeno
{
    partial class ucFileBrowser : System.Windows.Forms.UserControl
    {
        private System.ComponentModel.IContainer components = null;

        private System.Windows.Forms.ListView _lvBrowse;
        internal System.Windows.Forms.ColumnHeader colName;
        internal System.Windows.Forms.ColumnHeader colSize;
        internal System.Windows.Forms.ImageList il;
        internal System.Windows.Forms.ColumnHeader colDate;
        internal System.Windows.Forms.ColumnHeader colType;
        internal System.Windows.Forms.ColumnHeader colExt;
        internal Krypton.Toolkit.KryptonBorderEdge KryptonBorderEdge1;
        private Krypton.Toolkit.KryptonButton btnParent;
        private Krypton.Toolkit.KryptonButton btnRefresh;
        private Krypton.Toolkit.KryptonLabel klblPath;
        private Krypton.Toolkit.KryptonButton btnSelect;
        private System.Windows.Forms.FlowLayoutPanel flpTop;

        internal System.Windows.Forms.ListView lvBrowse
        {
            get
            {
                return _lvBrowse;
            }
            set
            {
                if (_lvBrowse != null)
                {
                    _lvBrowse.MouseDoubleClick -= lvBrowse_MouseDoubleClickAsync;
                    _lvBrowse.SelectedIndexChanged -= lvBrowse_SelectedIndexChanged;
                }
                _lvBrowse = value;
                if (_lvBrowse != null)
                {
                    _lvBrowse.MouseDoubleClick += lvBrowse_MouseDoubleClickAsync;
                    _lvBrowse.SelectedIndexChanged += lvBrowse_SelectedIndexChanged;
                }
            }
        }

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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ucFileBrowser));
            this._lvBrowse = new System.Windows.Forms.ListView();
            this.colName = new System.Windows.Forms.ColumnHeader();
            this.colType = new System.Windows.Forms.ColumnHeader();
            this.colExt = new System.Windows.Forms.ColumnHeader();
            this.colDate = new System.Windows.Forms.ColumnHeader();
            this.colSize = new System.Windows.Forms.ColumnHeader();
            this.il = new System.Windows.Forms.ImageList(this.components);
            this.KryptonBorderEdge1 = new Krypton.Toolkit.KryptonBorderEdge();
            this.klblPath = new Krypton.Toolkit.KryptonLabel();
            this.btnSelect = new Krypton.Toolkit.KryptonButton();
            this.btnParent = new Krypton.Toolkit.KryptonButton();
            this.btnRefresh = new Krypton.Toolkit.KryptonButton();
            this.flpTop = new System.Windows.Forms.FlowLayoutPanel();
            this.flpTop.SuspendLayout();
            this.SuspendLayout();
            // 
            // _lvBrowse
            // 
            this._lvBrowse.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this._lvBrowse.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.colName,
            this.colType,
            this.colExt,
            this.colDate,
            this.colSize});
            this._lvBrowse.Dock = System.Windows.Forms.DockStyle.Fill;
            this._lvBrowse.FullRowSelect = true;
            this._lvBrowse.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable;
            this._lvBrowse.Location = new System.Drawing.Point(1, 45);
            this._lvBrowse.Margin = new System.Windows.Forms.Padding(4, 3, 4, 3);
            this._lvBrowse.Name = "_lvBrowse";
            this._lvBrowse.Size = new System.Drawing.Size(775, 330);
            this._lvBrowse.SmallImageList = this.il;
            this._lvBrowse.TabIndex = 67;
            this._lvBrowse.UseCompatibleStateImageBehavior = false;
            this._lvBrowse.View = System.Windows.Forms.View.Details;
            this._lvBrowse.SelectedIndexChanged += new System.EventHandler(this.lvBrowse_SelectedIndexChanged);
            this._lvBrowse.MouseDoubleClick += new System.Windows.Forms.MouseEventHandler(this.lvBrowse_MouseDoubleClickAsync);
            // 
            // colName
            // 
            this.colName.Text = "Name";
            this.colName.Width = 236;
            // 
            // colType
            // 
            this.colType.Text = "Type";
            this.colType.Width = 108;
            // 
            // colExt
            // 
            this.colExt.Text = "Ext";
            this.colExt.Width = 89;
            // 
            // colDate
            // 
            this.colDate.Text = "Date";
            this.colDate.Width = 185;
            // 
            // colSize
            // 
            this.colSize.Text = "Size";
            this.colSize.Width = 121;
            // 
            // il
            // 
            this.il.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit;
            this.il.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("il.ImageStream")));
            this.il.TransparentColor = System.Drawing.Color.Transparent;
            this.il.Images.SetKeyName(0, "arrow-up-icon.png");
            this.il.Images.SetKeyName(1, "directory2-icon.png");
            this.il.Images.SetKeyName(2, "backup16.png");
            this.il.Images.SetKeyName(3, "diskdrive.png");
            this.il.Images.SetKeyName(4, "master.png");
            this.il.Images.SetKeyName(5, "delta16.png");
            // 
            // KryptonBorderEdge1
            // 
            this.KryptonBorderEdge1.Dock = System.Windows.Forms.DockStyle.Left;
            this.KryptonBorderEdge1.Location = new System.Drawing.Point(0, 0);
            this.KryptonBorderEdge1.Margin = new System.Windows.Forms.Padding(4, 3, 4, 3);
            this.KryptonBorderEdge1.Name = "KryptonBorderEdge1";
            this.KryptonBorderEdge1.Orientation = System.Windows.Forms.Orientation.Vertical;
            this.KryptonBorderEdge1.Size = new System.Drawing.Size(1, 375);
            this.KryptonBorderEdge1.Text = "KryptonBorderEdge1";
            // 
            // klblPath
            // 
            this.klblPath.Dock = System.Windows.Forms.DockStyle.Fill;
            this.klblPath.LabelStyle = (Krypton.Toolkit.LabelStyle)5;
            this.klblPath.Location = new System.Drawing.Point(264, 6);
            this.klblPath.MinimumSize = new System.Drawing.Size(500, 0);
            this.klblPath.Name = "klblPath";
            this.klblPath.Size = new System.Drawing.Size(500, 33);
            this.klblPath.StateCommon.ShortText.Color1 = System.Drawing.Color.FromArgb(255, 128, 128);
            this.klblPath.StateCommon.ShortText.Trim = Krypton.Toolkit.PaletteTextTrim.EllipsisWord;
            this.klblPath.TabIndex = 0;
            this.klblPath.Values.Image = ((System.Drawing.Image)(resources.GetObject("klblPath.Values.Image")));
            this.klblPath.Values.Text = "...";
            // 
            // btnSelect
            // 
            this.btnSelect.ButtonStyle = Krypton.Toolkit.ButtonStyle.LowProfile;
            this.btnSelect.CornerRoundingRadius = -1F;
            this.btnSelect.Location = new System.Drawing.Point(178, 6);
            this.btnSelect.Name = "btnSelect";
            this.btnSelect.Size = new System.Drawing.Size(80, 33);
            this.btnSelect.TabIndex = 3;
            this.btnSelect.Values.Image = ((System.Drawing.Image)(resources.GetObject("btnSelect.Values.Image")));
            this.btnSelect.Values.Text = "Select";
            this.btnSelect.Click += new System.EventHandler(this.btnSelect_Click);
            // 
            // btnParent
            // 
            this.btnParent.ButtonStyle = Krypton.Toolkit.ButtonStyle.LowProfile;
            this.btnParent.CornerRoundingRadius = -1F;
            this.btnParent.Location = new System.Drawing.Point(92, 6);
            this.btnParent.Name = "btnParent";
            this.btnParent.Size = new System.Drawing.Size(80, 33);
            this.btnParent.TabIndex = 2;
            this.btnParent.Values.Image = ((System.Drawing.Image)(resources.GetObject("btnParent.Values.Image")));
            this.btnParent.Values.Text = "Parent";
            this.btnParent.Click += new System.EventHandler(this.btnParent_Click);
            // 
            // btnRefresh
            // 
            this.btnRefresh.ButtonStyle = Krypton.Toolkit.ButtonStyle.LowProfile;
            this.btnRefresh.CornerRoundingRadius = -1F;
            this.btnRefresh.Location = new System.Drawing.Point(6, 6);
            this.btnRefresh.Name = "btnRefresh";
            this.btnRefresh.Size = new System.Drawing.Size(80, 33);
            this.btnRefresh.TabIndex = 1;
            this.btnRefresh.Values.Image = ((System.Drawing.Image)(resources.GetObject("btnRefresh.Values.Image")));
            this.btnRefresh.Values.Text = "Refresh";
            this.btnRefresh.Click += new System.EventHandler(this.btnRefresh_Click);
            // 
            // flpTop
            // 
            this.flpTop.AutoSize = true;
            this.flpTop.BackColor = System.Drawing.Color.White;
            this.flpTop.Controls.Add(this.btnRefresh);
            this.flpTop.Controls.Add(this.btnParent);
            this.flpTop.Controls.Add(this.btnSelect);
            this.flpTop.Controls.Add(this.klblPath);
            this.flpTop.Dock = System.Windows.Forms.DockStyle.Top;
            this.flpTop.Location = new System.Drawing.Point(1, 0);
            this.flpTop.Name = "flpTop";
            this.flpTop.Padding = new System.Windows.Forms.Padding(3);
            this.flpTop.Size = new System.Drawing.Size(775, 45);
            this.flpTop.TabIndex = 78;
            // 
            // ucFileBrowser
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(7F, 15F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this._lvBrowse);
            this.Controls.Add(this.flpTop);
            this.Controls.Add(this.KryptonBorderEdge1);
            this.Margin = new System.Windows.Forms.Padding(4, 3, 4, 3);
            this.MinimumSize = new System.Drawing.Size(300, 0);
            this.Name = "ucFileBrowser";
            this.Size = new System.Drawing.Size(776, 375);
            this.flpTop.ResumeLayout(false);
            this.flpTop.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
