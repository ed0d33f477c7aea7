<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucEmailSettings
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.pnlEmailSettings = New System.Windows.Forms.Panel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtFromAddress = New System.Windows.Forms.TextBox()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.chkSecureLogin = New System.Windows.Forms.CheckBox()
        Me.nudPort = New System.Windows.Forms.NumericUpDown()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.txtUserName = New System.Windows.Forms.TextBox()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.txtSMTPServer = New System.Windows.Forms.TextBox()
        Me.cmdTestEmail = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.chkSendMail = New System.Windows.Forms.CheckBox()
        Me.pnlEmailSettings.SuspendLayout()
        CType(Me.nudPort, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlEmailSettings
        '
        Me.pnlEmailSettings.Controls.Add(Me.Label4)
        Me.pnlEmailSettings.Controls.Add(Me.txtFromAddress)
        Me.pnlEmailSettings.Controls.Add(Me.Label41)
        Me.pnlEmailSettings.Controls.Add(Me.chkSecureLogin)
        Me.pnlEmailSettings.Controls.Add(Me.nudPort)
        Me.pnlEmailSettings.Controls.Add(Me.Label48)
        Me.pnlEmailSettings.Controls.Add(Me.Label49)
        Me.pnlEmailSettings.Controls.Add(Me.txtPassword)
        Me.pnlEmailSettings.Controls.Add(Me.Label50)
        Me.pnlEmailSettings.Controls.Add(Me.txtUserName)
        Me.pnlEmailSettings.Controls.Add(Me.Label51)
        Me.pnlEmailSettings.Controls.Add(Me.txtSMTPServer)
        Me.pnlEmailSettings.Controls.Add(Me.cmdTestEmail)
        Me.pnlEmailSettings.Controls.Add(Me.Label1)
        Me.pnlEmailSettings.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlEmailSettings.Enabled = False
        Me.pnlEmailSettings.Location = New System.Drawing.Point(5, 34)
        Me.pnlEmailSettings.Name = "pnlEmailSettings"
        Me.pnlEmailSettings.Size = New System.Drawing.Size(383, 198)
        Me.pnlEmailSettings.TabIndex = 2
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(28, 52)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(71, 13)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "From Address"
        '
        'txtFromAddress
        '
        Me.txtFromAddress.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFromAddress.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtFromAddress.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFromAddress.Location = New System.Drawing.Point(108, 52)
        Me.txtFromAddress.Name = "txtFromAddress"
        Me.txtFromAddress.Size = New System.Drawing.Size(154, 20)
        Me.txtFromAddress.TabIndex = 3
        '
        'Label41
        '
        Me.Label41.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label41.Location = New System.Drawing.Point(28, 0)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(184, 23)
        Me.Label41.TabIndex = 2
        Me.Label41.Text = "Default Server Settings"
        '
        'chkSecureLogin
        '
        Me.chkSecureLogin.Location = New System.Drawing.Point(108, 168)
        Me.chkSecureLogin.Name = "chkSecureLogin"
        Me.chkSecureLogin.Size = New System.Drawing.Size(252, 24)
        Me.chkSecureLogin.TabIndex = 6
        Me.chkSecureLogin.Text = "Use Secure Authentication"
        Me.chkSecureLogin.Visible = False
        '
        'nudPort
        '
        Me.nudPort.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nudPort.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.nudPort.Location = New System.Drawing.Point(312, 25)
        Me.nudPort.Maximum = New Decimal(New Integer() {30000, 0, 0, 0})
        Me.nudPort.Name = "nudPort"
        Me.nudPort.Size = New System.Drawing.Size(68, 20)
        Me.nudPort.TabIndex = 2
        '
        'Label48
        '
        Me.Label48.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label48.AutoSize = True
        Me.Label48.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label48.Location = New System.Drawing.Point(280, 28)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(26, 13)
        Me.Label48.TabIndex = 5
        Me.Label48.Text = "Port"
        '
        'Label49
        '
        Me.Label49.AutoSize = True
        Me.Label49.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label49.Location = New System.Drawing.Point(28, 144)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(53, 13)
        Me.Label49.TabIndex = 7
        Me.Label49.Text = "Password"
        '
        'txtPassword
        '
        Me.txtPassword.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPassword.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPassword.Location = New System.Drawing.Point(108, 140)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(154, 20)
        Me.txtPassword.TabIndex = 5
        '
        'Label50
        '
        Me.Label50.AutoSize = True
        Me.Label50.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label50.Location = New System.Drawing.Point(28, 112)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(55, 13)
        Me.Label50.TabIndex = 9
        Me.Label50.Text = "Username"
        '
        'txtUserName
        '
        Me.txtUserName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtUserName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtUserName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtUserName.Location = New System.Drawing.Point(108, 108)
        Me.txtUserName.Name = "txtUserName"
        Me.txtUserName.Size = New System.Drawing.Size(154, 20)
        Me.txtUserName.TabIndex = 4
        '
        'Label51
        '
        Me.Label51.AutoSize = True
        Me.Label51.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label51.Location = New System.Drawing.Point(28, 27)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(71, 13)
        Me.Label51.TabIndex = 11
        Me.Label51.Text = "SMTP Server"
        '
        'txtSMTPServer
        '
        Me.txtSMTPServer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSMTPServer.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtSMTPServer.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSMTPServer.Location = New System.Drawing.Point(108, 25)
        Me.txtSMTPServer.Name = "txtSMTPServer"
        Me.txtSMTPServer.Size = New System.Drawing.Size(154, 20)
        Me.txtSMTPServer.TabIndex = 1
        '
        'cmdTestEmail
        '
        Me.cmdTestEmail.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdTestEmail.BackColor = System.Drawing.SystemColors.Control
        Me.cmdTestEmail.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdTestEmail.Location = New System.Drawing.Point(276, 140)
        Me.cmdTestEmail.Name = "cmdTestEmail"
        Me.cmdTestEmail.Size = New System.Drawing.Size(104, 23)
        Me.cmdTestEmail.TabIndex = 7
        Me.cmdTestEmail.Text = "Test Email"
        Me.cmdTestEmail.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(28, 87)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(265, 23)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "Authentication Settings (if required)"
        '
        'chkSendMail
        '
        Me.chkSendMail.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.chkSendMail.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkSendMail.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSendMail.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.chkSendMail.Location = New System.Drawing.Point(5, 5)
        Me.chkSendMail.Name = "chkSendMail"
        Me.chkSendMail.Padding = New System.Windows.Forms.Padding(10, 5, 0, 0)
        Me.chkSendMail.Size = New System.Drawing.Size(383, 29)
        Me.chkSendMail.TabIndex = 1
        Me.chkSendMail.Text = "Send Email Alerts"
        Me.chkSendMail.TextAlign = System.Drawing.ContentAlignment.TopLeft
        '
        'ucEmailSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlEmailSettings)
        Me.Controls.Add(Me.chkSendMail)
        Me.Name = "ucEmailSettings"
        Me.Padding = New System.Windows.Forms.Padding(5)
        Me.Size = New System.Drawing.Size(393, 237)
        Me.pnlEmailSettings.ResumeLayout(False)
        Me.pnlEmailSettings.PerformLayout()
        CType(Me.nudPort, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Protected Friend WithEvents pnlEmailSettings As System.Windows.Forms.Panel
    Protected Friend WithEvents Label4 As System.Windows.Forms.Label
    Protected Friend WithEvents txtFromAddress As System.Windows.Forms.TextBox
    Protected Friend WithEvents Label41 As System.Windows.Forms.Label
    Protected Friend WithEvents chkSecureLogin As System.Windows.Forms.CheckBox
    Protected Friend WithEvents nudPort As System.Windows.Forms.NumericUpDown
    Protected Friend WithEvents Label48 As System.Windows.Forms.Label
    Protected Friend WithEvents Label49 As System.Windows.Forms.Label
    Protected Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Protected Friend WithEvents Label50 As System.Windows.Forms.Label
    Protected Friend WithEvents txtUserName As System.Windows.Forms.TextBox
    Protected Friend WithEvents Label51 As System.Windows.Forms.Label
    Protected Friend WithEvents txtSMTPServer As System.Windows.Forms.TextBox
    Protected Friend WithEvents cmdTestEmail As System.Windows.Forms.Button
    Protected Friend WithEvents Label1 As System.Windows.Forms.Label
    Protected Friend WithEvents chkSendMail As System.Windows.Forms.CheckBox

End Class
