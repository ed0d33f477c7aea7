namespace Obmeno
{
    partial class MasterAgeEditor : System.Windows.Forms.UserControl
    {
        private System.ComponentModel.IContainer components = null;

        internal Krypton.Toolkit.KryptonNumericUpDown knudDays;
        internal Krypton.Toolkit.KryptonLabel KryptonLabel1;
        internal System.Windows.Forms.FlowLayoutPanel flpLayout;
        internal Krypton.Toolkit.KryptonNumericUpDown knudHours;
        internal Krypton.Toolkit.KryptonLabel KryptonLabel2;
        internal Krypton.Toolkit.KryptonNumericUpDown knudMinutes;
        internal Krypton.Toolkit.KryptonLabel KryptonLabel3;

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
            this.knudDays = new Krypton.Toolkit.KryptonNumericUpDown();
            this.KryptonLabel1 = new Krypton.Toolkit.KryptonLabel();
            this.flpLayout = new System.Windows.Forms.FlowLayoutPanel();
            this.knudHours = new Krypton.Toolkit.KryptonNumericUpDown();
            this.KryptonLabel2 = new Krypton.Toolkit.KryptonLabel();
            this.knudMinutes = new Krypton.Toolkit.KryptonNumericUpDown();
            this.KryptonLabel3 = new Krypton.Toolkit.KryptonLabel();
            this.flpLayout.SuspendLayout();
            this.SuspendLayout();
            // 
            // knudDays
            // 
            this.knudDays.Location = new System.Drawing.Point(3, 3);
            this.knudDays.Maximum = new decimal(new int[] {
            900,
            0,
            0,
            0});
            this.knudDays.Name = "knudDays";
            this.knudDays.Size = new System.Drawing.Size(48, 19);
            this.knudDays.TabIndex = 0;
            // 
            // KryptonLabel1
            // 
            this.KryptonLabel1.Location = new System.Drawing.Point(57, 3);
            this.KryptonLabel1.Name = "KryptonLabel1";
            this.KryptonLabel1.Size = new System.Drawing.Size(35, 18);
            this.KryptonLabel1.StateCommon.Padding = new System.Windows.Forms.Padding(0, -1, 5, -1);
            this.KryptonLabel1.TabIndex = 1;
            this.KryptonLabel1.Values.Text = "Days";
            // 
            // flpLayout
            // 
            this.flpLayout.Controls.Add(this.knudDays);
            this.flpLayout.Controls.Add(this.KryptonLabel1);
            this.flpLayout.Controls.Add(this.knudHours);
            this.flpLayout.Controls.Add(this.KryptonLabel2);
            this.flpLayout.Controls.Add(this.knudMinutes);
            this.flpLayout.Controls.Add(this.KryptonLabel3);
            this.flpLayout.Dock = System.Windows.Forms.DockStyle.Fill;
            this.flpLayout.Location = new System.Drawing.Point(0, 0);
            this.flpLayout.Name = "flpLayout";
            this.flpLayout.Size = new System.Drawing.Size(316, 28);
            this.flpLayout.TabIndex = 2;
            // 
            // knudHours
            // 
            this.knudHours.Location = new System.Drawing.Point(98, 3);
            this.knudHours.Maximum = new decimal(new int[] {
            72,
            0,
            0,
            0});
            this.knudHours.Name = "knudHours";
            this.knudHours.Size = new System.Drawing.Size(48, 19);
            this.knudHours.TabIndex = 2;
            // 
            // KryptonLabel2
            // 
            this.KryptonLabel2.Location = new System.Drawing.Point(152, 3);
            this.KryptonLabel2.Name = "KryptonLabel2";
            this.KryptonLabel2.Size = new System.Drawing.Size(39, 18);
            this.KryptonLabel2.StateCommon.Padding = new System.Windows.Forms.Padding(0, -1, 5, -1);
            this.KryptonLabel2.TabIndex = 3;
            this.KryptonLabel2.Values.Text = "Hours";
            // 
            // knudMinutes
            // 
            this.knudMinutes.Location = new System.Drawing.Point(197, 3);
            this.knudMinutes.Maximum = new decimal(new int[] {
            90,
            0,
            0,
            0});
            this.knudMinutes.Name = "knudMinutes";
            this.knudMinutes.Size = new System.Drawing.Size(48, 19);
            this.knudMinutes.TabIndex = 4;
            // 
            // KryptonLabel3
            // 
            this.KryptonLabel3.Location = new System.Drawing.Point(251, 3);
            this.KryptonLabel3.Name = "KryptonLabel3";
            this.KryptonLabel3.Size = new System.Drawing.Size(49, 18);
            this.KryptonLabel3.StateCommon.Padding = new System.Windows.Forms.Padding(0, -1, 5, -1);
            this.KryptonLabel3.TabIndex = 5;
            this.KryptonLabel3.Values.Text = "Minutes";
            // 
            // MasterAgeEditor
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.Control;
            this.Controls.Add(this.flpLayout);
            this.Name = "MasterAgeEditor";
            this.Size = new System.Drawing.Size(316, 28);
            this.flpLayout.ResumeLayout(false);
            this.flpLayout.PerformLayout();
            this.ResumeLayout(false);
        }
    }
}
