Namespace Obmeno
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSavedServerEdit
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSavedServerEdit))
        Me.wzSavedServer = New AeroWizard.WizardControl()
        Me.wpDetails = New AeroWizard.WizardPage()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.tpNormal = New System.Windows.Forms.TabPage()
        Me.Label4 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.nudPort = New System.Windows.Forms.NumericUpDown()
        Me.txtUserName = New WindowsFormsAero.TextBox()
        Me.txtPassword = New WindowsFormsAero.TextBox()
        Me.Label9 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Label3 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.tpSSH = New System.Windows.Forms.TabPage()
        Me.nudSSHPort = New System.Windows.Forms.NumericUpDown()
        Me.Label2 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.txtSSHUserName = New WindowsFormsAero.TextBox()
        Me.Label13 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.txtSSHPassword = New WindowsFormsAero.TextBox()
        Me.Label14 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.txtSelectionName = New WindowsFormsAero.TextBox()
        Me.KryptonLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Label1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.txtServer = New WindowsFormsAero.TextBox()
        Me.Label12 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.wpConnected = New AeroWizard.WizardPage()
        Me.KryptonLabel6 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.ktxtLog = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.ktxtVersion = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.KryptonLabel5 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.ktxtHostName = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.KryptonLabel4 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.txtPoolName = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.KryptonLabel2 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.klblSuccess = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.wpNotConnected = New AeroWizard.WizardPage()
        Me.ktxtErrorLog = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.KryptonLabel3 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.klblFailure = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonLabel7 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonLabel8 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        CType(Me.wzSavedServer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.wpDetails.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.tpNormal.SuspendLayout()
        CType(Me.nudPort, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpSSH.SuspendLayout()
        CType(Me.nudSSHPort, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.wpConnected.SuspendLayout()
        Me.wpNotConnected.SuspendLayout()
        Me.SuspendLayout()
        '
        'wzSavedServer
        '
        Me.wzSavedServer.BackColor = System.Drawing.Color.White
        Me.wzSavedServer.ClassicStyle = AeroWizard.WizardClassicStyle.Automatic
        Me.wzSavedServer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.wzSavedServer.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.wzSavedServer.Location = New System.Drawing.Point(0, 0)
        Me.wzSavedServer.Name = "wzSavedServer"
        Me.wzSavedServer.Pages.Add(Me.wpDetails)
        Me.wzSavedServer.Pages.Add(Me.wpConnected)
        Me.wzSavedServer.Pages.Add(Me.wpNotConnected)
        Me.wzSavedServer.Size = New System.Drawing.Size(585, 427)
        Me.wzSavedServer.TabIndex = 0
        Me.wzSavedServer.Title = "Add/Edit Saved Server"
        Me.wzSavedServer.TitleIcon = CType(resources.GetObject("wzSavedServer.TitleIcon"), System.Drawing.Icon)
        '
        'wpDetails
        '
        Me.wpDetails.AllowNext = False
        Me.wpDetails.Controls.Add(Me.TabControl1)
        Me.wpDetails.Controls.Add(Me.txtSelectionName)
        Me.wpDetails.Controls.Add(Me.KryptonLabel1)
        Me.wpDetails.Controls.Add(Me.Label1)
        Me.wpDetails.Controls.Add(Me.txtServer)
        Me.wpDetails.Controls.Add(Me.Label12)
        Me.wpDetails.Name = "wpDetails"
        Me.wpDetails.Size = New System.Drawing.Size(538, 273)
        Me.wpDetails.TabIndex = 0
        Me.wpDetails.Text = "Connection Details"
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.tpNormal)
        Me.TabControl1.Controls.Add(Me.tpSSH)
        Me.TabControl1.Location = New System.Drawing.Point(77, 80)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(454, 133)
        Me.TabControl1.TabIndex = 125
        '
        'tpNormal
        '
        Me.tpNormal.Controls.Add(Me.KryptonLabel7)
        Me.tpNormal.Controls.Add(Me.Label4)
        Me.tpNormal.Controls.Add(Me.nudPort)
        Me.tpNormal.Controls.Add(Me.txtUserName)
        Me.tpNormal.Controls.Add(Me.txtPassword)
        Me.tpNormal.Controls.Add(Me.Label9)
        Me.tpNormal.Controls.Add(Me.Label3)
        Me.tpNormal.Location = New System.Drawing.Point(4, 24)
        Me.tpNormal.Name = "tpNormal"
        Me.tpNormal.Padding = New System.Windows.Forms.Padding(3)
        Me.tpNormal.Size = New System.Drawing.Size(446, 105)
        Me.tpNormal.TabIndex = 0
        Me.tpNormal.Text = "Standard"
        Me.tpNormal.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldControl
        Me.Label4.Location = New System.Drawing.Point(6, 7)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(35, 20)
        Me.Label4.TabIndex = 99
        Me.Label4.Values.Text = "Port"
        '
        'nudPort
        '
        Me.nudPort.Location = New System.Drawing.Point(78, 6)
        Me.nudPort.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.nudPort.Name = "nudPort"
        Me.nudPort.Size = New System.Drawing.Size(63, 23)
        Me.nudPort.TabIndex = 2
        Me.nudPort.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.nudPort.Value = New Decimal(New Integer() {80, 0, 0, 0})
        '
        'txtUserName
        '
        Me.txtUserName.CueBannerText = "User Name"
        Me.txtUserName.Location = New System.Drawing.Point(78, 44)
        Me.txtUserName.Name = "txtUserName"
        Me.txtUserName.ShowCueFocused = True
        Me.txtUserName.Size = New System.Drawing.Size(215, 23)
        Me.txtUserName.TabIndex = 5
        '
        'txtPassword
        '
        Me.txtPassword.CueBannerText = "Password"
        Me.txtPassword.Location = New System.Drawing.Point(78, 73)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.ShowCueFocused = True
        Me.txtPassword.Size = New System.Drawing.Size(215, 23)
        Me.txtPassword.TabIndex = 6
        Me.txtPassword.UseSystemPasswordChar = True
        '
        'Label9
        '
        Me.Label9.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldControl
        Me.Label9.Location = New System.Drawing.Point(6, 45)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(36, 20)
        Me.Label9.TabIndex = 102
        Me.Label9.Values.Text = "User"
        '
        'Label3
        '
        Me.Label3.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldControl
        Me.Label3.Location = New System.Drawing.Point(6, 74)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(66, 20)
        Me.Label3.TabIndex = 104
        Me.Label3.Values.Text = "Password"
        '
        'tpSSH
        '
        Me.tpSSH.Controls.Add(Me.KryptonLabel8)
        Me.tpSSH.Controls.Add(Me.nudSSHPort)
        Me.tpSSH.Controls.Add(Me.Label2)
        Me.tpSSH.Controls.Add(Me.txtSSHUserName)
        Me.tpSSH.Controls.Add(Me.Label13)
        Me.tpSSH.Controls.Add(Me.txtSSHPassword)
        Me.tpSSH.Controls.Add(Me.Label14)
        Me.tpSSH.Location = New System.Drawing.Point(4, 24)
        Me.tpSSH.Name = "tpSSH"
        Me.tpSSH.Padding = New System.Windows.Forms.Padding(3)
        Me.tpSSH.Size = New System.Drawing.Size(446, 105)
        Me.tpSSH.TabIndex = 1
        Me.tpSSH.Text = "SSH"
        Me.tpSSH.UseVisualStyleBackColor = True
        '
        'nudSSHPort
        '
        Me.nudSSHPort.Location = New System.Drawing.Point(78, 6)
        Me.nudSSHPort.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.nudSSHPort.Name = "nudSSHPort"
        Me.nudSSHPort.Size = New System.Drawing.Size(63, 23)
        Me.nudSSHPort.TabIndex = 109
        Me.nudSSHPort.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.nudSSHPort.Value = New Decimal(New Integer() {22, 0, 0, 0})
        '
        'Label2
        '
        Me.Label2.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldControl
        Me.Label2.Location = New System.Drawing.Point(6, 7)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(35, 20)
        Me.Label2.TabIndex = 108
        Me.Label2.Values.Text = "Port"
        '
        'txtSSHUserName
        '
        Me.txtSSHUserName.CueBannerText = "User Name"
        Me.txtSSHUserName.Location = New System.Drawing.Point(78, 44)
        Me.txtSSHUserName.Name = "txtSSHUserName"
        Me.txtSSHUserName.ShowCueFocused = True
        Me.txtSSHUserName.Size = New System.Drawing.Size(215, 23)
        Me.txtSSHUserName.TabIndex = 111
        '
        'Label13
        '
        Me.Label13.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldControl
        Me.Label13.Location = New System.Drawing.Point(6, 74)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(66, 20)
        Me.Label13.TabIndex = 114
        Me.Label13.Values.Text = "Password"
        '
        'txtSSHPassword
        '
        Me.txtSSHPassword.CueBannerText = "Password"
        Me.txtSSHPassword.Location = New System.Drawing.Point(78, 73)
        Me.txtSSHPassword.Name = "txtSSHPassword"
        Me.txtSSHPassword.ShowCueFocused = True
        Me.txtSSHPassword.Size = New System.Drawing.Size(215, 23)
        Me.txtSSHPassword.TabIndex = 112
        Me.txtSSHPassword.UseSystemPasswordChar = True
        '
        'Label14
        '
        Me.Label14.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldControl
        Me.Label14.Location = New System.Drawing.Point(6, 45)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(69, 20)
        Me.Label14.TabIndex = 113
        Me.Label14.Values.Text = "Username"
        '
        'txtSelectionName
        '
        Me.txtSelectionName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSelectionName.CueBannerText = "Enter a name to describe this Server"
        Me.txtSelectionName.Location = New System.Drawing.Point(77, 3)
        Me.txtSelectionName.Name = "txtSelectionName"
        Me.txtSelectionName.ShowCueFocused = True
        Me.txtSelectionName.Size = New System.Drawing.Size(454, 23)
        Me.txtSelectionName.TabIndex = 0
        '
        'KryptonLabel1
        '
        Me.KryptonLabel1.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldControl
        Me.KryptonLabel1.Location = New System.Drawing.Point(3, 3)
        Me.KryptonLabel1.Name = "KryptonLabel1"
        Me.KryptonLabel1.Size = New System.Drawing.Size(45, 20)
        Me.KryptonLabel1.TabIndex = 123
        Me.KryptonLabel1.Values.Text = "Name"
        '
        'Label1
        '
        Me.Label1.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldControl
        Me.Label1.Location = New System.Drawing.Point(3, 80)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(48, 20)
        Me.Label1.TabIndex = 121
        Me.Label1.Values.Text = "Logins"
        '
        'txtServer
        '
        Me.txtServer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtServer.CueBannerText = "Enter Server Name or IP address"
        Me.txtServer.Location = New System.Drawing.Point(77, 41)
        Me.txtServer.Name = "txtServer"
        Me.txtServer.ShowCueFocused = True
        Me.txtServer.Size = New System.Drawing.Size(454, 23)
        Me.txtServer.TabIndex = 1
        '
        'Label12
        '
        Me.Label12.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldControl
        Me.Label12.Location = New System.Drawing.Point(3, 41)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(47, 20)
        Me.Label12.TabIndex = 119
        Me.Label12.Values.Text = "Server"
        '
        'wpConnected
        '
        Me.wpConnected.Controls.Add(Me.KryptonLabel6)
        Me.wpConnected.Controls.Add(Me.ktxtLog)
        Me.wpConnected.Controls.Add(Me.ktxtVersion)
        Me.wpConnected.Controls.Add(Me.KryptonLabel5)
        Me.wpConnected.Controls.Add(Me.ktxtHostName)
        Me.wpConnected.Controls.Add(Me.KryptonLabel4)
        Me.wpConnected.Controls.Add(Me.txtPoolName)
        Me.wpConnected.Controls.Add(Me.KryptonLabel2)
        Me.wpConnected.Controls.Add(Me.klblSuccess)
        Me.wpConnected.Name = "wpConnected"
        Me.wpConnected.Size = New System.Drawing.Size(538, 273)
        Me.wpConnected.TabIndex = 1
        Me.wpConnected.Text = "Server Details"
        '
        'KryptonLabel6
        '
        Me.KryptonLabel6.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldControl
        Me.KryptonLabel6.Location = New System.Drawing.Point(3, 158)
        Me.KryptonLabel6.Name = "KryptonLabel6"
        Me.KryptonLabel6.Size = New System.Drawing.Size(32, 20)
        Me.KryptonLabel6.TabIndex = 131
        Me.KryptonLabel6.Values.Text = "Log"
        '
        'ktxtLog
        '
        Me.ktxtLog.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ktxtLog.Location = New System.Drawing.Point(70, 158)
        Me.ktxtLog.Multiline = True
        Me.ktxtLog.Name = "ktxtLog"
        Me.ktxtLog.ReadOnly = True
        Me.ktxtLog.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.ktxtLog.Size = New System.Drawing.Size(450, 112)
        Me.ktxtLog.TabIndex = 130
        '
        'ktxtVersion
        '
        Me.ktxtVersion.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ktxtVersion.Location = New System.Drawing.Point(70, 129)
        Me.ktxtVersion.Name = "ktxtVersion"
        Me.ktxtVersion.Size = New System.Drawing.Size(450, 23)
        Me.ktxtVersion.TabIndex = 129
        '
        'KryptonLabel5
        '
        Me.KryptonLabel5.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldControl
        Me.KryptonLabel5.Location = New System.Drawing.Point(3, 130)
        Me.KryptonLabel5.Name = "KryptonLabel5"
        Me.KryptonLabel5.Size = New System.Drawing.Size(54, 20)
        Me.KryptonLabel5.TabIndex = 128
        Me.KryptonLabel5.Values.Text = "Version"
        '
        'ktxtHostName
        '
        Me.ktxtHostName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ktxtHostName.Location = New System.Drawing.Point(70, 100)
        Me.ktxtHostName.Name = "ktxtHostName"
        Me.ktxtHostName.Size = New System.Drawing.Size(450, 23)
        Me.ktxtHostName.TabIndex = 127
        '
        'KryptonLabel4
        '
        Me.KryptonLabel4.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldControl
        Me.KryptonLabel4.Location = New System.Drawing.Point(3, 101)
        Me.KryptonLabel4.Name = "KryptonLabel4"
        Me.KryptonLabel4.Size = New System.Drawing.Size(51, 20)
        Me.KryptonLabel4.TabIndex = 126
        Me.KryptonLabel4.Values.Text = "Master"
        '
        'txtPoolName
        '
        Me.txtPoolName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPoolName.Location = New System.Drawing.Point(70, 71)
        Me.txtPoolName.Name = "txtPoolName"
        Me.txtPoolName.Size = New System.Drawing.Size(450, 23)
        Me.txtPoolName.TabIndex = 125
        '
        'KryptonLabel2
        '
        Me.KryptonLabel2.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldControl
        Me.KryptonLabel2.Location = New System.Drawing.Point(3, 72)
        Me.KryptonLabel2.Name = "KryptonLabel2"
        Me.KryptonLabel2.Size = New System.Drawing.Size(37, 20)
        Me.KryptonLabel2.TabIndex = 124
        Me.KryptonLabel2.Values.Text = "Pool"
        '
        'klblSuccess
        '
        Me.klblSuccess.Dock = System.Windows.Forms.DockStyle.Top
        Me.klblSuccess.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
        Me.klblSuccess.Location = New System.Drawing.Point(0, 0)
        Me.klblSuccess.Name = "klblSuccess"
        Me.klblSuccess.Size = New System.Drawing.Size(538, 66)
        Me.klblSuccess.TabIndex = 0
        Me.klblSuccess.Values.Image = CType(resources.GetObject("klblSuccess.Values.Image"), System.Drawing.Image)
        Me.klblSuccess.Values.Text = "Success"
        '
        'wpNotConnected
        '
        Me.wpNotConnected.Controls.Add(Me.ktxtErrorLog)
        Me.wpNotConnected.Controls.Add(Me.KryptonLabel3)
        Me.wpNotConnected.Controls.Add(Me.klblFailure)
        Me.wpNotConnected.Name = "wpNotConnected"
        Me.wpNotConnected.Size = New System.Drawing.Size(395, 316)
        Me.wpNotConnected.TabIndex = 2
        Me.wpNotConnected.Text = "Error Details"
        '
        'ktxtErrorLog
        '
        Me.ktxtErrorLog.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ktxtErrorLog.Location = New System.Drawing.Point(20, 94)
        Me.ktxtErrorLog.Multiline = True
        Me.ktxtErrorLog.Name = "ktxtErrorLog"
        Me.ktxtErrorLog.ReadOnly = True
        Me.ktxtErrorLog.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.ktxtErrorLog.Size = New System.Drawing.Size(353, 219)
        Me.ktxtErrorLog.TabIndex = 1
        Me.ktxtErrorLog.Text = "ktxtError"
        '
        'KryptonLabel3
        '
        Me.KryptonLabel3.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldControl
        Me.KryptonLabel3.Location = New System.Drawing.Point(3, 72)
        Me.KryptonLabel3.Name = "KryptonLabel3"
        Me.KryptonLabel3.Size = New System.Drawing.Size(83, 20)
        Me.KryptonLabel3.TabIndex = 124
        Me.KryptonLabel3.Values.Text = "Error Details"
        '
        'klblFailure
        '
        Me.klblFailure.Dock = System.Windows.Forms.DockStyle.Top
        Me.klblFailure.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
        Me.klblFailure.Location = New System.Drawing.Point(0, 0)
        Me.klblFailure.Name = "klblFailure"
        Me.klblFailure.Size = New System.Drawing.Size(395, 66)
        Me.klblFailure.TabIndex = 1
        Me.klblFailure.Values.Image = CType(resources.GetObject("klblFailure.Values.Image"), System.Drawing.Image)
        Me.klblFailure.Values.Text = "Failure"
        '
        'KryptonLabel7
        '
        Me.KryptonLabel7.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.ItalicControl
        Me.KryptonLabel7.Location = New System.Drawing.Point(147, 8)
        Me.KryptonLabel7.Name = "KryptonLabel7"
        Me.KryptonLabel7.Size = New System.Drawing.Size(223, 20)
        Me.KryptonLabel7.TabIndex = 105
        Me.KryptonLabel7.Values.Text = "Generally 443 for HTTPS or 80 for HTTP"
        '
        'KryptonLabel8
        '
        Me.KryptonLabel8.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.ItalicControl
        Me.KryptonLabel8.Location = New System.Drawing.Point(147, 8)
        Me.KryptonLabel8.Name = "KryptonLabel8"
        Me.KryptonLabel8.Size = New System.Drawing.Size(216, 20)
        Me.KryptonLabel8.TabIndex = 115
        Me.KryptonLabel8.Values.Text = "Generally 22 default XenServer installs"
        '
        'frmSavedServerEdit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(585, 427)
        Me.Controls.Add(Me.wzSavedServer)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSavedServerEdit"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Licensing"
        CType(Me.wzSavedServer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.wpDetails.ResumeLayout(False)
        Me.wpDetails.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.tpNormal.ResumeLayout(False)
        Me.tpNormal.PerformLayout()
        CType(Me.nudPort, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpSSH.ResumeLayout(False)
        Me.tpSSH.PerformLayout()
        CType(Me.nudSSHPort, System.ComponentModel.ISupportInitialize).EndInit()
        Me.wpConnected.ResumeLayout(False)
        Me.wpConnected.PerformLayout()
        Me.wpNotConnected.ResumeLayout(False)
        Me.wpNotConnected.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents wzSavedServer As AeroWizard.WizardControl
    Friend WithEvents wpDetails As AeroWizard.WizardPage
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tpNormal As System.Windows.Forms.TabPage
    Protected WithEvents Label4 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Protected WithEvents nudPort As System.Windows.Forms.NumericUpDown
    Protected WithEvents txtUserName As WindowsFormsAero.TextBox
    Protected WithEvents txtPassword As WindowsFormsAero.TextBox
    Protected WithEvents Label9 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Protected WithEvents Label3 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents tpSSH As System.Windows.Forms.TabPage
    Protected WithEvents nudSSHPort As System.Windows.Forms.NumericUpDown
    Protected WithEvents Label2 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Protected WithEvents txtSSHUserName As WindowsFormsAero.TextBox
    Protected WithEvents Label13 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Protected WithEvents txtSSHPassword As WindowsFormsAero.TextBox
    Protected WithEvents Label14 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Protected WithEvents txtSelectionName As WindowsFormsAero.TextBox
    Protected WithEvents KryptonLabel1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Protected WithEvents Label1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Protected WithEvents txtServer As WindowsFormsAero.TextBox
    Protected WithEvents Label12 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents wpConnected As AeroWizard.WizardPage
    Friend WithEvents wpNotConnected As AeroWizard.WizardPage
    Friend WithEvents klblSuccess As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents klblFailure As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents ktxtHostName As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Protected WithEvents KryptonLabel4 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents txtPoolName As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Protected WithEvents KryptonLabel2 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents ktxtErrorLog As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Protected WithEvents KryptonLabel3 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents ktxtVersion As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Protected WithEvents KryptonLabel5 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Protected WithEvents KryptonLabel6 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents ktxtLog As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents KryptonLabel7 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents KryptonLabel8 As ComponentFactory.Krypton.Toolkit.KryptonLabel
End Class
End Namespace
