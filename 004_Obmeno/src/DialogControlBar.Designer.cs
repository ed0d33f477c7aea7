namespace Obmeno
{
    partial class DialogControlBar
    {
        private Krypton.Toolkit.KryptonButton kbtnOK;
        private Krypton.Toolkit.KryptonButton kbtnCancel;
        private Krypton.Toolkit.KryptonButton kbtnClose;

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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DialogControlBar));
            this.kbtnOK = new Krypton.Toolkit.KryptonButton();
            this.kbtnCancel = new Krypton.Toolkit.KryptonButton();
            this.kbtnClose = new Krypton.Toolkit.KryptonButton();
            this.SuspendLayout();
            // 
            // kbtnOK
            // 
            this.kbtnOK.Dock = System.Windows.Forms.DockStyle.Right;
            this.kbtnOK.Location = new System.Drawing.Point(308, 5);
            this.kbtnOK.Margin = new System.Windows.Forms.Padding(4, 3, 4, 3);
            this.kbtnOK.Name = "kbtnOK";
            this.kbtnOK.Size = new System.Drawing.Size(97, 24);
            this.kbtnOK.StateCommon.Border.DrawBorders = Krypton.Toolkit.PaletteDrawBorders.All;
            this.kbtnOK.StateCommon.Border.Rounding = 2F;
            this.kbtnOK.StateCommon.Content.AdjacentGap = 5;
            this.kbtnOK.StateCommon.Content.Image.ImageH = Krypton.Toolkit.PaletteRelativeAlign.Center;
            this.kbtnOK.StateCommon.Content.Padding = new System.Windows.Forms.Padding(-1, -1, 12, -1);
            this.kbtnOK.TabIndex = 20;
            this.kbtnOK.Values.Image = ((System.Drawing.Image)(resources.GetObject("kbtnOK.Values.Image")));
            this.kbtnOK.Values.Text = "OK";
            this.kbtnOK.Click += new System.EventHandler(this.kbtnOK_Click);
            // 
            // kbtnCancel
            // 
            this.kbtnCancel.Dock = System.Windows.Forms.DockStyle.Right;
            this.kbtnCancel.Location = new System.Drawing.Point(405, 5);
            this.kbtnCancel.Margin = new System.Windows.Forms.Padding(4, 3, 4, 3);
            this.kbtnCancel.Name = "kbtnCancel";
            this.kbtnCancel.Size = new System.Drawing.Size(97, 24);
            this.kbtnCancel.StateCommon.Border.DrawBorders = Krypton.Toolkit.PaletteDrawBorders.All;
            this.kbtnCancel.StateCommon.Border.Rounding = 2F;
            this.kbtnCancel.StateCommon.Content.AdjacentGap = 5;
            this.kbtnCancel.StateCommon.Content.Image.ImageH = Krypton.Toolkit.PaletteRelativeAlign.Center;
            this.kbtnCancel.StateCommon.Content.Padding = new System.Windows.Forms.Padding(-1, -1, 12, -1);
            this.kbtnCancel.StateCommon.Content.ShortText.TextH = Krypton.Toolkit.PaletteRelativeAlign.Far;
            this.kbtnCancel.TabIndex = 21;
            this.kbtnCancel.Values.Image = ((System.Drawing.Image)(resources.GetObject("kbtnCancel.Values.Image")));
            this.kbtnCancel.Values.Text = "Cancel";
            this.kbtnCancel.Click += new System.EventHandler(this.kbtnCancel_Click);
            // 
            // kbtnClose
            // 
            this.kbtnClose.Dock = System.Windows.Forms.DockStyle.Right;
            this.kbtnClose.Location = new System.Drawing.Point(502, 5);
            this.kbtnClose.Margin = new System.Windows.Forms.Padding(4, 3, 4, 3);
            this.kbtnClose.Name = "kbtnClose";
            this.kbtnClose.Size = new System.Drawing.Size(97, 24);
            this.kbtnClose.StateCommon.Border.DrawBorders = Krypton.Toolkit.PaletteDrawBorders.All;
            this.kbtnClose.StateCommon.Border.Rounding = 2F;
            this.kbtnClose.StateCommon.Content.AdjacentGap = 5;
            this.kbtnClose.StateCommon.Content.Image.ImageH = Krypton.Toolkit.PaletteRelativeAlign.Center;
            this.kbtnClose.StateCommon.Content.Padding = new System.Windows.Forms.Padding(-1, -1, 12, -1);
            this.kbtnClose.StateCommon.Content.ShortText.TextH = Krypton.Toolkit.PaletteRelativeAlign.Far;
            this.kbtnClose.TabIndex = 22;
            this.kbtnClose.Values.Image = ((System.Drawing.Image)(resources.GetObject("kbtnClose.Values.Image")));
            this.kbtnClose.Values.Text = "Close";
            this.kbtnClose.Visible = false;
            this.kbtnClose.Click += new System.EventHandler(this.kbtnClose_Click);
            // 
            // DialogControlBar
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(7F, 15F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.Control;
            this.Controls.Add(this.kbtnOK);
            this.Controls.Add(this.kbtnCancel);
            this.Controls.Add(this.kbtnClose);
            this.Margin = new System.Windows.Forms.Padding(4, 3, 4, 3);
            this.Name = "DialogControlBar";
            this.Padding = new System.Windows.Forms.Padding(0, 5, 12, 6);
            this.Size = new System.Drawing.Size(611, 35);
            this.ResumeLayout(false);
        }
    }
}
