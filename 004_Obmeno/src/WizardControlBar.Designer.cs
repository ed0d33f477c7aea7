namespace Obmeno
{
    partial class WizardControlBar
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(WizardControlBar));
            this.kbtnPrevious = new Krypton.Toolkit.KryptonButton();
            this.kbtnNext = new Krypton.Toolkit.KryptonButton();
            this.pnlSpacer = new System.Windows.Forms.Panel();
            this.kbtnOK = new Krypton.Toolkit.KryptonButton();
            this.kbtnCancel = new Krypton.Toolkit.KryptonButton();
            this.kpnlBackground = new Krypton.Toolkit.KryptonPanel();
            ((System.ComponentModel.ISupportInitialize)(this.kpnlBackground)).BeginInit();
            this.kpnlBackground.SuspendLayout();
            this.SuspendLayout();
            // 
            // kbtnPrevious
            // 
            this.kbtnPrevious.Dock = System.Windows.Forms.DockStyle.Left;
            this.kbtnPrevious.Enabled = false;
            this.kbtnPrevious.Location = new System.Drawing.Point(6, 6);
            this.kbtnPrevious.Margin = new System.Windows.Forms.Padding(4, 3, 4, 3);
            this.kbtnPrevious.Name = "kbtnPrevious";
            this.kbtnPrevious.Size = new System.Drawing.Size(91, 28);
            this.kbtnPrevious.StateCommon.Content.AdjacentGap = 5;
            this.kbtnPrevious.StateCommon.Content.Image.ImageH = Krypton.Toolkit.PaletteRelativeAlign.Near;
            this.kbtnPrevious.StateCommon.Content.Padding = new System.Windows.Forms.Padding(-1, -1, 12, -1);
            this.kbtnPrevious.TabIndex = 19;
            this.kbtnPrevious.Values.Image = ((System.Drawing.Image)(resources.GetObject("kbtnPrevious.Values.Image")));
            this.kbtnPrevious.Values.Text = "Previous";
            this.kbtnPrevious.Click += new System.EventHandler(kbtnPrevious_Click);
            // 
            // kbtnNext
            // 
            this.kbtnNext.Dock = System.Windows.Forms.DockStyle.Left;
            this.kbtnNext.Location = new System.Drawing.Point(97, 6);
            this.kbtnNext.Margin = new System.Windows.Forms.Padding(4, 3, 4, 3);
            this.kbtnNext.Name = "kbtnNext";
            this.kbtnNext.Size = new System.Drawing.Size(91, 28);
            this.kbtnNext.StateCommon.Content.AdjacentGap = 5;
            this.kbtnNext.StateCommon.Content.Image.ImageH = Krypton.Toolkit.PaletteRelativeAlign.Far;
            this.kbtnNext.StateCommon.Content.Padding = new System.Windows.Forms.Padding(-1, -1, 12, -1);
            this.kbtnNext.TabIndex = 18;
            this.kbtnNext.Values.Image = ((System.Drawing.Image)(resources.GetObject("kbtnNext.Values.Image")));
            this.kbtnNext.Values.Text = "Next";
            this.kbtnNext.Click += new System.EventHandler(kbtnNext_Click);
            // 
            // pnlSpacer
            // 
            this.pnlSpacer.BackColor = System.Drawing.Color.Transparent;
            this.pnlSpacer.Dock = System.Windows.Forms.DockStyle.Left;
            this.pnlSpacer.Location = new System.Drawing.Point(188, 6);
            this.pnlSpacer.Margin = new System.Windows.Forms.Padding(4, 3, 4, 3);
            this.pnlSpacer.Name = "pnlSpacer";
            this.pnlSpacer.Size = new System.Drawing.Size(91, 28);
            this.pnlSpacer.TabIndex = 22;
            // 
            // kbtnOK
            // 
            this.kbtnOK.Dock = System.Windows.Forms.DockStyle.Left;
            this.kbtnOK.Location = new System.Drawing.Point(279, 6);
            this.kbtnOK.Margin = new System.Windows.Forms.Padding(4, 3, 4, 3);
            this.kbtnOK.Name = "kbtnOK";
            this.kbtnOK.Size = new System.Drawing.Size(91, 28);
            this.kbtnOK.StateCommon.Content.AdjacentGap = 5;
            this.kbtnOK.StateCommon.Content.Image.ImageH = Krypton.Toolkit.PaletteRelativeAlign.Near;
            this.kbtnOK.StateCommon.Content.Padding = new System.Windows.Forms.Padding(-1, -1, 12, -1);
            this.kbtnOK.TabIndex = 20;
            this.kbtnOK.Values.Image = ((System.Drawing.Image)(resources.GetObject("kbtnOK.Values.Image")));
            this.kbtnOK.Values.Text = "OK";
            this.kbtnOK.Click += new System.EventHandler(kbtnOK_Click);
            // 
            // kbtnCancel
            // 
            this.kbtnCancel.Dock = System.Windows.Forms.DockStyle.Left;
            this.kbtnCancel.Location = new System.Drawing.Point(370, 6);
            this.kbtnCancel.Margin = new System.Windows.Forms.Padding(4, 3, 4, 3);
            this.kbtnCancel.Name = "kbtnCancel";
            this.kbtnCancel.Size = new System.Drawing.Size(91, 28);
            this.kbtnCancel.StateCommon.Content.AdjacentGap = 5;
            this.kbtnCancel.StateCommon.Content.Image.ImageH = Krypton.Toolkit.PaletteRelativeAlign.Near;
            this.kbtnCancel.StateCommon.Content.Padding = new System.Windows.Forms.Padding(-1, -1, 12, -1);
            this.kbtnCancel.StateCommon.Content.ShortText.TextH = Krypton.Toolkit.PaletteRelativeAlign.Far;
            this.kbtnCancel.TabIndex = 21;
            this.kbtnCancel.Values.Image = ((System.Drawing.Image)(resources.GetObject("kbtnCancel.Values.Image")));
            this.kbtnCancel.Values.Text = "Cancel";
            this.kbtnCancel.Click += new System.EventHandler(kbtnCancel_Click);
            // 
            // kpnlBackground
            // 
            this.kpnlBackground.Controls.Add(this.kbtnCancel);
            this.kpnlBackground.Controls.Add(this.kbtnOK);
            this.kpnlBackground.Controls.Add(this.pnlSpacer);
            this.kpnlBackground.Controls.Add(this.kbtnNext);
            this.kpnlBackground.Controls.Add(this.kbtnPrevious);
            this.kpnlBackground.Dock = System.Windows.Forms.DockStyle.Fill;
            this.kpnlBackground.Location = new System.Drawing.Point(0, 0);
            this.kpnlBackground.Margin = new System.Windows.Forms.Padding(4, 3, 4, 3);
            this.kpnlBackground.Name = "kpnlBackground";
            this.kpnlBackground.Padding = new System.Windows.Forms.Padding(0, 6, 9, 6);
            this.kpnlBackground.Size = new System.Drawing.Size(470, 40);
            this.kpnlBackground.TabIndex = 23;
            // 
            // WizardControlBar
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(7F, 15F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.kpnlBackground);
            this.Margin = new System.Windows.Forms.Padding(4, 3, 4, 3);
            this.Name = "WizardControlBar";
            this.Size = new System.Drawing.Size(470, 40);
            ((System.ComponentModel.ISupportInitialize)(this.kpnlBackground)).EndInit();
            this.kpnlBackground.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.Panel pnlSpacer;
        private Krypton.Toolkit.KryptonButton kbtnPrevious;
        private Krypton.Toolkit.KryptonButton kbtnNext;
        private Krypton.Toolkit.KryptonButton kbtnOK;
        private Krypton.Toolkit.KryptonButton kbtnCancel;
        private Krypton.Toolkit.KryptonPanel kpnlBackground;
    }
}
