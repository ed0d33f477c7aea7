Namespace Obmeno
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmObmeno2
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmObmeno2))
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.il32 = New System.Windows.Forms.ImageList(Me.components)
        Me.MetroStyleExtender1 = New MetroFramework.Components.MetroStyleExtender(Me.components)
        Me.tbMain = New Melvevan.Libraries.VelviTia.CommonControls.DotNetTabBar()
        Me.tpHome = New System.Windows.Forms.TabPage()
        Me.clDownloadLatest = New WindowsFormsAero.CommandLink()
        Me.tpBackup = New System.Windows.Forms.TabPage()
        Me.tpRestore = New System.Windows.Forms.TabPage()
        Me.tpMigrate = New System.Windows.Forms.TabPage()
        Me.tpSettings = New System.Windows.Forms.TabPage()
        Me.tbOther = New MetroFramework.Controls.MetroTabControl()
        Me.MetroTabPage2 = New MetroFramework.Controls.MetroTabPage()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.txtJobPath = New WindowsFormsAero.TextBox()
        Me.btnResetPath = New WindowsFormsAero.Button()
        Me.btnBrowsePath = New WindowsFormsAero.Button()
        Me.tcEmail = New MetroFramework.Controls.MetroTabControl()
        Me.MetroTabPage3 = New MetroFramework.Controls.MetroTabPage()
        Me.LabeledDivider3 = New WindowsFormsAero.LabeledDivider()
        Me.txtSecondaryEmailAddress = New WindowsFormsAero.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.txtPrimaryEmailAddress = New WindowsFormsAero.TextBox()
        Me.MetroTabControl1 = New MetroFramework.Controls.MetroTabControl()
        Me.MetroTabPage1 = New MetroFramework.Controls.MetroTabPage()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.cmdAddServer = New WindowsFormsAero.Button()
        Me.cmdDeleteServer = New WindowsFormsAero.Button()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.btnTest = New WindowsFormsAero.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtServer = New WindowsFormsAero.TextBox()
        Me.txtPassword = New WindowsFormsAero.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.nudPort = New System.Windows.Forms.NumericUpDown()
        Me.txtSSHUserName = New WindowsFormsAero.TextBox()
        Me.nudSecurePort = New System.Windows.Forms.NumericUpDown()
        Me.txtSSHPassword = New WindowsFormsAero.TextBox()
        Me.txtUserName = New WindowsFormsAero.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.chkSecureConnection = New System.Windows.Forms.CheckBox()
        Me.nudSSHPort = New System.Windows.Forms.NumericUpDown()
        Me.cboSavedServers = New WindowsFormsAero.ComboBox()
        Me.tpLicensing = New System.Windows.Forms.TabPage()
        Me.mtbLicDetails = New MetroFramework.Controls.MetroTabControl()
        Me.tpLicDetails = New MetroFramework.Controls.MetroTabPage()
        Me.lblExpiring = New System.Windows.Forms.Label()
        Me.txtREgistrantName = New WindowsFormsAero.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.txtExpiry = New WindowsFormsAero.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.txtCompany = New WindowsFormsAero.TextBox()
        Me.mtbActivation = New MetroFramework.Controls.MetroTabControl()
        Me.tpActivation = New MetroFramework.Controls.MetroTabPage()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.lnkAuth = New System.Windows.Forms.LinkLabel()
        Me.optElite = New MetroFramework.Controls.MetroRadioButton()
        Me.txtSerNo = New WindowsFormsAero.TextBox()
        Me.optPro = New MetroFramework.Controls.MetroRadioButton()
        Me.lnklblDeactivate = New System.Windows.Forms.LinkLabel()
        Me.optBasic = New MetroFramework.Controls.MetroRadioButton()
        Me.chkUseProxy = New System.Windows.Forms.CheckBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.picObmeno = New System.Windows.Forms.PictureBox()
        Me.picMelvevan = New System.Windows.Forms.PictureBox()
        Me.MetroLabel1 = New MetroFramework.Controls.MetroLabel()
        Me.MetroLabel2 = New MetroFramework.Controls.MetroLabel()
        Me.MetroLabel3 = New MetroFramework.Controls.MetroLabel()
        Me.MetroLabel4 = New MetroFramework.Controls.MetroLabel()
        Me.MetroLabel5 = New MetroFramework.Controls.MetroLabel()
        Me.MetroLabel6 = New MetroFramework.Controls.MetroLabel()
        Me.mtbMain = New MetroFramework.Controls.MetroTabControl()
        Me.mtpMain = New MetroFramework.Controls.MetroTabPage()
        Me.mtcStats = New MetroFramework.Controls.MetroTabControl()
        Me.mtpStats = New MetroFramework.Controls.MetroTabPage()
        Me.tlpStats = New System.Windows.Forms.TableLayoutPanel()
        Me.mtcVersion = New MetroFramework.Controls.MetroTabControl()
        Me.mtpVersion = New MetroFramework.Controls.MetroTabPage()
        Me.mtcBackupJobs = New MetroFramework.Controls.MetroTabControl()
        Me.mtpBackupJobs = New MetroFramework.Controls.MetroTabPage()
        Me.mtcMigJobs = New MetroFramework.Controls.MetroTabControl()
        Me.mtpMigJobs = New MetroFramework.Controls.MetroTabPage()
        Me.mtcRestore = New MetroFramework.Controls.MetroTabControl()
        Me.mtpRestore = New MetroFramework.Controls.MetroTabPage()
        Me.MetroLabel7 = New MetroFramework.Controls.MetroLabel()
        Me.ucJobList = New Obmeno.JobList()
        Me.ucMigJobs = New Obmeno.JobList()
        Me.ucEmailDefaults = New Obmeno.ucEmailDefaults()
        Me.tbMain.SuspendLayout()
        Me.tpHome.SuspendLayout()
        Me.tpBackup.SuspendLayout()
        Me.tpRestore.SuspendLayout()
        Me.tpMigrate.SuspendLayout()
        Me.tpSettings.SuspendLayout()
        Me.tbOther.SuspendLayout()
        Me.MetroTabPage2.SuspendLayout()
        Me.tcEmail.SuspendLayout()
        Me.MetroTabPage3.SuspendLayout()
        Me.MetroTabControl1.SuspendLayout()
        Me.MetroTabPage1.SuspendLayout()
        CType(Me.nudPort, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudSecurePort, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudSSHPort, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpLicensing.SuspendLayout()
        Me.mtbLicDetails.SuspendLayout()
        Me.tpLicDetails.SuspendLayout()
        Me.mtbActivation.SuspendLayout()
        Me.tpActivation.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.picObmeno, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picMelvevan, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mtbMain.SuspendLayout()
        Me.mtpMain.SuspendLayout()
        Me.mtcStats.SuspendLayout()
        Me.mtpStats.SuspendLayout()
        Me.tlpStats.SuspendLayout()
        Me.mtcVersion.SuspendLayout()
        Me.mtpVersion.SuspendLayout()
        Me.mtcBackupJobs.SuspendLayout()
        Me.mtpBackupJobs.SuspendLayout()
        Me.mtcMigJobs.SuspendLayout()
        Me.mtpMigJobs.SuspendLayout()
        Me.mtcRestore.SuspendLayout()
        Me.SuspendLayout()
        '
        'StatusStrip1
        '
        Me.StatusStrip1.BackColor = System.Drawing.Color.FromArgb(CType(CType(246, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 648)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(996, 22)
        Me.StatusStrip1.TabIndex = 1
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'il32
        '
        Me.il32.ImageStream = CType(resources.GetObject("il32.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.il32.TransparentColor = System.Drawing.Color.Transparent
        Me.il32.Images.SetKeyName(0, "Backup.png")
        Me.il32.Images.SetKeyName(1, "configure.png")
        Me.il32.Images.SetKeyName(2, "License.png")
        Me.il32.Images.SetKeyName(3, "Migrate (2).png")
        Me.il32.Images.SetKeyName(4, "Restore (2).png")
        Me.il32.Images.SetKeyName(5, "Home-32.png")
        '
        'tbMain
        '
        Me.tbMain.Alignment = System.Windows.Forms.TabAlignment.Left
        Me.MetroStyleExtender1.SetApplyMetroTheme(Me.tbMain, True)
        Me.tbMain.ChevronHeight = 16
        Me.tbMain.Controls.Add(Me.tpHome)
        Me.tbMain.Controls.Add(Me.tpBackup)
        Me.tbMain.Controls.Add(Me.tpRestore)
        Me.tbMain.Controls.Add(Me.tpMigrate)
        Me.tbMain.Controls.Add(Me.tpSettings)
        Me.tbMain.Controls.Add(Me.tpLicensing)
        Me.tbMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbMain.DrawBorders = True
        Me.tbMain.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbMain.ImageList = Me.il32
        Me.tbMain.ItemSize = New System.Drawing.Size(50, 150)
        Me.tbMain.Location = New System.Drawing.Point(0, 78)
        Me.tbMain.Multiline = True
        Me.tbMain.Name = "tbMain"
        Me.tbMain.SelectedIndex = 0
        Me.tbMain.Size = New System.Drawing.Size(996, 570)
        Me.tbMain.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.tbMain.TabIndex = 3
        '
        'tpHome
        '
        Me.tpHome.BackColor = System.Drawing.Color.White
        Me.tpHome.Controls.Add(Me.mtcVersion)
        Me.tpHome.Controls.Add(Me.mtcStats)
        Me.tpHome.Controls.Add(Me.mtbMain)
        Me.tpHome.ImageIndex = 5
        Me.tpHome.Location = New System.Drawing.Point(154, 4)
        Me.tpHome.Name = "tpHome"
        Me.tpHome.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.tpHome.Size = New System.Drawing.Size(838, 562)
        Me.tpHome.TabIndex = 5
        Me.tpHome.Text = "Home"
        Me.tpHome.ToolTipText = "Obmeno home page."
        '
        'clDownloadLatest
        '
        Me.clDownloadLatest.AccessibleDescription = ""
        Me.clDownloadLatest.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.clDownloadLatest.Enabled = False
        Me.clDownloadLatest.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.clDownloadLatest.Image = My.Resources.Resources.updates_icon
        Me.clDownloadLatest.Location = New System.Drawing.Point(12, 14)
        Me.clDownloadLatest.Name = "clDownloadLatest"
        Me.clDownloadLatest.Size = New System.Drawing.Size(798, 45)
        Me.clDownloadLatest.TabIndex = 7
        Me.clDownloadLatest.Text = "Checking Version Information. Please Wait..." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.clDownloadLatest.UseVisualStyleBackColor = False
        Me.clDownloadLatest.Visible = False
        '
        'tpBackup
        '
        Me.tpBackup.BackColor = System.Drawing.Color.White
        Me.tpBackup.Controls.Add(Me.mtcBackupJobs)
        Me.tpBackup.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tpBackup.ImageIndex = 0
        Me.tpBackup.Location = New System.Drawing.Point(154, 4)
        Me.tpBackup.Name = "tpBackup"
        Me.tpBackup.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.tpBackup.Size = New System.Drawing.Size(838, 562)
        Me.tpBackup.TabIndex = 0
        Me.tpBackup.Text = "Backup"
        Me.tpBackup.ToolTipText = "Run or Edit Backup Jobs."
        '
        'tpRestore
        '
        Me.tpRestore.BackColor = System.Drawing.Color.White
        Me.tpRestore.Controls.Add(Me.mtcRestore)
        Me.tpRestore.ImageIndex = 4
        Me.tpRestore.Location = New System.Drawing.Point(154, 4)
        Me.tpRestore.Name = "tpRestore"
        Me.tpRestore.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.tpRestore.Size = New System.Drawing.Size(838, 562)
        Me.tpRestore.TabIndex = 1
        Me.tpRestore.Text = "Restore"
        Me.tpRestore.ToolTipText = "Restore a VM from a Backup."
        '
        'tpMigrate
        '
        Me.tpMigrate.BackColor = System.Drawing.Color.White
        Me.tpMigrate.Controls.Add(Me.mtcMigJobs)
        Me.tpMigrate.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tpMigrate.ImageIndex = 3
        Me.tpMigrate.Location = New System.Drawing.Point(154, 4)
        Me.tpMigrate.Name = "tpMigrate"
        Me.tpMigrate.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.tpMigrate.Size = New System.Drawing.Size(838, 562)
        Me.tpMigrate.TabIndex = 2
        Me.tpMigrate.Text = "Migrate"
        Me.tpMigrate.ToolTipText = "Run or Edit Migration Jobs."
        '
        'tpSettings
        '
        Me.tpSettings.AutoScroll = True
        Me.tpSettings.BackColor = System.Drawing.Color.White
        Me.tpSettings.Controls.Add(Me.tbOther)
        Me.tpSettings.Controls.Add(Me.tcEmail)
        Me.tpSettings.Controls.Add(Me.MetroTabControl1)
        Me.tpSettings.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tpSettings.ImageIndex = 1
        Me.tpSettings.Location = New System.Drawing.Point(154, 4)
        Me.tpSettings.Name = "tpSettings"
        Me.tpSettings.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.tpSettings.Size = New System.Drawing.Size(838, 562)
        Me.tpSettings.TabIndex = 3
        Me.tpSettings.Text = "Settings"
        Me.tpSettings.ToolTipText = "Set Application defaults."
        '
        'tbOther
        '
        Me.tbOther.Controls.Add(Me.MetroTabPage2)
        Me.tbOther.Dock = System.Windows.Forms.DockStyle.Top
        Me.tbOther.FontWeight = MetroFramework.MetroTabControlWeight.Bold
        Me.tbOther.Location = New System.Drawing.Point(3, 614)
        Me.tbOther.Name = "tbOther"
        Me.tbOther.SelectedIndex = 0
        Me.tbOther.Size = New System.Drawing.Size(818, 201)
        Me.tbOther.TabIndex = 104
        Me.tbOther.UseSelectable = True
        '
        'MetroTabPage2
        '
        Me.MetroTabPage2.BackColor = System.Drawing.Color.White
        Me.MetroTabPage2.Controls.Add(Me.CheckBox1)
        Me.MetroTabPage2.Controls.Add(Me.Label18)
        Me.MetroTabPage2.Controls.Add(Me.txtJobPath)
        Me.MetroTabPage2.Controls.Add(Me.btnResetPath)
        Me.MetroTabPage2.Controls.Add(Me.btnBrowsePath)
        Me.MetroTabPage2.HorizontalScrollbarBarColor = True
        Me.MetroTabPage2.HorizontalScrollbarHighlightOnWheel = False
        Me.MetroTabPage2.HorizontalScrollbarSize = 10
        Me.MetroTabPage2.Location = New System.Drawing.Point(4, 38)
        Me.MetroTabPage2.Name = "MetroTabPage2"
        Me.MetroTabPage2.Size = New System.Drawing.Size(810, 159)
        Me.MetroTabPage2.TabIndex = 0
        Me.MetroTabPage2.Text = "Other"
        Me.MetroTabPage2.VerticalScrollbarBarColor = True
        Me.MetroTabPage2.VerticalScrollbarHighlightOnWheel = False
        Me.MetroTabPage2.VerticalScrollbarSize = 10
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Checked = My.MySettings.Default.ContactMelvevan
        Me.CheckBox1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox1.DataBindings.Add(New System.Windows.Forms.Binding("Checked", My.MySettings.Default, "ContactMelvevan", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.CheckBox1.Location = New System.Drawing.Point(6, 17)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(349, 21)
        Me.CheckBox1.TabIndex = 72
        Me.CheckBox1.Text = "Let Obmeno contact Melvevan for Version Information"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(3, 52)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(159, 17)
        Me.Label18.TabIndex = 92
        Me.Label18.Text = "Custom Job Location Path"
        '
        'txtJobPath
        '
        Me.txtJobPath.CueBannerText = "You are using the default Job location path."
        Me.txtJobPath.Location = New System.Drawing.Point(6, 72)
        Me.txtJobPath.Name = "txtJobPath"
        Me.txtJobPath.ReadOnly = True
        Me.txtJobPath.ShowCueFocused = True
        Me.txtJobPath.Size = New System.Drawing.Size(602, 25)
        Me.txtJobPath.TabIndex = 93
        '
        'btnResetPath
        '
        Me.btnResetPath.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnResetPath.Image = CType(resources.GetObject("btnResetPath.Image"), System.Drawing.Bitmap)
        Me.btnResetPath.Location = New System.Drawing.Point(432, 103)
        Me.btnResetPath.Name = "btnResetPath"
        Me.btnResetPath.Size = New System.Drawing.Size(85, 32)
        Me.btnResetPath.TabIndex = 94
        Me.btnResetPath.Text = "&Reset"
        Me.btnResetPath.UseVisualStyleBackColor = True
        '
        'btnBrowsePath
        '
        Me.btnBrowsePath.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnBrowsePath.Image = CType(resources.GetObject("btnBrowsePath.Image"), System.Drawing.Bitmap)
        Me.btnBrowsePath.Location = New System.Drawing.Point(523, 103)
        Me.btnBrowsePath.Name = "btnBrowsePath"
        Me.btnBrowsePath.Size = New System.Drawing.Size(85, 32)
        Me.btnBrowsePath.TabIndex = 95
        Me.btnBrowsePath.Text = "&Browse"
        Me.btnBrowsePath.UseVisualStyleBackColor = True
        '
        'tcEmail
        '
        Me.tcEmail.Controls.Add(Me.MetroTabPage3)
        Me.tcEmail.Dock = System.Windows.Forms.DockStyle.Top
        Me.tcEmail.FontWeight = MetroFramework.MetroTabControlWeight.Bold
        Me.tcEmail.Location = New System.Drawing.Point(3, 288)
        Me.tcEmail.Name = "tcEmail"
        Me.tcEmail.SelectedIndex = 0
        Me.tcEmail.Size = New System.Drawing.Size(818, 326)
        Me.tcEmail.TabIndex = 105
        Me.tcEmail.UseSelectable = True
        '
        'MetroTabPage3
        '
        Me.MetroTabPage3.BackColor = System.Drawing.Color.White
        Me.MetroTabPage3.Controls.Add(Me.LabeledDivider3)
        Me.MetroTabPage3.Controls.Add(Me.txtSecondaryEmailAddress)
        Me.MetroTabPage3.Controls.Add(Me.ucEmailDefaults)
        Me.MetroTabPage3.Controls.Add(Me.Label6)
        Me.MetroTabPage3.Controls.Add(Me.Label17)
        Me.MetroTabPage3.Controls.Add(Me.txtPrimaryEmailAddress)
        Me.MetroTabPage3.HorizontalScrollbarBarColor = True
        Me.MetroTabPage3.HorizontalScrollbarHighlightOnWheel = False
        Me.MetroTabPage3.HorizontalScrollbarSize = 10
        Me.MetroTabPage3.Location = New System.Drawing.Point(4, 38)
        Me.MetroTabPage3.Name = "MetroTabPage3"
        Me.MetroTabPage3.Size = New System.Drawing.Size(810, 284)
        Me.MetroTabPage3.TabIndex = 0
        Me.MetroTabPage3.Text = "Email"
        Me.MetroTabPage3.VerticalScrollbarBarColor = True
        Me.MetroTabPage3.VerticalScrollbarHighlightOnWheel = False
        Me.MetroTabPage3.VerticalScrollbarSize = 10
        '
        'LabeledDivider3
        '
        Me.LabeledDivider3.DividerColor = System.Drawing.Color.FromArgb(CType(CType(176, Byte), Integer), CType(CType(191, Byte), Integer), CType(CType(222, Byte), Integer))
        Me.LabeledDivider3.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabeledDivider3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(170, Byte), Integer))
        Me.LabeledDivider3.Location = New System.Drawing.Point(3, 197)
        Me.LabeledDivider3.Name = "LabeledDivider3"
        Me.LabeledDivider3.Size = New System.Drawing.Size(634, 19)
        Me.LabeledDivider3.TabIndex = 102
        Me.LabeledDivider3.Text = "Recipients"
        '
        'txtSecondaryEmailAddress
        '
        Me.txtSecondaryEmailAddress.CueBannerText = "someone.else@home.com"
        Me.txtSecondaryEmailAddress.DataBindings.Add(New System.Windows.Forms.Binding("Text", My.MySettings.Default, "DefaultSecondaryRecipient", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.txtSecondaryEmailAddress.Location = New System.Drawing.Point(113, 256)
        Me.txtSecondaryEmailAddress.Name = "txtSecondaryEmailAddress"
        Me.txtSecondaryEmailAddress.Size = New System.Drawing.Size(496, 25)
        Me.txtSecondaryEmailAddress.TabIndex = 101
        Me.txtSecondaryEmailAddress.Text = My.MySettings.Default.DefaultSecondaryRecipient
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(3, 259)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(104, 17)
        Me.Label6.TabIndex = 100
        Me.Label6.Text = "Secondary Email"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(3, 223)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(87, 17)
        Me.Label17.TabIndex = 98
        Me.Label17.Text = "Primary Email"
        '
        'txtPrimaryEmailAddress
        '
        Me.txtPrimaryEmailAddress.CueBannerText = "someone@home.com"
        Me.txtPrimaryEmailAddress.DataBindings.Add(New System.Windows.Forms.Binding("Text", My.MySettings.Default, "DefaultPrimaryRecipient", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.txtPrimaryEmailAddress.Location = New System.Drawing.Point(113, 225)
        Me.txtPrimaryEmailAddress.Name = "txtPrimaryEmailAddress"
        Me.txtPrimaryEmailAddress.Size = New System.Drawing.Size(496, 25)
        Me.txtPrimaryEmailAddress.TabIndex = 99
        Me.txtPrimaryEmailAddress.Text = My.MySettings.Default.DefaultPrimaryRecipient
        '
        'MetroTabControl1
        '
        Me.MetroTabControl1.Controls.Add(Me.MetroTabPage1)
        Me.MetroTabControl1.Dock = System.Windows.Forms.DockStyle.Top
        Me.MetroTabControl1.FontWeight = MetroFramework.MetroTabControlWeight.Bold
        Me.MetroTabControl1.Location = New System.Drawing.Point(3, 0)
        Me.MetroTabControl1.Multiline = True
        Me.MetroTabControl1.Name = "MetroTabControl1"
        Me.MetroTabControl1.SelectedIndex = 0
        Me.MetroTabControl1.Size = New System.Drawing.Size(818, 288)
        Me.MetroTabControl1.TabIndex = 103
        Me.MetroTabControl1.UseSelectable = True
        '
        'MetroTabPage1
        '
        Me.MetroTabPage1.BackColor = System.Drawing.Color.White
        Me.MetroTabPage1.Controls.Add(Me.Label12)
        Me.MetroTabPage1.Controls.Add(Me.Label10)
        Me.MetroTabPage1.Controls.Add(Me.cmdAddServer)
        Me.MetroTabPage1.Controls.Add(Me.cmdDeleteServer)
        Me.MetroTabPage1.Controls.Add(Me.Label9)
        Me.MetroTabPage1.Controls.Add(Me.btnTest)
        Me.MetroTabPage1.Controls.Add(Me.Label3)
        Me.MetroTabPage1.Controls.Add(Me.txtServer)
        Me.MetroTabPage1.Controls.Add(Me.txtPassword)
        Me.MetroTabPage1.Controls.Add(Me.Label13)
        Me.MetroTabPage1.Controls.Add(Me.Label4)
        Me.MetroTabPage1.Controls.Add(Me.Label14)
        Me.MetroTabPage1.Controls.Add(Me.nudPort)
        Me.MetroTabPage1.Controls.Add(Me.txtSSHUserName)
        Me.MetroTabPage1.Controls.Add(Me.nudSecurePort)
        Me.MetroTabPage1.Controls.Add(Me.txtSSHPassword)
        Me.MetroTabPage1.Controls.Add(Me.txtUserName)
        Me.MetroTabPage1.Controls.Add(Me.Label1)
        Me.MetroTabPage1.Controls.Add(Me.Label5)
        Me.MetroTabPage1.Controls.Add(Me.Label2)
        Me.MetroTabPage1.Controls.Add(Me.chkSecureConnection)
        Me.MetroTabPage1.Controls.Add(Me.nudSSHPort)
        Me.MetroTabPage1.Controls.Add(Me.cboSavedServers)
        Me.MetroTabPage1.HorizontalScrollbarBarColor = True
        Me.MetroTabPage1.HorizontalScrollbarHighlightOnWheel = False
        Me.MetroTabPage1.HorizontalScrollbarSize = 10
        Me.MetroTabPage1.Location = New System.Drawing.Point(4, 38)
        Me.MetroTabPage1.Name = "MetroTabPage1"
        Me.MetroTabPage1.Size = New System.Drawing.Size(810, 246)
        Me.MetroTabPage1.TabIndex = 0
        Me.MetroTabPage1.Text = "Saved Servers"
        Me.MetroTabPage1.VerticalScrollbarBarColor = True
        Me.MetroTabPage1.VerticalScrollbarHighlightOnWheel = False
        Me.MetroTabPage1.VerticalScrollbarSize = 10
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(3, 9)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(45, 17)
        Me.Label12.TabIndex = 73
        Me.Label12.Text = "Server"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(3, 218)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(90, 17)
        Me.Label10.TabIndex = 67
        Me.Label10.Text = "Saved Servers"
        '
        'cmdAddServer
        '
        Me.cmdAddServer.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdAddServer.Image = CType(resources.GetObject("cmdAddServer.Image"), System.Drawing.Bitmap)
        Me.cmdAddServer.Location = New System.Drawing.Point(550, 215)
        Me.cmdAddServer.Name = "cmdAddServer"
        Me.cmdAddServer.Size = New System.Drawing.Size(26, 25)
        Me.cmdAddServer.TabIndex = 68
        Me.cmdAddServer.Text = " "
        Me.cmdAddServer.UseVisualStyleBackColor = True
        '
        'cmdDeleteServer
        '
        Me.cmdDeleteServer.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdDeleteServer.Image = CType(resources.GetObject("cmdDeleteServer.Image"), System.Drawing.Bitmap)
        Me.cmdDeleteServer.Location = New System.Drawing.Point(582, 215)
        Me.cmdDeleteServer.Name = "cmdDeleteServer"
        Me.cmdDeleteServer.Size = New System.Drawing.Size(26, 25)
        Me.cmdDeleteServer.TabIndex = 69
        Me.cmdDeleteServer.Text = " "
        Me.cmdDeleteServer.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(3, 109)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(35, 17)
        Me.Label9.TabIndex = 78
        Me.Label9.Text = "User"
        '
        'btnTest
        '
        Me.btnTest.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnTest.Image = CType(resources.GetObject("btnTest.Image"), System.Drawing.Bitmap)
        Me.btnTest.Location = New System.Drawing.Point(524, 168)
        Me.btnTest.Name = "btnTest"
        Me.btnTest.Size = New System.Drawing.Size(85, 32)
        Me.btnTest.TabIndex = 82
        Me.btnTest.Text = "&Test"
        Me.btnTest.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(299, 109)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(64, 17)
        Me.Label3.TabIndex = 80
        Me.Label3.Text = "Password"
        '
        'txtServer
        '
        Me.txtServer.CueBannerText = "Enter Server Name or IP address"
        Me.txtServer.Location = New System.Drawing.Point(99, 9)
        Me.txtServer.Name = "txtServer"
        Me.txtServer.ShowCueFocused = True
        Me.txtServer.Size = New System.Drawing.Size(510, 25)
        Me.txtServer.TabIndex = 74
        '
        'txtPassword
        '
        Me.txtPassword.CueBannerText = "Password"
        Me.txtPassword.Location = New System.Drawing.Point(396, 106)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.ShowCueFocused = True
        Me.txtPassword.Size = New System.Drawing.Size(213, 25)
        Me.txtPassword.TabIndex = 81
        Me.txtPassword.UseSystemPasswordChar = True
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(299, 141)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(91, 17)
        Me.Label13.TabIndex = 91
        Me.Label13.Text = "SSH Password"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(96, 44)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(61, 17)
        Me.Label4.TabIndex = 75
        Me.Label4.Text = "Standard"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(3, 141)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(62, 17)
        Me.Label14.TabIndex = 90
        Me.Label14.Text = "SSH User"
        '
        'nudPort
        '
        Me.nudPort.Location = New System.Drawing.Point(163, 40)
        Me.nudPort.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.nudPort.Name = "nudPort"
        Me.nudPort.Size = New System.Drawing.Size(63, 25)
        Me.nudPort.TabIndex = 76
        Me.nudPort.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.nudPort.Value = New Decimal(New Integer() {80, 0, 0, 0})
        '
        'txtSSHUserName
        '
        Me.txtSSHUserName.CueBannerText = "User Name"
        Me.txtSSHUserName.Location = New System.Drawing.Point(99, 137)
        Me.txtSSHUserName.Name = "txtSSHUserName"
        Me.txtSSHUserName.ShowCueFocused = True
        Me.txtSSHUserName.Size = New System.Drawing.Size(183, 25)
        Me.txtSSHUserName.TabIndex = 88
        '
        'nudSecurePort
        '
        Me.MetroStyleExtender1.SetApplyMetroTheme(Me.nudSecurePort, True)
        Me.nudSecurePort.Enabled = False
        Me.nudSecurePort.Location = New System.Drawing.Point(411, 40)
        Me.nudSecurePort.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.nudSecurePort.Name = "nudSecurePort"
        Me.nudSecurePort.Size = New System.Drawing.Size(63, 25)
        Me.nudSecurePort.TabIndex = 84
        Me.nudSecurePort.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.nudSecurePort.Value = New Decimal(New Integer() {443, 0, 0, 0})
        '
        'txtSSHPassword
        '
        Me.txtSSHPassword.CueBannerText = "Password"
        Me.txtSSHPassword.Location = New System.Drawing.Point(396, 137)
        Me.txtSSHPassword.Name = "txtSSHPassword"
        Me.txtSSHPassword.ShowCueFocused = True
        Me.txtSSHPassword.Size = New System.Drawing.Size(213, 25)
        Me.txtSSHPassword.TabIndex = 89
        Me.txtSSHPassword.UseSystemPasswordChar = True
        '
        'txtUserName
        '
        Me.txtUserName.CueBannerText = "User Name"
        Me.txtUserName.Location = New System.Drawing.Point(99, 106)
        Me.txtUserName.Name = "txtUserName"
        Me.txtUserName.ShowCueFocused = True
        Me.txtUserName.Size = New System.Drawing.Size(183, 25)
        Me.txtUserName.TabIndex = 79
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 44)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(38, 17)
        Me.Label1.TabIndex = 87
        Me.Label1.Text = "Ports"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(358, 44)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(47, 17)
        Me.Label5.TabIndex = 77
        Me.Label5.Text = "Secure"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(242, 44)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(31, 17)
        Me.Label2.TabIndex = 85
        Me.Label2.Text = "SSH"
        '
        'chkSecureConnection
        '
        Me.chkSecureConnection.AutoSize = True
        Me.chkSecureConnection.Location = New System.Drawing.Point(99, 71)
        Me.chkSecureConnection.Name = "chkSecureConnection"
        Me.chkSecureConnection.Size = New System.Drawing.Size(248, 21)
        Me.chkSecureConnection.TabIndex = 83
        Me.chkSecureConnection.Text = "Use a Secure Connection for transfers"
        Me.chkSecureConnection.UseVisualStyleBackColor = True
        '
        'nudSSHPort
        '
        Me.nudSSHPort.Location = New System.Drawing.Point(279, 40)
        Me.nudSSHPort.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.nudSSHPort.Name = "nudSSHPort"
        Me.nudSSHPort.Size = New System.Drawing.Size(63, 25)
        Me.nudSSHPort.TabIndex = 86
        Me.nudSSHPort.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.nudSSHPort.Value = New Decimal(New Integer() {22, 0, 0, 0})
        '
        'cboSavedServers
        '
        Me.cboSavedServers.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSavedServers.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cboSavedServers.FormattingEnabled = True
        Me.cboSavedServers.Location = New System.Drawing.Point(99, 215)
        Me.cboSavedServers.Name = "cboSavedServers"
        Me.cboSavedServers.Size = New System.Drawing.Size(445, 25)
        Me.cboSavedServers.TabIndex = 66
        '
        'tpLicensing
        '
        Me.tpLicensing.BackColor = System.Drawing.Color.White
        Me.tpLicensing.Controls.Add(Me.mtbLicDetails)
        Me.tpLicensing.Controls.Add(Me.mtbActivation)
        Me.tpLicensing.Controls.Add(Me.chkUseProxy)
        Me.tpLicensing.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tpLicensing.ImageIndex = 2
        Me.tpLicensing.Location = New System.Drawing.Point(154, 4)
        Me.tpLicensing.Name = "tpLicensing"
        Me.tpLicensing.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.tpLicensing.Size = New System.Drawing.Size(838, 562)
        Me.tpLicensing.TabIndex = 4
        Me.tpLicensing.Text = "Licensing"
        Me.tpLicensing.ToolTipText = "Manage your License."
        '
        'mtbLicDetails
        '
        Me.mtbLicDetails.Controls.Add(Me.tpLicDetails)
        Me.mtbLicDetails.Dock = System.Windows.Forms.DockStyle.Top
        Me.mtbLicDetails.FontWeight = MetroFramework.MetroTabControlWeight.Bold
        Me.mtbLicDetails.Location = New System.Drawing.Point(3, 150)
        Me.mtbLicDetails.Name = "mtbLicDetails"
        Me.mtbLicDetails.SelectedIndex = 0
        Me.mtbLicDetails.Size = New System.Drawing.Size(835, 207)
        Me.mtbLicDetails.TabIndex = 106
        Me.mtbLicDetails.UseSelectable = True
        '
        'tpLicDetails
        '
        Me.tpLicDetails.BackColor = System.Drawing.Color.White
        Me.tpLicDetails.Controls.Add(Me.lblExpiring)
        Me.tpLicDetails.Controls.Add(Me.txtREgistrantName)
        Me.tpLicDetails.Controls.Add(Me.Label16)
        Me.tpLicDetails.Controls.Add(Me.txtExpiry)
        Me.tpLicDetails.Controls.Add(Me.Label15)
        Me.tpLicDetails.Controls.Add(Me.Label7)
        Me.tpLicDetails.Controls.Add(Me.Label8)
        Me.tpLicDetails.Controls.Add(Me.LinkLabel1)
        Me.tpLicDetails.Controls.Add(Me.txtCompany)
        Me.tpLicDetails.HorizontalScrollbarBarColor = True
        Me.tpLicDetails.HorizontalScrollbarHighlightOnWheel = False
        Me.tpLicDetails.HorizontalScrollbarSize = 10
        Me.tpLicDetails.Location = New System.Drawing.Point(4, 38)
        Me.tpLicDetails.Name = "tpLicDetails"
        Me.tpLicDetails.Size = New System.Drawing.Size(827, 165)
        Me.tpLicDetails.TabIndex = 0
        Me.tpLicDetails.Text = "Details"
        Me.tpLicDetails.VerticalScrollbarBarColor = True
        Me.tpLicDetails.VerticalScrollbarHighlightOnWheel = False
        Me.tpLicDetails.VerticalScrollbarSize = 10
        '
        'lblExpiring
        '
        Me.lblExpiring.AutoSize = True
        Me.lblExpiring.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExpiring.ForeColor = System.Drawing.Color.OrangeRed
        Me.lblExpiring.Location = New System.Drawing.Point(485, 76)
        Me.lblExpiring.Name = "lblExpiring"
        Me.lblExpiring.Size = New System.Drawing.Size(167, 17)
        Me.lblExpiring.TabIndex = 43
        Me.lblExpiring.Text = "Only {0} Days remaining !"
        Me.lblExpiring.Visible = False
        '
        'txtREgistrantName
        '
        Me.txtREgistrantName.CueBannerText = "Full name of the Registrant shown here."
        Me.txtREgistrantName.Location = New System.Drawing.Point(126, 11)
        Me.txtREgistrantName.Name = "txtREgistrantName"
        Me.txtREgistrantName.ReadOnly = True
        Me.txtREgistrantName.Size = New System.Drawing.Size(526, 25)
        Me.txtREgistrantName.TabIndex = 30
        '
        'Label16
        '
        Me.Label16.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(123, 132)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(529, 27)
        Me.Label16.TabIndex = 42
        Me.Label16.Text = "This page provides access to Product Information and Licensing (New and Renewals)" &
    ""
        '
        'txtExpiry
        '
        Me.txtExpiry.CueBannerText = "You expiry Date will be shown here."
        Me.txtExpiry.Location = New System.Drawing.Point(126, 73)
        Me.txtExpiry.Name = "txtExpiry"
        Me.txtExpiry.ReadOnly = True
        Me.txtExpiry.Size = New System.Drawing.Size(353, 25)
        Me.txtExpiry.TabIndex = 29
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(3, 76)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(43, 17)
        Me.Label15.TabIndex = 41
        Me.Label15.Text = "Expiry"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(3, 14)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(106, 17)
        Me.Label7.TabIndex = 31
        Me.Label7.Text = "Registrant Name"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(3, 45)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(102, 17)
        Me.Label8.TabIndex = 33
        Me.Label8.Text = "Company Name"
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Location = New System.Drawing.Point(123, 112)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(295, 17)
        Me.LinkLabel1.TabIndex = 35
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "Click here to visit the Obmeno Product Page online"
        '
        'txtCompany
        '
        Me.txtCompany.CueBannerText = "Registered company name will be shown here."
        Me.txtCompany.Location = New System.Drawing.Point(126, 42)
        Me.txtCompany.Name = "txtCompany"
        Me.txtCompany.ReadOnly = True
        Me.txtCompany.Size = New System.Drawing.Size(526, 25)
        Me.txtCompany.TabIndex = 32
        '
        'mtbActivation
        '
        Me.mtbActivation.Controls.Add(Me.tpActivation)
        Me.mtbActivation.Dock = System.Windows.Forms.DockStyle.Top
        Me.mtbActivation.FontWeight = MetroFramework.MetroTabControlWeight.Bold
        Me.mtbActivation.Location = New System.Drawing.Point(3, 0)
        Me.mtbActivation.Name = "mtbActivation"
        Me.mtbActivation.SelectedIndex = 0
        Me.mtbActivation.Size = New System.Drawing.Size(835, 150)
        Me.mtbActivation.TabIndex = 105
        Me.mtbActivation.UseSelectable = True
        '
        'tpActivation
        '
        Me.tpActivation.BackColor = System.Drawing.Color.White
        Me.tpActivation.Controls.Add(Me.Label11)
        Me.tpActivation.Controls.Add(Me.Label39)
        Me.tpActivation.Controls.Add(Me.lnkAuth)
        Me.tpActivation.Controls.Add(Me.optElite)
        Me.tpActivation.Controls.Add(Me.txtSerNo)
        Me.tpActivation.Controls.Add(Me.optPro)
        Me.tpActivation.Controls.Add(Me.lnklblDeactivate)
        Me.tpActivation.Controls.Add(Me.optBasic)
        Me.tpActivation.HorizontalScrollbarBarColor = True
        Me.tpActivation.HorizontalScrollbarHighlightOnWheel = False
        Me.tpActivation.HorizontalScrollbarSize = 10
        Me.tpActivation.Location = New System.Drawing.Point(4, 38)
        Me.tpActivation.Name = "tpActivation"
        Me.tpActivation.Size = New System.Drawing.Size(827, 108)
        Me.tpActivation.TabIndex = 0
        Me.tpActivation.Text = "Activation"
        Me.tpActivation.VerticalScrollbarBarColor = True
        Me.tpActivation.VerticalScrollbarHighlightOnWheel = False
        Me.tpActivation.VerticalScrollbarSize = 10
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(3, 9)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(82, 17)
        Me.Label11.TabIndex = 36
        Me.Label11.Text = "License Type"
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Location = New System.Drawing.Point(3, 41)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(92, 17)
        Me.Label39.TabIndex = 28
        Me.Label39.Text = "Serial Number"
        '
        'lnkAuth
        '
        Me.lnkAuth.Enabled = False
        Me.lnkAuth.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnkAuth.Image = CType(resources.GetObject("lnkAuth.Image"), System.Drawing.Image)
        Me.lnkAuth.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lnkAuth.Location = New System.Drawing.Point(551, 67)
        Me.lnkAuth.Name = "lnkAuth"
        Me.lnkAuth.Size = New System.Drawing.Size(101, 40)
        Me.lnkAuth.TabIndex = 27
        Me.lnkAuth.TabStop = True
        Me.lnkAuth.Text = "Activate"
        Me.lnkAuth.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'optElite
        '
        Me.optElite.AutoSize = True
        Me.optElite.Location = New System.Drawing.Point(324, 10)
        Me.optElite.Name = "optElite"
        Me.optElite.Size = New System.Drawing.Size(45, 15)
        Me.optElite.TabIndex = 39
        Me.optElite.TabStop = True
        Me.optElite.Text = "Elite"
        Me.optElite.UseSelectable = True
        '
        'txtSerNo
        '
        Me.txtSerNo.CueBannerText = "Enter your serial number here. Then click Activate."
        Me.txtSerNo.Location = New System.Drawing.Point(126, 39)
        Me.txtSerNo.Name = "txtSerNo"
        Me.txtSerNo.Size = New System.Drawing.Size(526, 25)
        Me.txtSerNo.TabIndex = 26
        '
        'optPro
        '
        Me.optPro.AutoSize = True
        Me.optPro.Location = New System.Drawing.Point(203, 10)
        Me.optPro.Name = "optPro"
        Me.optPro.Size = New System.Drawing.Size(87, 15)
        Me.optPro.TabIndex = 38
        Me.optPro.TabStop = True
        Me.optPro.Text = "Professional"
        Me.optPro.UseSelectable = True
        '
        'lnklblDeactivate
        '
        Me.lnklblDeactivate.Enabled = False
        Me.lnklblDeactivate.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnklblDeactivate.Image = CType(resources.GetObject("lnklblDeactivate.Image"), System.Drawing.Image)
        Me.lnklblDeactivate.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lnklblDeactivate.Location = New System.Drawing.Point(431, 67)
        Me.lnklblDeactivate.Name = "lnklblDeactivate"
        Me.lnklblDeactivate.Size = New System.Drawing.Size(114, 40)
        Me.lnklblDeactivate.TabIndex = 34
        Me.lnklblDeactivate.TabStop = True
        Me.lnklblDeactivate.Text = "Deactivate"
        Me.lnklblDeactivate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'optBasic
        '
        Me.optBasic.AutoSize = True
        Me.optBasic.Location = New System.Drawing.Point(126, 10)
        Me.optBasic.Name = "optBasic"
        Me.optBasic.Size = New System.Drawing.Size(50, 15)
        Me.optBasic.TabIndex = 37
        Me.optBasic.TabStop = True
        Me.optBasic.Text = "Basic"
        Me.optBasic.UseSelectable = True
        '
        'chkUseProxy
        '
        Me.chkUseProxy.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkUseProxy.AutoSize = True
        Me.chkUseProxy.Location = New System.Drawing.Point(-1072, 57)
        Me.chkUseProxy.Name = "chkUseProxy"
        Me.chkUseProxy.Size = New System.Drawing.Size(252, 21)
        Me.chkUseProxy.TabIndex = 40
        Me.chkUseProxy.Text = "My connection requires a Proxy Server"
        Me.chkUseProxy.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(246, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.Panel1.Controls.Add(Me.picObmeno)
        Me.Panel1.Controls.Add(Me.picMelvevan)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(996, 78)
        Me.Panel1.TabIndex = 45
        '
        'picObmeno
        '
        Me.picObmeno.Dock = System.Windows.Forms.DockStyle.Left
        Me.picObmeno.Image = CType(resources.GetObject("picObmeno.Image"), System.Drawing.Image)
        Me.picObmeno.Location = New System.Drawing.Point(0, 0)
        Me.picObmeno.Name = "picObmeno"
        Me.picObmeno.Size = New System.Drawing.Size(500, 78)
        Me.picObmeno.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picObmeno.TabIndex = 46
        Me.picObmeno.TabStop = False
        '
        'picMelvevan
        '
        Me.picMelvevan.Dock = System.Windows.Forms.DockStyle.Right
        Me.picMelvevan.Image = CType(resources.GetObject("picMelvevan.Image"), System.Drawing.Image)
        Me.picMelvevan.Location = New System.Drawing.Point(743, 0)
        Me.picMelvevan.Name = "picMelvevan"
        Me.picMelvevan.Size = New System.Drawing.Size(253, 78)
        Me.picMelvevan.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picMelvevan.TabIndex = 0
        Me.picMelvevan.TabStop = False
        '
        'MetroLabel1
        '
        Me.MetroLabel1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.MetroLabel1.AutoSize = True
        Me.MetroLabel1.FontSize = MetroFramework.MetroLabelSize.Tall
        Me.MetroLabel1.Location = New System.Drawing.Point(303, 13)
        Me.MetroLabel1.Name = "MetroLabel1"
        Me.MetroLabel1.Size = New System.Drawing.Size(216, 25)
        Me.MetroLabel1.TabIndex = 8
        Me.MetroLabel1.Text = "Data backed up / migrated"
        '
        'MetroLabel2
        '
        Me.MetroLabel2.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.MetroLabel2.AutoSize = True
        Me.MetroLabel2.FontSize = MetroFramework.MetroLabelSize.Tall
        Me.MetroLabel2.FontWeight = MetroFramework.MetroLabelWeight.Regular
        Me.MetroLabel2.Location = New System.Drawing.Point(363, 64)
        Me.MetroLabel2.Name = "MetroLabel2"
        Me.MetroLabel2.Size = New System.Drawing.Size(96, 25)
        Me.MetroLabel2.TabIndex = 9
        Me.MetroLabel2.Text = "Checking..."
        '
        'MetroLabel3
        '
        Me.MetroLabel3.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.MetroLabel3.AutoSize = True
        Me.MetroLabel3.FontSize = MetroFramework.MetroLabelSize.Tall
        Me.MetroLabel3.FontWeight = MetroFramework.MetroLabelWeight.Regular
        Me.MetroLabel3.Location = New System.Drawing.Point(639, 64)
        Me.MetroLabel3.Name = "MetroLabel3"
        Me.MetroLabel3.Size = New System.Drawing.Size(96, 25)
        Me.MetroLabel3.TabIndex = 11
        Me.MetroLabel3.Text = "Checking..."
        '
        'MetroLabel4
        '
        Me.MetroLabel4.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.MetroLabel4.AutoSize = True
        Me.MetroLabel4.FontSize = MetroFramework.MetroLabelSize.Tall
        Me.MetroLabel4.Location = New System.Drawing.Point(594, 13)
        Me.MetroLabel4.Name = "MetroLabel4"
        Me.MetroLabel4.Size = New System.Drawing.Size(186, 25)
        Me.MetroLabel4.TabIndex = 10
        Me.MetroLabel4.Text = "Time spent processing "
        '
        'MetroLabel5
        '
        Me.MetroLabel5.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.MetroLabel5.AutoSize = True
        Me.MetroLabel5.FontSize = MetroFramework.MetroLabelSize.Tall
        Me.MetroLabel5.Location = New System.Drawing.Point(34, 13)
        Me.MetroLabel5.Name = "MetroLabel5"
        Me.MetroLabel5.Size = New System.Drawing.Size(206, 25)
        Me.MetroLabel5.TabIndex = 12
        Me.MetroLabel5.Text = "Number of Jobs executed"
        '
        'MetroLabel6
        '
        Me.MetroLabel6.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.MetroLabel6.AutoSize = True
        Me.MetroLabel6.FontSize = MetroFramework.MetroLabelSize.Tall
        Me.MetroLabel6.FontWeight = MetroFramework.MetroLabelWeight.Regular
        Me.MetroLabel6.Location = New System.Drawing.Point(89, 64)
        Me.MetroLabel6.Name = "MetroLabel6"
        Me.MetroLabel6.Size = New System.Drawing.Size(96, 25)
        Me.MetroLabel6.TabIndex = 13
        Me.MetroLabel6.Text = "Checking..."
        '
        'mtbMain
        '
        Me.mtbMain.Controls.Add(Me.mtpMain)
        Me.mtbMain.Dock = System.Windows.Forms.DockStyle.Top
        Me.mtbMain.FontWeight = MetroFramework.MetroTabControlWeight.Bold
        Me.mtbMain.Location = New System.Drawing.Point(3, 0)
        Me.mtbMain.Name = "mtbMain"
        Me.mtbMain.SelectedIndex = 0
        Me.mtbMain.Size = New System.Drawing.Size(835, 182)
        Me.mtbMain.TabIndex = 106
        Me.mtbMain.UseSelectable = True
        '
        'mtpMain
        '
        Me.mtpMain.BackColor = System.Drawing.Color.White
        Me.mtpMain.Controls.Add(Me.MetroLabel7)
        Me.mtpMain.HorizontalScrollbarBarColor = True
        Me.mtpMain.HorizontalScrollbarHighlightOnWheel = False
        Me.mtpMain.HorizontalScrollbarSize = 10
        Me.mtpMain.Location = New System.Drawing.Point(4, 38)
        Me.mtpMain.Name = "mtpMain"
        Me.mtpMain.Padding = New System.Windows.Forms.Padding(10)
        Me.mtpMain.Size = New System.Drawing.Size(827, 140)
        Me.mtpMain.TabIndex = 0
        Me.mtpMain.Text = "Welcome"
        Me.mtpMain.VerticalScrollbarBarColor = True
        Me.mtpMain.VerticalScrollbarHighlightOnWheel = False
        Me.mtpMain.VerticalScrollbarSize = 10
        '
        'mtcStats
        '
        Me.mtcStats.Controls.Add(Me.mtpStats)
        Me.mtcStats.Dock = System.Windows.Forms.DockStyle.Top
        Me.mtcStats.FontWeight = MetroFramework.MetroTabControlWeight.Bold
        Me.mtcStats.Location = New System.Drawing.Point(3, 182)
        Me.mtcStats.Name = "mtcStats"
        Me.mtcStats.SelectedIndex = 0
        Me.mtcStats.Size = New System.Drawing.Size(835, 147)
        Me.mtcStats.TabIndex = 107
        Me.mtcStats.UseSelectable = True
        '
        'mtpStats
        '
        Me.mtpStats.BackColor = System.Drawing.Color.White
        Me.mtpStats.Controls.Add(Me.tlpStats)
        Me.mtpStats.HorizontalScrollbarBarColor = True
        Me.mtpStats.HorizontalScrollbarHighlightOnWheel = False
        Me.mtpStats.HorizontalScrollbarSize = 10
        Me.mtpStats.Location = New System.Drawing.Point(4, 38)
        Me.mtpStats.Name = "mtpStats"
        Me.mtpStats.Padding = New System.Windows.Forms.Padding(1)
        Me.mtpStats.Size = New System.Drawing.Size(827, 105)
        Me.mtpStats.TabIndex = 0
        Me.mtpStats.Text = "Statistics"
        Me.mtpStats.VerticalScrollbarBarColor = True
        Me.mtpStats.VerticalScrollbarHighlightOnWheel = False
        Me.mtpStats.VerticalScrollbarSize = 10
        '
        'tlpStats
        '
        Me.tlpStats.ColumnCount = 3
        Me.tlpStats.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.tlpStats.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33334!))
        Me.tlpStats.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33334!))
        Me.tlpStats.Controls.Add(Me.MetroLabel5, 0, 0)
        Me.tlpStats.Controls.Add(Me.MetroLabel6, 0, 1)
        Me.tlpStats.Controls.Add(Me.MetroLabel1, 1, 0)
        Me.tlpStats.Controls.Add(Me.MetroLabel4, 2, 0)
        Me.tlpStats.Controls.Add(Me.MetroLabel2, 1, 1)
        Me.tlpStats.Controls.Add(Me.MetroLabel3, 2, 1)
        Me.tlpStats.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpStats.Location = New System.Drawing.Point(1, 1)
        Me.tlpStats.Name = "tlpStats"
        Me.tlpStats.RowCount = 2
        Me.tlpStats.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpStats.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpStats.Size = New System.Drawing.Size(825, 103)
        Me.tlpStats.TabIndex = 14
        '
        'mtcVersion
        '
        Me.mtcVersion.Controls.Add(Me.mtpVersion)
        Me.mtcVersion.Dock = System.Windows.Forms.DockStyle.Top
        Me.mtcVersion.FontWeight = MetroFramework.MetroTabControlWeight.Bold
        Me.mtcVersion.Location = New System.Drawing.Point(3, 329)
        Me.mtcVersion.Name = "mtcVersion"
        Me.mtcVersion.SelectedIndex = 0
        Me.mtcVersion.Size = New System.Drawing.Size(835, 112)
        Me.mtcVersion.TabIndex = 108
        Me.mtcVersion.UseSelectable = True
        '
        'mtpVersion
        '
        Me.mtpVersion.BackColor = System.Drawing.Color.White
        Me.mtpVersion.Controls.Add(Me.clDownloadLatest)
        Me.mtpVersion.HorizontalScrollbarBarColor = True
        Me.mtpVersion.HorizontalScrollbarHighlightOnWheel = False
        Me.mtpVersion.HorizontalScrollbarSize = 10
        Me.mtpVersion.Location = New System.Drawing.Point(4, 38)
        Me.mtpVersion.Name = "mtpVersion"
        Me.mtpVersion.Size = New System.Drawing.Size(827, 70)
        Me.mtpVersion.TabIndex = 0
        Me.mtpVersion.Text = "Version"
        Me.mtpVersion.VerticalScrollbarBarColor = True
        Me.mtpVersion.VerticalScrollbarHighlightOnWheel = False
        Me.mtpVersion.VerticalScrollbarSize = 10
        '
        'mtcBackupJobs
        '
        Me.mtcBackupJobs.Controls.Add(Me.mtpBackupJobs)
        Me.mtcBackupJobs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mtcBackupJobs.FontWeight = MetroFramework.MetroTabControlWeight.Bold
        Me.mtcBackupJobs.Location = New System.Drawing.Point(3, 0)
        Me.mtcBackupJobs.Name = "mtcBackupJobs"
        Me.mtcBackupJobs.SelectedIndex = 0
        Me.mtcBackupJobs.Size = New System.Drawing.Size(835, 562)
        Me.mtcBackupJobs.TabIndex = 107
        Me.mtcBackupJobs.UseSelectable = True
        '
        'mtpBackupJobs
        '
        Me.mtpBackupJobs.BackColor = System.Drawing.Color.White
        Me.mtpBackupJobs.Controls.Add(Me.ucJobList)
        Me.mtpBackupJobs.HorizontalScrollbarBarColor = True
        Me.mtpBackupJobs.HorizontalScrollbarHighlightOnWheel = False
        Me.mtpBackupJobs.HorizontalScrollbarSize = 10
        Me.mtpBackupJobs.Location = New System.Drawing.Point(4, 38)
        Me.mtpBackupJobs.Name = "mtpBackupJobs"
        Me.mtpBackupJobs.Padding = New System.Windows.Forms.Padding(1)
        Me.mtpBackupJobs.Size = New System.Drawing.Size(827, 520)
        Me.mtpBackupJobs.TabIndex = 0
        Me.mtpBackupJobs.Text = "Backup Jobs"
        Me.mtpBackupJobs.VerticalScrollbarBarColor = True
        Me.mtpBackupJobs.VerticalScrollbarHighlightOnWheel = False
        Me.mtpBackupJobs.VerticalScrollbarSize = 10
        '
        'mtcMigJobs
        '
        Me.mtcMigJobs.Controls.Add(Me.mtpMigJobs)
        Me.mtcMigJobs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mtcMigJobs.FontWeight = MetroFramework.MetroTabControlWeight.Bold
        Me.mtcMigJobs.Location = New System.Drawing.Point(3, 0)
        Me.mtcMigJobs.Name = "mtcMigJobs"
        Me.mtcMigJobs.SelectedIndex = 0
        Me.mtcMigJobs.Size = New System.Drawing.Size(835, 562)
        Me.mtcMigJobs.TabIndex = 107
        Me.mtcMigJobs.UseSelectable = True
        '
        'mtpMigJobs
        '
        Me.mtpMigJobs.BackColor = System.Drawing.Color.White
        Me.mtpMigJobs.Controls.Add(Me.ucMigJobs)
        Me.mtpMigJobs.HorizontalScrollbarBarColor = True
        Me.mtpMigJobs.HorizontalScrollbarHighlightOnWheel = False
        Me.mtpMigJobs.HorizontalScrollbarSize = 10
        Me.mtpMigJobs.Location = New System.Drawing.Point(4, 38)
        Me.mtpMigJobs.Name = "mtpMigJobs"
        Me.mtpMigJobs.Padding = New System.Windows.Forms.Padding(1)
        Me.mtpMigJobs.Size = New System.Drawing.Size(827, 520)
        Me.mtpMigJobs.TabIndex = 0
        Me.mtpMigJobs.Text = "Migration Jobs"
        Me.mtpMigJobs.VerticalScrollbarBarColor = True
        Me.mtpMigJobs.VerticalScrollbarHighlightOnWheel = False
        Me.mtpMigJobs.VerticalScrollbarSize = 10
        '
        'mtcRestore
        '
        Me.mtcRestore.Controls.Add(Me.mtpRestore)
        Me.mtcRestore.Dock = System.Windows.Forms.DockStyle.Top
        Me.mtcRestore.FontWeight = MetroFramework.MetroTabControlWeight.Bold
        Me.mtcRestore.Location = New System.Drawing.Point(3, 0)
        Me.mtcRestore.Name = "mtcRestore"
        Me.mtcRestore.SelectedIndex = 0
        Me.mtcRestore.Size = New System.Drawing.Size(835, 182)
        Me.mtcRestore.TabIndex = 108
        Me.mtcRestore.UseSelectable = True
        '
        'mtpRestore
        '
        Me.mtpRestore.BackColor = System.Drawing.Color.White
        Me.mtpRestore.HorizontalScrollbarBarColor = True
        Me.mtpRestore.HorizontalScrollbarHighlightOnWheel = False
        Me.mtpRestore.HorizontalScrollbarSize = 10
        Me.mtpRestore.Location = New System.Drawing.Point(4, 38)
        Me.mtpRestore.Name = "mtpRestore"
        Me.mtpRestore.Padding = New System.Windows.Forms.Padding(1)
        Me.mtpRestore.Size = New System.Drawing.Size(827, 140)
        Me.mtpRestore.TabIndex = 0
        Me.mtpRestore.Text = "Restore"
        Me.mtpRestore.VerticalScrollbarBarColor = True
        Me.mtpRestore.VerticalScrollbarHighlightOnWheel = False
        Me.mtpRestore.VerticalScrollbarSize = 10
        '
        'MetroLabel7
        '
        Me.MetroLabel7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MetroLabel7.FontSize = MetroFramework.MetroLabelSize.Tall
        Me.MetroLabel7.Location = New System.Drawing.Point(10, 10)
        Me.MetroLabel7.Name = "MetroLabel7"
        Me.MetroLabel7.Size = New System.Drawing.Size(807, 120)
        Me.MetroLabel7.TabIndex = 13
        Me.MetroLabel7.Text = "Thank you for choosing Obmeno to manage the important task of safe guarding your V" &
    "irtual Environments."
        Me.MetroLabel7.WrapToLine = True
        '
        'ucJobList
        '
        Me.ucJobList.BackColor = System.Drawing.Color.White
        Me.ucJobList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ucJobList.Location = New System.Drawing.Point(1, 1)
        Me.ucJobList.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ucJobList.Name = "ucJobList"
        Me.ucJobList.Size = New System.Drawing.Size(825, 518)
        Me.ucJobList.TabIndex = 3
        '
        'ucMigJobs
        '
        Me.ucMigJobs.BackColor = System.Drawing.Color.White
        Me.ucMigJobs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ucMigJobs.Location = New System.Drawing.Point(1, 1)
        Me.ucMigJobs.Name = "ucMigJobs"
        Me.ucMigJobs.Size = New System.Drawing.Size(825, 518)
        Me.ucMigJobs.TabIndex = 2
        '
        'ucEmailDefaults
        '
        Me.ucEmailDefaults.BackColor = System.Drawing.Color.White
        Me.ucEmailDefaults.EncryptedPassword = "GBSN8GHjPjI="
        Me.ucEmailDefaults.FromAddress = ""
        Me.ucEmailDefaults.Location = New System.Drawing.Point(3, 9)
        Me.ucEmailDefaults.Margin = New System.Windows.Forms.Padding(3, 9, 3, 9)
        Me.ucEmailDefaults.Name = "ucEmailDefaults"
        Me.ucEmailDefaults.Padding = New System.Windows.Forms.Padding(0, 0, 92, 0)
        Me.ucEmailDefaults.Port = 25
        Me.ucEmailDefaults.ShowDefaultsButton = False
        Me.ucEmailDefaults.Size = New System.Drawing.Size(671, 191)
        Me.ucEmailDefaults.SMTPServer = ""
        Me.ucEmailDefaults.TabIndex = 96
        Me.ucEmailDefaults.UserName = ""
        Me.ucEmailDefaults.UseSSL = False
        '
        'frmObmeno2
        '
        Me.MetroStyleExtender1.SetApplyMetroTheme(Me, True)
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(996, 670)
        Me.Controls.Add(Me.tbMain)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmObmeno2"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Welcome to Obmeno"
        Me.tbMain.ResumeLayout(False)
        Me.tpHome.ResumeLayout(False)
        Me.tpBackup.ResumeLayout(False)
        Me.tpRestore.ResumeLayout(False)
        Me.tpMigrate.ResumeLayout(False)
        Me.tpSettings.ResumeLayout(False)
        Me.tbOther.ResumeLayout(False)
        Me.MetroTabPage2.ResumeLayout(False)
        Me.MetroTabPage2.PerformLayout()
        Me.tcEmail.ResumeLayout(False)
        Me.MetroTabPage3.ResumeLayout(False)
        Me.MetroTabPage3.PerformLayout()
        Me.MetroTabControl1.ResumeLayout(False)
        Me.MetroTabPage1.ResumeLayout(False)
        Me.MetroTabPage1.PerformLayout()
        CType(Me.nudPort, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudSecurePort, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudSSHPort, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpLicensing.ResumeLayout(False)
        Me.tpLicensing.PerformLayout()
        Me.mtbLicDetails.ResumeLayout(False)
        Me.tpLicDetails.ResumeLayout(False)
        Me.tpLicDetails.PerformLayout()
        Me.mtbActivation.ResumeLayout(False)
        Me.tpActivation.ResumeLayout(False)
        Me.tpActivation.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        CType(Me.picObmeno, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picMelvevan, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mtbMain.ResumeLayout(False)
        Me.mtpMain.ResumeLayout(False)
        Me.mtcStats.ResumeLayout(False)
        Me.mtpStats.ResumeLayout(False)
        Me.tlpStats.ResumeLayout(False)
        Me.tlpStats.PerformLayout()
        Me.mtcVersion.ResumeLayout(False)
        Me.mtpVersion.ResumeLayout(False)
        Me.mtcBackupJobs.ResumeLayout(False)
        Me.mtpBackupJobs.ResumeLayout(False)
        Me.mtcMigJobs.ResumeLayout(False)
        Me.mtpMigJobs.ResumeLayout(False)
        Me.mtcRestore.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents il32 As System.Windows.Forms.ImageList
    Friend WithEvents tbMain As Melvevan.Libraries.VelviTia.CommonControls.DotNetTabBar
    Friend WithEvents tpBackup As System.Windows.Forms.TabPage
    Friend WithEvents tpRestore As System.Windows.Forms.TabPage
    Friend WithEvents tpMigrate As System.Windows.Forms.TabPage
    Friend WithEvents tpLicensing As System.Windows.Forms.TabPage
    Friend WithEvents tpHome As System.Windows.Forms.TabPage
    Friend WithEvents ucJobList As JobList
    Friend WithEvents ucMigJobs As JobList
    Private WithEvents lblExpiring As System.Windows.Forms.Label
    Private WithEvents Label16 As System.Windows.Forms.Label
    Private WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents chkUseProxy As System.Windows.Forms.CheckBox
    Friend WithEvents optElite As MetroFramework.Controls.MetroRadioButton
    Friend WithEvents optPro As MetroFramework.Controls.MetroRadioButton
    Friend WithEvents optBasic As MetroFramework.Controls.MetroRadioButton
    Private WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Private WithEvents lnklblDeactivate As System.Windows.Forms.LinkLabel
    Friend WithEvents txtSerNo As WindowsFormsAero.TextBox
    Private WithEvents lnkAuth As System.Windows.Forms.LinkLabel
    Private WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents txtCompany As WindowsFormsAero.TextBox
    Private WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtREgistrantName As WindowsFormsAero.TextBox
    Private WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtExpiry As WindowsFormsAero.TextBox
    Friend WithEvents tpSettings As System.Windows.Forms.TabPage
    Friend WithEvents LabeledDivider3 As WindowsFormsAero.LabeledDivider
    Friend WithEvents txtSecondaryEmailAddress As WindowsFormsAero.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtPrimaryEmailAddress As WindowsFormsAero.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents ucEmailDefaults As Obmeno.ucEmailDefaults
    Protected WithEvents btnBrowsePath As WindowsFormsAero.Button
    Protected WithEvents btnResetPath As WindowsFormsAero.Button
    Protected WithEvents txtJobPath As WindowsFormsAero.TextBox
    Protected WithEvents Label18 As System.Windows.Forms.Label
    Protected WithEvents Label13 As System.Windows.Forms.Label
    Protected WithEvents Label14 As System.Windows.Forms.Label
    Protected WithEvents txtSSHUserName As WindowsFormsAero.TextBox
    Protected WithEvents txtSSHPassword As WindowsFormsAero.TextBox
    Protected WithEvents Label1 As System.Windows.Forms.Label
    Protected WithEvents Label2 As System.Windows.Forms.Label
    Protected WithEvents nudSSHPort As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkSecureConnection As System.Windows.Forms.CheckBox
    Protected WithEvents Label5 As System.Windows.Forms.Label
    Protected WithEvents txtUserName As WindowsFormsAero.TextBox
    Protected WithEvents nudSecurePort As System.Windows.Forms.NumericUpDown
    Protected WithEvents nudPort As System.Windows.Forms.NumericUpDown
    Protected WithEvents Label4 As System.Windows.Forms.Label
    Protected WithEvents btnTest As WindowsFormsAero.Button
    Protected WithEvents txtPassword As WindowsFormsAero.TextBox
    Protected WithEvents txtServer As WindowsFormsAero.TextBox
    Protected WithEvents Label3 As System.Windows.Forms.Label
    Protected WithEvents Label9 As System.Windows.Forms.Label
    Protected WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents cmdDeleteServer As WindowsFormsAero.Button
    Friend WithEvents cmdAddServer As WindowsFormsAero.Button
    Friend WithEvents cboSavedServers As WindowsFormsAero.ComboBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents MetroTabControl1 As MetroFramework.Controls.MetroTabControl
    Friend WithEvents MetroTabPage1 As MetroFramework.Controls.MetroTabPage
    Friend WithEvents tbOther As MetroFramework.Controls.MetroTabControl
    Friend WithEvents MetroTabPage2 As MetroFramework.Controls.MetroTabPage
    Friend WithEvents MetroStyleExtender1 As MetroFramework.Components.MetroStyleExtender
    Friend WithEvents tcEmail As MetroFramework.Controls.MetroTabControl
    Friend WithEvents MetroTabPage3 As MetroFramework.Controls.MetroTabPage
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents mtbActivation As MetroFramework.Controls.MetroTabControl
    Friend WithEvents tpActivation As MetroFramework.Controls.MetroTabPage
    Friend WithEvents mtbLicDetails As MetroFramework.Controls.MetroTabControl
    Friend WithEvents tpLicDetails As MetroFramework.Controls.MetroTabPage
    Friend WithEvents clDownloadLatest As WindowsFormsAero.CommandLink
    Friend WithEvents picMelvevan As System.Windows.Forms.PictureBox
    Friend WithEvents picObmeno As System.Windows.Forms.PictureBox
    Friend WithEvents MetroLabel2 As MetroFramework.Controls.MetroLabel
    Friend WithEvents MetroLabel1 As MetroFramework.Controls.MetroLabel
    Friend WithEvents MetroLabel3 As MetroFramework.Controls.MetroLabel
    Friend WithEvents MetroLabel4 As MetroFramework.Controls.MetroLabel
    Friend WithEvents MetroLabel6 As MetroFramework.Controls.MetroLabel
    Friend WithEvents MetroLabel5 As MetroFramework.Controls.MetroLabel
    Friend WithEvents mtcVersion As MetroFramework.Controls.MetroTabControl
    Friend WithEvents mtpVersion As MetroFramework.Controls.MetroTabPage
    Friend WithEvents mtcStats As MetroFramework.Controls.MetroTabControl
    Friend WithEvents mtpStats As MetroFramework.Controls.MetroTabPage
    Friend WithEvents tlpStats As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents mtbMain As MetroFramework.Controls.MetroTabControl
    Friend WithEvents mtpMain As MetroFramework.Controls.MetroTabPage
    Friend WithEvents mtcBackupJobs As MetroFramework.Controls.MetroTabControl
    Friend WithEvents mtpBackupJobs As MetroFramework.Controls.MetroTabPage
    Friend WithEvents mtcRestore As MetroFramework.Controls.MetroTabControl
    Friend WithEvents mtpRestore As MetroFramework.Controls.MetroTabPage
    Friend WithEvents mtcMigJobs As MetroFramework.Controls.MetroTabControl
    Friend WithEvents mtpMigJobs As MetroFramework.Controls.MetroTabPage
    Friend WithEvents MetroLabel7 As MetroFramework.Controls.MetroLabel
End Class
End Namespace
