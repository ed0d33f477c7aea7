namespace Obmeno
{
    public partial class frmMultiBrowser : Krypton.Toolkit.KryptonForm
    {
        private ucFileBrowser ucSSHBrowser;
        private Krypton.Toolkit.KryptonButton cmdGo;
        internal System.Windows.Forms.Panel pnlFooter;
        internal System.Windows.Forms.TableLayoutPanel TableLayoutPanel1;
        private Krypton.Toolkit.KryptonButton OK_Button;
        private Krypton.Toolkit.KryptonButton Cancel_Button;
        protected Krypton.Toolkit.KryptonTextBox txtLocationDomain;
        protected Krypton.Toolkit.KryptonLabel KryptonLabel7;
        protected Krypton.Toolkit.KryptonTextBox txtLocationUserName;
        protected Krypton.Toolkit.KryptonTextBox txtLocationPassword;
        protected Krypton.Toolkit.KryptonLabel KryptonLabel1;
        protected Krypton.Toolkit.KryptonLabel KryptonLabel2;
        private Krypton.Toolkit.KryptonTextBox ktxtPath;
        internal Krypton.Toolkit.KryptonLabel kryptonLabel3;
        protected Krypton.Toolkit.KryptonLabel klblDetection;
        private System.Windows.Forms.Panel pnlUNC;
        private System.Windows.Forms.Panel pnlLocation;
        internal Krypton.Toolkit.KryptonLabel kryptonLabel4;
        private Krypton.Toolkit.KryptonHeader kryptonHeader2;
        private System.Windows.Forms.Panel pnlLocalContainer;
        private Krypton.Toolkit.KryptonHeader khdrLocalSettingsHeader;
        private System.Windows.Forms.Panel pnlLocationSettings;
        private System.Windows.Forms.Panel panel3;
        private Krypton.Toolkit.KryptonCheckButton kryptonCheckButton1;
        private System.Windows.Forms.Panel panel5;
        private Krypton.Toolkit.KryptonCheckButton kryptonCheckButton3;
        private Krypton.Toolkit.KryptonHeader kryptonHeader4;
        private Krypton.Toolkit.KryptonCheckButton kbtnLocal;
        private Krypton.Toolkit.KryptonCheckButton kbtnNetwork;
        private System.Windows.Forms.Panel pnlRemoteContainer;
        private Krypton.Toolkit.KryptonHeader kryptonHeader7;
        private StandardServerDetails standardServerDetails1;
        private Krypton.Toolkit.KryptonHeader kryptonHeader1;
        private System.ComponentModel.IContainer components = null;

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


        // NOTE: The following procedure is required by the Windows Form Designer
        // It can be modified using the Windows Form Designer.  
        // Do not modify it using the code editor.
        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmMultiBrowser));
            this.cmdGo = new Krypton.Toolkit.KryptonButton();
            this.pnlFooter = new System.Windows.Forms.Panel();
            this.TableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.OK_Button = new Krypton.Toolkit.KryptonButton();
            this.Cancel_Button = new Krypton.Toolkit.KryptonButton();
            this.txtLocationDomain = new Krypton.Toolkit.KryptonTextBox();
            this.KryptonLabel7 = new Krypton.Toolkit.KryptonLabel();
            this.txtLocationUserName = new Krypton.Toolkit.KryptonTextBox();
            this.txtLocationPassword = new Krypton.Toolkit.KryptonTextBox();
            this.KryptonLabel1 = new Krypton.Toolkit.KryptonLabel();
            this.KryptonLabel2 = new Krypton.Toolkit.KryptonLabel();
            this.ktxtPath = new Krypton.Toolkit.KryptonTextBox();
            this.ucSSHBrowser = new ucFileBrowser();
            this.kryptonLabel3 = new Krypton.Toolkit.KryptonLabel();
            this.klblDetection = new Krypton.Toolkit.KryptonLabel();
            this.pnlUNC = new System.Windows.Forms.Panel();
            kryptonLabel4 = new Krypton.Toolkit.KryptonLabel();
            kryptonHeader2 = new Krypton.Toolkit.KryptonHeader();
            pnlLocation = new System.Windows.Forms.Panel();
            pnlLocalContainer = new System.Windows.Forms.Panel();
            khdrLocalSettingsHeader = new Krypton.Toolkit.KryptonHeader();
            pnlLocationSettings = new System.Windows.Forms.Panel();
            panel3 = new System.Windows.Forms.Panel();
            kryptonCheckButton1 = new Krypton.Toolkit.KryptonCheckButton();
            panel5 = new System.Windows.Forms.Panel();
            kryptonCheckButton3 = new Krypton.Toolkit.KryptonCheckButton();
            pnlRemoteContainer = new System.Windows.Forms.Panel();
            standardServerDetails1 = new StandardServerDetails();
            kryptonHeader7 = new Krypton.Toolkit.KryptonHeader();
            kryptonHeader4 = new Krypton.Toolkit.KryptonHeader();
            kryptonHeader1 = new Krypton.Toolkit.KryptonHeader();
            this.pnlFooter.SuspendLayout();
            this.TableLayoutPanel1.SuspendLayout();
            this.pnlUNC.SuspendLayout();
            pnlLocation.SuspendLayout();
            pnlLocalContainer.SuspendLayout();
            pnlLocationSettings.SuspendLayout();
            panel3.SuspendLayout();
            pnlRemoteContainer.SuspendLayout();
            this.SuspendLayout();
            // 
            // cmdGo
            // 
            this.cmdGo.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
            this.cmdGo.CornerRoundingRadius = -1F;
            this.cmdGo.Location = new System.Drawing.Point(353, 42);
            this.cmdGo.Margin = new System.Windows.Forms.Padding(4, 3, 4, 3);
            this.cmdGo.Name = "cmdGo";
            this.cmdGo.Size = new System.Drawing.Size(39, 23);
            this.cmdGo.TabIndex = 10;
            this.cmdGo.Values.Image = (System.Drawing.Image)resources.GetObject("cmdGo.Values.Image");
            this.cmdGo.Values.Text = "";
            // 
            // pnlFooter
            // 
            this.pnlFooter.BackColor = System.Drawing.SystemColors.Control;
            this.pnlFooter.Controls.Add(this.TableLayoutPanel1);
            this.pnlFooter.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.pnlFooter.Location = new System.Drawing.Point(0, 658);
            this.pnlFooter.Margin = new System.Windows.Forms.Padding(4, 3, 4, 3);
            this.pnlFooter.Name = "pnlFooter";
            this.pnlFooter.Padding = new System.Windows.Forms.Padding(4, 3, 4, 3);
            this.pnlFooter.Size = new System.Drawing.Size(1278, 42);
            this.pnlFooter.TabIndex = 66;
            // 
            // TableLayoutPanel1
            // 
            this.TableLayoutPanel1.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.TableLayoutPanel1.ColumnCount = 2;
            this.TableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.TableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.TableLayoutPanel1.Controls.Add(this.OK_Button, 0, 0);
            this.TableLayoutPanel1.Controls.Add(this.Cancel_Button, 1, 0);
            this.TableLayoutPanel1.Location = new System.Drawing.Point(1109, 5);
            this.TableLayoutPanel1.Margin = new System.Windows.Forms.Padding(4, 3, 4, 3);
            this.TableLayoutPanel1.Name = "TableLayoutPanel1";
            this.TableLayoutPanel1.RowCount = 1;
            this.TableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.TableLayoutPanel1.Size = new System.Drawing.Size(170, 33);
            this.TableLayoutPanel1.TabIndex = 6;
            // 
            // OK_Button
            // 
            this.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None;
            this.OK_Button.CornerRoundingRadius = -1F;
            this.OK_Button.Location = new System.Drawing.Point(4, 3);
            this.OK_Button.Margin = new System.Windows.Forms.Padding(4, 3, 4, 3);
            this.OK_Button.Name = "OK_Button";
            this.OK_Button.Size = new System.Drawing.Size(77, 27);
            this.OK_Button.TabIndex = 0;
            this.OK_Button.Values.Text = "OK";
            // 
            // Cancel_Button
            // 
            this.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None;
            this.Cancel_Button.CornerRoundingRadius = -1F;
            this.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.Cancel_Button.Location = new System.Drawing.Point(89, 3);
            this.Cancel_Button.Margin = new System.Windows.Forms.Padding(4, 3, 4, 3);
            this.Cancel_Button.Name = "Cancel_Button";
            this.Cancel_Button.Size = new System.Drawing.Size(77, 27);
            this.Cancel_Button.TabIndex = 1;
            this.Cancel_Button.Values.Text = "Cancel";
            // 
            // txtLocationDomain
            // 
            this.txtLocationDomain.Location = new System.Drawing.Point(200, 28);
            this.txtLocationDomain.Margin = new System.Windows.Forms.Padding(4, 3, 4, 3);
            this.txtLocationDomain.Name = "txtLocationDomain";
            this.txtLocationDomain.Size = new System.Drawing.Size(156, 23);
            this.txtLocationDomain.TabIndex = 5;
            // 
            // KryptonLabel7
            // 
            this.KryptonLabel7.LabelStyle = Krypton.Toolkit.LabelStyle.NormalControl;
            this.KryptonLabel7.Location = new System.Drawing.Point(139, 29);
            this.KryptonLabel7.Margin = new System.Windows.Forms.Padding(4, 3, 4, 3);
            this.KryptonLabel7.Name = "KryptonLabel7";
            this.KryptonLabel7.Size = new System.Drawing.Size(53, 20);
            this.KryptonLabel7.TabIndex = 4;
            this.KryptonLabel7.Values.Text = "Domain";
            // 
            // txtLocationUserName
            // 
            this.txtLocationUserName.Location = new System.Drawing.Point(200, 57);
            this.txtLocationUserName.Margin = new System.Windows.Forms.Padding(4, 3, 4, 3);
            this.txtLocationUserName.Name = "txtLocationUserName";
            this.txtLocationUserName.Size = new System.Drawing.Size(156, 23);
            this.txtLocationUserName.TabIndex = 7;
            // 
            // txtLocationPassword
            // 
            this.txtLocationPassword.Location = new System.Drawing.Point(200, 99);
            this.txtLocationPassword.Margin = new System.Windows.Forms.Padding(4, 3, 4, 3);
            this.txtLocationPassword.Name = "txtLocationPassword";
            this.txtLocationPassword.PasswordChar = '●';
            this.txtLocationPassword.Size = new System.Drawing.Size(156, 23);
            this.txtLocationPassword.TabIndex = 9;
            this.txtLocationPassword.UseSystemPasswordChar = true;
            // 
            // KryptonLabel1
            // 
            this.KryptonLabel1.LabelStyle = Krypton.Toolkit.LabelStyle.NormalControl;
            this.KryptonLabel1.Location = new System.Drawing.Point(129, 100);
            this.KryptonLabel1.Margin = new System.Windows.Forms.Padding(4, 3, 4, 3);
            this.KryptonLabel1.Name = "KryptonLabel1";
            this.KryptonLabel1.Size = new System.Drawing.Size(61, 20);
            this.KryptonLabel1.TabIndex = 8;
            this.KryptonLabel1.Values.Text = "Password";
            // 
            // KryptonLabel2
            // 
            this.KryptonLabel2.LabelStyle = Krypton.Toolkit.LabelStyle.NormalControl;
            this.KryptonLabel2.Location = new System.Drawing.Point(159, 58);
            this.KryptonLabel2.Margin = new System.Windows.Forms.Padding(4, 3, 4, 3);
            this.KryptonLabel2.Name = "KryptonLabel2";
            this.KryptonLabel2.Size = new System.Drawing.Size(34, 20);
            this.KryptonLabel2.TabIndex = 6;
            this.KryptonLabel2.Values.Text = "User";
            // 
            // ktxtPath
            // 
            this.ktxtPath.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.ktxtPath.Location = new System.Drawing.Point(53, 42);
            this.ktxtPath.Margin = new System.Windows.Forms.Padding(4, 3, 4, 3);
            this.ktxtPath.Name = "ktxtPath";
            this.ktxtPath.Size = new System.Drawing.Size(292, 23);
            this.ktxtPath.TabIndex = 68;
            // 
            // ucSSHBrowser
            // 
            this.ucSSHBrowser.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.ucSSHBrowser.Location = new System.Drawing.Point(5, 104);
            this.ucSSHBrowser.Margin = new System.Windows.Forms.Padding(5, 3, 5, 3);
            this.ucSSHBrowser.Name = "ucSSHBrowser";
            this.ucSSHBrowser.Size = new System.Drawing.Size(391, 548);
            this.ucSSHBrowser.TabIndex = 11;
            // 
            // kryptonLabel3
            // 
            this.kryptonLabel3.LabelStyle = Krypton.Toolkit.LabelStyle.BoldControl;
            this.kryptonLabel3.Location = new System.Drawing.Point(8, 43);
            this.kryptonLabel3.Margin = new System.Windows.Forms.Padding(4, 3, 4, 3);
            this.kryptonLabel3.Name = "kryptonLabel3";
            this.kryptonLabel3.Size = new System.Drawing.Size(37, 20);
            this.kryptonLabel3.TabIndex = 70;
            this.kryptonLabel3.Values.Text = "Path";
            // 
            // klblDetection
            // 
            this.klblDetection.LabelStyle = Krypton.Toolkit.LabelStyle.NormalControl;
            this.klblDetection.Location = new System.Drawing.Point(53, 71);
            this.klblDetection.Margin = new System.Windows.Forms.Padding(4, 3, 4, 3);
            this.klblDetection.Name = "klblDetection";
            this.klblDetection.Size = new System.Drawing.Size(70, 20);
            this.klblDetection.TabIndex = 4;
            this.klblDetection.Values.Text = "DetectedAs";
            // 
            // pnlUNC
            // 
            this.pnlUNC.Controls.Add(kryptonLabel4);
            this.pnlUNC.Controls.Add(kryptonHeader2);
            this.pnlUNC.Controls.Add(this.KryptonLabel7);
            this.pnlUNC.Controls.Add(this.txtLocationDomain);
            this.pnlUNC.Controls.Add(this.KryptonLabel2);
            this.pnlUNC.Controls.Add(this.KryptonLabel1);
            this.pnlUNC.Controls.Add(this.txtLocationUserName);
            this.pnlUNC.Controls.Add(this.txtLocationPassword);
            this.pnlUNC.Location = new System.Drawing.Point(7, 46);
            this.pnlUNC.Name = "pnlUNC";
            this.pnlUNC.Padding = new System.Windows.Forms.Padding(60, 0, 0, 0);
            this.pnlUNC.Size = new System.Drawing.Size(305, 139);
            this.pnlUNC.TabIndex = 71;
            // 
            // kryptonLabel4
            // 
            kryptonLabel4.LabelStyle = Krypton.Toolkit.LabelStyle.BoldControl;
            kryptonLabel4.Location = new System.Drawing.Point(60, 29);
            kryptonLabel4.Margin = new System.Windows.Forms.Padding(4, 3, 4, 3);
            kryptonLabel4.Name = "kryptonLabel4";
            kryptonLabel4.Size = new System.Drawing.Size(57, 20);
            kryptonLabel4.TabIndex = 70;
            kryptonLabel4.Values.Text = "Security";
            // 
            // kryptonHeader2
            // 
            kryptonHeader2.Dock = System.Windows.Forms.DockStyle.Top;
            kryptonHeader2.HeaderStyle = Krypton.Toolkit.HeaderStyle.Secondary;
            kryptonHeader2.Location = new System.Drawing.Point(60, 0);
            kryptonHeader2.Name = "kryptonHeader2";
            kryptonHeader2.Size = new System.Drawing.Size(245, 22);
            kryptonHeader2.TabIndex = 73;
            kryptonHeader2.Values.Description = "";
            kryptonHeader2.Values.Heading = "Location Credentials";
            kryptonHeader2.Values.Image = (System.Drawing.Image)resources.GetObject("kryptonHeader2.Values.Image");
            // 
            // pnlLocation
            // 
            pnlLocation.Controls.Add(kryptonHeader1);
            pnlLocation.Controls.Add(this.ucSSHBrowser);
            pnlLocation.Controls.Add(this.kryptonLabel3);
            pnlLocation.Controls.Add(this.cmdGo);
            pnlLocation.Controls.Add(this.klblDetection);
            pnlLocation.Controls.Add(this.ktxtPath);
            pnlLocation.Dock = System.Windows.Forms.DockStyle.Fill;
            pnlLocation.Location = new System.Drawing.Point(877, 0);
            pnlLocation.Name = "pnlLocation";
            pnlLocation.Size = new System.Drawing.Size(401, 658);
            pnlLocation.TabIndex = 71;
            // 
            // pnlLocalContainer
            // 
            pnlLocalContainer.Controls.Add(this.pnlUNC);
            pnlLocalContainer.Controls.Add(khdrLocalSettingsHeader);
            pnlLocalContainer.Dock = System.Windows.Forms.DockStyle.Left;
            pnlLocalContainer.Location = new System.Drawing.Point(201, 0);
            pnlLocalContainer.Name = "pnlLocalContainer";
            pnlLocalContainer.Size = new System.Drawing.Size(330, 658);
            pnlLocalContainer.TabIndex = 75;
            // 
            // khdrLocalSettingsHeader
            // 
            khdrLocalSettingsHeader.Dock = System.Windows.Forms.DockStyle.Top;
            khdrLocalSettingsHeader.HeaderStyle = Krypton.Toolkit.HeaderStyle.Secondary;
            khdrLocalSettingsHeader.Location = new System.Drawing.Point(0, 0);
            khdrLocalSettingsHeader.Name = "khdrLocalSettingsHeader";
            khdrLocalSettingsHeader.Size = new System.Drawing.Size(330, 36);
            khdrLocalSettingsHeader.TabIndex = 0;
            khdrLocalSettingsHeader.Values.Description = "";
            khdrLocalSettingsHeader.Values.Heading = "Settings - Local";
            khdrLocalSettingsHeader.Values.Image = (System.Drawing.Image)resources.GetObject("khdrLocalSettingsHeader.Values.Image");
            // 
            // pnlLocationSettings
            // 
            pnlLocationSettings.Controls.Add(panel3);
            pnlLocationSettings.Controls.Add(kryptonHeader4);
            pnlLocationSettings.Dock = System.Windows.Forms.DockStyle.Left;
            pnlLocationSettings.Location = new System.Drawing.Point(0, 0);
            pnlLocationSettings.Name = "pnlLocationSettings";
            pnlLocationSettings.Size = new System.Drawing.Size(201, 658);
            pnlLocationSettings.TabIndex = 76;
            // 
            // panel3
            // 
            panel3.Controls.Add(kryptonCheckButton1);
            panel3.Controls.Add(panel5);
            panel3.Controls.Add(kryptonCheckButton3);
            panel3.Dock = System.Windows.Forms.DockStyle.Top;
            panel3.Location = new System.Drawing.Point(0, 36);
            panel3.Name = "panel3";
            panel3.Padding = new System.Windows.Forms.Padding(10);
            panel3.Size = new System.Drawing.Size(201, 387);
            panel3.TabIndex = 2;
            // 
            // kryptonCheckButton1
            // 
            kryptonCheckButton1.ButtonStyle = Krypton.Toolkit.ButtonStyle.ListItem;
            kryptonCheckButton1.CornerRoundingRadius = 5F;
            this.kryptonCheckButton1.Dock = System.Windows.Forms.DockStyle.Top;
            kryptonCheckButton1.Location = new System.Drawing.Point(10, 204);
            kryptonCheckButton1.MaximumSize = new System.Drawing.Size(197, 122);
            kryptonCheckButton1.MinimumSize = new System.Drawing.Size(122, 122);
            kryptonCheckButton1.Name = "kryptonCheckButton1";
            kryptonCheckButton1.Size = new System.Drawing.Size(181, 122);
            kryptonCheckButton1.StateCommon.Border.Draw = Krypton.Toolkit.InheritBool.True;
            kryptonCheckButton1.StateCommon.Border.DrawBorders = Krypton.Toolkit.PaletteDrawBorders.All;
            kryptonCheckButton1.StateCommon.Border.Rounding = 5F;
            kryptonCheckButton1.StateCommon.Content.Image.ImageH = Krypton.Toolkit.PaletteRelativeAlign.Near;
            kryptonCheckButton1.StateCommon.Content.Image.ImageV = Krypton.Toolkit.PaletteRelativeAlign.Near;
            kryptonCheckButton1.StateCommon.Content.LongText.MultiLineH = Krypton.Toolkit.PaletteRelativeAlign.Near;
            kryptonCheckButton1.StateCommon.Content.LongText.TextH = Krypton.Toolkit.PaletteRelativeAlign.Near;
            kryptonCheckButton1.StateCommon.Content.LongText.TextV = Krypton.Toolkit.PaletteRelativeAlign.Far;
            kryptonCheckButton1.StateCommon.Content.ShortText.TextH = Krypton.Toolkit.PaletteRelativeAlign.Near;
            kryptonCheckButton1.StateCommon.Content.ShortText.TextV = Krypton.Toolkit.PaletteRelativeAlign.Center;
            kryptonCheckButton1.TabIndex = 3;
            kryptonCheckButton1.Values.ExtraText = "Locations accessible \r\nfrom one of your\r\n Hypervisor(s)";
            kryptonCheckButton1.Values.Image = (System.Drawing.Image)resources.GetObject("kryptonCheckButton1.Values.Image");
            kryptonCheckButton1.Values.Text = "Remote";
            // 
            // panel5
            // 
            this.panel5.Dock = System.Windows.Forms.DockStyle.Top;
            panel5.Location = new System.Drawing.Point(10, 149);
            panel5.Name = "panel5";
            panel5.Size = new System.Drawing.Size(181, 55);
            panel5.TabIndex = 4;
            // 
            // kryptonCheckButton3
            // 
            kryptonCheckButton3.ButtonStyle = Krypton.Toolkit.ButtonStyle.ListItem;
            kryptonCheckButton3.CornerRoundingRadius = 5F;
            this.kryptonCheckButton3.Dock = System.Windows.Forms.DockStyle.Top;
            kryptonCheckButton3.Location = new System.Drawing.Point(10, 10);
            kryptonCheckButton3.MinimumSize = new System.Drawing.Size(122, 122);
            kryptonCheckButton3.Name = "kryptonCheckButton3";
            kryptonCheckButton3.Size = new System.Drawing.Size(181, 139);
            kryptonCheckButton3.StateCommon.Border.Draw = Krypton.Toolkit.InheritBool.True;
            kryptonCheckButton3.StateCommon.Border.DrawBorders = Krypton.Toolkit.PaletteDrawBorders.All;
            kryptonCheckButton3.StateCommon.Border.Rounding = 5F;
            kryptonCheckButton3.StateCommon.Content.Image.ImageH = Krypton.Toolkit.PaletteRelativeAlign.Near;
            kryptonCheckButton3.StateCommon.Content.Image.ImageV = Krypton.Toolkit.PaletteRelativeAlign.Near;
            kryptonCheckButton3.StateCommon.Content.LongText.MultiLineH = Krypton.Toolkit.PaletteRelativeAlign.Near;
            kryptonCheckButton3.StateCommon.Content.LongText.TextH = Krypton.Toolkit.PaletteRelativeAlign.Near;
            kryptonCheckButton3.StateCommon.Content.LongText.TextV = Krypton.Toolkit.PaletteRelativeAlign.Far;
            kryptonCheckButton3.StateCommon.Content.ShortText.TextH = Krypton.Toolkit.PaletteRelativeAlign.Near;
            kryptonCheckButton3.StateCommon.Content.ShortText.TextV = Krypton.Toolkit.PaletteRelativeAlign.Center;
            kryptonCheckButton3.TabIndex = 2;
            kryptonCheckButton3.Values.ExtraText = "A local or networked \r\nfolder accessible from \r\nthis machine.";
            kryptonCheckButton3.Values.Image = (System.Drawing.Image)resources.GetObject("kryptonCheckButton3.Values.Image");
            kryptonCheckButton3.Values.Text = "Local";
            // 
            // kryptonHeader4
            // 
            kryptonHeader4.Dock = System.Windows.Forms.DockStyle.Top;
            kryptonHeader4.HeaderStyle = Krypton.Toolkit.HeaderStyle.Secondary;
            kryptonHeader4.Location = new System.Drawing.Point(0, 0);
            kryptonHeader4.Name = "kryptonHeader4";
            kryptonHeader4.Size = new System.Drawing.Size(201, 36);
            kryptonHeader4.TabIndex = 0;
            kryptonHeader4.Values.Description = "";
            kryptonHeader4.Values.Heading = "How to Connect?";
            kryptonHeader4.Values.Image = (System.Drawing.Image)resources.GetObject("kryptonHeader4.Values.Image");
            // 
            // pnlRemoteContainer
            // 
            pnlRemoteContainer.Controls.Add(standardServerDetails1);
            pnlRemoteContainer.Controls.Add(kryptonHeader7);
            pnlRemoteContainer.Dock = System.Windows.Forms.DockStyle.Left;
            pnlRemoteContainer.Location = new System.Drawing.Point(531, 0);
            pnlRemoteContainer.Name = "pnlRemoteContainer";
            pnlRemoteContainer.Size = new System.Drawing.Size(346, 658);
            pnlRemoteContainer.TabIndex = 77;
            // 
            // standardServerDetails1
            // 
            this.standardServerDetails1.BackColor = System.Drawing.Color.White;
            this.standardServerDetails1.Dock = System.Windows.Forms.DockStyle.Top;
            standardServerDetails1.Location = new System.Drawing.Point(0, 36);
            standardServerDetails1.Margin = new System.Windows.Forms.Padding(4, 3, 4, 3);
            standardServerDetails1.Name = "standardServerDetails1";
            standardServerDetails1.Password = "";
            standardServerDetails1.Port = 80;
            standardServerDetails1.Server = "";
            standardServerDetails1.Silent = false;
            standardServerDetails1.Size = new System.Drawing.Size(346, 304);
            standardServerDetails1.SSHKeyFile = "";
            standardServerDetails1.SSHPassphrase = "";
            standardServerDetails1.SSHPassword = "";
            standardServerDetails1.SSHPort = 22;
            standardServerDetails1.SSHUsername = "";
            standardServerDetails1.TabIndex = 1;
            standardServerDetails1.Username = "";
            // 
            // kryptonHeader7
            // 
            kryptonHeader7.Dock = System.Windows.Forms.DockStyle.Top;
            kryptonHeader7.HeaderStyle = Krypton.Toolkit.HeaderStyle.Secondary;
            kryptonHeader7.Location = new System.Drawing.Point(0, 0);
            kryptonHeader7.Name = "kryptonHeader7";
            kryptonHeader7.Size = new System.Drawing.Size(346, 36);
            kryptonHeader7.TabIndex = 0;
            kryptonHeader7.Values.Description = "";
            kryptonHeader7.Values.Heading = "Settings - Remote";
            kryptonHeader7.Values.Image = (System.Drawing.Image)resources.GetObject("kryptonHeader7.Values.Image");
            // 
            // kryptonHeader1
            // 
            kryptonHeader1.Dock = System.Windows.Forms.DockStyle.Top;
            kryptonHeader1.HeaderStyle = Krypton.Toolkit.HeaderStyle.Secondary;
            kryptonHeader1.Location = new System.Drawing.Point(0, 0);
            kryptonHeader1.Name = "kryptonHeader1";
            kryptonHeader1.Size = new System.Drawing.Size(401, 36);
            kryptonHeader1.TabIndex = 74;
            kryptonHeader1.Values.Description = "";
            kryptonHeader1.Values.Heading = "Location";
            kryptonHeader1.Values.Image = (System.Drawing.Image)resources.GetObject("kryptonHeader1.Values.Image");
            // 
            // frmMultiBrowser
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(7F, 15F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.White;
            this.ClientSize = new System.Drawing.Size(1278, 700);
            this.Controls.Add(pnlLocation);
            this.Controls.Add(pnlRemoteContainer);
            this.Controls.Add(pnlLocalContainer);
            this.Controls.Add(pnlLocationSettings);
            this.Controls.Add(this.pnlFooter);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Margin = new System.Windows.Forms.Padding(4, 3, 4, 3);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.MinimumSize = new System.Drawing.Size(467, 424);
            this.Name = "frmMultiBrowser";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Multi Location Browser";
            this.pnlFooter.ResumeLayout(false);
            this.TableLayoutPanel1.ResumeLayout(false);
            this.pnlUNC.ResumeLayout(false);
            this.pnlUNC.PerformLayout();
            pnlLocation.ResumeLayout(false);
            pnlLocation.PerformLayout();
            pnlLocalContainer.ResumeLayout(false);
            pnlLocalContainer.PerformLayout();
            pnlLocationSettings.ResumeLayout(false);
            pnlLocationSettings.PerformLayout();
            panel3.ResumeLayout(false);
            pnlRemoteContainer.ResumeLayout(false);
            pnlRemoteContainer.PerformLayout();
            this.ResumeLayout(false);

        }

    }
}
