Namespace Obmeno
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ExtractWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ExtractWizard))
        Me.wiz = New AeroWizard.WizardControl()
        Me.wpRestoreOptions = New AeroWizard.WizardPage()
        Me.lnkCancel = New System.Windows.Forms.LinkLabel()
        Me.lblStatus = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.pbOverall = New WindowsFormsAero.ProgressBar()
        Me.Label9 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.kbtnXVALocation = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.ktxtFinalXVALocation = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.koptGenerateXVA = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
        Me.koptExplore = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
        Me.KryptonLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblModified = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Label11 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblCreated = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Label10 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblSize = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Label8 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblActions = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Label6 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblFileType = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Label3 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.txtTempFolder = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.btnBrowseTemp = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Label1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Label2 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.txtRestoreFile = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.cmdFilesBrowse = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Label5 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.wpBrowser = New AeroWizard.WizardPage()
        Me.lblWaitMessage = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.tlvXVA = New BrightIdeasSoftware.TreeListView()
        Me.olvcName = New BrightIdeasSoftware.OLVColumn()
        Me.olvcType = New BrightIdeasSoftware.OLVColumn()
        Me.olvcSize = New BrightIdeasSoftware.OLVColumn()
        Me.il16 = New System.Windows.Forms.ImageList(Me.components)
        Me.pnl = New System.Windows.Forms.Panel()
        Me.klblExtractProgress = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.pbExtract = New WindowsFormsAero.ProgressBar()
        Me.kbtnExtract = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.wpComplete = New AeroWizard.WizardPage()
        Me.klnkXVAFile = New System.Windows.Forms.LinkLabel()
        Me.KryptonLabel2 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.pcCPU = New System.Diagnostics.PerformanceCounter()
        Me.kbtnCreateVHD = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        CType(Me.wiz, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.wpRestoreOptions.SuspendLayout()
        Me.wpBrowser.SuspendLayout()
        CType(Me.tlvXVA, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnl.SuspendLayout()
        Me.wpComplete.SuspendLayout()
        CType(Me.pcCPU, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'wiz
        '
        Me.wiz.BackColor = System.Drawing.Color.White
        Me.wiz.CancelButtonText = "&Close"
        Me.wiz.ClassicStyle = AeroWizard.WizardClassicStyle.Automatic
        Me.wiz.Dock = System.Windows.Forms.DockStyle.Fill
        Me.wiz.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.wiz.Location = New System.Drawing.Point(0, 0)
        Me.wiz.Name = "wiz"
        Me.wiz.Pages.Add(Me.wpRestoreOptions)
        Me.wiz.Pages.Add(Me.wpBrowser)
        Me.wiz.Pages.Add(Me.wpComplete)
        Me.wiz.Size = New System.Drawing.Size(833, 657)
        Me.wiz.TabIndex = 0
        Me.wiz.Title = "Obmeno Extraction Wizard"
        Me.wiz.TitleIcon = CType(resources.GetObject("wiz.TitleIcon"), System.Drawing.Icon)
        '
        'wpRestoreOptions
        '
        Me.wpRestoreOptions.AllowNext = False
        Me.wpRestoreOptions.Controls.Add(Me.lnkCancel)
        Me.wpRestoreOptions.Controls.Add(Me.lblStatus)
        Me.wpRestoreOptions.Controls.Add(Me.pbOverall)
        Me.wpRestoreOptions.Controls.Add(Me.Label9)
        Me.wpRestoreOptions.Controls.Add(Me.kbtnXVALocation)
        Me.wpRestoreOptions.Controls.Add(Me.ktxtFinalXVALocation)
        Me.wpRestoreOptions.Controls.Add(Me.koptGenerateXVA)
        Me.wpRestoreOptions.Controls.Add(Me.koptExplore)
        Me.wpRestoreOptions.Controls.Add(Me.KryptonLabel1)
        Me.wpRestoreOptions.Controls.Add(Me.lblModified)
        Me.wpRestoreOptions.Controls.Add(Me.Label11)
        Me.wpRestoreOptions.Controls.Add(Me.lblCreated)
        Me.wpRestoreOptions.Controls.Add(Me.Label10)
        Me.wpRestoreOptions.Controls.Add(Me.lblSize)
        Me.wpRestoreOptions.Controls.Add(Me.Label8)
        Me.wpRestoreOptions.Controls.Add(Me.lblActions)
        Me.wpRestoreOptions.Controls.Add(Me.Label6)
        Me.wpRestoreOptions.Controls.Add(Me.lblFileType)
        Me.wpRestoreOptions.Controls.Add(Me.Label3)
        Me.wpRestoreOptions.Controls.Add(Me.txtTempFolder)
        Me.wpRestoreOptions.Controls.Add(Me.btnBrowseTemp)
        Me.wpRestoreOptions.Controls.Add(Me.Label1)
        Me.wpRestoreOptions.Controls.Add(Me.Label2)
        Me.wpRestoreOptions.Controls.Add(Me.txtRestoreFile)
        Me.wpRestoreOptions.Controls.Add(Me.cmdFilesBrowse)
        Me.wpRestoreOptions.Controls.Add(Me.Label5)
        Me.wpRestoreOptions.Name = "wpRestoreOptions"
        Me.wpRestoreOptions.Size = New System.Drawing.Size(786, 503)
        Me.wpRestoreOptions.TabIndex = 3
        Me.wpRestoreOptions.Text = "Obmeno File"
        '
        'lnkCancel
        '
        Me.lnkCancel.AutoSize = True
        Me.lnkCancel.Enabled = False
        Me.lnkCancel.Location = New System.Drawing.Point(731, 402)
        Me.lnkCancel.Name = "lnkCancel"
        Me.lnkCancel.Size = New System.Drawing.Size(43, 15)
        Me.lnkCancel.TabIndex = 100
        Me.lnkCancel.TabStop = True
        Me.lnkCancel.Text = "Cancel"
        '
        'lblStatus
        '
        Me.lblStatus.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus.Location = New System.Drawing.Point(127, 402)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(52, 20)
        Me.lblStatus.TabIndex = 99
        Me.lblStatus.Values.Text = "Ready..."
        '
        'pbOverall
        '
        Me.pbOverall.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbOverall.Location = New System.Drawing.Point(7, 428)
        Me.pbOverall.Name = "pbOverall"
        Me.pbOverall.Size = New System.Drawing.Size(770, 31)
        Me.pbOverall.TabIndex = 98
        '
        'Label9
        '
        Me.Label9.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label9.Font = New System.Drawing.Font("Segoe UI Semibold", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldControl
        Me.Label9.Location = New System.Drawing.Point(3, 405)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(118, 20)
        Me.Label9.TabIndex = 97
        Me.Label9.Values.Text = "Preparation Status"
        '
        'kbtnXVALocation
        '
        Me.kbtnXVALocation.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.kbtnXVALocation.Enabled = False
        Me.kbtnXVALocation.Location = New System.Drawing.Point(743, 158)
        Me.kbtnXVALocation.Name = "kbtnXVALocation"
        Me.kbtnXVALocation.Size = New System.Drawing.Size(33, 25)
        Me.kbtnXVALocation.TabIndex = 96
        Me.kbtnXVALocation.Values.Image = CType(resources.GetObject("kbtnXVALocation.Values.Image"), System.Drawing.Image)
        Me.kbtnXVALocation.Values.Text = " "
        '
        'ktxtFinalXVALocation
        '
        Me.ktxtFinalXVALocation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ktxtFinalXVALocation.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.ktxtFinalXVALocation.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.FileSystem
        Me.ktxtFinalXVALocation.Enabled = False
        Me.ktxtFinalXVALocation.Location = New System.Drawing.Point(315, 159)
        Me.ktxtFinalXVALocation.Name = "ktxtFinalXVALocation"
        Me.ktxtFinalXVALocation.ReadOnly = True
        Me.ktxtFinalXVALocation.Size = New System.Drawing.Size(422, 23)
        Me.ktxtFinalXVALocation.TabIndex = 95
        '
        'koptGenerateXVA
        '
        Me.koptGenerateXVA.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.koptGenerateXVA.Location = New System.Drawing.Point(300, 133)
        Me.koptGenerateXVA.Name = "koptGenerateXVA"
        Me.koptGenerateXVA.Size = New System.Drawing.Size(304, 20)
        Me.koptGenerateXVA.TabIndex = 89
        Me.koptGenerateXVA.Values.Text = "Extract a XenServer compatible file form the Backup"
        '
        'koptExplore
        '
        Me.koptExplore.Checked = True
        Me.koptExplore.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.koptExplore.Location = New System.Drawing.Point(16, 133)
        Me.koptExplore.Name = "koptExplore"
        Me.koptExplore.Size = New System.Drawing.Size(228, 20)
        Me.koptExplore.TabIndex = 88
        Me.koptExplore.Values.Text = "Extract individual file from the Backup"
        '
        'KryptonLabel1
        '
        Me.KryptonLabel1.Font = New System.Drawing.Font("Segoe UI Semibold", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonLabel1.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldControl
        Me.KryptonLabel1.Location = New System.Drawing.Point(1, 107)
        Me.KryptonLabel1.Name = "KryptonLabel1"
        Me.KryptonLabel1.Size = New System.Drawing.Size(56, 20)
        Me.KryptonLabel1.TabIndex = 87
        Me.KryptonLabel1.Values.Text = "Options"
        '
        'lblModified
        '
        Me.lblModified.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblModified.Location = New System.Drawing.Point(164, 323)
        Me.lblModified.Name = "lblModified"
        Me.lblModified.Size = New System.Drawing.Size(33, 20)
        Me.lblModified.TabIndex = 85
        Me.lblModified.Values.Text = "N/A"
        '
        'Label11
        '
        Me.Label11.Font = New System.Drawing.Font("Segoe UI Semibold", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.SuperTip
        Me.Label11.Location = New System.Drawing.Point(45, 320)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(69, 26)
        Me.Label11.TabIndex = 84
        Me.Label11.Values.Text = "Modified:"
        '
        'lblCreated
        '
        Me.lblCreated.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCreated.Location = New System.Drawing.Point(164, 293)
        Me.lblCreated.Name = "lblCreated"
        Me.lblCreated.Size = New System.Drawing.Size(33, 20)
        Me.lblCreated.TabIndex = 83
        Me.lblCreated.Values.Text = "N/A"
        '
        'Label10
        '
        Me.Label10.Font = New System.Drawing.Font("Segoe UI Semibold", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.SuperTip
        Me.Label10.Location = New System.Drawing.Point(45, 290)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(61, 26)
        Me.Label10.TabIndex = 82
        Me.Label10.Values.Text = "Created:"
        '
        'lblSize
        '
        Me.lblSize.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSize.Location = New System.Drawing.Point(164, 263)
        Me.lblSize.Name = "lblSize"
        Me.lblSize.Size = New System.Drawing.Size(33, 20)
        Me.lblSize.TabIndex = 81
        Me.lblSize.Values.Text = "N/A"
        '
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("Segoe UI Semibold", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.SuperTip
        Me.Label8.Location = New System.Drawing.Point(45, 260)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(39, 26)
        Me.Label8.TabIndex = 80
        Me.Label8.Values.Text = "Size:"
        '
        'lblActions
        '
        Me.lblActions.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblActions.Location = New System.Drawing.Point(164, 353)
        Me.lblActions.Name = "lblActions"
        Me.lblActions.Size = New System.Drawing.Size(33, 20)
        Me.lblActions.TabIndex = 79
        Me.lblActions.Values.Text = "N/A"
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Segoe UI Semibold", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.SuperTip
        Me.Label6.Location = New System.Drawing.Point(45, 350)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(115, 26)
        Me.Label6.TabIndex = 78
        Me.Label6.Values.Text = "Required Actions:"
        '
        'lblFileType
        '
        Me.lblFileType.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFileType.Location = New System.Drawing.Point(164, 233)
        Me.lblFileType.Name = "lblFileType"
        Me.lblFileType.Size = New System.Drawing.Size(33, 20)
        Me.lblFileType.TabIndex = 77
        Me.lblFileType.Values.Text = "N/A"
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Segoe UI Semibold", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.SuperTip
        Me.Label3.Location = New System.Drawing.Point(45, 230)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(44, 26)
        Me.Label3.TabIndex = 76
        Me.Label3.Values.Text = "Type:"
        '
        'txtTempFolder
        '
        Me.txtTempFolder.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtTempFolder.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.txtTempFolder.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.FileSystem
        Me.txtTempFolder.Location = New System.Drawing.Point(16, 78)
        Me.txtTempFolder.Name = "txtTempFolder"
        Me.txtTempFolder.ReadOnly = True
        Me.txtTempFolder.Size = New System.Drawing.Size(721, 23)
        Me.txtTempFolder.TabIndex = 73
        '
        'btnBrowseTemp
        '
        Me.btnBrowseTemp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBrowseTemp.Location = New System.Drawing.Point(743, 77)
        Me.btnBrowseTemp.Name = "btnBrowseTemp"
        Me.btnBrowseTemp.Size = New System.Drawing.Size(33, 25)
        Me.btnBrowseTemp.TabIndex = 75
        Me.btnBrowseTemp.Values.Image = CType(resources.GetObject("btnBrowseTemp.Values.Image"), System.Drawing.Image)
        Me.btnBrowseTemp.Values.Text = " "
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Segoe UI Semibold", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldControl
        Me.Label1.Location = New System.Drawing.Point(1, 54)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(156, 20)
        Me.Label1.TabIndex = 74
        Me.Label1.Values.Text = "Select the Work Location"
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Segoe UI Semibold", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldControl
        Me.Label2.Location = New System.Drawing.Point(3, 201)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(104, 20)
        Me.Label2.TabIndex = 69
        Me.Label2.Values.Text = "File Information"
        '
        'txtRestoreFile
        '
        Me.txtRestoreFile.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtRestoreFile.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.txtRestoreFile.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.FileSystem
        Me.txtRestoreFile.Location = New System.Drawing.Point(16, 25)
        Me.txtRestoreFile.Name = "txtRestoreFile"
        Me.txtRestoreFile.ReadOnly = True
        Me.txtRestoreFile.Size = New System.Drawing.Size(721, 23)
        Me.txtRestoreFile.TabIndex = 1
        '
        'cmdFilesBrowse
        '
        Me.cmdFilesBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdFilesBrowse.Location = New System.Drawing.Point(743, 24)
        Me.cmdFilesBrowse.Name = "cmdFilesBrowse"
        Me.cmdFilesBrowse.Size = New System.Drawing.Size(31, 25)
        Me.cmdFilesBrowse.TabIndex = 2
        Me.cmdFilesBrowse.Values.Image = CType(resources.GetObject("cmdFilesBrowse.Values.Image"), System.Drawing.Image)
        Me.cmdFilesBrowse.Values.Text = " "
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Segoe UI Semibold", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldControl
        Me.Label5.Location = New System.Drawing.Point(1, 1)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(135, 20)
        Me.Label5.TabIndex = 1
        Me.Label5.Values.Text = "Select the Obmeno file"
        '
        'wpBrowser
        '
        Me.wpBrowser.Controls.Add(Me.lblWaitMessage)
        Me.wpBrowser.Controls.Add(Me.tlvXVA)
        Me.wpBrowser.Controls.Add(Me.pnl)
        Me.wpBrowser.IsFinishPage = True
        Me.wpBrowser.Name = "wpBrowser"
        Me.wpBrowser.Size = New System.Drawing.Size(786, 503)
        Me.wpBrowser.TabIndex = 7
        Me.wpBrowser.Text = "Browse && Extract"
        '
        'lblWaitMessage
        '
        Me.lblWaitMessage.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lblWaitMessage.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWaitMessage.Location = New System.Drawing.Point(104, 56)
        Me.lblWaitMessage.Name = "lblWaitMessage"
        Me.lblWaitMessage.Size = New System.Drawing.Size(389, 20)
        Me.lblWaitMessage.TabIndex = 1
        Me.lblWaitMessage.Values.Text = "Scanning Obmeno File for Data. This process may take several minutes."
        '
        'tlvXVA
        '
        Me.tlvXVA.AllColumns.Add(Me.olvcName)
        Me.tlvXVA.AllColumns.Add(Me.olvcType)
        Me.tlvXVA.AllColumns.Add(Me.olvcSize)
        Me.tlvXVA.CellEditUseWholeCell = False
        Me.tlvXVA.CheckedAspectName = "Included"
        Me.tlvXVA.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.olvcName, Me.olvcType, Me.olvcSize})
        Me.tlvXVA.Cursor = System.Windows.Forms.Cursors.Default
        Me.tlvXVA.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlvXVA.EmptyListMsg = "sdfgsdfgsdfgsdg"
        Me.tlvXVA.FullRowSelect = True
        Me.tlvXVA.Location = New System.Drawing.Point(0, 0)
        Me.tlvXVA.Name = "tlvXVA"
        Me.tlvXVA.RowHeight = 24
        Me.tlvXVA.SelectColumnsOnRightClick = False
        Me.tlvXVA.SelectColumnsOnRightClickBehaviour = BrightIdeasSoftware.ObjectListView.ColumnSelectBehaviour.None
        Me.tlvXVA.ShowFilterMenuOnRightClick = False
        Me.tlvXVA.ShowGroups = False
        Me.tlvXVA.ShowImagesOnSubItems = True
        Me.tlvXVA.Size = New System.Drawing.Size(786, 466)
        Me.tlvXVA.SmallImageList = Me.il16
        Me.tlvXVA.TabIndex = 39
        Me.tlvXVA.TintSortColumn = True
        Me.tlvXVA.UseCellFormatEvents = True
        Me.tlvXVA.UseCompatibleStateImageBehavior = False
        Me.tlvXVA.UseFiltering = True
        Me.tlvXVA.UseHyperlinks = True
        Me.tlvXVA.View = System.Windows.Forms.View.Details
        Me.tlvXVA.VirtualMode = True
        '
        'olvcName
        '
        Me.olvcName.AspectName = "DisplayName"
        Me.olvcName.ImageAspectName = "ImageIndex"
        Me.olvcName.Text = "Name"
        Me.olvcName.Width = 286
        '
        'olvcType
        '
        Me.olvcType.AspectName = "DisplayType"
        Me.olvcType.Text = "Type"
        Me.olvcType.Width = 135
        '
        'olvcSize
        '
        Me.olvcSize.AspectName = "Size"
        Me.olvcSize.Text = "Size"
        Me.olvcSize.Width = 111
        '
        'il16
        '
        Me.il16.ImageStream = CType(resources.GetObject("il16.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.il16.TransparentColor = System.Drawing.Color.Transparent
        Me.il16.Images.SetKeyName(0, "disk.png")
        Me.il16.Images.SetKeyName(1, "volumer.png")
        Me.il16.Images.SetKeyName(2, "file_system.png")
        Me.il16.Images.SetKeyName(3, "directory-icon.png")
        Me.il16.Images.SetKeyName(4, "file.png")
        '
        'pnl
        '
        Me.pnl.BackColor = System.Drawing.Color.FromArgb(CType(CType(246, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.pnl.Controls.Add(Me.kbtnCreateVHD)
        Me.pnl.Controls.Add(Me.klblExtractProgress)
        Me.pnl.Controls.Add(Me.pbExtract)
        Me.pnl.Controls.Add(Me.kbtnExtract)
        Me.pnl.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnl.Location = New System.Drawing.Point(0, 466)
        Me.pnl.MaximumSize = New System.Drawing.Size(0, 37)
        Me.pnl.Name = "pnl"
        Me.pnl.Padding = New System.Windows.Forms.Padding(3)
        Me.pnl.Size = New System.Drawing.Size(786, 37)
        Me.pnl.TabIndex = 40
        '
        'klblExtractProgress
        '
        Me.klblExtractProgress.Dock = System.Windows.Forms.DockStyle.Right
        Me.klblExtractProgress.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.klblExtractProgress.Location = New System.Drawing.Point(526, 3)
        Me.klblExtractProgress.Name = "klblExtractProgress"
        Me.klblExtractProgress.Size = New System.Drawing.Size(52, 31)
        Me.klblExtractProgress.TabIndex = 100
        Me.klblExtractProgress.Values.Text = "Ready..."
        '
        'pbExtract
        '
        Me.pbExtract.Dock = System.Windows.Forms.DockStyle.Right
        Me.pbExtract.Location = New System.Drawing.Point(578, 3)
        Me.pbExtract.Name = "pbExtract"
        Me.pbExtract.Size = New System.Drawing.Size(205, 31)
        Me.pbExtract.TabIndex = 99
        '
        'kbtnExtract
        '
        Me.kbtnExtract.ButtonStyle = ComponentFactory.Krypton.Toolkit.ButtonStyle.NavigatorMini
        Me.kbtnExtract.Dock = System.Windows.Forms.DockStyle.Left
        Me.kbtnExtract.Enabled = False
        Me.kbtnExtract.Location = New System.Drawing.Point(3, 3)
        Me.kbtnExtract.Name = "kbtnExtract"
        Me.kbtnExtract.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2010Silver
        Me.kbtnExtract.Size = New System.Drawing.Size(75, 31)
        Me.kbtnExtract.StateCommon.Border.DrawBorders = ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.All
        Me.kbtnExtract.StateCommon.Border.Rounding = 2.0!
        Me.kbtnExtract.TabIndex = 17
        Me.kbtnExtract.Values.Image = CType(resources.GetObject("kbtnExtract.Values.Image"), System.Drawing.Image)
        Me.kbtnExtract.Values.Text = "Extract"
        '
        'wpComplete
        '
        Me.wpComplete.Controls.Add(Me.klnkXVAFile)
        Me.wpComplete.Controls.Add(Me.KryptonLabel2)
        Me.wpComplete.IsFinishPage = True
        Me.wpComplete.Name = "wpComplete"
        Me.wpComplete.ShowNext = False
        Me.wpComplete.Size = New System.Drawing.Size(786, 503)
        Me.wpComplete.TabIndex = 8
        Me.wpComplete.Text = "Complete"
        '
        'klnkXVAFile
        '
        Me.klnkXVAFile.AutoSize = True
        Me.klnkXVAFile.Location = New System.Drawing.Point(59, 54)
        Me.klnkXVAFile.Name = "klnkXVAFile"
        Me.klnkXVAFile.Size = New System.Drawing.Size(16, 15)
        Me.klnkXVAFile.TabIndex = 102
        Me.klnkXVAFile.TabStop = True
        Me.klnkXVAFile.Text = "..."
        '
        'KryptonLabel2
        '
        Me.KryptonLabel2.Font = New System.Drawing.Font("Segoe UI Semibold", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonLabel2.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldControl
        Me.KryptonLabel2.Location = New System.Drawing.Point(19, 17)
        Me.KryptonLabel2.Name = "KryptonLabel2"
        Me.KryptonLabel2.Size = New System.Drawing.Size(392, 20)
        Me.KryptonLabel2.TabIndex = 101
        Me.KryptonLabel2.Values.Text = "Your XenServer compatible file is readiy at the following Location"
        '
        'pcCPU
        '
        Me.pcCPU.CategoryName = "Processor"
        Me.pcCPU.CounterName = "% Processor Time"
        Me.pcCPU.InstanceName = "_Total"
        '
        'kbtnCreateVHD
        '
        Me.kbtnCreateVHD.ButtonStyle = ComponentFactory.Krypton.Toolkit.ButtonStyle.NavigatorMini
        Me.kbtnCreateVHD.Dock = System.Windows.Forms.DockStyle.Left
        Me.kbtnCreateVHD.Enabled = False
        Me.kbtnCreateVHD.Location = New System.Drawing.Point(78, 3)
        Me.kbtnCreateVHD.Name = "kbtnCreateVHD"
        Me.kbtnCreateVHD.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2010Silver
        Me.kbtnCreateVHD.Size = New System.Drawing.Size(157, 31)
        Me.kbtnCreateVHD.StateCommon.Border.DrawBorders = ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.All
        Me.kbtnCreateVHD.StateCommon.Border.Rounding = 2.0!
        Me.kbtnCreateVHD.TabIndex = 101
        Me.kbtnCreateVHD.Values.Image = CType(resources.GetObject("KryptonButton1.Values.Image"), System.Drawing.Image)
        Me.kbtnCreateVHD.Values.Text = "Create Virtual Hard Disk"
        '
        'ExtractWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(833, 657)
        Me.Controls.Add(Me.wiz)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "ExtractWizard"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Obmeno Restoration Wizard"
        CType(Me.wiz, System.ComponentModel.ISupportInitialize).EndInit()
        Me.wpRestoreOptions.ResumeLayout(False)
        Me.wpRestoreOptions.PerformLayout()
        Me.wpBrowser.ResumeLayout(False)
        Me.wpBrowser.PerformLayout()
        CType(Me.tlvXVA, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnl.ResumeLayout(False)
        Me.pnl.PerformLayout()
        Me.wpComplete.ResumeLayout(False)
        Me.wpComplete.PerformLayout()
        CType(Me.pcCPU, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents wiz As AeroWizard.WizardControl
    Friend WithEvents wpRestoreOptions As AeroWizard.WizardPage
    Friend WithEvents Label5 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents pcCPU As System.Diagnostics.PerformanceCounter
    Friend WithEvents txtRestoreFile As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents cmdFilesBrowse As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents wpBrowser As AeroWizard.WizardPage
    Friend WithEvents Label2 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents txtTempFolder As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents btnBrowseTemp As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents Label1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents lblActions As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents Label6 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents lblFileType As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents Label3 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents lblModified As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents Label11 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents lblCreated As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents Label10 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents lblSize As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents Label8 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents tlvXVA As BrightIdeasSoftware.TreeListView
    Private WithEvents olvcName As BrightIdeasSoftware.OLVColumn
    Friend WithEvents olvcType As BrightIdeasSoftware.OLVColumn
    Friend WithEvents olvcSize As BrightIdeasSoftware.OLVColumn
    Friend WithEvents pnl As System.Windows.Forms.Panel
    Friend WithEvents kbtnExtract As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents il16 As System.Windows.Forms.ImageList
    Friend WithEvents lblWaitMessage As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents KryptonLabel1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Protected WithEvents koptGenerateXVA As ComponentFactory.Krypton.Toolkit.KryptonRadioButton
    Protected WithEvents koptExplore As ComponentFactory.Krypton.Toolkit.KryptonRadioButton
    Friend WithEvents kbtnXVALocation As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents ktxtFinalXVALocation As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents lnkCancel As System.Windows.Forms.LinkLabel
    Friend WithEvents lblStatus As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents pbOverall As WindowsFormsAero.ProgressBar
    Friend WithEvents Label9 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents wpComplete As AeroWizard.WizardPage
    Friend WithEvents klnkXVAFile As System.Windows.Forms.LinkLabel
    Friend WithEvents KryptonLabel2 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents klblExtractProgress As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents pbExtract As WindowsFormsAero.ProgressBar
    Friend WithEvents kbtnCreateVHD As ComponentFactory.Krypton.Toolkit.KryptonButton
End Class
End Namespace
