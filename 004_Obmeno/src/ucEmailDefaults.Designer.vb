Namespace Obmeno
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucEmailDefaults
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucEmailDefaults))
        Me.Label12 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Label51 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Label48 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Label50 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblPassword = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.txtEmailPassword = New WindowsFormsAero.TextBox()
        Me.txtEmailUserName = New WindowsFormsAero.TextBox()
        Me.txtFromAddress = New WindowsFormsAero.TextBox()
        Me.txtSMTPServer = New WindowsFormsAero.TextBox()
        Me.chkSSL = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.kbtnTestEmail = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.kbtnDefaults = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.knudEmailPort = New ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown()
        Me.SuspendLayout()
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(0, 31)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(86, 20)
        Me.Label12.TabIndex = 33
        Me.Label12.Values.Text = "From Address"
        '
        'Label51
        '
        Me.Label51.Location = New System.Drawing.Point(0, 4)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(79, 20)
        Me.Label51.TabIndex = 29
        Me.Label51.Values.Text = "SMTP Server"
        '
        'Label48
        '
        Me.Label48.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label48.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label48.Location = New System.Drawing.Point(315, 4)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(33, 20)
        Me.Label48.TabIndex = 31
        Me.Label48.Values.Text = "Port"
        '
        'Label50
        '
        Me.Label50.Location = New System.Drawing.Point(0, 58)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(65, 20)
        Me.Label50.TabIndex = 37
        Me.Label50.Values.Text = "Username"
        '
        'lblPassword
        '
        Me.lblPassword.Enabled = False
        Me.lblPassword.Location = New System.Drawing.Point(0, 85)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.Size = New System.Drawing.Size(62, 20)
        Me.lblPassword.TabIndex = 39
        Me.lblPassword.Values.Text = "Password"
        '
        'txtEmailPassword
        '
        Me.txtEmailPassword.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtEmailPassword.CueBannerText = "Enter authentication Password"
        Me.txtEmailPassword.Enabled = False
        Me.txtEmailPassword.Location = New System.Drawing.Point(99, 85)
        Me.txtEmailPassword.Name = "txtEmailPassword"
        Me.txtEmailPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(9679)
        Me.txtEmailPassword.ShowCueFocused = True
        Me.txtEmailPassword.Size = New System.Drawing.Size(360, 20)
        Me.txtEmailPassword.TabIndex = 40
        Me.txtEmailPassword.UseSystemPasswordChar = True
        '
        'txtEmailUserName
        '
        Me.txtEmailUserName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtEmailUserName.CueBannerText = "Enter authentication User Name (if required)"
        Me.txtEmailUserName.Location = New System.Drawing.Point(99, 58)
        Me.txtEmailUserName.Name = "txtEmailUserName"
        Me.txtEmailUserName.ShowCueFocused = True
        Me.txtEmailUserName.Size = New System.Drawing.Size(360, 20)
        Me.txtEmailUserName.TabIndex = 38
        '
        'txtFromAddress
        '
        Me.txtFromAddress.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFromAddress.CueBannerText = "Enter senders Email address"
        Me.txtFromAddress.Location = New System.Drawing.Point(99, 31)
        Me.txtFromAddress.Name = "txtFromAddress"
        Me.txtFromAddress.ShowCueFocused = True
        Me.txtFromAddress.Size = New System.Drawing.Size(360, 20)
        Me.txtFromAddress.TabIndex = 34
        '
        'txtSMTPServer
        '
        Me.txtSMTPServer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSMTPServer.CueBannerText = "Enter Server Name or IP address"
        Me.txtSMTPServer.Location = New System.Drawing.Point(99, 4)
        Me.txtSMTPServer.Name = "txtSMTPServer"
        Me.txtSMTPServer.ShowCueFocused = True
        Me.txtSMTPServer.Size = New System.Drawing.Size(210, 20)
        Me.txtSMTPServer.TabIndex = 30
        '
        'chkSSL
        '
        Me.chkSSL.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkSSL.Location = New System.Drawing.Point(414, 4)
        Me.chkSSL.Name = "chkSSL"
        Me.chkSSL.Size = New System.Drawing.Size(42, 20)
        Me.chkSSL.TabIndex = 43
        Me.chkSSL.Values.Text = "SSL"
        '
        'kbtnTestEmail
        '
        Me.kbtnTestEmail.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.kbtnTestEmail.Enabled = False
        Me.kbtnTestEmail.Location = New System.Drawing.Point(369, 110)
        Me.kbtnTestEmail.Name = "kbtnTestEmail"
        Me.kbtnTestEmail.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2010Blue
        Me.kbtnTestEmail.Size = New System.Drawing.Size(90, 25)
        Me.kbtnTestEmail.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.kbtnTestEmail.StateCommon.Border.Rounding = 2
        Me.kbtnTestEmail.TabIndex = 45
        Me.kbtnTestEmail.Values.Image = CType(resources.GetObject("kbtnTestEmail.Values.Image"), System.Drawing.Image)
        Me.kbtnTestEmail.Values.Text = "Test"
        '
        'kbtnDefaults
        '
        Me.kbtnDefaults.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.kbtnDefaults.Location = New System.Drawing.Point(273, 110)
        Me.kbtnDefaults.Name = "kbtnDefaults"
        Me.kbtnDefaults.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2010Blue
        Me.kbtnDefaults.Size = New System.Drawing.Size(90, 25)
        Me.kbtnDefaults.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.kbtnDefaults.StateCommon.Border.Rounding = 2
        Me.kbtnDefaults.TabIndex = 46
        Me.kbtnDefaults.Values.Image = My.Resources.Resources._default
        Me.kbtnDefaults.Values.Text = "Defaults"
        '
        'knudEmailPort
        '
        Me.knudEmailPort.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.knudEmailPort.Location = New System.Drawing.Point(354, 3)
        Me.knudEmailPort.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.knudEmailPort.DataBindings.Add(New System.Windows.Forms.Binding("Value", My.MySettings.Default, "DefaultEmailPort", True, System.Windows.Forms.DataSourceUpdateMode.Never))
        Me.knudEmailPort.Name = "knudEmailPort"
        Me.knudEmailPort.Size = New System.Drawing.Size(50, 22)
        Me.knudEmailPort.TabIndex = 47
        Me.knudEmailPort.Value = My.MySettings.Default.DefaultEmailPort
        '
        'ucEmailDefaults
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.Controls.Add(Me.knudEmailPort)
        Me.Controls.Add(Me.kbtnDefaults)
        Me.Controls.Add(Me.kbtnTestEmail)
        Me.Controls.Add(Me.chkSSL)
        Me.Controls.Add(Me.txtEmailPassword)
        Me.Controls.Add(Me.txtEmailUserName)
        Me.Controls.Add(Me.txtFromAddress)
        Me.Controls.Add(Me.txtSMTPServer)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label51)
        Me.Controls.Add(Me.Label48)
        Me.Controls.Add(Me.Label50)
        Me.Controls.Add(Me.lblPassword)
        Me.Name = "ucEmailDefaults"
        Me.Size = New System.Drawing.Size(462, 143)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtEmailPassword As WindowsFormsAero.TextBox
    Friend WithEvents txtEmailUserName As WindowsFormsAero.TextBox
    Friend WithEvents txtFromAddress As WindowsFormsAero.TextBox
    Friend WithEvents txtSMTPServer As WindowsFormsAero.TextBox
    Protected Friend WithEvents Label12 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Protected Friend WithEvents Label51 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Protected Friend WithEvents Label48 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Protected Friend WithEvents Label50 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Protected Friend WithEvents lblPassword As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents chkSSL As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Friend WithEvents kbtnTestEmail As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents kbtnDefaults As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents knudEmailPort As ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown
End Class
End Namespace
