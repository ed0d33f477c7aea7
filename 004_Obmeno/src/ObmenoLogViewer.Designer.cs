namespace Obmeno
{
    partial class ObmenoLogViewer
    {
        private System.ComponentModel.IContainer components = null;

        [System.Diagnostics.DebuggerNonUserCode]
        protected override void Dispose(bool disposing)
        {
            try
            {
                if (disposing && (components != null))
                {
                    components.Dispose();
                }
            }
            finally
            {
                base.Dispose(disposing);
            }
        }

        #region Component Designer generated code

        ///<summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        ///</summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ObmenoLogViewer));
            this.rtfLog = new System.Windows.Forms.RichTextBox();
            this.pnlSearch = new Krypton.Toolkit.KryptonPanel();
            this.klnkOpenLogFile = new Krypton.Toolkit.KryptonLinkLabel();
            this.klblResults = new Krypton.Toolkit.KryptonLabel();
            this.KryptonLabel3 = new Krypton.Toolkit.KryptonLabel();
            this.ktxtSearchText = new Krypton.Toolkit.KryptonTextBox();
            this.btnHistorySearchClear = new Krypton.Toolkit.ButtonSpecAny();
            this.btnHistorySearch = new Krypton.Toolkit.ButtonSpecAny();
            ((System.ComponentModel.ISupportInitialize)(this.pnlSearch)).BeginInit();
            this.pnlSearch.SuspendLayout();
            this.SuspendLayout();
            //
            // rtfLog
            //
            this.rtfLog.BackColor = System.Drawing.Color.White;
            this.rtfLog.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.rtfLog.Dock = System.Windows.Forms.DockStyle.Fill;
            this.rtfLog.Font = new System.Drawing.Font("Consolas", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point);
            this.rtfLog.Location = new System.Drawing.Point(0, 32);
            this.rtfLog.Margin = new System.Windows.Forms.Padding(4, 3, 4, 3);
            this.rtfLog.Name = "rtfLog";
            this.rtfLog.ReadOnly = true;
            this.rtfLog.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.ForcedBoth;
            this.rtfLog.Size = new System.Drawing.Size(995, 335);
            this.rtfLog.TabIndex = 43;
            this.rtfLog.Text = "";
            this.rtfLog.WordWrap = false;
            //
            // pnlSearch
            //
            this.pnlSearch.BackColor = System.Drawing.Color.Transparent;
            this.pnlSearch.Controls.Add(this.klnkOpenLogFile);
            this.pnlSearch.Controls.Add(this.klblResults);
            this.pnlSearch.Controls.Add(this.KryptonLabel3);
            this.pnlSearch.Controls.Add(this.ktxtSearchText);
            this.pnlSearch.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlSearch.Enabled = false;
            this.pnlSearch.Location = new System.Drawing.Point(0, 0);
            this.pnlSearch.Margin = new System.Windows.Forms.Padding(4, 3, 4, 3);
            this.pnlSearch.Name = "pnlSearch";
            this.pnlSearch.Size = new System.Drawing.Size(995, 32);
            this.pnlSearch.TabIndex = 44;
            //
            // klnkOpenLogFile
            //
            this.klnkOpenLogFile.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
            this.klnkOpenLogFile.Location = new System.Drawing.Point(880, 7);
            this.klnkOpenLogFile.Margin = new System.Windows.Forms.Padding(4, 3, 4, 3);
            this.klnkOpenLogFile.Name = "klnkOpenLogFile";
            this.klnkOpenLogFile.Size = new System.Drawing.Size(109, 20);
            this.klnkOpenLogFile.TabIndex = 4;
            this.klnkOpenLogFile.Values.Text = "Open this Log File";
            this.klnkOpenLogFile.LinkClicked += klnkOpenLogFile_LinkClicked;
            //
            // klblResults
            //
            this.klblResults.LabelStyle = Krypton.Toolkit.LabelStyle.ToolTip;
            this.klblResults.Location = new System.Drawing.Point(483, 5);
            this.klblResults.Margin = new System.Windows.Forms.Padding(4, 3, 4, 3);
            this.klblResults.Name = "klblResults";
            this.klblResults.Size = new System.Drawing.Size(101, 22);
            this.klblResults.TabIndex = 2;
            this.klblResults.Values.Text = "No Search Terms";
            //
            // KryptonLabel3
            //
            this.KryptonLabel3.Location = new System.Drawing.Point(6, 7);
            this.KryptonLabel3.Margin = new System.Windows.Forms.Padding(4, 3, 4, 3);
            this.KryptonLabel3.Name = "KryptonLabel3";
            this.KryptonLabel3.Size = new System.Drawing.Size(66, 20);
            this.KryptonLabel3.TabIndex = 1;
            this.KryptonLabel3.Values.Text = "Search for";
            //
            // ktxtSearchText
            //
            this.ktxtSearchText.ButtonSpecs.AddRange(new Krypton.Toolkit.ButtonSpecAny[] {
            this.btnHistorySearchClear,
            this.btnHistorySearch});
            this.ktxtSearchText.Location = new System.Drawing.Point(102, 4);
            this.ktxtSearchText.Margin = new System.Windows.Forms.Padding(4, 3, 4, 3);
            this.ktxtSearchText.Name = "ktxtSearchText";
            this.ktxtSearchText.Size = new System.Drawing.Size(374, 23);
            this.ktxtSearchText.TabIndex = 0;
            this.ktxtSearchText.KeyUp += new System.Windows.Forms.KeyEventHandler(ktxtSearchText_KeyUp);
            //
            // btnHistorySearchClear
            //
            this.btnHistorySearchClear.Image = ((System.Drawing.Image)(resources.GetObject("btnHistorySearchClear.Image")));
            this.btnHistorySearchClear.ToolTipBody = "Clear";
            this.btnHistorySearchClear.UniqueName = "3288EFBA4E0B47A16AAF57CA3F3C6173";
            this.btnHistorySearchClear.Click += new System.EventHandler(this.btnHistorySearchClear_Click);
            //
            // btnHistorySearch
            //
            this.btnHistorySearch.Image = ((System.Drawing.Image)(resources.GetObject("btnHistorySearch.Image")));
            this.btnHistorySearch.ToolTipBody = "Search";
            this.btnHistorySearch.UniqueName = "A9990EB16F244F9D4E920B917E78B9C2";
            this.btnHistorySearch.Click += new System.EventHandler(this.btnHistorySearch_Click);
            //
            // ObmenoLogViewer
            //
            this.AutoScaleDimensions = new System.Drawing.SizeF(7F, 15F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.Control;
            this.Controls.Add(this.rtfLog);
            this.Controls.Add(this.pnlSearch);
            this.Margin = new System.Windows.Forms.Padding(4, 3, 4, 3);
            this.Name = "ObmenoLogViewer";
            this.Size = new System.Drawing.Size(995, 367);
            ((System.ComponentModel.ISupportInitialize)(this.pnlSearch)).EndInit();
            this.pnlSearch.ResumeLayout(false);
            this.pnlSearch.PerformLayout();
            this.ResumeLayout(false);
        }

        #endregion

        private System.Windows.Forms.RichTextBox rtfLog;
        private Krypton.Toolkit.KryptonPanel pnlSearch;
        private Krypton.Toolkit.KryptonTextBox ktxtSearchText;
        private Krypton.Toolkit.KryptonLabel KryptonLabel3;
        private Krypton.Toolkit.KryptonLabel klblResults;
        private Krypton.Toolkit.KryptonLinkLabel klnkOpenLogFile;
        private Krypton.Toolkit.ButtonSpecAny btnHistorySearch;
        private Krypton.Toolkit.ButtonSpecAny btnHistorySearchClear;
    }
}
