using System;
using System.Runtime.CompilerServices;

namespace Obmeno
{
    public partial class BaseServerDetails : System.Windows.Forms.UserControl
    {

        // UserControl overrides dispose to clean up the component list.
        [System.Diagnostics.DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            try
            {
                if (disposing && components is object)
                {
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
            components = new System.ComponentModel.Container();
            var resources = new System.ComponentModel.ComponentResourceManager(typeof(BaseServerDetails));
            _cboSavedServers = new Krypton.Toolkit.KryptonComboBox();
            Label19 = new Krypton.Toolkit.KryptonLabel();
            nudPort = new Krypton.Toolkit.KryptonNumericUpDown();
            txtPassword = new Krypton.Toolkit.KryptonTextBox();
            _txtServer = new Krypton.Toolkit.KryptonTextBox();
            _txtServer.TextChanged += new EventHandler(DetailsChanged);
            Label3 = new Krypton.Toolkit.KryptonLabel();
            Label2 = new Krypton.Toolkit.KryptonLabel();
            Label1 = new Krypton.Toolkit.KryptonLabel();
            txtUserName = new Krypton.Toolkit.KryptonTextBox();
            nudSSHPort = new Krypton.Toolkit.KryptonNumericUpDown();
            tbLogins = new System.Windows.Forms.TabControl();
            tbStandard = new System.Windows.Forms.TabPage();
            KryptonLabel1 = new Krypton.Toolkit.KryptonLabel();
            Label8 = new Krypton.Toolkit.KryptonLabel();
            tpSSH = new System.Windows.Forms.TabPage();
            Label11 = new Krypton.Toolkit.KryptonLabel();
            Label7 = new Krypton.Toolkit.KryptonLabel();
            txtSSHUserName = new Krypton.Toolkit.KryptonTextBox();
            Label9 = new Krypton.Toolkit.KryptonLabel();
            txtSSHPassword = new Krypton.Toolkit.KryptonTextBox();
            Label10 = new Krypton.Toolkit.KryptonLabel();
            tpSSHKey = new System.Windows.Forms.TabPage();
            ktxtKeyFile = new Krypton.Toolkit.KryptonTextBox();
            _btnBrowseForFile = new Krypton.Toolkit.ButtonSpecAny();
            _btnBrowseForFile.Click += new EventHandler(btnBrowseForFile_Click);
            KryptonLabel5 = new Krypton.Toolkit.KryptonLabel();
            ktxtPassphrase = new Krypton.Toolkit.KryptonTextBox();
            KryptonLabel6 = new Krypton.Toolkit.KryptonLabel();
            KryptonLabel4 = new Krypton.Toolkit.KryptonLabel();
            _kbtnTest = new Krypton.Toolkit.KryptonButton();
            _cmdAddServer = new Krypton.Toolkit.KryptonButton();
            ToolTip1 = new System.Windows.Forms.ToolTip(components);
            KryptonLabel2 = new Krypton.Toolkit.KryptonLabel();
            KryptonLabel3 = new Krypton.Toolkit.KryptonLabel();
            ((System.ComponentModel.ISupportInitialize)_cboSavedServers).BeginInit();
            tbLogins.SuspendLayout();
            tbStandard.SuspendLayout();
            tpSSH.SuspendLayout();
            tpSSHKey.SuspendLayout();
            SuspendLayout();
            // 
            // cboSavedServers
            // 
            _cboSavedServers.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            _cboSavedServers.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable;
            _cboSavedServers.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            _cboSavedServers.DropDownWidth = 324;
            _cboSavedServers.FormattingEnabled = true;
            _cboSavedServers.IntegralHeight = false;
            _cboSavedServers.Location = new System.Drawing.Point(99, 3);
            _cboSavedServers.Name = "_cboSavedServers";
            _cboSavedServers.Size = new System.Drawing.Size(502, 21);
            _cboSavedServers.StateCommon.ComboBox.Content.TextH = Krypton.Toolkit.PaletteRelativeAlign.Near;
            _cboSavedServers.TabIndex = 1;
            _cboSavedServers.SelectedIndexChanged += new EventHandler(cboSavedServers_SelectedIndexChanged);
            // 
            // Label19
            // 
            Label19.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25f, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, (byte)0);
            Label19.LabelStyle = Krypton.Toolkit.LabelStyle.NormalPanel;
            Label19.Location = new System.Drawing.Point(0, 3);
            Label19.Name = "Label19";
            Label19.Size = new System.Drawing.Size(91, 20);
            Label19.TabIndex = 0;
            Label19.Values.Text = "Saved Servers";
            // 
            // nudPort
            // 
            nudPort.Location = new System.Drawing.Point(89, 6);
            nudPort.Maximum = new decimal(new int[] { 65535, 0, 0, 0 });
            nudPort.Name = "nudPort";
            nudPort.Size = new System.Drawing.Size(72, 22);
            nudPort.StateCommon.Content.TextH = Krypton.Toolkit.PaletteRelativeAlign.Center;
            nudPort.TabIndex = 5;
            nudPort.Value = new decimal(new int[] { 80, 0, 0, 0 });
            // 
            // txtPassword
            // 
            txtPassword.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            txtPassword.Location = new System.Drawing.Point(89, 62);
            txtPassword.Name = "txtPassword";
            txtPassword.PasswordChar = '●';
            txtPassword.Size = new System.Drawing.Size(381, 23);
            txtPassword.TabIndex = 9;
            txtPassword.UseSystemPasswordChar = true;
            // 
            // txtServer
            // 
            _txtServer.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            _txtServer.Location = new System.Drawing.Point(99, 56);
            _txtServer.Name = "_txtServer";
            _txtServer.Size = new System.Drawing.Size(470, 23);
            _txtServer.TabIndex = 3;
            // 
            // Label3
            // 
            Label3.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25f, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, (byte)0);
            Label3.LabelStyle = Krypton.Toolkit.LabelStyle.SuperTip;
            Label3.Location = new System.Drawing.Point(0, 61);
            Label3.Name = "Label3";
            Label3.Size = new System.Drawing.Size(68, 26);
            Label3.TabIndex = 8;
            Label3.Values.Text = "Password";
            // 
            // Label2
            // 
            Label2.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25f, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, (byte)0);
            Label2.LabelStyle = Krypton.Toolkit.LabelStyle.SuperTip;
            Label2.Location = new System.Drawing.Point(0, 32);
            Label2.Name = "Label2";
            Label2.Size = new System.Drawing.Size(38, 26);
            Label2.TabIndex = 6;
            Label2.Values.Text = "User";
            // 
            // Label1
            // 
            Label1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25f, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, (byte)0);
            Label1.LabelStyle = Krypton.Toolkit.LabelStyle.NormalPanel;
            Label1.Location = new System.Drawing.Point(3, 57);
            Label1.Name = "Label1";
            Label1.Size = new System.Drawing.Size(47, 20);
            Label1.TabIndex = 2;
            Label1.Values.Text = "Server";
            // 
            // txtUserName
            // 
            txtUserName.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            txtUserName.Location = new System.Drawing.Point(89, 34);
            txtUserName.Name = "txtUserName";
            txtUserName.Size = new System.Drawing.Size(381, 23);
            txtUserName.TabIndex = 7;
            // 
            // nudSSHPort
            // 
            nudSSHPort.Location = new System.Drawing.Point(89, 6);
            nudSSHPort.Maximum = new decimal(new int[] { 65535, 0, 0, 0 });
            nudSSHPort.Name = "nudSSHPort";
            nudSSHPort.Size = new System.Drawing.Size(72, 22);
            nudSSHPort.StateCommon.Content.TextH = Krypton.Toolkit.PaletteRelativeAlign.Center;
            nudSSHPort.TabIndex = 41;
            nudSSHPort.Value = new decimal(new int[] { 22, 0, 0, 0 });
            // 
            // tbLogins
            // 
            tbLogins.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            tbLogins.Controls.Add(tbStandard);
            tbLogins.Controls.Add(tpSSH);
            tbLogins.Controls.Add(tpSSHKey);
            tbLogins.Location = new System.Drawing.Point(99, 111);
            tbLogins.Name = "tbLogins";
            tbLogins.SelectedIndex = 0;
            tbLogins.Size = new System.Drawing.Size(502, 120);
            tbLogins.TabIndex = 43;
            // 
            // tbStandard
            // 
            tbStandard.Controls.Add(KryptonLabel1);
            tbStandard.Controls.Add(Label8);
            tbStandard.Controls.Add(nudPort);
            tbStandard.Controls.Add(txtUserName);
            tbStandard.Controls.Add(Label2);
            tbStandard.Controls.Add(txtPassword);
            tbStandard.Controls.Add(Label3);
            tbStandard.Location = new System.Drawing.Point(4, 22);
            tbStandard.Name = "tbStandard";
            tbStandard.Padding = new System.Windows.Forms.Padding(3);
            tbStandard.Size = new System.Drawing.Size(494, 94);
            tbStandard.TabIndex = 0;
            tbStandard.Text = "Standard";
            tbStandard.UseVisualStyleBackColor = true;
            // 
            // KryptonLabel1
            // 
            KryptonLabel1.LabelStyle = Krypton.Toolkit.LabelStyle.BoldControl;
            KryptonLabel1.Location = new System.Drawing.Point(167, 6);
            KryptonLabel1.Name = "KryptonLabel1";
            KryptonLabel1.Size = new System.Drawing.Size(223, 20);
            KryptonLabel1.TabIndex = 44;
            KryptonLabel1.Values.Text = "Generally 443 for HTTPS or 80 for HTTP";
            // 
            // Label8
            // 
            Label8.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25f, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, (byte)0);
            Label8.LabelStyle = Krypton.Toolkit.LabelStyle.SuperTip;
            Label8.Location = new System.Drawing.Point(0, 4);
            Label8.Name = "Label8";
            Label8.Size = new System.Drawing.Size(37, 26);
            Label8.TabIndex = 43;
            Label8.Values.Text = "Port";
            // 
            // tpSSH
            // 
            tpSSH.Controls.Add(Label11);
            tpSSH.Controls.Add(Label7);
            tpSSH.Controls.Add(txtSSHUserName);
            tpSSH.Controls.Add(Label9);
            tpSSH.Controls.Add(txtSSHPassword);
            tpSSH.Controls.Add(Label10);
            tpSSH.Controls.Add(nudSSHPort);
            tpSSH.Location = new System.Drawing.Point(4, 22);
            tpSSH.Name = "tpSSH";
            tpSSH.Padding = new System.Windows.Forms.Padding(3);
            tpSSH.Size = new System.Drawing.Size(494, 94);
            tpSSH.TabIndex = 1;
            tpSSH.Text = "Secure Shell (SSH)";
            tpSSH.UseVisualStyleBackColor = true;
            // 
            // Label11
            // 
            Label11.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
            Label11.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25f, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, (byte)0);
            Label11.LabelStyle = Krypton.Toolkit.LabelStyle.ToolTip;
            Label11.Location = new System.Drawing.Point(307, 34);
            Label11.Name = "Label11";
            Label11.Size = new System.Drawing.Size(181, 22);
            Label11.TabIndex = 49;
            Label11.Values.Text = "Enter if different from API Login";
            // 
            // Label7
            // 
            Label7.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25f, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, (byte)0);
            Label7.LabelStyle = Krypton.Toolkit.LabelStyle.SuperTip;
            Label7.Location = new System.Drawing.Point(0, 4);
            Label7.Name = "Label7";
            Label7.Size = new System.Drawing.Size(37, 26);
            Label7.TabIndex = 48;
            Label7.Values.Text = "Port";
            // 
            // txtSSHUserName
            // 
            txtSSHUserName.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            txtSSHUserName.Location = new System.Drawing.Point(89, 34);
            txtSSHUserName.Name = "txtSSHUserName";
            txtSSHUserName.Size = new System.Drawing.Size(212, 23);
            txtSSHUserName.TabIndex = 45;
            // 
            // Label9
            // 
            Label9.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25f, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, (byte)0);
            Label9.LabelStyle = Krypton.Toolkit.LabelStyle.SuperTip;
            Label9.Location = new System.Drawing.Point(0, 32);
            Label9.Name = "Label9";
            Label9.Size = new System.Drawing.Size(38, 26);
            Label9.TabIndex = 44;
            Label9.Values.Text = "User";
            // 
            // txtSSHPassword
            // 
            txtSSHPassword.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            txtSSHPassword.Location = new System.Drawing.Point(89, 63);
            txtSSHPassword.Name = "txtSSHPassword";
            txtSSHPassword.PasswordChar = '●';
            txtSSHPassword.Size = new System.Drawing.Size(212, 23);
            txtSSHPassword.TabIndex = 47;
            txtSSHPassword.UseSystemPasswordChar = true;
            // 
            // Label10
            // 
            Label10.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25f, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, (byte)0);
            Label10.LabelStyle = Krypton.Toolkit.LabelStyle.SuperTip;
            Label10.Location = new System.Drawing.Point(0, 61);
            Label10.Name = "Label10";
            Label10.Size = new System.Drawing.Size(68, 26);
            Label10.TabIndex = 46;
            Label10.Values.Text = "Password";
            // 
            // tpSSHKey
            // 
            tpSSHKey.Controls.Add(ktxtKeyFile);
            tpSSHKey.Controls.Add(KryptonLabel5);
            tpSSHKey.Controls.Add(ktxtPassphrase);
            tpSSHKey.Controls.Add(KryptonLabel6);
            tpSSHKey.Controls.Add(KryptonLabel4);
            tpSSHKey.Location = new System.Drawing.Point(4, 22);
            tpSSHKey.Name = "tpSSHKey";
            tpSSHKey.Padding = new System.Windows.Forms.Padding(3);
            tpSSHKey.Size = new System.Drawing.Size(494, 94);
            tpSSHKey.TabIndex = 2;
            tpSSHKey.Text = "SSH Private Key";
            tpSSHKey.UseVisualStyleBackColor = true;
            // 
            // ktxtKeyFile
            // 
            ktxtKeyFile.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            ktxtKeyFile.ButtonSpecs.AddRange(new Krypton.Toolkit.ButtonSpecAny[] { _btnBrowseForFile });
            ktxtKeyFile.Location = new System.Drawing.Point(98, 32);
            ktxtKeyFile.Name = "ktxtKeyFile";
            ktxtKeyFile.Size = new System.Drawing.Size(377, 26);
            ktxtKeyFile.TabIndex = 119;
            // 
            // btnBrowseForFile
            // 
            _btnBrowseForFile.Image = Resources.folder_explore;
            _btnBrowseForFile.Text = "Browse";
            _btnBrowseForFile.UniqueName = "D199FCF3B0A0421AF29EE08966AF4429";
            // 
            // KryptonLabel5
            // 
            KryptonLabel5.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25f, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, (byte)0);
            KryptonLabel5.LabelStyle = Krypton.Toolkit.LabelStyle.SuperTip;
            KryptonLabel5.Location = new System.Drawing.Point(9, 32);
            KryptonLabel5.Name = "KryptonLabel5";
            KryptonLabel5.Size = new System.Drawing.Size(57, 26);
            KryptonLabel5.TabIndex = 51;
            KryptonLabel5.Values.Text = "Key File";
            // 
            // ktxtPassphrase
            // 
            ktxtPassphrase.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            ktxtPassphrase.Location = new System.Drawing.Point(98, 63);
            ktxtPassphrase.Name = "ktxtPassphrase";
            ktxtPassphrase.PasswordChar = '●';
            ktxtPassphrase.Size = new System.Drawing.Size(377, 23);
            ktxtPassphrase.TabIndex = 54;
            ktxtPassphrase.UseSystemPasswordChar = true;
            // 
            // KryptonLabel6
            // 
            KryptonLabel6.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25f, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, (byte)0);
            KryptonLabel6.LabelStyle = Krypton.Toolkit.LabelStyle.SuperTip;
            KryptonLabel6.Location = new System.Drawing.Point(9, 61);
            KryptonLabel6.Name = "KryptonLabel6";
            KryptonLabel6.Size = new System.Drawing.Size(76, 26);
            KryptonLabel6.TabIndex = 53;
            KryptonLabel6.Values.Text = "Passphrase";
            // 
            // KryptonLabel4
            // 
            KryptonLabel4.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25f, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, (byte)0);
            KryptonLabel4.LabelStyle = Krypton.Toolkit.LabelStyle.ToolTip;
            KryptonLabel4.Location = new System.Drawing.Point(6, 6);
            KryptonLabel4.Name = "KryptonLabel4";
            KryptonLabel4.Size = new System.Drawing.Size(299, 22);
            KryptonLabel4.TabIndex = 50;
            KryptonLabel4.Values.Text = "When set, the Key will be used in place of a Password";
            // 
            // kbtnTest
            // 
            _kbtnTest.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
            _kbtnTest.Location = new System.Drawing.Point(510, 233);
            _kbtnTest.Name = "_kbtnTest";
            _kbtnTest.PaletteMode = Krypton.Toolkit.PaletteMode.Microsoft365Silver;
            _kbtnTest.Size = new System.Drawing.Size(91, 31);
            _kbtnTest.StateCommon.Border.DrawBorders = Krypton.Toolkit.PaletteDrawBorders.All;
            _kbtnTest.StateCommon.Border.Rounding = 2;
            _kbtnTest.TabIndex = 44;
            _kbtnTest.Values.Image = (System.Drawing.Image)resources.GetObject("_kbtnTest.Values.Image");
            _kbtnTest.Values.Text = "Test";
            _kbtnTest.Click += new EventHandler(kbtnTest_Click);
            // 
            // cmdAddServer
            // 
            _cmdAddServer.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
            _cmdAddServer.Location = new System.Drawing.Point(575, 55);
            _cmdAddServer.Name = "_cmdAddServer";
            _cmdAddServer.Size = new System.Drawing.Size(26, 24);
            _cmdAddServer.TabIndex = 69;
            ToolTip1.SetToolTip(_cmdAddServer, "Save this Server");
            _cmdAddServer.ToolTipValues.Description = "Save thes settings as a Saved Server";
            _cmdAddServer.ToolTipValues.EnableToolTips = true;
            _cmdAddServer.ToolTipValues.Heading = "Create Saved Server";
            _cmdAddServer.ToolTipValues.Image = Resources.information_icon;
            _cmdAddServer.Values.Image = (System.Drawing.Image)resources.GetObject("_cmdAddServer.Values.Image");
            _cmdAddServer.Values.Text = " ";
            _cmdAddServer.Click += new EventHandler(cmdAddServer_Click);
            // 
            // KryptonLabel2
            // 
            KryptonLabel2.LabelStyle = Krypton.Toolkit.LabelStyle.BoldControl;
            KryptonLabel2.Location = new System.Drawing.Point(99, 82);
            KryptonLabel2.Name = "KryptonLabel2";
            KryptonLabel2.Size = new System.Drawing.Size(314, 20);
            KryptonLabel2.TabIndex = 44;
            KryptonLabel2.Values.Text = "IP address or Name of Pool Master or Stand Alone Server";
            // 
            // KryptonLabel3
            // 
            KryptonLabel3.LabelStyle = Krypton.Toolkit.LabelStyle.BoldControl;
            KryptonLabel3.Location = new System.Drawing.Point(99, 27);
            KryptonLabel3.Name = "KryptonLabel3";
            KryptonLabel3.Size = new System.Drawing.Size(272, 20);
            KryptonLabel3.TabIndex = 44;
            KryptonLabel3.Values.Text = "Load settings from a pre-configured Saved Server";
            // 
            // BaseServerDetails
            // 
            AutoScaleDimensions = new System.Drawing.SizeF(6.0f, 13.0f);
            AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            Controls.Add(KryptonLabel3);
            Controls.Add(KryptonLabel2);
            Controls.Add(_cmdAddServer);
            Controls.Add(_kbtnTest);
            Controls.Add(tbLogins);
            Controls.Add(_cboSavedServers);
            Controls.Add(Label19);
            Controls.Add(_txtServer);
            Controls.Add(Label1);
            Name = "BaseServerDetails";
            Size = new System.Drawing.Size(608, 269);
            ((System.ComponentModel.ISupportInitialize)_cboSavedServers).EndInit();
            tbLogins.ResumeLayout(false);
            tbStandard.ResumeLayout(false);
            tbStandard.PerformLayout();
            tpSSH.ResumeLayout(false);
            tpSSH.PerformLayout();
            tpSSHKey.ResumeLayout(false);
            tpSSHKey.PerformLayout();
            ResumeLayout(false);
            PerformLayout();
        }

        private Krypton.Toolkit.KryptonComboBox _cboSavedServers;
        protected Krypton.Toolkit.KryptonComboBox cboSavedServers
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _cboSavedServers;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_cboSavedServers != null)
                    _cboSavedServers.SelectedIndexChanged -= cboSavedServers_SelectedIndexChanged;
                _cboSavedServers = value;
                if (_cboSavedServers != null)
                    _cboSavedServers.SelectedIndexChanged += cboSavedServers_SelectedIndexChanged;
            }
        }

        protected Krypton.Toolkit.KryptonLabel Label19;
        protected Krypton.Toolkit.KryptonNumericUpDown nudPort;
        protected Krypton.Toolkit.KryptonTextBox txtPassword;
        private Krypton.Toolkit.KryptonTextBox _txtServer;
        protected Krypton.Toolkit.KryptonTextBox txtServer
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _txtServer;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_txtServer != null)
                    _txtServer.TextChanged -= DetailsChanged;
                _txtServer = value;
                if (_txtServer != null)
                    _txtServer.TextChanged += DetailsChanged;
            }
        }

        protected Krypton.Toolkit.KryptonLabel Label3;
        protected Krypton.Toolkit.KryptonLabel Label2;
        protected Krypton.Toolkit.KryptonLabel Label1;
        protected Krypton.Toolkit.KryptonTextBox txtUserName;
        protected Krypton.Toolkit.KryptonNumericUpDown nudSSHPort;
        protected Krypton.Toolkit.KryptonLabel Label8;
        protected Krypton.Toolkit.KryptonLabel Label7;
        protected Krypton.Toolkit.KryptonTextBox txtSSHUserName;
        protected Krypton.Toolkit.KryptonLabel Label9;
        protected Krypton.Toolkit.KryptonTextBox txtSSHPassword;
        protected Krypton.Toolkit.KryptonLabel Label10;
        protected Krypton.Toolkit.KryptonLabel Label11;
        protected System.Windows.Forms.TabControl tbLogins;
        protected System.Windows.Forms.TabPage tbStandard;
        protected System.Windows.Forms.TabPage tpSSH;
        private Krypton.Toolkit.KryptonButton _kbtnTest;
        protected Krypton.Toolkit.KryptonButton kbtnTest
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _kbtnTest;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_kbtnTest != null)
                    _kbtnTest.Click -= kbtnTest_Click;
                _kbtnTest = value;
                if (_kbtnTest != null)
                    _kbtnTest.Click += kbtnTest_Click;
            }
        }

        private Krypton.Toolkit.KryptonButton _cmdAddServer;
        protected Krypton.Toolkit.KryptonButton cmdAddServer
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _cmdAddServer;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_cmdAddServer != null)
                    _cmdAddServer.Click -= cmdAddServer_Click;
                _cmdAddServer = value;
                if (_cmdAddServer != null)
                    _cmdAddServer.Click += cmdAddServer_Click;
            }
        }

        protected System.Windows.Forms.ToolTip ToolTip1;
        protected Krypton.Toolkit.KryptonLabel KryptonLabel5;
        protected Krypton.Toolkit.KryptonTextBox ktxtPassphrase;
        protected Krypton.Toolkit.KryptonLabel KryptonLabel6;
        protected Krypton.Toolkit.KryptonLabel KryptonLabel4;
        protected Krypton.Toolkit.KryptonLabel KryptonLabel2;
        protected Krypton.Toolkit.KryptonLabel KryptonLabel3;
        protected Krypton.Toolkit.KryptonLabel KryptonLabel1;
        protected System.Windows.Forms.TabPage tpSSHKey;
        protected Krypton.Toolkit.KryptonTextBox ktxtKeyFile;
        private Krypton.Toolkit.ButtonSpecAny _btnBrowseForFile;
        protected Krypton.Toolkit.ButtonSpecAny btnBrowseForFile
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _btnBrowseForFile;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_btnBrowseForFile != null)
                    _btnBrowseForFile.Click -= btnBrowseForFile_Click;
                _btnBrowseForFile = value;
                if (_btnBrowseForFile != null)
                    _btnBrowseForFile.Click += btnBrowseForFile_Click;
            }
        }
    }
}
