Namespace Obmeno
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JobWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(JobWizard))
        Me.wiz = New AeroWizard.WizardControl()
        Me.wpServer = New AeroWizard.WizardPage()
        Me.ucServerDetails = New Obmeno.ucServerDetails()
        Me.wpMachines = New AeroWizard.WizardPage()
        Me.ucVMList = New Obmeno.VMList()
        Me.wpControlType = New AeroWizard.WizardPage()
        Me.KryptonLabel2 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Label10 = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.chkPreRetention = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.nudRetentionCount = New System.Windows.Forms.NumericUpDown()
        Me.Label7 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.ucBackupLocationType = New Obmeno.ucBackupLocationType()
        Me.wpObmenoBackupOptions = New AeroWizard.WizardPage()
        Me.KryptonLabel3 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.cboBackupLocation = New ComponentFactory.Krypton.Toolkit.KryptonComboBox()
        Me.Label15 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.nudMaxKilobytesPerSecond = New System.Windows.Forms.NumericUpDown()
        Me.chkLimitBandwidth = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.nudMaxDiffFiles = New System.Windows.Forms.NumericUpDown()
        Me.lblMaxDiff = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblBackupType = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.chkDifferentialBackup = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.cmdLocationBrowse = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Label5 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.txtBackupAppend = New WindowsFormsAero.TextBox()
        Me.cmsPath = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AddMachineNameToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddVMMachineToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddPathSeparatorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddJobNameToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddGroupNameToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddDateToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.YearToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MonthToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DayToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DayOfWeekToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DayOfWeekToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.DayOfYearToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CustomDateMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.KryptonWrapLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.wpPreProcessingOptions = New AeroWizard.WizardPage()
        Me.ucPreBackupOptions = New Obmeno.ucPreProcessingOptions()
        Me.wpServerBackupOptions = New AeroWizard.WizardPage()
        Me.cboServerLocation = New ComponentFactory.Krypton.Toolkit.KryptonComboBox()
        Me.cmdServerBrowse = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.txtServerSubDir = New WindowsFormsAero.TextBox()
        Me.Label6 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.cmdMountTest = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.txtLocationUserName = New WindowsFormsAero.TextBox()
        Me.txtLocationPassword = New WindowsFormsAero.TextBox()
        Me.Label24 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Label25 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Label23 = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.cboLocationType = New ComponentFactory.Krypton.Toolkit.KryptonComboBox()
        Me.Label22 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Label21 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.wpCompression = New AeroWizard.WizardPage()
        Me.lnkAdvCompr2 = New ComponentFactory.Krypton.Toolkit.KryptonLinkLabel()
        Me.Label2 = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.optPreCompPostComp = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
        Me.lnkAdvCompr1 = New ComponentFactory.Krypton.Toolkit.KryptonLinkLabel()
        Me.Label34 = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.Label33 = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.optNoPreCompPostComp = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
        Me.optPreCompNoPostComp = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
        Me.Label32 = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.optNoPreCompNoPostComp = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
        Me.wpPreTasks = New AeroWizard.WizardPage()
        Me.ucPreTasks = New Obmeno.ucTaskList()
        Me.wpPostTask = New AeroWizard.WizardPage()
        Me.ucPostTasks = New Obmeno.ucTaskList()
        Me.wpSchedule = New AeroWizard.WizardPage()
        Me.ucSchedule = New Obmeno.JobSchedule()
        Me.wpEmail = New AeroWizard.WizardPage()
        Me.ucJobEmailSettings = New Obmeno.ucJobEmailSettings()
        Me.wpDone = New AeroWizard.WizardPage()
        Me.kcboGroups = New ComponentFactory.Krypton.Toolkit.KryptonComboBox()
        Me.Label8 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lstMachines = New System.Windows.Forms.ListBox()
        Me.Label14 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.txtDescription = New WindowsFormsAero.TextBox()
        Me.Label12 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.txtJobName = New WindowsFormsAero.TextBox()
        Me.Label11 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.cmsLocations = New System.Windows.Forms.ContextMenuStrip(Me.components)
        CType(Me.wiz, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.wpServer.SuspendLayout()
        Me.wpMachines.SuspendLayout()
        Me.wpControlType.SuspendLayout()
        CType(Me.nudRetentionCount, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.wpObmenoBackupOptions.SuspendLayout()
        CType(Me.cboBackupLocation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudMaxKilobytesPerSecond, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudMaxDiffFiles, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmsPath.SuspendLayout()
        Me.wpPreProcessingOptions.SuspendLayout()
        Me.wpServerBackupOptions.SuspendLayout()
        CType(Me.cboServerLocation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboLocationType, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.wpCompression.SuspendLayout()
        Me.wpPreTasks.SuspendLayout()
        Me.wpPostTask.SuspendLayout()
        Me.wpSchedule.SuspendLayout()
        Me.wpEmail.SuspendLayout()
        Me.wpDone.SuspendLayout()
        CType(Me.kcboGroups, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'wiz
        '
        Me.wiz.BackColor = System.Drawing.Color.White
        Me.wiz.ClassicStyle = AeroWizard.WizardClassicStyle.WinXP
        Me.wiz.Dock = System.Windows.Forms.DockStyle.Fill
        Me.wiz.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.wiz.Location = New System.Drawing.Point(0, 0)
        Me.wiz.Name = "wiz"
        Me.wiz.Pages.Add(Me.wpServer)
        Me.wiz.Pages.Add(Me.wpMachines)
        Me.wiz.Pages.Add(Me.wpControlType)
        Me.wiz.Pages.Add(Me.wpObmenoBackupOptions)
        Me.wiz.Pages.Add(Me.wpServerBackupOptions)
        Me.wiz.Pages.Add(Me.wpPreProcessingOptions)
        Me.wiz.Pages.Add(Me.wpCompression)
        Me.wiz.Pages.Add(Me.wpPreTasks)
        Me.wiz.Pages.Add(Me.wpPostTask)
        Me.wiz.Pages.Add(Me.wpSchedule)
        Me.wiz.Pages.Add(Me.wpEmail)
        Me.wiz.Pages.Add(Me.wpDone)
        Me.wiz.ShowProgressInTaskbarIcon = True
        Me.wiz.Size = New System.Drawing.Size(554, 532)
        Me.wiz.SuppressParentFormCaptionSync = True
        Me.wiz.SuppressParentFormIconSync = True
        Me.wiz.TabIndex = 0
        Me.wiz.Title = "Obmeno Job Definition"
        Me.wiz.TitleIcon = CType(resources.GetObject("wiz.TitleIcon"), System.Drawing.Icon)
        '
        'wpServer
        '
        Me.wpServer.Controls.Add(Me.ucServerDetails)
        Me.wpServer.Name = "wpServer"
        Me.wpServer.Size = New System.Drawing.Size(507, 378)
        Me.wpServer.TabIndex = 1
        Me.wpServer.Text = "Server Details"
        '
        'ucServerDetails
        '
        Me.ucServerDetails.Dock = System.Windows.Forms.DockStyle.Top
        Me.ucServerDetails.Location = New System.Drawing.Point(0, 0)
        Me.ucServerDetails.Name = "ucServerDetails"
        Me.ucServerDetails.Padding = New System.Windows.Forms.Padding(0, 0, 70, 0)
        Me.ucServerDetails.Password = ""
        Me.ucServerDetails.Port = 80
        Me.ucServerDetails.Server = ""
        Me.ucServerDetails.Size = New System.Drawing.Size(507, 244)
        Me.ucServerDetails.SSHPassword = ""
        Me.ucServerDetails.SSHPort = 22
        Me.ucServerDetails.SSHUsername = ""
        Me.ucServerDetails.TabIndex = 20
        Me.ucServerDetails.Username = ""
        '
        'wpMachines
        '
        Me.wpMachines.AllowNext = False
        Me.wpMachines.Controls.Add(Me.ucVMList)
        Me.wpMachines.Name = "wpMachines"
        Me.wpMachines.Size = New System.Drawing.Size(507, 378)
        Me.wpMachines.TabIndex = 2
        Me.wpMachines.Text = "Virtual Machine Selection"
        '
        'ucVMList
        '
        Me.ucVMList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ucVMList.DynamicFilter = ""
        Me.ucVMList.Location = New System.Drawing.Point(0, 0)
        Me.ucVMList.Name = "ucVMList"
        Me.ucVMList.Size = New System.Drawing.Size(507, 378)
        Me.ucVMList.TabIndex = 40
        '
        'wpControlType
        '
        Me.wpControlType.Controls.Add(Me.KryptonLabel2)
        Me.wpControlType.Controls.Add(Me.Label10)
        Me.wpControlType.Controls.Add(Me.chkPreRetention)
        Me.wpControlType.Controls.Add(Me.nudRetentionCount)
        Me.wpControlType.Controls.Add(Me.Label7)
        Me.wpControlType.Controls.Add(Me.ucBackupLocationType)
        Me.wpControlType.Name = "wpControlType"
        Me.wpControlType.Size = New System.Drawing.Size(507, 378)
        Me.wpControlType.TabIndex = 10
        Me.wpControlType.Text = "Control Type"
        '
        'KryptonLabel2
        '
        Me.KryptonLabel2.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldControl
        Me.KryptonLabel2.Location = New System.Drawing.Point(0, 239)
        Me.KryptonLabel2.Name = "KryptonLabel2"
        Me.KryptonLabel2.Size = New System.Drawing.Size(68, 20)
        Me.KryptonLabel2.TabIndex = 77
        Me.KryptonLabel2.Values.Text = "Retention"
        '
        'Label10
        '
        Me.Label10.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label10.AutoSize = False
        Me.Label10.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Italic)
        Me.Label10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(91, Byte), Integer))
        Me.Label10.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.ItalicControl
        Me.Label10.Location = New System.Drawing.Point(41, 321)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(452, 40)
        Me.Label10.Text = "Use this option when disk space is at a premium or your storage medium has built " &
    "in retention. It will remove old backups before creating the new one."
        '
        'chkPreRetention
        '
        Me.chkPreRetention.Location = New System.Drawing.Point(23, 294)
        Me.chkPreRetention.Name = "chkPreRetention"
        Me.chkPreRetention.Size = New System.Drawing.Size(248, 20)
        Me.chkPreRetention.TabIndex = 76
        Me.chkPreRetention.Values.Text = "Apply retention rules BEFORE processing. "
        '
        'nudRetentionCount
        '
        Me.nudRetentionCount.Location = New System.Drawing.Point(224, 265)
        Me.nudRetentionCount.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.nudRetentionCount.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudRetentionCount.Name = "nudRetentionCount"
        Me.nudRetentionCount.Size = New System.Drawing.Size(60, 23)
        Me.nudRetentionCount.TabIndex = 74
        Me.nudRetentionCount.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(20, 265)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(198, 20)
        Me.Label7.TabIndex = 75
        Me.Label7.Values.Text = "Number of full backups/snapshots"
        '
        'ucBackupLocationType
        '
        Me.ucBackupLocationType.Dock = System.Windows.Forms.DockStyle.Top
        Me.ucBackupLocationType.Location = New System.Drawing.Point(0, 0)
        Me.ucBackupLocationType.Name = "ucBackupLocationType"
        Me.ucBackupLocationType.Size = New System.Drawing.Size(507, 234)
        Me.ucBackupLocationType.SnapshotOnly = False
        Me.ucBackupLocationType.TabIndex = 0
        Me.ucBackupLocationType.ObmenoExportedFile = True
        Me.ucBackupLocationType.XenServerExportedFile = False
        '
        'wpObmenoBackupOptions
        '
        Me.wpObmenoBackupOptions.Controls.Add(Me.KryptonLabel3)
        Me.wpObmenoBackupOptions.Controls.Add(Me.KryptonLabel1)
        Me.wpObmenoBackupOptions.Controls.Add(Me.cboBackupLocation)
        Me.wpObmenoBackupOptions.Controls.Add(Me.Label15)
        Me.wpObmenoBackupOptions.Controls.Add(Me.nudMaxKilobytesPerSecond)
        Me.wpObmenoBackupOptions.Controls.Add(Me.chkLimitBandwidth)
        Me.wpObmenoBackupOptions.Controls.Add(Me.nudMaxDiffFiles)
        Me.wpObmenoBackupOptions.Controls.Add(Me.lblMaxDiff)
        Me.wpObmenoBackupOptions.Controls.Add(Me.lblBackupType)
        Me.wpObmenoBackupOptions.Controls.Add(Me.chkDifferentialBackup)
        Me.wpObmenoBackupOptions.Controls.Add(Me.cmdLocationBrowse)
        Me.wpObmenoBackupOptions.Controls.Add(Me.Label5)
        Me.wpObmenoBackupOptions.Controls.Add(Me.txtBackupAppend)
        Me.wpObmenoBackupOptions.Controls.Add(Me.KryptonWrapLabel1)
        Me.wpObmenoBackupOptions.Name = "wpObmenoBackupOptions"
        Me.wpObmenoBackupOptions.NextPage = Me.wpPreProcessingOptions
        Me.wpObmenoBackupOptions.Size = New System.Drawing.Size(507, 378)
        Me.wpObmenoBackupOptions.TabIndex = 3
        Me.wpObmenoBackupOptions.Text = "Backup Options"
        '
        'KryptonLabel3
        '
        Me.KryptonLabel3.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldControl
        Me.KryptonLabel3.Location = New System.Drawing.Point(3, 32)
        Me.KryptonLabel3.Name = "KryptonLabel3"
        Me.KryptonLabel3.Size = New System.Drawing.Size(86, 20)
        Me.KryptonLabel3.TabIndex = 78
        Me.KryptonLabel3.Values.Text = "Sub Location"
        '
        'KryptonLabel1
        '
        Me.KryptonLabel1.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldControl
        Me.KryptonLabel1.Location = New System.Drawing.Point(2, 160)
        Me.KryptonLabel1.Name = "KryptonLabel1"
        Me.KryptonLabel1.Size = New System.Drawing.Size(117, 20)
        Me.KryptonLabel1.TabIndex = 64
        Me.KryptonLabel1.Values.Text = "Advanced Options"
        '
        'cboBackupLocation
        '
        Me.cboBackupLocation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboBackupLocation.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cboBackupLocation.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.FileSystemDirectories
        Me.cboBackupLocation.DropDownWidth = 342
        Me.cboBackupLocation.FormattingEnabled = True
        Me.cboBackupLocation.Location = New System.Drawing.Point(102, 5)
        Me.cboBackupLocation.Name = "cboBackupLocation"
        Me.cboBackupLocation.Size = New System.Drawing.Size(364, 21)
        Me.cboBackupLocation.TabIndex = 1
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(185, 213)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(39, 20)
        Me.Label15.TabIndex = 44
        Me.Label15.Values.Text = "Mb/s"
        '
        'nudMaxKilobytesPerSecond
        '
        Me.nudMaxKilobytesPerSecond.Enabled = False
        Me.nudMaxKilobytesPerSecond.Location = New System.Drawing.Point(119, 212)
        Me.nudMaxKilobytesPerSecond.Maximum = New Decimal(New Integer() {100000000, 0, 0, 0})
        Me.nudMaxKilobytesPerSecond.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudMaxKilobytesPerSecond.Name = "nudMaxKilobytesPerSecond"
        Me.nudMaxKilobytesPerSecond.Size = New System.Drawing.Size(66, 23)
        Me.nudMaxKilobytesPerSecond.TabIndex = 43
        Me.nudMaxKilobytesPerSecond.ThousandsSeparator = True
        Me.nudMaxKilobytesPerSecond.Value = New Decimal(New Integer() {50, 0, 0, 0})
        '
        'chkLimitBandwidth
        '
        Me.chkLimitBandwidth.Location = New System.Drawing.Point(102, 186)
        Me.chkLimitBandwidth.Name = "chkLimitBandwidth"
        Me.chkLimitBandwidth.Size = New System.Drawing.Size(112, 20)
        Me.chkLimitBandwidth.TabIndex = 42
        Me.chkLimitBandwidth.Values.Text = "Limit Bandwidth"
        '
        'nudMaxDiffFiles
        '
        Me.nudMaxDiffFiles.Enabled = False
        Me.nudMaxDiffFiles.Location = New System.Drawing.Point(253, 121)
        Me.nudMaxDiffFiles.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.nudMaxDiffFiles.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudMaxDiffFiles.Name = "nudMaxDiffFiles"
        Me.nudMaxDiffFiles.Size = New System.Drawing.Size(60, 23)
        Me.nudMaxDiffFiles.TabIndex = 38
        Me.nudMaxDiffFiles.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'lblMaxDiff
        '
        Me.lblMaxDiff.Enabled = False
        Me.lblMaxDiff.Location = New System.Drawing.Point(99, 122)
        Me.lblMaxDiff.Name = "lblMaxDiff"
        Me.lblMaxDiff.Size = New System.Drawing.Size(155, 20)
        Me.lblMaxDiff.TabIndex = 39
        Me.lblMaxDiff.Values.Text = "Maximum Differential Files"
        '
        'lblBackupType
        '
        Me.lblBackupType.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldControl
        Me.lblBackupType.Location = New System.Drawing.Point(4, 93)
        Me.lblBackupType.Name = "lblBackupType"
        Me.lblBackupType.Size = New System.Drawing.Size(77, 20)
        Me.lblBackupType.TabIndex = 37
        Me.lblBackupType.Values.Text = "Differential"
        '
        'chkDifferentialBackup
        '
        Me.chkDifferentialBackup.Location = New System.Drawing.Point(102, 93)
        Me.chkDifferentialBackup.Name = "chkDifferentialBackup"
        Me.chkDifferentialBackup.Size = New System.Drawing.Size(170, 20)
        Me.chkDifferentialBackup.TabIndex = 36
        Me.chkDifferentialBackup.Values.Text = "Create Differential Backups"
        '
        'cmdLocationBrowse
        '
        Me.cmdLocationBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdLocationBrowse.Location = New System.Drawing.Point(472, 3)
        Me.cmdLocationBrowse.Name = "cmdLocationBrowse"
        Me.cmdLocationBrowse.Size = New System.Drawing.Size(26, 24)
        Me.cmdLocationBrowse.TabIndex = 2
        Me.cmdLocationBrowse.Values.Text = "..."
        '
        'Label5
        '
        Me.Label5.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldControl
        Me.Label5.Location = New System.Drawing.Point(3, 5)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(60, 20)
        Me.Label5.TabIndex = 1
        Me.Label5.Values.Text = "Location"
        '
        'txtBackupAppend
        '
        Me.txtBackupAppend.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtBackupAppend.ContextMenuStrip = Me.cmsPath
        Me.txtBackupAppend.CueBannerText = "Append Directories or Tokens"
        Me.txtBackupAppend.Location = New System.Drawing.Point(102, 32)
        Me.txtBackupAppend.Name = "txtBackupAppend"
        Me.txtBackupAppend.ShowCueFocused = True
        Me.txtBackupAppend.Size = New System.Drawing.Size(364, 23)
        Me.txtBackupAppend.TabIndex = 79
        '
        'cmsPath
        '
        Me.cmsPath.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.cmsPath.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddMachineNameToolStripMenuItem, Me.AddVMMachineToolStripMenuItem, Me.AddPathSeparatorToolStripMenuItem, Me.AddJobNameToolStripMenuItem, Me.AddGroupNameToolStripMenuItem, Me.AddDateToolStripMenuItem1})
        Me.cmsPath.Name = "cmsPath"
        Me.cmsPath.Size = New System.Drawing.Size(218, 136)
        '
        'AddMachineNameToolStripMenuItem
        '
        Me.AddMachineNameToolStripMenuItem.Name = "AddMachineNameToolStripMenuItem"
        Me.AddMachineNameToolStripMenuItem.Size = New System.Drawing.Size(217, 22)
        Me.AddMachineNameToolStripMenuItem.Text = "Add Machine Name"
        '
        'AddVMMachineToolStripMenuItem
        '
        Me.AddVMMachineToolStripMenuItem.Name = "AddVMMachineToolStripMenuItem"
        Me.AddVMMachineToolStripMenuItem.Size = New System.Drawing.Size(217, 22)
        Me.AddVMMachineToolStripMenuItem.Text = "Add Virtual Machine Name"
        '
        'AddPathSeparatorToolStripMenuItem
        '
        Me.AddPathSeparatorToolStripMenuItem.Name = "AddPathSeparatorToolStripMenuItem"
        Me.AddPathSeparatorToolStripMenuItem.Size = New System.Drawing.Size(217, 22)
        Me.AddPathSeparatorToolStripMenuItem.Text = "Add Path Separator"
        '
        'AddJobNameToolStripMenuItem
        '
        Me.AddJobNameToolStripMenuItem.Name = "AddJobNameToolStripMenuItem"
        Me.AddJobNameToolStripMenuItem.Size = New System.Drawing.Size(217, 22)
        Me.AddJobNameToolStripMenuItem.Text = "Add Job Name"
        '
        'AddGroupNameToolStripMenuItem
        '
        Me.AddGroupNameToolStripMenuItem.Name = "AddGroupNameToolStripMenuItem"
        Me.AddGroupNameToolStripMenuItem.Size = New System.Drawing.Size(217, 22)
        Me.AddGroupNameToolStripMenuItem.Text = "Add Group Name"
        '
        'AddDateToolStripMenuItem1
        '
        Me.AddDateToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.YearToolStripMenuItem, Me.MonthToolStripMenuItem, Me.DayToolStripMenuItem, Me.DayOfWeekToolStripMenuItem, Me.DayOfWeekToolStripMenuItem1, Me.DayOfYearToolStripMenuItem, Me.CustomDateMenuItem})
        Me.AddDateToolStripMenuItem1.Image = CType(resources.GetObject("AddDateToolStripMenuItem1.Image"), System.Drawing.Image)
        Me.AddDateToolStripMenuItem1.Name = "AddDateToolStripMenuItem1"
        Me.AddDateToolStripMenuItem1.Size = New System.Drawing.Size(217, 22)
        Me.AddDateToolStripMenuItem1.Text = "Add Date"
        '
        'YearToolStripMenuItem
        '
        Me.YearToolStripMenuItem.Name = "YearToolStripMenuItem"
        Me.YearToolStripMenuItem.Size = New System.Drawing.Size(283, 22)
        Me.YearToolStripMenuItem.Text = "Year"
        '
        'MonthToolStripMenuItem
        '
        Me.MonthToolStripMenuItem.Name = "MonthToolStripMenuItem"
        Me.MonthToolStripMenuItem.Size = New System.Drawing.Size(283, 22)
        Me.MonthToolStripMenuItem.Text = "Month"
        '
        'DayToolStripMenuItem
        '
        Me.DayToolStripMenuItem.Name = "DayToolStripMenuItem"
        Me.DayToolStripMenuItem.Size = New System.Drawing.Size(283, 22)
        Me.DayToolStripMenuItem.Text = "Day (Name)"
        '
        'DayOfWeekToolStripMenuItem
        '
        Me.DayOfWeekToolStripMenuItem.Name = "DayOfWeekToolStripMenuItem"
        Me.DayOfWeekToolStripMenuItem.Size = New System.Drawing.Size(283, 22)
        Me.DayOfWeekToolStripMenuItem.Text = "Day (Number)"
        '
        'DayOfWeekToolStripMenuItem1
        '
        Me.DayOfWeekToolStripMenuItem1.Name = "DayOfWeekToolStripMenuItem1"
        Me.DayOfWeekToolStripMenuItem1.Size = New System.Drawing.Size(283, 22)
        Me.DayOfWeekToolStripMenuItem1.Text = "Day of Week"
        '
        'DayOfYearToolStripMenuItem
        '
        Me.DayOfYearToolStripMenuItem.Name = "DayOfYearToolStripMenuItem"
        Me.DayOfYearToolStripMenuItem.Size = New System.Drawing.Size(283, 22)
        Me.DayOfYearToolStripMenuItem.Text = "Day of Year"
        '
        'CustomDateMenuItem
        '
        Me.CustomDateMenuItem.Name = "CustomDateMenuItem"
        Me.CustomDateMenuItem.Size = New System.Drawing.Size(283, 22)
        Me.CustomDateMenuItem.Text = "Custom (%dd-MMM-yyyy hh:mm:ss%)"
        '
        'KryptonWrapLabel1
        '
        Me.KryptonWrapLabel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.KryptonWrapLabel1.AutoSize = False
        Me.KryptonWrapLabel1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Italic)
        Me.KryptonWrapLabel1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(91, Byte), Integer))
        Me.KryptonWrapLabel1.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.ItalicControl
        Me.KryptonWrapLabel1.Location = New System.Drawing.Point(102, 58)
        Me.KryptonWrapLabel1.Name = "KryptonWrapLabel1"
        Me.KryptonWrapLabel1.Size = New System.Drawing.Size(364, 26)
        Me.KryptonWrapLabel1.Text = "Right click in the box above for Location Append options."
        '
        'wpPreProcessingOptions
        '
        Me.wpPreProcessingOptions.Controls.Add(Me.ucPreBackupOptions)
        Me.wpPreProcessingOptions.Name = "wpPreProcessingOptions"
        Me.wpPreProcessingOptions.Size = New System.Drawing.Size(507, 378)
        Me.wpPreProcessingOptions.TabIndex = 9
        Me.wpPreProcessingOptions.Text = "Pre-Backup Options"
        '
        'ucPreBackupOptions
        '
        Me.ucPreBackupOptions.ActionBeforeSnapshot = Obmeno.Core.Jobs.VMSettings.eVMActionBeforeSnapshotting.IgnoreStatus
        Me.ucPreBackupOptions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ucPreBackupOptions.DoNotSnapshotHalted = False
        Me.ucPreBackupOptions.Location = New System.Drawing.Point(0, 0)
        Me.ucPreBackupOptions.MaximumSize = New System.Drawing.Size(507, 377)
        Me.ucPreBackupOptions.MinimumSize = New System.Drawing.Size(507, 377)
        Me.ucPreBackupOptions.Name = "ucPreBackupOptions"
        Me.ucPreBackupOptions.Size = New System.Drawing.Size(507, 377)
        Me.ucPreBackupOptions.SnapshotType = Obmeno.Core.Jobs.VMSettings.eSnapshotType.VSS
        Me.ucPreBackupOptions.TabIndex = 2
        '
        'wpServerBackupOptions
        '
        Me.wpServerBackupOptions.Controls.Add(Me.cboServerLocation)
        Me.wpServerBackupOptions.Controls.Add(Me.cmdServerBrowse)
        Me.wpServerBackupOptions.Controls.Add(Me.txtServerSubDir)
        Me.wpServerBackupOptions.Controls.Add(Me.Label6)
        Me.wpServerBackupOptions.Controls.Add(Me.cmdMountTest)
        Me.wpServerBackupOptions.Controls.Add(Me.txtLocationUserName)
        Me.wpServerBackupOptions.Controls.Add(Me.txtLocationPassword)
        Me.wpServerBackupOptions.Controls.Add(Me.Label24)
        Me.wpServerBackupOptions.Controls.Add(Me.Label25)
        Me.wpServerBackupOptions.Controls.Add(Me.Label23)
        Me.wpServerBackupOptions.Controls.Add(Me.cboLocationType)
        Me.wpServerBackupOptions.Controls.Add(Me.Label22)
        Me.wpServerBackupOptions.Controls.Add(Me.Label21)
        Me.wpServerBackupOptions.Name = "wpServerBackupOptions"
        Me.wpServerBackupOptions.Size = New System.Drawing.Size(507, 378)
        Me.wpServerBackupOptions.TabIndex = 11
        Me.wpServerBackupOptions.Text = "Backup Options"
        '
        'cboServerLocation
        '
        Me.cboServerLocation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboServerLocation.DropDownWidth = 345
        Me.cboServerLocation.FormattingEnabled = True
        Me.cboServerLocation.Location = New System.Drawing.Point(100, 29)
        Me.cboServerLocation.Name = "cboServerLocation"
        Me.cboServerLocation.Size = New System.Drawing.Size(359, 21)
        Me.cboServerLocation.TabIndex = 1
        '
        'cmdServerBrowse
        '
        Me.cmdServerBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdServerBrowse.Location = New System.Drawing.Point(465, 27)
        Me.cmdServerBrowse.Name = "cmdServerBrowse"
        Me.cmdServerBrowse.Size = New System.Drawing.Size(26, 25)
        Me.cmdServerBrowse.TabIndex = 79
        Me.cmdServerBrowse.Values.Text = "..."
        '
        'txtServerSubDir
        '
        Me.txtServerSubDir.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtServerSubDir.ContextMenuStrip = Me.cmsPath
        Me.txtServerSubDir.CueBannerText = "Append Directories or Tokens"
        Me.txtServerSubDir.Location = New System.Drawing.Point(100, 148)
        Me.txtServerSubDir.Name = "txtServerSubDir"
        Me.txtServerSubDir.ShowCueFocused = True
        Me.txtServerSubDir.Size = New System.Drawing.Size(391, 23)
        Me.txtServerSubDir.TabIndex = 77
        '
        'Label6
        '
        Me.Label6.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldControl
        Me.Label6.Location = New System.Drawing.Point(1, 148)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(86, 20)
        Me.Label6.TabIndex = 76
        Me.Label6.Values.Text = "Sub Location"
        '
        'cmdMountTest
        '
        Me.cmdMountTest.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdMountTest.Location = New System.Drawing.Point(397, 177)
        Me.cmdMountTest.Name = "cmdMountTest"
        Me.cmdMountTest.Size = New System.Drawing.Size(94, 50)
        Me.cmdMountTest.TabIndex = 74
        Me.cmdMountTest.Values.Image = CType(resources.GetObject("cmdMountTest.Values.Image"), System.Drawing.Image)
        Me.cmdMountTest.Values.Text = "Test"
        '
        'txtLocationUserName
        '
        Me.txtLocationUserName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtLocationUserName.CueBannerText = "User Name"
        Me.txtLocationUserName.Location = New System.Drawing.Point(100, 177)
        Me.txtLocationUserName.Name = "txtLocationUserName"
        Me.txtLocationUserName.ShowCueFocused = True
        Me.txtLocationUserName.Size = New System.Drawing.Size(291, 23)
        Me.txtLocationUserName.TabIndex = 54
        '
        'txtLocationPassword
        '
        Me.txtLocationPassword.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtLocationPassword.CueBannerText = "Password"
        Me.txtLocationPassword.Location = New System.Drawing.Point(100, 206)
        Me.txtLocationPassword.Name = "txtLocationPassword"
        Me.txtLocationPassword.ShowCueFocused = True
        Me.txtLocationPassword.Size = New System.Drawing.Size(291, 23)
        Me.txtLocationPassword.TabIndex = 56
        Me.txtLocationPassword.UseSystemPasswordChar = True
        '
        'Label24
        '
        Me.Label24.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldControl
        Me.Label24.Location = New System.Drawing.Point(1, 207)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(66, 20)
        Me.Label24.TabIndex = 55
        Me.Label24.Values.Text = "Password"
        '
        'Label25
        '
        Me.Label25.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldControl
        Me.Label25.Location = New System.Drawing.Point(1, 177)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(36, 20)
        Me.Label25.TabIndex = 53
        Me.Label25.Values.Text = "User"
        '
        'Label23
        '
        Me.Label23.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label23.AutoSize = False
        Me.Label23.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Italic)
        Me.Label23.ForeColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(91, Byte), Integer))
        Me.Label23.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.ItalicControl
        Me.Label23.Location = New System.Drawing.Point(97, 55)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(394, 90)
        Me.Label23.Text = resources.GetString("Label23.Text")
        '
        'cboLocationType
        '
        Me.cboLocationType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboLocationType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLocationType.DropDownWidth = 377
        Me.cboLocationType.FormattingEnabled = True
        Me.cboLocationType.Items.AddRange(New Object() {"Common Internet File System (CIFS)", "Network File System (NFS)", "Storage Repositories / Mount Points"})
        Me.cboLocationType.Location = New System.Drawing.Point(100, 0)
        Me.cboLocationType.Name = "cboLocationType"
        Me.cboLocationType.Size = New System.Drawing.Size(391, 21)
        Me.cboLocationType.TabIndex = 51
        '
        'Label22
        '
        Me.Label22.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldControl
        Me.Label22.Location = New System.Drawing.Point(1, 0)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(92, 20)
        Me.Label22.TabIndex = 6
        Me.Label22.Values.Text = "Location Type"
        '
        'Label21
        '
        Me.Label21.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldControl
        Me.Label21.Location = New System.Drawing.Point(1, 29)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(60, 20)
        Me.Label21.TabIndex = 4
        Me.Label21.Values.Text = "Location"
        '
        'wpCompression
        '
        Me.wpCompression.Controls.Add(Me.lnkAdvCompr2)
        Me.wpCompression.Controls.Add(Me.Label2)
        Me.wpCompression.Controls.Add(Me.optPreCompPostComp)
        Me.wpCompression.Controls.Add(Me.lnkAdvCompr1)
        Me.wpCompression.Controls.Add(Me.Label34)
        Me.wpCompression.Controls.Add(Me.Label33)
        Me.wpCompression.Controls.Add(Me.optNoPreCompPostComp)
        Me.wpCompression.Controls.Add(Me.optPreCompNoPostComp)
        Me.wpCompression.Controls.Add(Me.Label32)
        Me.wpCompression.Controls.Add(Me.optNoPreCompNoPostComp)
        Me.wpCompression.Name = "wpCompression"
        Me.wpCompression.Size = New System.Drawing.Size(507, 378)
        Me.wpCompression.TabIndex = 12
        Me.wpCompression.Text = "Compression"
        '
        'lnkAdvCompr2
        '
        Me.lnkAdvCompr2.Location = New System.Drawing.Point(305, 316)
        Me.lnkAdvCompr2.Name = "lnkAdvCompr2"
        Me.lnkAdvCompr2.Size = New System.Drawing.Size(186, 20)
        Me.lnkAdvCompr2.TabIndex = 97
        Me.lnkAdvCompr2.Values.Text = "Advanced Compression Settings"
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = False
        Me.Label2.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Italic)
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(91, Byte), Integer))
        Me.Label2.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.ItalicControl
        Me.Label2.Location = New System.Drawing.Point(19, 263)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(473, 50)
        Me.Label2.Text = resources.GetString("Label2.Text")
        '
        'optPreCompPostComp
        '
        Me.optPreCompPostComp.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optPreCompPostComp.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldControl
        Me.optPreCompPostComp.Location = New System.Drawing.Point(1, 240)
        Me.optPreCompPostComp.Name = "optPreCompPostComp"
        Me.optPreCompPostComp.Size = New System.Drawing.Size(227, 20)
        Me.optPreCompPostComp.TabIndex = 95
        Me.optPreCompPostComp.Values.Text = "Client && Server Based Compression"
        '
        'lnkAdvCompr1
        '
        Me.lnkAdvCompr1.Location = New System.Drawing.Point(305, 136)
        Me.lnkAdvCompr1.Name = "lnkAdvCompr1"
        Me.lnkAdvCompr1.Size = New System.Drawing.Size(186, 20)
        Me.lnkAdvCompr1.TabIndex = 94
        Me.lnkAdvCompr1.Values.Text = "Advanced Compression Settings"
        '
        'Label34
        '
        Me.Label34.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label34.AutoSize = False
        Me.Label34.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Italic)
        Me.Label34.ForeColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(91, Byte), Integer))
        Me.Label34.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.ItalicControl
        Me.Label34.Location = New System.Drawing.Point(19, 187)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(473, 41)
        Me.Label34.Text = "Favours lower bandwidth networks and capable servers. Creates small ‘.xva’ forma" &
    "t files. Applies pressure to the Server CPU usage."
        '
        'Label33
        '
        Me.Label33.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label33.AutoSize = False
        Me.Label33.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Italic)
        Me.Label33.ForeColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(91, Byte), Integer))
        Me.Label33.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.ItalicControl
        Me.Label33.Location = New System.Drawing.Point(19, 94)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(473, 39)
        Me.Label33.Text = "Favours fast networks and capable clients. The second fastest method creates smal" &
    "ler files in ‘.obmeno’ format. Applies pressure to the Client CPU usage."
        '
        'optNoPreCompPostComp
        '
        Me.optNoPreCompPostComp.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optNoPreCompPostComp.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldControl
        Me.optNoPreCompPostComp.Location = New System.Drawing.Point(3, 71)
        Me.optNoPreCompPostComp.Name = "optNoPreCompPostComp"
        Me.optNoPreCompPostComp.Size = New System.Drawing.Size(173, 20)
        Me.optNoPreCompPostComp.TabIndex = 91
        Me.optNoPreCompPostComp.Values.Text = "Client Based Compression"
        '
        'optPreCompNoPostComp
        '
        Me.optPreCompNoPostComp.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optPreCompNoPostComp.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldControl
        Me.optPreCompNoPostComp.Location = New System.Drawing.Point(1, 162)
        Me.optPreCompNoPostComp.Name = "optPreCompNoPostComp"
        Me.optPreCompNoPostComp.Size = New System.Drawing.Size(176, 20)
        Me.optPreCompNoPostComp.TabIndex = 90
        Me.optPreCompNoPostComp.Values.Text = "Server Based Compression"
        '
        'Label32
        '
        Me.Label32.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label32.AutoSize = False
        Me.Label32.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Italic)
        Me.Label32.ForeColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(91, Byte), Integer))
        Me.Label32.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.ItalicControl
        Me.Label32.Location = New System.Drawing.Point(18, 23)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(473, 48)
        Me.Label32.Text = "Favours fast networks, generally the fastest way to produce a backup but creates " &
    "larger backup files. Little requirement on Server or Client CPU usage"
        '
        'optNoPreCompNoPostComp
        '
        Me.optNoPreCompNoPostComp.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optNoPreCompNoPostComp.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldControl
        Me.optNoPreCompNoPostComp.Location = New System.Drawing.Point(1, 0)
        Me.optNoPreCompNoPostComp.Name = "optNoPreCompNoPostComp"
        Me.optNoPreCompNoPostComp.Size = New System.Drawing.Size(119, 20)
        Me.optNoPreCompNoPostComp.TabIndex = 88
        Me.optNoPreCompNoPostComp.Values.Text = "No Compression"
        '
        'wpPreTasks
        '
        Me.wpPreTasks.Controls.Add(Me.ucPreTasks)
        Me.wpPreTasks.Name = "wpPreTasks"
        Me.wpPreTasks.Size = New System.Drawing.Size(507, 378)
        Me.wpPreTasks.TabIndex = 6
        Me.wpPreTasks.Text = "Pre-Backup Tasks"
        '
        'ucPreTasks
        '
        Me.ucPreTasks.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ucPreTasks.Location = New System.Drawing.Point(0, 0)
        Me.ucPreTasks.Name = "ucPreTasks"
        Me.ucPreTasks.Processes = CType(resources.GetObject("ucPreTasks.Processes"), System.Collections.Generic.List(Of String))
        Me.ucPreTasks.Size = New System.Drawing.Size(507, 378)
        Me.ucPreTasks.TabIndex = 0
        '
        'wpPostTask
        '
        Me.wpPostTask.Controls.Add(Me.ucPostTasks)
        Me.wpPostTask.Name = "wpPostTask"
        Me.wpPostTask.Size = New System.Drawing.Size(507, 378)
        Me.wpPostTask.TabIndex = 7
        Me.wpPostTask.Text = "Post-Backup Tasks"
        '
        'ucPostTasks
        '
        Me.ucPostTasks.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ucPostTasks.Location = New System.Drawing.Point(0, 0)
        Me.ucPostTasks.Name = "ucPostTasks"
        Me.ucPostTasks.Processes = CType(resources.GetObject("ucPostTasks.Processes"), System.Collections.Generic.List(Of String))
        Me.ucPostTasks.Size = New System.Drawing.Size(507, 378)
        Me.ucPostTasks.TabIndex = 0
        '
        'wpSchedule
        '
        Me.wpSchedule.Controls.Add(Me.ucSchedule)
        Me.wpSchedule.Name = "wpSchedule"
        Me.wpSchedule.Size = New System.Drawing.Size(507, 378)
        Me.wpSchedule.TabIndex = 4
        Me.wpSchedule.Text = "Schedule"
        '
        'ucSchedule
        '
        Me.ucSchedule.BackColor = System.Drawing.Color.Transparent
        Me.ucSchedule.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ucSchedule.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ucSchedule.Location = New System.Drawing.Point(0, 0)
        Me.ucSchedule.Name = "ucSchedule"
        Me.ucSchedule.Size = New System.Drawing.Size(507, 378)
        Me.ucSchedule.TabIndex = 2
        '
        'wpEmail
        '
        Me.wpEmail.Controls.Add(Me.ucJobEmailSettings)
        Me.wpEmail.Name = "wpEmail"
        Me.wpEmail.Size = New System.Drawing.Size(507, 378)
        Me.wpEmail.TabIndex = 8
        Me.wpEmail.Text = "Email Options"
        '
        'ucJobEmailSettings
        '
        Me.ucJobEmailSettings.BackColor = System.Drawing.Color.Transparent
        Me.ucJobEmailSettings.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ucJobEmailSettings.EmailOnlyOnError = False
        Me.ucJobEmailSettings.Location = New System.Drawing.Point(0, 0)
        Me.ucJobEmailSettings.Name = "ucJobEmailSettings"
        Me.ucJobEmailSettings.PrimaryEmailAddress = ""
        Me.ucJobEmailSettings.SecondaryEmailAddress = ""
        Me.ucJobEmailSettings.SendEmails = True
        Me.ucJobEmailSettings.Size = New System.Drawing.Size(507, 378)
        Me.ucJobEmailSettings.TabIndex = 0
        '
        'wpDone
        '
        Me.wpDone.Controls.Add(Me.kcboGroups)
        Me.wpDone.Controls.Add(Me.Label8)
        Me.wpDone.Controls.Add(Me.lstMachines)
        Me.wpDone.Controls.Add(Me.Label14)
        Me.wpDone.Controls.Add(Me.txtDescription)
        Me.wpDone.Controls.Add(Me.Label12)
        Me.wpDone.Controls.Add(Me.txtJobName)
        Me.wpDone.Controls.Add(Me.Label11)
        Me.wpDone.IsFinishPage = True
        Me.wpDone.Name = "wpDone"
        Me.wpDone.Size = New System.Drawing.Size(507, 378)
        Me.wpDone.TabIndex = 5
        Me.wpDone.Text = "Complete"
        '
        'kcboGroups
        '
        Me.kcboGroups.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.kcboGroups.DropDownWidth = 377
        Me.kcboGroups.FormattingEnabled = True
        Me.kcboGroups.Items.AddRange(New Object() {"Common Internet File System (CIFS)", "Network File System (NFS)", "Storage Repositories (ISO or EXT)", "Mount Points"})
        Me.kcboGroups.Location = New System.Drawing.Point(81, 3)
        Me.kcboGroups.Name = "kcboGroups"
        Me.kcboGroups.Size = New System.Drawing.Size(411, 21)
        Me.kcboGroups.TabIndex = 67
        '
        'Label8
        '
        Me.Label8.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldControl
        Me.Label8.Location = New System.Drawing.Point(3, 2)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(47, 20)
        Me.Label8.TabIndex = 64
        Me.Label8.Values.Text = "Group"
        '
        'lstMachines
        '
        Me.lstMachines.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstMachines.FormattingEnabled = True
        Me.lstMachines.ItemHeight = 15
        Me.lstMachines.Location = New System.Drawing.Point(81, 88)
        Me.lstMachines.MultiColumn = True
        Me.lstMachines.Name = "lstMachines"
        Me.lstMachines.Size = New System.Drawing.Size(411, 79)
        Me.lstMachines.TabIndex = 19
        '
        'Label14
        '
        Me.Label14.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldControl
        Me.Label14.Location = New System.Drawing.Point(3, 89)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(65, 20)
        Me.Label14.TabIndex = 18
        Me.Label14.Values.Text = "Machines"
        '
        'txtDescription
        '
        Me.txtDescription.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDescription.CueBannerText = "Enter a short description about the Job here."
        Me.txtDescription.Location = New System.Drawing.Point(81, 59)
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.ShowCueFocused = True
        Me.txtDescription.Size = New System.Drawing.Size(411, 23)
        Me.txtDescription.TabIndex = 17
        '
        'Label12
        '
        Me.Label12.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldControl
        Me.Label12.Location = New System.Drawing.Point(3, 60)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(77, 20)
        Me.Label12.TabIndex = 16
        Me.Label12.Values.Text = "Description"
        '
        'txtJobName
        '
        Me.txtJobName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtJobName.CueBannerText = " Job Name"
        Me.txtJobName.Location = New System.Drawing.Point(81, 30)
        Me.txtJobName.Name = "txtJobName"
        Me.txtJobName.ShowCueFocused = True
        Me.txtJobName.Size = New System.Drawing.Size(411, 23)
        Me.txtJobName.TabIndex = 15
        '
        'Label11
        '
        Me.Label11.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldControl
        Me.Label11.Location = New System.Drawing.Point(3, 31)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(69, 20)
        Me.Label11.TabIndex = 14
        Me.Label11.Values.Text = "Job Name"
        '
        'cmsLocations
        '
        Me.cmsLocations.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.cmsLocations.Name = "cmsLocations"
        Me.cmsLocations.Size = New System.Drawing.Size(61, 4)
        '
        'JobWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(554, 532)
        Me.Controls.Add(Me.wiz)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "JobWizard"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Obmeno Job Wizard"
        CType(Me.wiz, System.ComponentModel.ISupportInitialize).EndInit()
        Me.wpServer.ResumeLayout(False)
        Me.wpMachines.ResumeLayout(False)
        Me.wpControlType.ResumeLayout(False)
        Me.wpControlType.PerformLayout()
        CType(Me.nudRetentionCount, System.ComponentModel.ISupportInitialize).EndInit()
        Me.wpObmenoBackupOptions.ResumeLayout(False)
        Me.wpObmenoBackupOptions.PerformLayout()
        CType(Me.cboBackupLocation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudMaxKilobytesPerSecond, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudMaxDiffFiles, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmsPath.ResumeLayout(False)
        Me.wpPreProcessingOptions.ResumeLayout(False)
        Me.wpServerBackupOptions.ResumeLayout(False)
        Me.wpServerBackupOptions.PerformLayout()
        CType(Me.cboServerLocation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboLocationType, System.ComponentModel.ISupportInitialize).EndInit()
        Me.wpCompression.ResumeLayout(False)
        Me.wpCompression.PerformLayout()
        Me.wpPreTasks.ResumeLayout(False)
        Me.wpPostTask.ResumeLayout(False)
        Me.wpSchedule.ResumeLayout(False)
        Me.wpEmail.ResumeLayout(False)
        Me.wpDone.ResumeLayout(False)
        Me.wpDone.PerformLayout()
        CType(Me.kcboGroups, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents wiz As AeroWizard.WizardControl
    Friend WithEvents wpServer As AeroWizard.WizardPage
    Friend WithEvents wpMachines As AeroWizard.WizardPage
    Friend WithEvents wpObmenoBackupOptions As AeroWizard.WizardPage
    Friend WithEvents cmdLocationBrowse As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents Label5 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents wpSchedule As AeroWizard.WizardPage
    Friend WithEvents wpDone As AeroWizard.WizardPage
    Friend WithEvents txtDescription As WindowsFormsAero.TextBox
    Friend WithEvents Label12 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents txtJobName As WindowsFormsAero.TextBox
    Friend WithEvents Label11 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents wpPostTask As AeroWizard.WizardPage
    Friend WithEvents wpPreTasks As AeroWizard.WizardPage
    Friend WithEvents ucPreTasks As Obmeno.ucTaskList
    Friend WithEvents ucPostTasks As Obmeno.ucTaskList
    Friend WithEvents ucServerDetails As Obmeno.ucServerDetails
    Friend WithEvents lblBackupType As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents chkDifferentialBackup As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Friend WithEvents nudMaxDiffFiles As NumericUpDown
    Friend WithEvents lblMaxDiff As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents wpEmail As AeroWizard.WizardPage
    Friend WithEvents wpPreProcessingOptions As AeroWizard.WizardPage
    Friend WithEvents ucSchedule As Obmeno.JobSchedule
    Friend WithEvents ucVMList As Obmeno.VMList
    Friend WithEvents Label14 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents lstMachines As ListBox
    Friend WithEvents Label15 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents nudMaxKilobytesPerSecond As NumericUpDown
    Friend WithEvents chkLimitBandwidth As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Friend WithEvents wpControlType As AeroWizard.WizardPage
    Friend WithEvents wpServerBackupOptions As AeroWizard.WizardPage
    Friend WithEvents cboLocationType As ComponentFactory.Krypton.Toolkit.KryptonComboBox
    Friend WithEvents Label22 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents Label21 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents Label23 As ComponentFactory.Krypton.Toolkit.KryptonWrapLabel
    Protected WithEvents txtLocationUserName As WindowsFormsAero.TextBox
    Protected WithEvents txtLocationPassword As WindowsFormsAero.TextBox
    Protected WithEvents Label24 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Protected WithEvents Label25 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents ucBackupLocationType As Obmeno.ucBackupLocationType
    Friend WithEvents ucPreBackupOptions As Obmeno.ucPreProcessingOptions
    Protected WithEvents cmdMountTest As ComponentFactory.Krypton.Toolkit.KryptonButton
    Protected WithEvents txtServerSubDir As WindowsFormsAero.TextBox
    Friend WithEvents Label6 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents cmdServerBrowse As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents cmsLocations As ContextMenuStrip
    Friend WithEvents wpCompression As AeroWizard.WizardPage
    Friend WithEvents cboBackupLocation As ComponentFactory.Krypton.Toolkit.KryptonComboBox
    Friend WithEvents cboServerLocation As ComponentFactory.Krypton.Toolkit.KryptonComboBox
    Protected WithEvents Label34 As ComponentFactory.Krypton.Toolkit.KryptonWrapLabel
    Protected WithEvents Label33 As ComponentFactory.Krypton.Toolkit.KryptonWrapLabel
    Protected WithEvents optNoPreCompPostComp As ComponentFactory.Krypton.Toolkit.KryptonRadioButton
    Protected WithEvents optPreCompNoPostComp As ComponentFactory.Krypton.Toolkit.KryptonRadioButton
    Protected WithEvents Label32 As ComponentFactory.Krypton.Toolkit.KryptonWrapLabel
    Protected WithEvents optNoPreCompNoPostComp As ComponentFactory.Krypton.Toolkit.KryptonRadioButton
    Friend WithEvents lnkAdvCompr2 As ComponentFactory.Krypton.Toolkit.KryptonLinkLabel
    Protected WithEvents Label2 As ComponentFactory.Krypton.Toolkit.KryptonWrapLabel
    Protected WithEvents optPreCompPostComp As ComponentFactory.Krypton.Toolkit.KryptonRadioButton
    Friend WithEvents lnkAdvCompr1 As ComponentFactory.Krypton.Toolkit.KryptonLinkLabel
    Friend WithEvents Label8 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents KryptonLabel1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents KryptonLabel2 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents Label10 As ComponentFactory.Krypton.Toolkit.KryptonWrapLabel
    Friend WithEvents chkPreRetention As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Friend WithEvents nudRetentionCount As NumericUpDown
    Friend WithEvents Label7 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents ucJobEmailSettings As ucJobEmailSettings
    Friend WithEvents KryptonLabel3 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Protected WithEvents txtBackupAppend As WindowsFormsAero.TextBox
    Friend WithEvents KryptonWrapLabel1 As ComponentFactory.Krypton.Toolkit.KryptonWrapLabel
    Friend WithEvents cmsPath As ContextMenuStrip
    Friend WithEvents AddVMMachineToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents AddPathSeparatorToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents AddJobNameToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents AddGroupNameToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents AddDateToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents YearToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents MonthToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents DayToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents DayOfWeekToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents DayOfYearToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents CustomDateMenuItem As ToolStripMenuItem
    Friend WithEvents AddMachineNameToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents kcboGroups As ComponentFactory.Krypton.Toolkit.KryptonComboBox
    Friend WithEvents DayOfWeekToolStripMenuItem1 As ToolStripMenuItem
End Class
End Namespace
