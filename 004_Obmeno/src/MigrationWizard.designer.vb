Namespace Obmeno
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MigrationWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MigrationWizard))
        Me.wpDone = New AeroWizard.WizardPage()
        Me.kcboGroups = New ComponentFactory.Krypton.Toolkit.KryptonComboBox()
        Me.KryptonLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lstMachines = New System.Windows.Forms.ListBox()
        Me.KryptonLabel2 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.txtDescription = New WindowsFormsAero.TextBox()
        Me.KryptonLabel3 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.txtJobName = New WindowsFormsAero.TextBox()
        Me.Label11 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.wpEmail = New AeroWizard.WizardPage()
        Me.pnlEmails = New System.Windows.Forms.Panel()
        Me.LabeledDivider1 = New WindowsFormsAero.LabeledDivider()
        Me.ucJobEmailSettings = New Obmeno.ucJobEmailSettings()
        Me.wpServer = New AeroWizard.WizardPage()
        Me.ucSrcServerDetails = New Obmeno.ucServerDetails()
        Me.wpMachines = New AeroWizard.WizardPage()
        Me.ucVMList = New Obmeno.VMList()
        Me.wpDestinationServer = New AeroWizard.WizardPage()
        Me.ucDestServerDetails = New Obmeno.ucServerDetails()
        Me.wpSR = New AeroWizard.WizardPage()
        Me.ucSRList = New Obmeno.SRList()
        Me.wpNetworkMapping = New AeroWizard.WizardPage()
        Me.ucNetworkMappingList = New Obmeno.NetworkMappingList()
        Me.wpPreMigrationOptions = New AeroWizard.WizardPage()
        Me.ucPreBackupOptions = New Obmeno.ucPreProcessingOptions()
        Me.wpMigrationOptions2 = New AeroWizard.WizardPage()
        Me.Label9 = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.Label15 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.nudMaxKilobytesPerSecond = New System.Windows.Forms.NumericUpDown()
        Me.chkLimitBandwidth = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.chkPreserveMAC = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.Label8 = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.wpMigrationOptions3 = New AeroWizard.WizardPage()
        Me.KryptonLabel4 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.chkUseRetention = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.nudRetentionCount = New System.Windows.Forms.NumericUpDown()
        Me.Label2 = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.Label7 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.chkDeleteMachine = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.lblDelete = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.chkShutdown = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.Label5 = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.chkStartAfter = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.Label6 = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.wpSchedule = New AeroWizard.WizardPage()
        Me.ucSchedule = New Obmeno.JobSchedule()
        Me.wiz = New AeroWizard.WizardControl()
        Me.wpDone.SuspendLayout()
        CType(Me.kcboGroups, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.wpEmail.SuspendLayout()
        Me.pnlEmails.SuspendLayout()
        Me.wpServer.SuspendLayout()
        Me.wpMachines.SuspendLayout()
        Me.wpDestinationServer.SuspendLayout()
        Me.wpSR.SuspendLayout()
        Me.wpNetworkMapping.SuspendLayout()
        Me.wpPreMigrationOptions.SuspendLayout()
        Me.wpMigrationOptions2.SuspendLayout()
        CType(Me.nudMaxKilobytesPerSecond, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.wpMigrationOptions3.SuspendLayout()
        CType(Me.nudRetentionCount, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.wpSchedule.SuspendLayout()
        CType(Me.wiz, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'wpDone
        '
        Me.wpDone.Controls.Add(Me.kcboGroups)
        Me.wpDone.Controls.Add(Me.KryptonLabel1)
        Me.wpDone.Controls.Add(Me.lstMachines)
        Me.wpDone.Controls.Add(Me.KryptonLabel2)
        Me.wpDone.Controls.Add(Me.txtDescription)
        Me.wpDone.Controls.Add(Me.KryptonLabel3)
        Me.wpDone.Controls.Add(Me.txtJobName)
        Me.wpDone.Controls.Add(Me.Label11)
        Me.wpDone.IsFinishPage = True
        Me.wpDone.Name = "wpDone"
        Me.wpDone.Size = New System.Drawing.Size(507, 378)
        Me.wpDone.TabIndex = 10
        Me.wpDone.Text = "Complete"
        '
        'kcboGroups
        '
        Me.kcboGroups.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.kcboGroups.DropDownWidth = 377
        Me.kcboGroups.FormattingEnabled = True
        Me.kcboGroups.Items.AddRange(New Object() {"Common Internet File System (CIFS)", "Network File System (NFS)", "Storage Repositories (ISO or EXT)", "Mount Points"})
        Me.kcboGroups.Location = New System.Drawing.Point(79, 2)
        Me.kcboGroups.Name = "kcboGroups"
        Me.kcboGroups.Size = New System.Drawing.Size(419, 21)
        Me.kcboGroups.TabIndex = 79
        '
        'KryptonLabel1
        '
        Me.KryptonLabel1.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalPanel
        Me.KryptonLabel1.Location = New System.Drawing.Point(1, 0)
        Me.KryptonLabel1.Name = "KryptonLabel1"
        Me.KryptonLabel1.Size = New System.Drawing.Size(47, 20)
        Me.KryptonLabel1.TabIndex = 75
        Me.KryptonLabel1.Values.Text = "Group"
        '
        'lstMachines
        '
        Me.lstMachines.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstMachines.FormattingEnabled = True
        Me.lstMachines.ItemHeight = 15
        Me.lstMachines.Location = New System.Drawing.Point(79, 86)
        Me.lstMachines.MultiColumn = True
        Me.lstMachines.Name = "lstMachines"
        Me.lstMachines.Size = New System.Drawing.Size(419, 79)
        Me.lstMachines.TabIndex = 74
        '
        'KryptonLabel2
        '
        Me.KryptonLabel2.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalPanel
        Me.KryptonLabel2.Location = New System.Drawing.Point(1, 84)
        Me.KryptonLabel2.Name = "KryptonLabel2"
        Me.KryptonLabel2.Size = New System.Drawing.Size(65, 20)
        Me.KryptonLabel2.TabIndex = 73
        Me.KryptonLabel2.Values.Text = "Machines"
        '
        'txtDescription
        '
        Me.txtDescription.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDescription.CueBannerText = "Enter a short description about the Job here."
        Me.txtDescription.Location = New System.Drawing.Point(79, 57)
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.ShowCueFocused = True
        Me.txtDescription.Size = New System.Drawing.Size(419, 23)
        Me.txtDescription.TabIndex = 72
        '
        'KryptonLabel3
        '
        Me.KryptonLabel3.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalPanel
        Me.KryptonLabel3.Location = New System.Drawing.Point(1, 58)
        Me.KryptonLabel3.Name = "KryptonLabel3"
        Me.KryptonLabel3.Size = New System.Drawing.Size(77, 20)
        Me.KryptonLabel3.TabIndex = 71
        Me.KryptonLabel3.Values.Text = "Description"
        '
        'txtJobName
        '
        Me.txtJobName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtJobName.CueBannerText = " Job Name"
        Me.txtJobName.Location = New System.Drawing.Point(79, 28)
        Me.txtJobName.Name = "txtJobName"
        Me.txtJobName.ShowCueFocused = True
        Me.txtJobName.Size = New System.Drawing.Size(419, 23)
        Me.txtJobName.TabIndex = 70
        '
        'Label11
        '
        Me.Label11.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalPanel
        Me.Label11.Location = New System.Drawing.Point(1, 29)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(69, 20)
        Me.Label11.TabIndex = 69
        Me.Label11.Values.Text = "Job Name"
        '
        'wpEmail
        '
        Me.wpEmail.Controls.Add(Me.pnlEmails)
        Me.wpEmail.Name = "wpEmail"
        Me.wpEmail.Size = New System.Drawing.Size(507, 378)
        Me.wpEmail.TabIndex = 12
        Me.wpEmail.Text = "Email Options"
        '
        'pnlEmails
        '
        Me.pnlEmails.Controls.Add(Me.LabeledDivider1)
        Me.pnlEmails.Controls.Add(Me.ucJobEmailSettings)
        Me.pnlEmails.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlEmails.Location = New System.Drawing.Point(0, 0)
        Me.pnlEmails.Name = "pnlEmails"
        Me.pnlEmails.Size = New System.Drawing.Size(507, 378)
        Me.pnlEmails.TabIndex = 18
        '
        'LabeledDivider1
        '
        Me.LabeledDivider1.DividerColor = System.Drawing.Color.FromArgb(CType(CType(176, Byte), Integer), CType(CType(191, Byte), Integer), CType(CType(222, Byte), Integer))
        Me.LabeledDivider1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabeledDivider1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(170, Byte), Integer))
        Me.LabeledDivider1.Location = New System.Drawing.Point(139, -14)
        Me.LabeledDivider1.Name = "LabeledDivider1"
        Me.LabeledDivider1.Size = New System.Drawing.Size(398, 19)
        Me.LabeledDivider1.TabIndex = 42
        Me.LabeledDivider1.Text = "Schedule"
        '
        'ucJobEmailSettings
        '
        Me.ucJobEmailSettings.BackColor = System.Drawing.Color.White
        Me.ucJobEmailSettings.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ucJobEmailSettings.EmailOnlyOnError = False
        Me.ucJobEmailSettings.Location = New System.Drawing.Point(0, 0)
        Me.ucJobEmailSettings.Name = "ucJobEmailSettings"
        Me.ucJobEmailSettings.PrimaryEmailAddress = ""
        Me.ucJobEmailSettings.SecondaryEmailAddress = ""
        Me.ucJobEmailSettings.SendEmails = True
        Me.ucJobEmailSettings.Size = New System.Drawing.Size(507, 378)
        Me.ucJobEmailSettings.TabIndex = 47
        '
        'wpServer
        '
        Me.wpServer.Controls.Add(Me.ucSrcServerDetails)
        Me.wpServer.Name = "wpServer"
        Me.wpServer.NextPage = Me.wpMachines
        Me.wpServer.Size = New System.Drawing.Size(507, 378)
        Me.wpServer.TabIndex = 1
        Me.wpServer.Text = "Source Server Details"
        '
        'ucSrcServerDetails
        '
        Me.ucSrcServerDetails.Dock = System.Windows.Forms.DockStyle.Top
        Me.ucSrcServerDetails.Location = New System.Drawing.Point(0, 0)
        Me.ucSrcServerDetails.Name = "ucSrcServerDetails"
        Me.ucSrcServerDetails.Padding = New System.Windows.Forms.Padding(0, 0, 70, 0)
        Me.ucSrcServerDetails.Password = ""
        Me.ucSrcServerDetails.Port = 80
        Me.ucSrcServerDetails.Server = ""
        Me.ucSrcServerDetails.Size = New System.Drawing.Size(507, 247)
        Me.ucSrcServerDetails.SSHPassword = ""
        Me.ucSrcServerDetails.SSHPort = 22
        Me.ucSrcServerDetails.SSHUsername = ""
        Me.ucSrcServerDetails.TabIndex = 3
        Me.ucSrcServerDetails.Username = ""
        '
        'wpMachines
        '
        Me.wpMachines.Controls.Add(Me.ucVMList)
        Me.wpMachines.Name = "wpMachines"
        Me.wpMachines.NextPage = Me.wpDestinationServer
        Me.wpMachines.Size = New System.Drawing.Size(507, 378)
        Me.wpMachines.TabIndex = 8
        Me.wpMachines.Text = "Virtual Machine Selection"
        '
        'ucVMList
        '
        Me.ucVMList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ucVMList.DynamicFilter = ""
        Me.ucVMList.Location = New System.Drawing.Point(0, 0)
        Me.ucVMList.Name = "ucVMList"
        Me.ucVMList.Size = New System.Drawing.Size(507, 378)
        Me.ucVMList.TabIndex = 41
        '
        'wpDestinationServer
        '
        Me.wpDestinationServer.Controls.Add(Me.ucDestServerDetails)
        Me.wpDestinationServer.Name = "wpDestinationServer"
        Me.wpDestinationServer.NextPage = Me.wpSR
        Me.wpDestinationServer.Size = New System.Drawing.Size(507, 378)
        Me.wpDestinationServer.TabIndex = 9
        Me.wpDestinationServer.Text = "Destination Server Details"
        '
        'ucDestServerDetails
        '
        Me.ucDestServerDetails.Dock = System.Windows.Forms.DockStyle.Top
        Me.ucDestServerDetails.Location = New System.Drawing.Point(0, 0)
        Me.ucDestServerDetails.Name = "ucDestServerDetails"
        Me.ucDestServerDetails.Padding = New System.Windows.Forms.Padding(0, 0, 70, 0)
        Me.ucDestServerDetails.Password = ""
        Me.ucDestServerDetails.Port = 80
        Me.ucDestServerDetails.Server = ""
        Me.ucDestServerDetails.Size = New System.Drawing.Size(507, 246)
        Me.ucDestServerDetails.SSHPassword = ""
        Me.ucDestServerDetails.SSHPort = 22
        Me.ucDestServerDetails.SSHUsername = ""
        Me.ucDestServerDetails.TabIndex = 4
        Me.ucDestServerDetails.Username = ""
        '
        'wpSR
        '
        Me.wpSR.Controls.Add(Me.ucSRList)
        Me.wpSR.Name = "wpSR"
        Me.wpSR.NextPage = Me.wpNetworkMapping
        Me.wpSR.Size = New System.Drawing.Size(507, 378)
        Me.wpSR.TabIndex = 7
        Me.wpSR.Text = "Storage Location"
        '
        'ucSRList
        '
        Me.ucSRList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ucSRList.Location = New System.Drawing.Point(0, 0)
        Me.ucSRList.Name = "ucSRList"
        Me.ucSRList.Size = New System.Drawing.Size(507, 378)
        Me.ucSRList.TabIndex = 1
        '
        'wpNetworkMapping
        '
        Me.wpNetworkMapping.Controls.Add(Me.ucNetworkMappingList)
        Me.wpNetworkMapping.Name = "wpNetworkMapping"
        Me.wpNetworkMapping.NextPage = Me.wpPreMigrationOptions
        Me.wpNetworkMapping.Size = New System.Drawing.Size(507, 378)
        Me.wpNetworkMapping.TabIndex = 14
        Me.wpNetworkMapping.Text = "Network Mapping"
        '
        'ucNetworkMappingList
        '
        Me.ucNetworkMappingList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ucNetworkMappingList.Location = New System.Drawing.Point(0, 0)
        Me.ucNetworkMappingList.Name = "ucNetworkMappingList"
        Me.ucNetworkMappingList.Size = New System.Drawing.Size(507, 378)
        Me.ucNetworkMappingList.TabIndex = 2
        '
        'wpPreMigrationOptions
        '
        Me.wpPreMigrationOptions.Controls.Add(Me.ucPreBackupOptions)
        Me.wpPreMigrationOptions.Name = "wpPreMigrationOptions"
        Me.wpPreMigrationOptions.NextPage = Me.wpMigrationOptions2
        Me.wpPreMigrationOptions.Size = New System.Drawing.Size(507, 378)
        Me.wpPreMigrationOptions.TabIndex = 13
        Me.wpPreMigrationOptions.Text = "Migration/Replication Options (1 of 3)"
        '
        'ucPreBackupOptions
        '
        Me.ucPreBackupOptions.ActionBeforeSnapshot = Obmeno.Core.Jobs.VMSettings.eVMActionBeforeSnapshotting.None
        Me.ucPreBackupOptions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ucPreBackupOptions.DoNotSnapshotHalted = False
        Me.ucPreBackupOptions.Location = New System.Drawing.Point(0, 0)
        Me.ucPreBackupOptions.Name = "ucPreBackupOptions"
        Me.ucPreBackupOptions.Size = New System.Drawing.Size(507, 378)
        Me.ucPreBackupOptions.SnapshotType = Obmeno.Core.Jobs.VMSettings.eSnapshotType.Disk
        Me.ucPreBackupOptions.TabIndex = 3
        '
        'wpMigrationOptions2
        '
        Me.wpMigrationOptions2.Controls.Add(Me.Label9)
        Me.wpMigrationOptions2.Controls.Add(Me.Label15)
        Me.wpMigrationOptions2.Controls.Add(Me.nudMaxKilobytesPerSecond)
        Me.wpMigrationOptions2.Controls.Add(Me.chkLimitBandwidth)
        Me.wpMigrationOptions2.Controls.Add(Me.chkPreserveMAC)
        Me.wpMigrationOptions2.Controls.Add(Me.Label8)
        Me.wpMigrationOptions2.Name = "wpMigrationOptions2"
        Me.wpMigrationOptions2.NextPage = Me.wpMigrationOptions3
        Me.wpMigrationOptions2.Size = New System.Drawing.Size(507, 378)
        Me.wpMigrationOptions2.TabIndex = 15
        Me.wpMigrationOptions2.Text = "Migration/Replication Options (2 of 3)"
        '
        'Label9
        '
        Me.Label9.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label9.AutoSize = False
        Me.Label9.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Italic)
        Me.Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(91, Byte), Integer))
        Me.Label9.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldControl
        Me.Label9.Location = New System.Drawing.Point(18, 137)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(320, 15)
        Me.Label9.Text = "Limits the amount of Bandwith used during the restoration."
        Me.Label9.Visible = False
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(223, 109)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(39, 20)
        Me.Label15.TabIndex = 85
        Me.Label15.Values.Text = "Mb/s"
        Me.Label15.Visible = False
        '
        'nudMaxKilobytesPerSecond
        '
        Me.nudMaxKilobytesPerSecond.Enabled = False
        Me.nudMaxKilobytesPerSecond.Location = New System.Drawing.Point(126, 108)
        Me.nudMaxKilobytesPerSecond.Maximum = New Decimal(New Integer() {100000000, 0, 0, 0})
        Me.nudMaxKilobytesPerSecond.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudMaxKilobytesPerSecond.Name = "nudMaxKilobytesPerSecond"
        Me.nudMaxKilobytesPerSecond.Size = New System.Drawing.Size(91, 23)
        Me.nudMaxKilobytesPerSecond.TabIndex = 84
        Me.nudMaxKilobytesPerSecond.ThousandsSeparator = True
        Me.nudMaxKilobytesPerSecond.Value = New Decimal(New Integer() {50, 0, 0, 0})
        Me.nudMaxKilobytesPerSecond.Visible = False
        '
        'chkLimitBandwidth
        '
        Me.chkLimitBandwidth.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalPanel
        Me.chkLimitBandwidth.Location = New System.Drawing.Point(1, 109)
        Me.chkLimitBandwidth.Name = "chkLimitBandwidth"
        Me.chkLimitBandwidth.Size = New System.Drawing.Size(119, 20)
        Me.chkLimitBandwidth.TabIndex = 83
        Me.chkLimitBandwidth.Values.Text = "Limit Bandwidth"
        Me.chkLimitBandwidth.Visible = False
        '
        'chkPreserveMAC
        '
        Me.chkPreserveMAC.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalPanel
        Me.chkPreserveMAC.Location = New System.Drawing.Point(1, 1)
        Me.chkPreserveMAC.Name = "chkPreserveMAC"
        Me.chkPreserveMAC.Size = New System.Drawing.Size(247, 20)
        Me.chkPreserveMAC.TabIndex = 81
        Me.chkPreserveMAC.Values.Text = "Preserve MAC Addresses on Migration"
        '
        'Label8
        '
        Me.Label8.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label8.AutoSize = False
        Me.Label8.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Italic)
        Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(91, Byte), Integer))
        Me.Label8.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldControl
        Me.Label8.Location = New System.Drawing.Point(18, 24)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(469, 81)
        Me.Label8.Text = resources.GetString("Label8.Text")
        '
        'wpMigrationOptions3
        '
        Me.wpMigrationOptions3.Controls.Add(Me.KryptonLabel4)
        Me.wpMigrationOptions3.Controls.Add(Me.chkUseRetention)
        Me.wpMigrationOptions3.Controls.Add(Me.nudRetentionCount)
        Me.wpMigrationOptions3.Controls.Add(Me.Label2)
        Me.wpMigrationOptions3.Controls.Add(Me.Label7)
        Me.wpMigrationOptions3.Controls.Add(Me.chkDeleteMachine)
        Me.wpMigrationOptions3.Controls.Add(Me.lblDelete)
        Me.wpMigrationOptions3.Controls.Add(Me.chkShutdown)
        Me.wpMigrationOptions3.Controls.Add(Me.Label5)
        Me.wpMigrationOptions3.Controls.Add(Me.chkStartAfter)
        Me.wpMigrationOptions3.Controls.Add(Me.Label6)
        Me.wpMigrationOptions3.Name = "wpMigrationOptions3"
        Me.wpMigrationOptions3.NextPage = Me.wpSchedule
        Me.wpMigrationOptions3.Size = New System.Drawing.Size(507, 378)
        Me.wpMigrationOptions3.TabIndex = 3
        Me.wpMigrationOptions3.Text = "Migration/Replication Options (3 of 3)"
        '
        'KryptonLabel4
        '
        Me.KryptonLabel4.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalPanel
        Me.KryptonLabel4.Location = New System.Drawing.Point(1, 185)
        Me.KryptonLabel4.Name = "KryptonLabel4"
        Me.KryptonLabel4.Size = New System.Drawing.Size(68, 20)
        Me.KryptonLabel4.TabIndex = 78
        Me.KryptonLabel4.Values.Text = "Retention"
        '
        'chkUseRetention
        '
        Me.chkUseRetention.Location = New System.Drawing.Point(20, 213)
        Me.chkUseRetention.Name = "chkUseRetention"
        Me.chkUseRetention.Size = New System.Drawing.Size(58, 20)
        Me.chkUseRetention.TabIndex = 72
        Me.chkUseRetention.Values.Text = "Retain"
        '
        'nudRetentionCount
        '
        Me.nudRetentionCount.Enabled = False
        Me.nudRetentionCount.Location = New System.Drawing.Point(84, 212)
        Me.nudRetentionCount.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.nudRetentionCount.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudRetentionCount.Name = "nudRetentionCount"
        Me.nudRetentionCount.Size = New System.Drawing.Size(60, 23)
        Me.nudRetentionCount.TabIndex = 69
        Me.nudRetentionCount.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = False
        Me.Label2.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Italic)
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(91, Byte), Integer))
        Me.Label2.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldControl
        Me.Label2.Location = New System.Drawing.Point(19, 239)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(468, 40)
        Me.Label2.Text = "Migrated VMs will be time stamped. After sucessful Migration, VMs with oldest tim" & _
    "e stamps will be removed upto the Retention count."
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(150, 213)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(186, 20)
        Me.Label7.TabIndex = 70
        Me.Label7.Values.Text = "Copies of the Migrated Machine"
        '
        'chkDeleteMachine
        '
        Me.chkDeleteMachine.Enabled = False
        Me.chkDeleteMachine.ForeColor = System.Drawing.Color.Crimson
        Me.chkDeleteMachine.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.SuperTip
        Me.chkDeleteMachine.Location = New System.Drawing.Point(20, 58)
        Me.chkDeleteMachine.Name = "chkDeleteMachine"
        Me.chkDeleteMachine.Size = New System.Drawing.Size(173, 26)
        Me.chkDeleteMachine.StateCommon.ShortText.Color1 = System.Drawing.Color.Red
        Me.chkDeleteMachine.TabIndex = 4
        Me.chkDeleteMachine.Values.Text = "Delete Source Machine(s)"
        '
        'lblDelete
        '
        Me.lblDelete.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDelete.AutoSize = False
        Me.lblDelete.Enabled = False
        Me.lblDelete.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Italic)
        Me.lblDelete.ForeColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(91, Byte), Integer))
        Me.lblDelete.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldControl
        Me.lblDelete.Location = New System.Drawing.Point(20, 87)
        Me.lblDelete.Name = "lblDelete"
        Me.lblDelete.Size = New System.Drawing.Size(468, 21)
        Me.lblDelete.Text = "Removes the old VM after it has been successfully copied and shutdown."
        '
        'chkShutdown
        '
        Me.chkShutdown.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalPanel
        Me.chkShutdown.Location = New System.Drawing.Point(1, 1)
        Me.chkShutdown.Name = "chkShutdown"
        Me.chkShutdown.Size = New System.Drawing.Size(193, 20)
        Me.chkShutdown.TabIndex = 2
        Me.chkShutdown.Values.Text = "Shutdown Source Machine(s)"
        '
        'Label5
        '
        Me.Label5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5.AutoSize = False
        Me.Label5.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Italic)
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(91, Byte), Integer))
        Me.Label5.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldControl
        Me.Label5.Location = New System.Drawing.Point(20, 24)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(468, 21)
        Me.Label5.Text = "Shuts down the old VM after it has been successfully copied between servers."
        '
        'chkStartAfter
        '
        Me.chkStartAfter.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalPanel
        Me.chkStartAfter.Location = New System.Drawing.Point(1, 118)
        Me.chkStartAfter.Name = "chkStartAfter"
        Me.chkStartAfter.Size = New System.Drawing.Size(190, 20)
        Me.chkStartAfter.TabIndex = 1
        Me.chkStartAfter.Values.Text = "Start Destination Machine(s)"
        '
        'Label6
        '
        Me.Label6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label6.AutoSize = False
        Me.Label6.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Italic)
        Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(91, Byte), Integer))
        Me.Label6.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldControl
        Me.Label6.Location = New System.Drawing.Point(20, 141)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(443, 21)
        Me.Label6.Text = "Starts the migrated VM after it has been successfully copied between servers."
        '
        'wpSchedule
        '
        Me.wpSchedule.Controls.Add(Me.ucSchedule)
        Me.wpSchedule.Name = "wpSchedule"
        Me.wpSchedule.Size = New System.Drawing.Size(507, 378)
        Me.wpSchedule.TabIndex = 11
        Me.wpSchedule.Text = "Job Schedule"
        '
        'ucSchedule
        '
        Me.ucSchedule.BackColor = System.Drawing.Color.White
        Me.ucSchedule.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ucSchedule.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ucSchedule.Location = New System.Drawing.Point(0, 0)
        Me.ucSchedule.Name = "ucSchedule"
        Me.ucSchedule.Size = New System.Drawing.Size(507, 378)
        Me.ucSchedule.TabIndex = 1
        '
        'wiz
        '
        Me.wiz.BackColor = System.Drawing.Color.White
        Me.wiz.Dock = System.Windows.Forms.DockStyle.Fill
        Me.wiz.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.wiz.Location = New System.Drawing.Point(0, 0)
        Me.wiz.Name = "wiz"
        Me.wiz.Pages.Add(Me.wpServer)
        Me.wiz.Pages.Add(Me.wpMachines)
        Me.wiz.Pages.Add(Me.wpDestinationServer)
        Me.wiz.Pages.Add(Me.wpSR)
        Me.wiz.Pages.Add(Me.wpNetworkMapping)
        Me.wiz.Pages.Add(Me.wpPreMigrationOptions)
        Me.wiz.Pages.Add(Me.wpMigrationOptions2)
        Me.wiz.Pages.Add(Me.wpMigrationOptions3)
        Me.wiz.Pages.Add(Me.wpSchedule)
        Me.wiz.Pages.Add(Me.wpEmail)
        Me.wiz.Pages.Add(Me.wpDone)
        Me.wiz.Size = New System.Drawing.Size(554, 532)
        Me.wiz.SuppressParentFormCaptionSync = True
        Me.wiz.SuppressParentFormIconSync = True
        Me.wiz.TabIndex = 0
        Me.wiz.Title = "Obmeno Migration Wizard"
        Me.wiz.TitleIcon = CType(resources.GetObject("wiz.TitleIcon"), System.Drawing.Icon)
        '
        'MigrationWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(554, 532)
        Me.Controls.Add(Me.wiz)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "MigrationWizard"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Obmeno Job Wizard"
        Me.wpDone.ResumeLayout(False)
        Me.wpDone.PerformLayout()
        CType(Me.kcboGroups, System.ComponentModel.ISupportInitialize).EndInit()
        Me.wpEmail.ResumeLayout(False)
        Me.pnlEmails.ResumeLayout(False)
        Me.wpServer.ResumeLayout(False)
        Me.wpMachines.ResumeLayout(False)
        Me.wpDestinationServer.ResumeLayout(False)
        Me.wpSR.ResumeLayout(False)
        Me.wpNetworkMapping.ResumeLayout(False)
        Me.wpPreMigrationOptions.ResumeLayout(False)
        Me.wpMigrationOptions2.ResumeLayout(False)
        Me.wpMigrationOptions2.PerformLayout()
        CType(Me.nudMaxKilobytesPerSecond, System.ComponentModel.ISupportInitialize).EndInit()
        Me.wpMigrationOptions3.ResumeLayout(False)
        Me.wpMigrationOptions3.PerformLayout()
        CType(Me.nudRetentionCount, System.ComponentModel.ISupportInitialize).EndInit()
        Me.wpSchedule.ResumeLayout(False)
        CType(Me.wiz, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents wpDone As AeroWizard.WizardPage
    Friend WithEvents wpEmail As AeroWizard.WizardPage
    Friend WithEvents pnlEmails As System.Windows.Forms.Panel
    Friend WithEvents LabeledDivider1 As WindowsFormsAero.LabeledDivider
    Friend WithEvents wpServer As AeroWizard.WizardPage
    Friend WithEvents ucSrcServerDetails As ucServerDetails
    Friend WithEvents wpMachines As AeroWizard.WizardPage
    Friend WithEvents ucVMList As VMList
    Friend WithEvents wpDestinationServer As AeroWizard.WizardPage
    Friend WithEvents ucDestServerDetails As ucServerDetails
    Friend WithEvents wpSR As AeroWizard.WizardPage
    Friend WithEvents ucSRList As SRList
    Friend WithEvents wpNetworkMapping As AeroWizard.WizardPage
    Friend WithEvents ucNetworkMappingList As NetworkMappingList
    Friend WithEvents wpPreMigrationOptions As AeroWizard.WizardPage
    Friend WithEvents ucPreBackupOptions As ucPreProcessingOptions
    Friend WithEvents wpMigrationOptions2 As AeroWizard.WizardPage
    Friend WithEvents Label9 As ComponentFactory.Krypton.Toolkit.KryptonWrapLabel
    Friend WithEvents Label15 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents nudMaxKilobytesPerSecond As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkLimitBandwidth As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Friend WithEvents chkPreserveMAC As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Friend WithEvents Label8 As ComponentFactory.Krypton.Toolkit.KryptonWrapLabel
    Friend WithEvents wpMigrationOptions3 As AeroWizard.WizardPage
    Friend WithEvents chkUseRetention As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Friend WithEvents nudRetentionCount As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label2 As ComponentFactory.Krypton.Toolkit.KryptonWrapLabel
    Friend WithEvents Label7 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents chkDeleteMachine As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Friend WithEvents lblDelete As ComponentFactory.Krypton.Toolkit.KryptonWrapLabel
    Friend WithEvents chkShutdown As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Friend WithEvents Label5 As ComponentFactory.Krypton.Toolkit.KryptonWrapLabel
    Friend WithEvents chkStartAfter As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Friend WithEvents Label6 As ComponentFactory.Krypton.Toolkit.KryptonWrapLabel
    Friend WithEvents wpSchedule As AeroWizard.WizardPage
    Friend WithEvents ucSchedule As JobSchedule
    Friend WithEvents wiz As AeroWizard.WizardControl
    Friend WithEvents ucJobEmailSettings As Obmeno.ucJobEmailSettings
    Friend WithEvents KryptonLabel1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents lstMachines As System.Windows.Forms.ListBox
    Friend WithEvents KryptonLabel2 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents txtDescription As WindowsFormsAero.TextBox
    Friend WithEvents KryptonLabel3 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents txtJobName As WindowsFormsAero.TextBox
    Friend WithEvents Label11 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents KryptonLabel4 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents kcboGroups As ComponentFactory.Krypton.Toolkit.KryptonComboBox
End Class
End Namespace
