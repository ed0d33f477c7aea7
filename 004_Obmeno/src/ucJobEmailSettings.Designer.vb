Namespace Obmeno
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucJobEmailSettings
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
        Me.pnlEmails = New System.Windows.Forms.Panel
        Me.kbtnRecipDefaults = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.ucEmailDefaults = New Obmeno.ucEmailDefaults
        Me.txtSecondaryEmailAddress = New WindowsFormsAero.TextBox
        Me.txtPrimaryEmailAddress = New WindowsFormsAero.TextBox
        Me.Label4 = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.Label3 = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.chkSendEmails = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox
        Me.KryptonLabel3 = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.chkOnlyOnErrors = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox
        Me.pnlEmails.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlEmails
        '
        Me.pnlEmails.BackColor = System.Drawing.Color.Transparent
        Me.pnlEmails.Controls.Add(Me.chkOnlyOnErrors)
        Me.pnlEmails.Controls.Add(Me.KryptonLabel3)
        Me.pnlEmails.Controls.Add(Me.kbtnRecipDefaults)
        Me.pnlEmails.Controls.Add(Me.ucEmailDefaults)
        Me.pnlEmails.Controls.Add(Me.txtSecondaryEmailAddress)
        Me.pnlEmails.Controls.Add(Me.txtPrimaryEmailAddress)
        Me.pnlEmails.Controls.Add(Me.Label4)
        Me.pnlEmails.Controls.Add(Me.Label3)
        Me.pnlEmails.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlEmails.Enabled = False
        Me.pnlEmails.Location = New System.Drawing.Point(0, 25)
        Me.pnlEmails.Name = "pnlEmails"
        Me.pnlEmails.Size = New System.Drawing.Size(542, 492)
        Me.pnlEmails.TabIndex = 16
        '
        'kbtnRecipDefaults
        '
        Me.kbtnRecipDefaults.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.kbtnRecipDefaults.Location = New System.Drawing.Point(432, 202)
        Me.kbtnRecipDefaults.Name = "kbtnRecipDefaults"
        Me.kbtnRecipDefaults.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2010Silver
        Me.kbtnRecipDefaults.Size = New System.Drawing.Size(90, 25)
        Me.kbtnRecipDefaults.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
                        Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
                        Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.kbtnRecipDefaults.StateCommon.Border.Rounding = 2
        Me.kbtnRecipDefaults.TabIndex = 47
        Me.kbtnRecipDefaults.Values.Image = My.Resources.Resources._default
        Me.kbtnRecipDefaults.Values.Text = "Defaults"
        '
        'ucEmailDefaults
        '
        Me.ucEmailDefaults.Dock = System.Windows.Forms.DockStyle.Top
        Me.ucEmailDefaults.EncryptedPassword = "GBSN8GHjPjI="
        Me.ucEmailDefaults.FromAddress = ""
        Me.ucEmailDefaults.Location = New System.Drawing.Point(0, 0)
        Me.ucEmailDefaults.Name = "ucEmailDefaults"
        Me.ucEmailDefaults.Padding = New System.Windows.Forms.Padding(0, 0, 15, 0)
        Me.ucEmailDefaults.Port = 25
        Me.ucEmailDefaults.ShowDefaultsButton = False
        Me.ucEmailDefaults.Size = New System.Drawing.Size(542, 141)
        Me.ucEmailDefaults.SMTPServer = ""
        Me.ucEmailDefaults.TabIndex = 41
        Me.ucEmailDefaults.UserName = ""
        Me.ucEmailDefaults.UseSSL = False
        '
        'txtSecondaryEmailAddress
        '
        Me.txtSecondaryEmailAddress.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSecondaryEmailAddress.CueBannerText = "someone.else@home.com"
        Me.txtSecondaryEmailAddress.Location = New System.Drawing.Point(97, 176)
        Me.txtSecondaryEmailAddress.Name = "txtSecondaryEmailAddress"
        Me.txtSecondaryEmailAddress.Size = New System.Drawing.Size(425, 20)
        Me.txtSecondaryEmailAddress.TabIndex = 21
        '
        'txtPrimaryEmailAddress
        '
        Me.txtPrimaryEmailAddress.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPrimaryEmailAddress.CueBannerText = "someone@home.com"
        Me.txtPrimaryEmailAddress.Location = New System.Drawing.Point(97, 147)
        Me.txtPrimaryEmailAddress.Name = "txtPrimaryEmailAddress"
        Me.txtPrimaryEmailAddress.Size = New System.Drawing.Size(425, 20)
        Me.txtPrimaryEmailAddress.TabIndex = 19
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(1, 177)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(100, 20)
        Me.Label4.TabIndex = 20
        Me.Label4.Values.Text = "Secondary Email"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(1, 148)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(84, 20)
        Me.Label3.TabIndex = 18
        Me.Label3.Values.Text = "Primary Email"
        '
        'chkSendEmails
        '
        Me.chkSendEmails.AutoSize = False
        Me.chkSendEmails.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkSendEmails.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalPanel
        Me.chkSendEmails.Location = New System.Drawing.Point(0, 0)
        Me.chkSendEmails.Name = "chkSendEmails"
        Me.chkSendEmails.Size = New System.Drawing.Size(542, 25)
        Me.chkSendEmails.TabIndex = 17
        Me.chkSendEmails.Text = "Send Emails on completion when running unattended"
        Me.chkSendEmails.Values.Text = "Send Emails on completion when running unattended"
        '
        'KryptonLabel3
        '
        Me.KryptonLabel3.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalPanel
        Me.KryptonLabel3.Location = New System.Drawing.Point(3, 238)
        Me.KryptonLabel3.Name = "KryptonLabel3"
        Me.KryptonLabel3.Size = New System.Drawing.Size(91, 20)
        Me.KryptonLabel3.TabIndex = 68
        Me.KryptonLabel3.Values.Text = "More Options"
        '
        'chkOnlyOnErrors
        '
        Me.chkOnlyOnErrors.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
        Me.chkOnlyOnErrors.Location = New System.Drawing.Point(97, 273)
        Me.chkOnlyOnErrors.Name = "chkOnlyOnErrors"
        Me.chkOnlyOnErrors.Size = New System.Drawing.Size(238, 20)
        Me.chkOnlyOnErrors.TabIndex = 69
        Me.chkOnlyOnErrors.Text = "Only send Emails when a Job has Errors"
        Me.chkOnlyOnErrors.Values.Text = "Only send Emails when a Job has Errors"
        '
        'ucJobEmailSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.pnlEmails)
        Me.Controls.Add(Me.chkSendEmails)
        Me.Name = "ucJobEmailSettings"
        Me.Size = New System.Drawing.Size(542, 517)
        Me.pnlEmails.ResumeLayout(False)
        Me.pnlEmails.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlEmails As System.Windows.Forms.Panel
    Friend WithEvents txtSecondaryEmailAddress As WindowsFormsAero.TextBox
    Friend WithEvents txtPrimaryEmailAddress As WindowsFormsAero.TextBox
    Friend WithEvents Label4 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents Label3 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents chkSendEmails As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Friend WithEvents ucEmailDefaults As Obmeno.ucEmailDefaults
    Friend WithEvents kbtnRecipDefaults As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents KryptonLabel3 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents chkOnlyOnErrors As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
End Class
End Namespace
