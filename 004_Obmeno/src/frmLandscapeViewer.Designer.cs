using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using Krypton.Toolkit;
using Obmeno.Core;
using BrightIdeasSoftware;

namespace Obmeno
{
    public partial class frmLandscapeViewer : frmBaseWorkForm
    {
        internal MenuStrip msMain;
        internal ToolStripMenuItem FileToolStripMenuItem;
        private ToolStripMenuItem _CloseToolStripMenuItem;

        internal ToolStripMenuItem CloseToolStripMenuItem
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _CloseToolStripMenuItem;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_CloseToolStripMenuItem != null)
                {
                    _CloseToolStripMenuItem.Click -= CloseToolStripMenuItem_Click;
                }

                _CloseToolStripMenuItem = value;
                if (_CloseToolStripMenuItem != null)
                {
                    _CloseToolStripMenuItem.Click += CloseToolStripMenuItem_Click;
                }
            }
        }

        internal Panel pnlFooter;
        internal KryptonSplitContainer spltMain;
        internal OLVColumn colType;
        internal ImageList il16;
        internal ContextMenuStrip cmsMain;
        internal ToolStripMenuItem CopyUUIDToolStripMenuItem;
        internal ToolStripMenuItem CopyValueToolStripMenuItem;

        //Form overrides dispose to clean up the component list.
        [System.Diagnostics.DebuggerNonUserCode()]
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

        //Required by the Windows Form Designer
        private System.ComponentModel.IContainer components = null;

        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmLandscapeViewer));
            this.msMain = new MenuStrip();
            this.FileToolStripMenuItem = new ToolStripMenuItem();
            this._CloseToolStripMenuItem = new ToolStripMenuItem();
            this._CloseToolStripMenuItem.Click += new EventHandler(CloseToolStripMenuItem_Click);
            this.pnlFooter = new Panel();
            this.spltMain = new KryptonSplitContainer();
            this.colType = new BrightIdeasSoftware.OLVColumn();
            this.cmsMain = new ContextMenuStrip(this.components);
            this.CopyValueToolStripMenuItem = new ToolStripMenuItem();
            this.CopyUUIDToolStripMenuItem = new ToolStripMenuItem();
            this.il16 = new ImageList(this.components);
            this.msMain.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.spltMain)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.spltMain.Panel1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.spltMain.Panel2)).BeginInit();
            this.spltMain.SuspendLayout();
            this.cmsMain.SuspendLayout();
            this.SuspendLayout();
            //
            // msMain
            //
            this.msMain.BackColor = System.Drawing.Color.FromArgb(153, 180, 209);
            this.msMain.Font = new Font("Segoe UI", 9.0f);
            this.msMain.Items.AddRange(new ToolStripItem[] { this.FileToolStripMenuItem });
            this.msMain.Location = new System.Drawing.Point(0, 0);
            this.msMain.Name = "msMain";
            this.msMain.Padding = new Padding(6, 6, 0, 6);
            this.msMain.Size = new System.Drawing.Size(974, 31);
            this.msMain.TabIndex = 15;
            this.msMain.Text = "MenuStrip1";
            //
            // FileToolStripMenuItem
            //
            this.FileToolStripMenuItem.DropDownItems.AddRange(new ToolStripItem[] { this._CloseToolStripMenuItem });
            this.FileToolStripMenuItem.Name = "FileToolStripMenuItem";
            this.FileToolStripMenuItem.Size = new System.Drawing.Size(37, 19);
            this.FileToolStripMenuItem.Text = "&File";
            //
            // CloseToolStripMenuItem
            //
            this._CloseToolStripMenuItem.Image = ((System.Drawing.Image)(resources.GetObject("CloseToolStripMenuItem.Image")));
            this._CloseToolStripMenuItem.ImageScaling = ToolStripItemImageScaling.None;
            this._CloseToolStripMenuItem.Name = "_CloseToolStripMenuItem";
            this._CloseToolStripMenuItem.Size = new System.Drawing.Size(119, 38);
            this._CloseToolStripMenuItem.Text = "Close";
            //
            // pnlFooter
            //
            this.pnlFooter.BackColor = System.Drawing.Color.FromArgb(153, 180, 209);
            this.pnlFooter.Dock = DockStyle.Bottom;
            this.pnlFooter.Location = new System.Drawing.Point(0, 605);
            this.pnlFooter.Name = "pnlFooter";
            this.pnlFooter.Padding = new Padding(3);
            this.pnlFooter.Size = new System.Drawing.Size(974, 24);
            this.pnlFooter.TabIndex = 16;
            //
            // spltMain
            //
            this.spltMain.Cursor = Cursors.Default;
            this.spltMain.Dock = DockStyle.Fill;
            this.spltMain.FixedPanel = FixedPanel.Panel1;
            this.spltMain.Location = new System.Drawing.Point(0, 31);
            this.spltMain.Name = "spltMain";
            this.spltMain.Size = new System.Drawing.Size(974, 574);
            this.spltMain.SplitterDistance = 321;
            this.spltMain.TabIndex = 19;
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
            // cmsMain
            //
            this.cmsMain.Font = new Font("Segoe UI", 9.0f);
            this.cmsMain.Items.AddRange(new ToolStripItem[] { this.CopyValueToolStripMenuItem, this.CopyUUIDToolStripMenuItem });
            this.cmsMain.Name = "cmsMain";
            this.cmsMain.Size = new System.Drawing.Size(134, 48);
            //
            // CopyValueToolStripMenuItem
            //
            this.CopyValueToolStripMenuItem.Name = "CopyValueToolStripMenuItem";
            this.CopyValueToolStripMenuItem.Size = new System.Drawing.Size(133, 22);
            this.CopyValueToolStripMenuItem.Text = "Copy Value";
            //
            // CopyUUIDToolStripMenuItem
            //
            this.CopyUUIDToolStripMenuItem.Name = "CopyUUIDToolStripMenuItem";
            this.CopyUUIDToolStripMenuItem.Size = new System.Drawing.Size(133, 22);
            this.CopyUUIDToolStripMenuItem.Text = "Copy UUID";
            //
            // il16
            //
            this.il16.ImageStream = (ImageListStreamer)(resources.GetObject("il16.ImageStream"));
            this.il16.TransparentColor = Color.Transparent;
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
            // frmLandscapeViewer
            //
            this.AutoScaleDimensions = new System.Drawing.SizeF(6.0f, 13.0f);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(974, 629);
            this.Controls.Add(this.spltMain);
            this.Controls.Add(this.pnlFooter);
            this.Controls.Add(this.msMain);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Name = "frmLandscapeViewer";
            this.Text = "Obmeno Landscape Viewer";
            this.WindowState = FormWindowState.Maximized;
            this.Controls.SetChildIndex(this.msMain, 0);
            this.Controls.SetChildIndex(this.pnlFooter, 0);
            this.Controls.SetChildIndex(this.spltMain, 0);
            this.Controls.SetChildIndex(this.pnlWorking, 0);
            this.msMain.ResumeLayout(false);
            this.msMain.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.spltMain.Panel1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.spltMain.Panel2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.spltMain)).EndInit();
            this.spltMain.ResumeLayout(false);
            this.cmsMain.ResumeLayout(false);
            this.Load += new EventHandler(frmXenExplore_Load);
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
