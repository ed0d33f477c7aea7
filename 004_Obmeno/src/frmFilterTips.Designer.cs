namespace Obmeno
{
    partial class frmFilterTips
    {
        internal Krypton.Toolkit.KryptonWrapLabel KryptonWrapLabel1;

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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmFilterTips));
            this.KryptonWrapLabel1 = new Krypton.Toolkit.KryptonWrapLabel();
            this.SuspendLayout();
            // 
            // KryptonWrapLabel1
            // 
            this.KryptonWrapLabel1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.KryptonWrapLabel1.AutoSize = false;
            this.KryptonWrapLabel1.Font = new System.Drawing.Font("Consolas", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point);
            this.KryptonWrapLabel1.ForeColor = System.Drawing.SystemColors.InfoText;
            this.KryptonWrapLabel1.LabelStyle = Krypton.Toolkit.LabelStyle.NormalControl;
            this.KryptonWrapLabel1.Location = new System.Drawing.Point(14, 10);
            this.KryptonWrapLabel1.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            this.KryptonWrapLabel1.Name = "KryptonWrapLabel1";
            this.KryptonWrapLabel1.Size = new System.Drawing.Size(552, 300);
            this.KryptonWrapLabel1.StateCommon.Font = new System.Drawing.Font("Consolas", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point);
            this.KryptonWrapLabel1.StateCommon.TextColor = System.Drawing.SystemColors.InfoText;
            this.KryptonWrapLabel1.Text = resources.GetString("KryptonWrapLabel1.Text");
            // 
            // frmFilterTips
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(7F, 15F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.Info;
            this.ClientSize = new System.Drawing.Size(579, 324);
            this.Controls.Add(this.KryptonWrapLabel1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
            this.Margin = new System.Windows.Forms.Padding(4, 3, 4, 3);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmFilterTips";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "How to Define a Virtual Machine Filter";
            this.ResumeLayout(false);
        }
    }
}
