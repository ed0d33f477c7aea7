Namespace Obmeno
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RestoreWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RestoreWizard))
        Me.wiz = New AeroWizard.WizardControl()
        Me.wpRestoreLocation = New AeroWizard.WizardPage()
        Me.koptRemotely = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
        Me.KryptonRadioButton1 = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
        Me.kcboObmeNoServers = New ComponentFactory.Krypton.Toolkit.KryptonComboBox()
        Me.KryptonLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonWrapLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.KryptonWrapLabel2 = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.wpServer = New AeroWizard.WizardPage()
        Me.ucServerDetails = New Obmeno.ucServerDetails()
        Me.LabeledDivider7 = New WindowsFormsAero.LabeledDivider()
        Me.wpRestoreOptions = New AeroWizard.WizardPage()
        Me.ktxtWorkFolder = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.btnBrowserWorkFolder = New ComponentFactory.Krypton.Toolkit.ButtonSpecAny()
        Me.btnResetWorkFolder = New ComponentFactory.Krypton.Toolkit.ButtonSpecAny()
        Me.ktxtLocation = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.btnBrowseFile = New ComponentFactory.Krypton.Toolkit.ButtonSpecAny()
        Me.KryptonLabel2 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Label7 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.chkWithRestore = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.Label3 = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.chkStartAfter = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.Label6 = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.Label5 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.wpSR = New AeroWizard.WizardPage()
        Me.ucSRList = New Obmeno.SRList()
        Me.wpProcessing = New AeroWizard.WizardPage()
        Me.cmdAbort = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.tlpStats = New System.Windows.Forms.TableLayoutPanel()
        Me.Label4 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Label17 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Label1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblETA = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Label10 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblTransfered = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Label22 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblAvgRate = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Label14 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblDuration = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Label19 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblRate = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblTransferred = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.cmdStart = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.LabeledDivider2 = New WindowsFormsAero.LabeledDivider()
        Me.LabeledDivider1 = New WindowsFormsAero.LabeledDivider()
        Me.pbOverall = New WindowsFormsAero.ProgressBar()
        Me.lblFileName = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Label9 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.spcChart = New SuperPerformanceChart.SuperPerfChart()
        Me.Status = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblStatus = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.wpNetwork = New AeroWizard.WizardPage()
        Me.ucNetworkMappingList = New Obmeno.NetworkMappingList()
        Me.wpResults = New AeroWizard.WizardPage()
        Me.txtResults = New System.Windows.Forms.TextBox()
        Me.cmsLocations = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.BrowseLocalFileSystemToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BrowseServerLocationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.wiz, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.wpRestoreLocation.SuspendLayout()
        CType(Me.kcboObmeNoServers, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.wpServer.SuspendLayout()
        Me.wpRestoreOptions.SuspendLayout()
        Me.wpSR.SuspendLayout()
        Me.wpProcessing.SuspendLayout()
        Me.tlpStats.SuspendLayout()
        Me.wpNetwork.SuspendLayout()
        Me.wpResults.SuspendLayout()
        Me.cmsLocations.SuspendLayout()
        Me.SuspendLayout()
        '
        'wiz
        '
        Me.wiz.BackColor = System.Drawing.Color.White
        Me.wiz.ClassicStyle = AeroWizard.WizardClassicStyle.Automatic
        Me.wiz.Dock = System.Windows.Forms.DockStyle.Fill
        Me.wiz.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.wiz.Location = New System.Drawing.Point(0, 0)
        Me.wiz.Name = "wiz"
        Me.wiz.Pages.Add(Me.wpRestoreLocation)
        Me.wiz.Pages.Add(Me.wpServer)
        Me.wiz.Pages.Add(Me.wpRestoreOptions)
        Me.wiz.Pages.Add(Me.wpSR)
        Me.wiz.Pages.Add(Me.wpProcessing)
        Me.wiz.Pages.Add(Me.wpNetwork)
        Me.wiz.Pages.Add(Me.wpResults)
        Me.wiz.ShowProgressInTaskbarIcon = True
        Me.wiz.Size = New System.Drawing.Size(557, 474)
        Me.wiz.TabIndex = 0
        Me.wiz.Title = "Obmeno Restore Wizard"
        Me.wiz.TitleIcon = CType(resources.GetObject("wiz.TitleIcon"), System.Drawing.Icon)
        '
        'wpRestoreLocation
        '
        Me.wpRestoreLocation.Controls.Add(Me.koptRemotely)
        Me.wpRestoreLocation.Controls.Add(Me.KryptonRadioButton1)
        Me.wpRestoreLocation.Controls.Add(Me.kcboObmeNoServers)
        Me.wpRestoreLocation.Controls.Add(Me.KryptonLabel1)
        Me.wpRestoreLocation.Controls.Add(Me.KryptonWrapLabel1)
        Me.wpRestoreLocation.Controls.Add(Me.KryptonWrapLabel2)
        Me.wpRestoreLocation.Name = "wpRestoreLocation"
        Me.wpRestoreLocation.Size = New System.Drawing.Size(510, 320)
        Me.wpRestoreLocation.TabIndex = 9
        Me.wpRestoreLocation.Text = "Restore Location"
        '
        'koptRemotely
        '
        Me.koptRemotely.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalPanel
        Me.koptRemotely.Location = New System.Drawing.Point(27, 107)
        Me.koptRemotely.Name = "koptRemotely"
        Me.koptRemotely.Size = New System.Drawing.Size(306, 20)
        Me.koptRemotely.TabIndex = 91
        Me.koptRemotely.Values.Text = "Remotely, on the Obmeno Server specified below."
        '
        'KryptonRadioButton1
        '
        Me.KryptonRadioButton1.Checked = True
        Me.KryptonRadioButton1.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalPanel
        Me.KryptonRadioButton1.Location = New System.Drawing.Point(27, 39)
        Me.KryptonRadioButton1.Name = "KryptonRadioButton1"
        Me.KryptonRadioButton1.Size = New System.Drawing.Size(165, 20)
        Me.KryptonRadioButton1.TabIndex = 90
        Me.KryptonRadioButton1.Values.Text = "Locally, on this machine."
        '
        'kcboObmeNoServers
        '
        Me.kcboObmeNoServers.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.kcboObmeNoServers.DropDownWidth = 379
        Me.kcboObmeNoServers.Enabled = False
        Me.kcboObmeNoServers.Location = New System.Drawing.Point(44, 153)
        Me.kcboObmeNoServers.Name = "kcboObmeNoServers"
        Me.kcboObmeNoServers.Size = New System.Drawing.Size(379, 21)
        Me.kcboObmeNoServers.TabIndex = 87
        '
        'KryptonLabel1
        '
        Me.KryptonLabel1.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalPanel
        Me.KryptonLabel1.Location = New System.Drawing.Point(3, 3)
        Me.KryptonLabel1.Name = "KryptonLabel1"
        Me.KryptonLabel1.Size = New System.Drawing.Size(237, 20)
        Me.KryptonLabel1.TabIndex = 86
        Me.KryptonLabel1.Values.Text = "Choose where the Restore Task will run" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'KryptonWrapLabel1
        '
        Me.KryptonWrapLabel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.KryptonWrapLabel1.AutoSize = False
        Me.KryptonWrapLabel1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Italic)
        Me.KryptonWrapLabel1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(91, Byte), Integer))
        Me.KryptonWrapLabel1.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldControl
        Me.KryptonWrapLabel1.Location = New System.Drawing.Point(44, 130)
        Me.KryptonWrapLabel1.Name = "KryptonWrapLabel1"
        Me.KryptonWrapLabel1.Size = New System.Drawing.Size(431, 20)
        Me.KryptonWrapLabel1.Text = "Communicates with a Obmeno Server and directs it to perform a Restore."
        '
        'KryptonWrapLabel2
        '
        Me.KryptonWrapLabel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.KryptonWrapLabel2.AutoSize = False
        Me.KryptonWrapLabel2.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Italic)
        Me.KryptonWrapLabel2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(91, Byte), Integer))
        Me.KryptonWrapLabel2.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldControl
        Me.KryptonWrapLabel2.Location = New System.Drawing.Point(44, 62)
        Me.KryptonWrapLabel2.Name = "KryptonWrapLabel2"
        Me.KryptonWrapLabel2.Size = New System.Drawing.Size(390, 20)
        Me.KryptonWrapLabel2.Text = "A Restore Job will be controlled by this machine."
        '
        'wpServer
        '
        Me.wpServer.Controls.Add(Me.ucServerDetails)
        Me.wpServer.Controls.Add(Me.LabeledDivider7)
        Me.wpServer.Name = "wpServer"
        Me.wpServer.NextPage = Me.wpRestoreOptions
        Me.wpServer.Size = New System.Drawing.Size(510, 320)
        Me.wpServer.TabIndex = 1
        Me.wpServer.Text = "Server Details"
        '
        'ucServerDetails
        '
        Me.ucServerDetails.Dock = System.Windows.Forms.DockStyle.Top
        Me.ucServerDetails.Location = New System.Drawing.Point(0, 5)
        Me.ucServerDetails.Name = "ucServerDetails"
        Me.ucServerDetails.Padding = New System.Windows.Forms.Padding(0, 0, 70, 0)
        Me.ucServerDetails.Password = ""
        Me.ucServerDetails.Port = 80
        Me.ucServerDetails.Server = ""
        Me.ucServerDetails.Size = New System.Drawing.Size(510, 246)
        Me.ucServerDetails.SSHPassword = ""
        Me.ucServerDetails.SSHPort = 22
        Me.ucServerDetails.SSHUsername = ""
        Me.ucServerDetails.TabIndex = 2
        Me.ucServerDetails.Username = ""
        '
        'LabeledDivider7
        '
        Me.LabeledDivider7.DividerColor = System.Drawing.Color.FromArgb(CType(CType(176, Byte), Integer), CType(CType(191, Byte), Integer), CType(CType(222, Byte), Integer))
        Me.LabeledDivider7.Dock = System.Windows.Forms.DockStyle.Top
        Me.LabeledDivider7.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabeledDivider7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(170, Byte), Integer))
        Me.LabeledDivider7.Location = New System.Drawing.Point(0, 0)
        Me.LabeledDivider7.Name = "LabeledDivider7"
        Me.LabeledDivider7.Size = New System.Drawing.Size(510, 5)
        Me.LabeledDivider7.TabIndex = 68
        Me.LabeledDivider7.Text = ""
        '
        'wpRestoreOptions
        '
        Me.wpRestoreOptions.Controls.Add(Me.ktxtWorkFolder)
        Me.wpRestoreOptions.Controls.Add(Me.ktxtLocation)
        Me.wpRestoreOptions.Controls.Add(Me.KryptonLabel2)
        Me.wpRestoreOptions.Controls.Add(Me.Label7)
        Me.wpRestoreOptions.Controls.Add(Me.chkWithRestore)
        Me.wpRestoreOptions.Controls.Add(Me.Label3)
        Me.wpRestoreOptions.Controls.Add(Me.chkStartAfter)
        Me.wpRestoreOptions.Controls.Add(Me.Label6)
        Me.wpRestoreOptions.Controls.Add(Me.Label5)
        Me.wpRestoreOptions.Name = "wpRestoreOptions"
        Me.wpRestoreOptions.NextPage = Me.wpSR
        Me.wpRestoreOptions.Size = New System.Drawing.Size(510, 320)
        Me.wpRestoreOptions.TabIndex = 3
        Me.wpRestoreOptions.Text = "Obmeno File"
        '
        'ktxtWorkFolder
        '
        Me.ktxtWorkFolder.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.ktxtWorkFolder.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.FileSystem
        Me.ktxtWorkFolder.ButtonSpecs.AddRange(New ComponentFactory.Krypton.Toolkit.ButtonSpecAny() {Me.btnBrowserWorkFolder, Me.btnResetWorkFolder})
        Me.ktxtWorkFolder.Location = New System.Drawing.Point(9, 75)
        Me.ktxtWorkFolder.Name = "ktxtWorkFolder"
        Me.ktxtWorkFolder.ReadOnly = True
        Me.ktxtWorkFolder.Size = New System.Drawing.Size(492, 24)
        Me.ktxtWorkFolder.TabIndex = 108
        '
        'btnBrowserWorkFolder
        '
        Me.btnBrowserWorkFolder.Image = My.Resources.Resources.folder_explore
        Me.btnBrowserWorkFolder.UniqueName = "4E2A3A8DD525416E7D9C40A2BCD3801A"
        '
        'btnResetWorkFolder
        '
        Me.btnResetWorkFolder.Image = My.Resources.Resources.default1
        Me.btnResetWorkFolder.UniqueName = "1CA9E32ABDD84D964DBDF4D86512FE6A"
        '
        'ktxtLocation
        '
        Me.ktxtLocation.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.ktxtLocation.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.FileSystem
        Me.ktxtLocation.ButtonSpecs.AddRange(New ComponentFactory.Krypton.Toolkit.ButtonSpecAny() {Me.btnBrowseFile})
        Me.ktxtLocation.Location = New System.Drawing.Point(9, 22)
        Me.ktxtLocation.Name = "ktxtLocation"
        Me.ktxtLocation.ReadOnly = True
        Me.ktxtLocation.Size = New System.Drawing.Size(492, 24)
        Me.ktxtLocation.TabIndex = 1
        '
        'btnBrowseFile
        '
        Me.btnBrowseFile.Image = My.Resources.Resources.folder_explore
        Me.btnBrowseFile.UniqueName = "4E2A3A8DD525416E7D9C40A2BCD3801A"
        '
        'KryptonLabel2
        '
        Me.KryptonLabel2.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalPanel
        Me.KryptonLabel2.Location = New System.Drawing.Point(0, 105)
        Me.KryptonLabel2.Name = "KryptonLabel2"
        Me.KryptonLabel2.Size = New System.Drawing.Size(93, 20)
        Me.KryptonLabel2.TabIndex = 104
        Me.KryptonLabel2.Values.Text = "Other Options"
        '
        'Label7
        '
        Me.Label7.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalPanel
        Me.Label7.Location = New System.Drawing.Point(0, 53)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(149, 20)
        Me.Label7.TabIndex = 100
        Me.Label7.Values.Text = "Temporary Work Folder"
        '
        'chkWithRestore
        '
        Me.chkWithRestore.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalPanel
        Me.chkWithRestore.Location = New System.Drawing.Point(7, 178)
        Me.chkWithRestore.Name = "chkWithRestore"
        Me.chkWithRestore.Size = New System.Drawing.Size(233, 20)
        Me.chkWithRestore.TabIndex = 79
        Me.chkWithRestore.Text = "Preserve MAC Addresses on Restore"
        Me.chkWithRestore.Values.Text = "Preserve MAC Addresses on Restore"
        '
        'Label3
        '
        Me.Label3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = False
        Me.Label3.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Italic)
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(91, Byte), Integer))
        Me.Label3.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldControl
        Me.Label3.Location = New System.Drawing.Point(26, 201)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(475, 47)
        Me.Label3.Text = resources.GetString("Label3.Text")
        '
        'chkStartAfter
        '
        Me.chkStartAfter.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalPanel
        Me.chkStartAfter.Location = New System.Drawing.Point(7, 131)
        Me.chkStartAfter.Name = "chkStartAfter"
        Me.chkStartAfter.Size = New System.Drawing.Size(132, 20)
        Me.chkStartAfter.TabIndex = 72
        Me.chkStartAfter.Text = "Start After Restore"
        Me.chkStartAfter.Values.Text = "Start After Restore"
        '
        'Label6
        '
        Me.Label6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label6.AutoSize = False
        Me.Label6.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Italic)
        Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(91, Byte), Integer))
        Me.Label6.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldControl
        Me.Label6.Location = New System.Drawing.Point(26, 154)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(475, 18)
        Me.Label6.Text = "Starts the VM after it has been successfully restored."
        '
        'Label5
        '
        Me.Label5.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalPanel
        Me.Label5.Location = New System.Drawing.Point(1, 1)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(224, 20)
        Me.Label5.TabIndex = 1
        Me.Label5.Values.Text = "Select the Obmeno file for restoration"
        '
        'wpSR
        '
        Me.wpSR.Controls.Add(Me.ucSRList)
        Me.wpSR.Name = "wpSR"
        Me.wpSR.NextPage = Me.wpProcessing
        Me.wpSR.Size = New System.Drawing.Size(510, 320)
        Me.wpSR.TabIndex = 7
        Me.wpSR.Text = "Storage Location"
        '
        'ucSRList
        '
        Me.ucSRList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ucSRList.Location = New System.Drawing.Point(0, 0)
        Me.ucSRList.Name = "ucSRList"
        Me.ucSRList.Size = New System.Drawing.Size(510, 320)
        Me.ucSRList.TabIndex = 2
        '
        'wpProcessing
        '
        Me.wpProcessing.Controls.Add(Me.cmdAbort)
        Me.wpProcessing.Controls.Add(Me.tlpStats)
        Me.wpProcessing.Controls.Add(Me.cmdStart)
        Me.wpProcessing.Controls.Add(Me.LabeledDivider2)
        Me.wpProcessing.Controls.Add(Me.LabeledDivider1)
        Me.wpProcessing.Controls.Add(Me.pbOverall)
        Me.wpProcessing.Controls.Add(Me.lblFileName)
        Me.wpProcessing.Controls.Add(Me.Label9)
        Me.wpProcessing.Controls.Add(Me.spcChart)
        Me.wpProcessing.Controls.Add(Me.Status)
        Me.wpProcessing.Controls.Add(Me.lblStatus)
        Me.wpProcessing.IsFinishPage = True
        Me.wpProcessing.Name = "wpProcessing"
        Me.wpProcessing.NextPage = Me.wpNetwork
        Me.wpProcessing.ShowNext = False
        Me.wpProcessing.Size = New System.Drawing.Size(510, 320)
        Me.wpProcessing.TabIndex = 5
        Me.wpProcessing.Text = "Restore Progress"
        '
        'cmdAbort
        '
        Me.cmdAbort.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.cmdAbort.Enabled = False
        Me.cmdAbort.Location = New System.Drawing.Point(385, 3)
        Me.cmdAbort.Name = "cmdAbort"
        Me.cmdAbort.Size = New System.Drawing.Size(119, 34)
        Me.cmdAbort.TabIndex = 83
        Me.cmdAbort.Values.Image = My.Resources.Resources._stop
        Me.cmdAbort.Values.Text = "Abort"
        '
        'tlpStats
        '
        Me.tlpStats.AutoSize = True
        Me.tlpStats.CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.[Single]
        Me.tlpStats.ColumnCount = 6
        Me.tlpStats.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpStats.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpStats.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpStats.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpStats.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpStats.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpStats.Controls.Add(Me.Label4, 0, 0)
        Me.tlpStats.Controls.Add(Me.Label17, 2, 0)
        Me.tlpStats.Controls.Add(Me.Label1, 4, 0)
        Me.tlpStats.Controls.Add(Me.lblETA, 1, 2)
        Me.tlpStats.Controls.Add(Me.Label10, 0, 2)
        Me.tlpStats.Controls.Add(Me.lblTransfered, 5, 1)
        Me.tlpStats.Controls.Add(Me.Label22, 2, 2)
        Me.tlpStats.Controls.Add(Me.lblAvgRate, 3, 2)
        Me.tlpStats.Controls.Add(Me.Label14, 0, 1)
        Me.tlpStats.Controls.Add(Me.lblDuration, 1, 1)
        Me.tlpStats.Controls.Add(Me.Label19, 2, 1)
        Me.tlpStats.Controls.Add(Me.lblRate, 3, 1)
        Me.tlpStats.Controls.Add(Me.lblTransferred, 4, 1)
        Me.tlpStats.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.tlpStats.Location = New System.Drawing.Point(0, 233)
        Me.tlpStats.Name = "tlpStats"
        Me.tlpStats.Padding = New System.Windows.Forms.Padding(14, 5, 3, 0)
        Me.tlpStats.RowCount = 3
        Me.tlpStats.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpStats.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpStats.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpStats.Size = New System.Drawing.Size(510, 87)
        Me.tlpStats.TabIndex = 82
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Segoe UI Semibold", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalPanel
        Me.Label4.Location = New System.Drawing.Point(18, 9)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(62, 20)
        Me.Label4.TabIndex = 12
        Me.Label4.Values.Text = "Duration"
        '
        'Label17
        '
        Me.Label17.Font = New System.Drawing.Font("Segoe UI Semibold", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalPanel
        Me.Label17.Location = New System.Drawing.Point(127, 9)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(37, 20)
        Me.Label17.TabIndex = 20
        Me.Label17.Values.Text = "Rate"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Segoe UI Semibold", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalPanel
        Me.Label1.Location = New System.Drawing.Point(232, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(38, 20)
        Me.Label1.TabIndex = 78
        Me.Label1.Values.Text = "Data"
        '
        'lblETA
        '
        Me.lblETA.Location = New System.Drawing.Point(87, 63)
        Me.lblETA.Name = "lblETA"
        Me.lblETA.Size = New System.Drawing.Size(33, 20)
        Me.lblETA.TabIndex = 75
        Me.lblETA.Values.Text = "N/A"
        '
        'Label10
        '
        Me.Label10.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalPanel
        Me.Label10.Location = New System.Drawing.Point(18, 63)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(60, 20)
        Me.Label10.TabIndex = 77
        Me.Label10.Values.Text = "Estimate"
        '
        'lblTransfered
        '
        Me.lblTransfered.Location = New System.Drawing.Point(317, 36)
        Me.lblTransfered.Name = "lblTransfered"
        Me.lblTransfered.Size = New System.Drawing.Size(33, 20)
        Me.lblTransfered.TabIndex = 19
        Me.lblTransfered.Values.Text = "N/A"
        '
        'Label22
        '
        Me.Label22.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalPanel
        Me.Label22.Location = New System.Drawing.Point(127, 63)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(58, 20)
        Me.Label22.TabIndex = 30
        Me.Label22.Values.Text = "Average"
        '
        'lblAvgRate
        '
        Me.lblAvgRate.Location = New System.Drawing.Point(192, 63)
        Me.lblAvgRate.Name = "lblAvgRate"
        Me.lblAvgRate.Size = New System.Drawing.Size(33, 20)
        Me.lblAvgRate.TabIndex = 29
        Me.lblAvgRate.Values.Text = "N/A"
        '
        'Label14
        '
        Me.Label14.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalPanel
        Me.Label14.Location = New System.Drawing.Point(18, 36)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(54, 20)
        Me.Label14.TabIndex = 76
        Me.Label14.Values.Text = "Current"
        '
        'lblDuration
        '
        Me.lblDuration.Location = New System.Drawing.Point(87, 36)
        Me.lblDuration.Name = "lblDuration"
        Me.lblDuration.Size = New System.Drawing.Size(33, 20)
        Me.lblDuration.TabIndex = 13
        Me.lblDuration.Values.Text = "N/A"
        '
        'Label19
        '
        Me.Label19.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalPanel
        Me.Label19.Location = New System.Drawing.Point(127, 36)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(54, 20)
        Me.Label19.TabIndex = 28
        Me.Label19.Values.Text = "Current"
        '
        'lblRate
        '
        Me.lblRate.Location = New System.Drawing.Point(192, 36)
        Me.lblRate.Name = "lblRate"
        Me.lblRate.Size = New System.Drawing.Size(33, 20)
        Me.lblRate.TabIndex = 21
        Me.lblRate.Values.Text = "N/A"
        '
        'lblTransferred
        '
        Me.lblTransferred.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTransferred.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalPanel
        Me.lblTransferred.Location = New System.Drawing.Point(232, 36)
        Me.lblTransferred.Name = "lblTransferred"
        Me.lblTransferred.Size = New System.Drawing.Size(78, 20)
        Me.lblTransferred.TabIndex = 79
        Me.lblTransferred.Values.Text = "Transferred"
        '
        'cmdStart
        '
        Me.cmdStart.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.cmdStart.Location = New System.Drawing.Point(260, 3)
        Me.cmdStart.Name = "cmdStart"
        Me.cmdStart.Size = New System.Drawing.Size(119, 34)
        Me.cmdStart.TabIndex = 48
        Me.cmdStart.Values.Text = "Start"
        '
        'LabeledDivider2
        '
        Me.LabeledDivider2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabeledDivider2.DividerColor = System.Drawing.Color.FromArgb(CType(CType(176, Byte), Integer), CType(CType(191, Byte), Integer), CType(CType(222, Byte), Integer))
        Me.LabeledDivider2.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabeledDivider2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(170, Byte), Integer))
        Me.LabeledDivider2.Location = New System.Drawing.Point(3, 130)
        Me.LabeledDivider2.Name = "LabeledDivider2"
        Me.LabeledDivider2.Size = New System.Drawing.Size(504, 18)
        Me.LabeledDivider2.TabIndex = 47
        Me.LabeledDivider2.Text = "Current"
        '
        'LabeledDivider1
        '
        Me.LabeledDivider1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabeledDivider1.DividerColor = System.Drawing.Color.FromArgb(CType(CType(176, Byte), Integer), CType(CType(191, Byte), Integer), CType(CType(222, Byte), Integer))
        Me.LabeledDivider1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabeledDivider1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(170, Byte), Integer))
        Me.LabeledDivider1.Location = New System.Drawing.Point(3, 38)
        Me.LabeledDivider1.Name = "LabeledDivider1"
        Me.LabeledDivider1.Size = New System.Drawing.Size(504, 18)
        Me.LabeledDivider1.TabIndex = 28
        Me.LabeledDivider1.Text = "Overall"
        '
        'pbOverall
        '
        Me.pbOverall.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbOverall.Location = New System.Drawing.Point(15, 84)
        Me.pbOverall.Name = "pbOverall"
        Me.pbOverall.Size = New System.Drawing.Size(492, 31)
        Me.pbOverall.TabIndex = 46
        '
        'lblFileName
        '
        Me.lblFileName.Location = New System.Drawing.Point(87, 66)
        Me.lblFileName.Name = "lblFileName"
        Me.lblFileName.Size = New System.Drawing.Size(233, 20)
        Me.lblFileName.TabIndex = 45
        Me.lblFileName.Values.Text = "Press 'Start' to begin the Restore Process"
        '
        'Label9
        '
        Me.Label9.Font = New System.Drawing.Font("Segoe UI Semibold", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalPanel
        Me.Label9.Location = New System.Drawing.Point(11, 66)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(78, 20)
        Me.Label9.TabIndex = 44
        Me.Label9.Values.Text = "Current File"
        '
        'spcChart
        '
        Me.spcChart.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.spcChart.AntiAliasing = True
        Me.spcChart.BorderStyle = System.Windows.Forms.Border3DStyle.Flat
        Me.spcChart.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World)
        Me.spcChart.Location = New System.Drawing.Point(14, 170)
        Me.spcChart.MaxValues = 2048
        Me.spcChart.Name = "spcChart"
        Me.spcChart.Progress = 0
        Me.spcChart.ScaleAllSeries = False
        Me.spcChart.Size = New System.Drawing.Size(490, 61)
        Me.spcChart.TabIndex = 50
        Me.spcChart.TimerInterval = 100
        Me.spcChart.TimerMode = SuperPerformanceChart.TimerMode.Internal
        Me.spcChart.ValueSpacing = 5
        '
        'Status
        '
        Me.Status.Font = New System.Drawing.Font("Segoe UI Semibold", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Status.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalPanel
        Me.Status.Location = New System.Drawing.Point(11, 149)
        Me.Status.Name = "Status"
        Me.Status.Size = New System.Drawing.Size(47, 20)
        Me.Status.TabIndex = 36
        Me.Status.Values.Text = "Status"
        '
        'lblStatus
        '
        Me.lblStatus.Location = New System.Drawing.Point(87, 149)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(33, 20)
        Me.lblStatus.TabIndex = 37
        Me.lblStatus.Values.Text = "N/A"
        '
        'wpNetwork
        '
        Me.wpNetwork.Controls.Add(Me.ucNetworkMappingList)
        Me.wpNetwork.Name = "wpNetwork"
        Me.wpNetwork.NextPage = Me.wpResults
        Me.wpNetwork.Size = New System.Drawing.Size(510, 320)
        Me.wpNetwork.TabIndex = 8
        Me.wpNetwork.Text = "Network Selection"
        '
        'ucNetworkMappingList
        '
        Me.ucNetworkMappingList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ucNetworkMappingList.Location = New System.Drawing.Point(0, 0)
        Me.ucNetworkMappingList.Name = "ucNetworkMappingList"
        Me.ucNetworkMappingList.Size = New System.Drawing.Size(510, 320)
        Me.ucNetworkMappingList.TabIndex = 3
        '
        'wpResults
        '
        Me.wpResults.AllowBack = False
        Me.wpResults.Controls.Add(Me.txtResults)
        Me.wpResults.Name = "wpResults"
        Me.wpResults.ShowNext = False
        Me.wpResults.Size = New System.Drawing.Size(510, 320)
        Me.wpResults.TabIndex = 6
        Me.wpResults.Text = "Results"
        '
        'txtResults
        '
        Me.txtResults.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtResults.Font = New System.Drawing.Font("Consolas", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtResults.Location = New System.Drawing.Point(0, 0)
        Me.txtResults.Multiline = True
        Me.txtResults.Name = "txtResults"
        Me.txtResults.ReadOnly = True
        Me.txtResults.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtResults.Size = New System.Drawing.Size(510, 320)
        Me.txtResults.TabIndex = 2
        Me.txtResults.WordWrap = False
        '
        'cmsLocations
        '
        Me.cmsLocations.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.cmsLocations.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BrowseLocalFileSystemToolStripMenuItem, Me.BrowseServerLocationToolStripMenuItem})
        Me.cmsLocations.Name = "cmsLocations"
        Me.cmsLocations.Size = New System.Drawing.Size(339, 48)
        '
        'BrowseLocalFileSystemToolStripMenuItem
        '
        Me.BrowseLocalFileSystemToolStripMenuItem.Name = "BrowseLocalFileSystemToolStripMenuItem"
        Me.BrowseLocalFileSystemToolStripMenuItem.Size = New System.Drawing.Size(338, 22)
        Me.BrowseLocalFileSystemToolStripMenuItem.Text = "Local File System (*.xva && *.obmeno)"
        '
        'BrowseServerLocationToolStripMenuItem
        '
        Me.BrowseServerLocationToolStripMenuItem.Name = "BrowseServerLocationToolStripMenuItem"
        Me.BrowseServerLocationToolStripMenuItem.Size = New System.Drawing.Size(338, 22)
        Me.BrowseServerLocationToolStripMenuItem.Text = "Browse NFS, CIFS or Server File System (*.xva only)"
        '
        'RestoreWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(557, 474)
        Me.Controls.Add(Me.wiz)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "RestoreWizard"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Obmeno Restoration Wizard"
        CType(Me.wiz, System.ComponentModel.ISupportInitialize).EndInit()
        Me.wpRestoreLocation.ResumeLayout(False)
        Me.wpRestoreLocation.PerformLayout()
        CType(Me.kcboObmeNoServers, System.ComponentModel.ISupportInitialize).EndInit()
        Me.wpServer.ResumeLayout(False)
        Me.wpRestoreOptions.ResumeLayout(False)
        Me.wpRestoreOptions.PerformLayout()
        Me.wpSR.ResumeLayout(False)
        Me.wpProcessing.ResumeLayout(False)
        Me.wpProcessing.PerformLayout()
        Me.tlpStats.ResumeLayout(False)
        Me.tlpStats.PerformLayout()
        Me.wpNetwork.ResumeLayout(False)
        Me.wpResults.ResumeLayout(False)
        Me.wpResults.PerformLayout()
        Me.cmsLocations.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents wiz As AeroWizard.WizardControl
    Friend WithEvents wpServer As AeroWizard.WizardPage
    Friend WithEvents wpRestoreOptions As AeroWizard.WizardPage
    Friend WithEvents Label5 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents wpProcessing As AeroWizard.WizardPage
    Friend WithEvents LabeledDivider2 As WindowsFormsAero.LabeledDivider
    Friend WithEvents LabeledDivider1 As WindowsFormsAero.LabeledDivider
    Friend WithEvents pbOverall As WindowsFormsAero.ProgressBar
    Friend WithEvents lblFileName As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents Label9 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents lblStatus As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents Status As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents wpResults As AeroWizard.WizardPage
    Friend WithEvents cmdStart As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents wpSR As AeroWizard.WizardPage
    Friend WithEvents spcChart As SuperPerformanceChart.SuperPerfChart
    Friend WithEvents ucServerDetails As Obmeno.ucServerDetails
    Friend WithEvents txtResults As System.Windows.Forms.TextBox
    Friend WithEvents ucSRList As Obmeno.SRList
    Friend WithEvents LabeledDivider7 As WindowsFormsAero.LabeledDivider
    Friend WithEvents wpNetwork As AeroWizard.WizardPage
    Friend WithEvents cmsLocations As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents BrowseLocalFileSystemToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BrowseServerLocationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents chkStartAfter As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Friend WithEvents Label6 As ComponentFactory.Krypton.Toolkit.KryptonWrapLabel
    Friend WithEvents ucNetworkMappingList As Obmeno.NetworkMappingList
    Friend WithEvents chkWithRestore As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Friend WithEvents Label3 As ComponentFactory.Krypton.Toolkit.KryptonWrapLabel
    Friend WithEvents tlpStats As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label4 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents Label17 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents Label1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents lblTransfered As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents Label22 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents lblAvgRate As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents Label14 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents lblDuration As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents Label19 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents lblRate As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents lblTransferred As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents lblETA As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents Label10 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Protected WithEvents Label7 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents KryptonLabel2 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents wpRestoreLocation As AeroWizard.WizardPage
    Friend WithEvents kcboObmeNoServers As ComponentFactory.Krypton.Toolkit.KryptonComboBox
    Friend WithEvents KryptonLabel1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents KryptonWrapLabel1 As ComponentFactory.Krypton.Toolkit.KryptonWrapLabel
    Friend WithEvents KryptonWrapLabel2 As ComponentFactory.Krypton.Toolkit.KryptonWrapLabel
    Friend WithEvents KryptonRadioButton1 As ComponentFactory.Krypton.Toolkit.KryptonRadioButton
    Friend WithEvents koptRemotely As ComponentFactory.Krypton.Toolkit.KryptonRadioButton
    Friend WithEvents ktxtLocation As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents btnBrowseFile As ComponentFactory.Krypton.Toolkit.ButtonSpecAny
    Friend WithEvents ktxtWorkFolder As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents btnBrowserWorkFolder As ComponentFactory.Krypton.Toolkit.ButtonSpecAny
    Friend WithEvents btnResetWorkFolder As ComponentFactory.Krypton.Toolkit.ButtonSpecAny
    Friend WithEvents cmdAbort As ComponentFactory.Krypton.Toolkit.KryptonButton
End Class
End Namespace
