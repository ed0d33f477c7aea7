namespace Obmeno
{
    partial class CompressionSettings
    {
        private Krypton.Toolkit.KryptonLinkLabel lnkCLientServerAdvCompr;
        private Krypton.Toolkit.KryptonRadioButton optNoCompression;
        protected Krypton.Toolkit.KryptonWrapLabel Label2;
        protected Krypton.Toolkit.KryptonWrapLabel Label32;
        private Krypton.Toolkit.KryptonRadioButton optClientAndServerCompression;
        private Krypton.Toolkit.KryptonRadioButton optServerCompression;
        private Krypton.Toolkit.KryptonLinkLabel lnkClientAdvCompr;
        private Krypton.Toolkit.KryptonRadioButton optClientCompression;
        protected Krypton.Toolkit.KryptonWrapLabel Label34;
        protected Krypton.Toolkit.KryptonWrapLabel Label33;
        internal Krypton.Toolkit.KryptonCheckBox kchkAllowZSTD;
        protected Krypton.Toolkit.KryptonWrapLabel KryptonWrapLabel1;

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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(CompressionSettings));
            this.lnkCLientServerAdvCompr = new Krypton.Toolkit.KryptonLinkLabel();
            this.optNoCompression = new Krypton.Toolkit.KryptonRadioButton();
            this.Label2 = new Krypton.Toolkit.KryptonWrapLabel();
            this.Label32 = new Krypton.Toolkit.KryptonWrapLabel();
            this.optClientAndServerCompression = new Krypton.Toolkit.KryptonRadioButton();
            this.optServerCompression = new Krypton.Toolkit.KryptonRadioButton();
            this.lnkClientAdvCompr = new Krypton.Toolkit.KryptonLinkLabel();
            this.optClientCompression = new Krypton.Toolkit.KryptonRadioButton();
            this.Label34 = new Krypton.Toolkit.KryptonWrapLabel();
            this.Label33 = new Krypton.Toolkit.KryptonWrapLabel();
            this.kchkAllowZSTD = new Krypton.Toolkit.KryptonCheckBox();
            this.KryptonWrapLabel1 = new Krypton.Toolkit.KryptonWrapLabel();
            this.SuspendLayout();
            // 
            // lnkCLientServerAdvCompr
            // 
            this.lnkCLientServerAdvCompr.Location = new System.Drawing.Point(27, 399);
            this.lnkCLientServerAdvCompr.Margin = new System.Windows.Forms.Padding(4, 3, 4, 3);
            this.lnkCLientServerAdvCompr.Name = "lnkCLientServerAdvCompr";
            this.lnkCLientServerAdvCompr.Size = new System.Drawing.Size(186, 20);
            this.lnkCLientServerAdvCompr.TabIndex = 107;
            this.lnkCLientServerAdvCompr.Values.Text = "Advanced Compression Settings";
            this.lnkCLientServerAdvCompr.LinkClicked += new System.EventHandler(this.AdvancedCompression_LinkClicked);
            // 
            // optNoCompression
            // 
            this.optNoCompression.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point);
            this.optNoCompression.LabelStyle = Krypton.Toolkit.LabelStyle.NormalPanel;
            this.optNoCompression.Location = new System.Drawing.Point(4, 3);
            this.optNoCompression.Margin = new System.Windows.Forms.Padding(4, 3, 4, 3);
            this.optNoCompression.Name = "optNoCompression";
            this.optNoCompression.Size = new System.Drawing.Size(119, 20);
            this.optNoCompression.TabIndex = 102;
            this.optNoCompression.Values.Text = "No Compression";
            this.optNoCompression.CheckedChanged += new System.EventHandler(this.optNoCompression_CheckedChanged);
            // 
            // Label2
            // 
            this.Label2.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.Label2.AutoSize = false;
            this.Label2.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point);
            this.Label2.ForeColor = System.Drawing.Color.FromArgb(30, 57, 91);
            this.Label2.LabelStyle = Krypton.Toolkit.LabelStyle.BoldControl;
            this.Label2.Location = new System.Drawing.Point(27, 352);
            this.Label2.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            this.Label2.Name = "Label2";
            this.Label2.Size = new System.Drawing.Size(645, 58);
            this.Label2.Text = resources.GetString("Label2.Text");
            // 
            // Label32
            // 
            this.Label32.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.Label32.AutoSize = false;
            this.Label32.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point);
            this.Label32.ForeColor = System.Drawing.Color.FromArgb(30, 57, 91);
            this.Label32.LabelStyle = Krypton.Toolkit.LabelStyle.BoldControl;
            this.Label32.Location = new System.Drawing.Point(23, 30);
            this.Label32.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            this.Label32.Name = "Label32";
            this.Label32.Size = new System.Drawing.Size(646, 55);
            this.Label32.Text = "Favours fast networks, generally the fastest way to produce a backup but creates larger backup files. Little requirement on Server or Client CPU usage";
            // 
            // optClientAndServerCompression
            // 
            this.optClientAndServerCompression.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point);
            this.optClientAndServerCompression.LabelStyle = Krypton.Toolkit.LabelStyle.NormalPanel;
            this.optClientAndServerCompression.Location = new System.Drawing.Point(6, 325);
            this.optClientAndServerCompression.Margin = new System.Windows.Forms.Padding(4, 3, 4, 3);
            this.optClientAndServerCompression.Name = "optClientAndServerCompression";
            this.optClientAndServerCompression.Size = new System.Drawing.Size(227, 20);
            this.optClientAndServerCompression.TabIndex = 106;
            this.optClientAndServerCompression.Values.Text = "Client && Server Based Compression";
            this.optClientAndServerCompression.CheckedChanged += new System.EventHandler(this.optNoCompression_CheckedChanged);
            // 
            // optServerCompression
            // 
            this.optServerCompression.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point);
            this.optServerCompression.LabelStyle = Krypton.Toolkit.LabelStyle.NormalPanel;
            this.optServerCompression.Location = new System.Drawing.Point(4, 198);
            this.optServerCompression.Margin = new System.Windows.Forms.Padding(4, 3, 4, 3);
            this.optServerCompression.Name = "optServerCompression";
            this.optServerCompression.Size = new System.Drawing.Size(176, 20);
            this.optServerCompression.TabIndex = 103;
            this.optServerCompression.Values.Text = "Server Based Compression";
            this.optServerCompression.CheckedChanged += new System.EventHandler(this.optNoCompression_CheckedChanged);
            // 
            // lnkClientAdvCompr
            // 
            this.lnkClientAdvCompr.Location = new System.Drawing.Point(24, 160);
            this.lnkClientAdvCompr.Margin = new System.Windows.Forms.Padding(4, 3, 4, 3);
            this.lnkClientAdvCompr.Name = "lnkClientAdvCompr";
            this.lnkClientAdvCompr.Size = new System.Drawing.Size(186, 20);
            this.lnkClientAdvCompr.TabIndex = 105;
            this.lnkClientAdvCompr.Values.Text = "Advanced Compression Settings";
            this.lnkClientAdvCompr.LinkClicked += new System.EventHandler(this.AdvancedCompression_LinkClicked);
            // 
            // optClientCompression
            // 
            this.optClientCompression.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point);
            this.optClientCompression.LabelStyle = Krypton.Toolkit.LabelStyle.NormalPanel;
            this.optClientCompression.Location = new System.Drawing.Point(6, 85);
            this.optClientCompression.Margin = new System.Windows.Forms.Padding(4, 3, 4, 3);
            this.optClientCompression.Name = "optClientCompression";
            this.optClientCompression.Size = new System.Drawing.Size(173, 20);
            this.optClientCompression.TabIndex = 104;
            this.optClientCompression.Values.Text = "Client Based Compression";
            this.optClientCompression.CheckedChanged += new System.EventHandler(this.optNoCompression_CheckedChanged);
            // 
            // Label34
            // 
            this.Label34.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.Label34.AutoSize = false;
            this.Label34.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point);
            this.Label34.ForeColor = System.Drawing.Color.FromArgb(30, 57, 91);
            this.Label34.LabelStyle = Krypton.Toolkit.LabelStyle.BoldControl;
            this.Label34.Location = new System.Drawing.Point(24, 227);
            this.Label34.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            this.Label34.Name = "Label34";
            this.Label34.Size = new System.Drawing.Size(645, 40);
            this.Label34.Text = "Favours lower bandwidth networks and capable servers. Applies pressure to the Server CPU usage.";
            // 
            // Label33
            // 
            this.Label33.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.Label33.AutoSize = false;
            this.Label33.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point);
            this.Label33.ForeColor = System.Drawing.Color.FromArgb(30, 57, 91);
            this.Label33.LabelStyle = Krypton.Toolkit.LabelStyle.BoldControl;
            this.Label33.Location = new System.Drawing.Point(24, 112);
            this.Label33.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            this.Label33.Name = "Label33";
            this.Label33.Size = new System.Drawing.Size(645, 45);
            this.Label33.Text = "Favours fast networks and capable clients. The second fastest method creates smaller files in ‘Obmeno’ format. Applies pressure to the Client CPU usage.";
            // 
            // kchkAllowZSTD
            // 
            this.kchkAllowZSTD.Location = new System.Drawing.Point(27, 256);
            this.kchkAllowZSTD.Margin = new System.Windows.Forms.Padding(4, 3, 4, 3);
            this.kchkAllowZSTD.Name = "kchkAllowZSTD";
            this.kchkAllowZSTD.Size = new System.Drawing.Size(252, 20);
            this.kchkAllowZSTD.TabIndex = 112;
            this.kchkAllowZSTD.Values.Text = "Allow ZStandard Compression if available.";
            // 
            // KryptonWrapLabel1
            // 
            this.KryptonWrapLabel1.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.KryptonWrapLabel1.AutoSize = false;
            this.KryptonWrapLabel1.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point);
            this.KryptonWrapLabel1.ForeColor = System.Drawing.Color.FromArgb(30, 57, 91);
            this.KryptonWrapLabel1.LabelStyle = Krypton.Toolkit.LabelStyle.BoldControl;
            this.KryptonWrapLabel1.Location = new System.Drawing.Point(49, 283);
            this.KryptonWrapLabel1.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            this.KryptonWrapLabel1.Name = "KryptonWrapLabel1";
            this.KryptonWrapLabel1.Size = new System.Drawing.Size(620, 39);
            this.KryptonWrapLabel1.Text = "Zstandard  (zstd) is a real-time compression algorithm, providing high compression ratios.";
            // 
            // CompressionSettings
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(7F, 15F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.Control;
            this.Controls.Add(this.kchkAllowZSTD);
            this.Controls.Add(this.lnkCLientServerAdvCompr);
            this.Controls.Add(this.optNoCompression);
            this.Controls.Add(this.Label2);
            this.Controls.Add(this.Label32);
            this.Controls.Add(this.optClientAndServerCompression);
            this.Controls.Add(this.optServerCompression);
            this.Controls.Add(this.lnkClientAdvCompr);
            this.Controls.Add(this.optClientCompression);
            this.Controls.Add(this.KryptonWrapLabel1);
            this.Controls.Add(this.Label34);
            this.Controls.Add(this.Label33);
            this.Margin = new System.Windows.Forms.Padding(4, 3, 4, 3);
            this.MinimumSize = new System.Drawing.Size(688, 433);
            this.Name = "CompressionSettings";
            this.Size = new System.Drawing.Size(688, 433);
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
