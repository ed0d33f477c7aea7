Namespace Licensing
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmProxy
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.tlpFields = New System.Windows.Forms.TableLayoutPanel()
        Me.txtServer = New System.Windows.Forms.TextBox()
        Me.nudPort = New System.Windows.Forms.NumericUpDown()
        Me.txtUsername = New System.Windows.Forms.TextBox()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.txtDomain = New System.Windows.Forms.TextBox()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        CType(Me.nudPort, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tlpFields.SuspendLayout()
        Me.SuspendLayout()
        '
        'tlpFields
        '
        Me.tlpFields.ColumnCount = 2
        Me.tlpFields.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 100.0!))
        Me.tlpFields.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpFields.Location = New System.Drawing.Point(12, 12)
        Me.tlpFields.Size = New System.Drawing.Size(320, 140)
        Me.tlpFields.Controls.Add(New System.Windows.Forms.Label() With {.Text = "Proxy Server", .AutoSize = True, .Anchor = System.Windows.Forms.AnchorStyles.Left}, 0, 0)
        Me.tlpFields.Controls.Add(Me.txtServer, 1, 0)
        Me.tlpFields.Controls.Add(New System.Windows.Forms.Label() With {.Text = "Port", .AutoSize = True, .Anchor = System.Windows.Forms.AnchorStyles.Left}, 0, 1)
        Me.tlpFields.Controls.Add(Me.nudPort, 1, 1)
        Me.tlpFields.Controls.Add(New System.Windows.Forms.Label() With {.Text = "User Name", .AutoSize = True, .Anchor = System.Windows.Forms.AnchorStyles.Left}, 0, 2)
        Me.tlpFields.Controls.Add(Me.txtUsername, 1, 2)
        Me.tlpFields.Controls.Add(New System.Windows.Forms.Label() With {.Text = "Password", .AutoSize = True, .Anchor = System.Windows.Forms.AnchorStyles.Left}, 0, 3)
        Me.tlpFields.Controls.Add(Me.txtPassword, 1, 3)
        Me.tlpFields.Controls.Add(New System.Windows.Forms.Label() With {.Text = "Domain", .AutoSize = True, .Anchor = System.Windows.Forms.AnchorStyles.Left}, 0, 4)
        Me.tlpFields.Controls.Add(Me.txtDomain, 1, 4)
        '
        'txtServer, nudPort, txtUsername, txtPassword, txtDomain
        '
        Me.txtServer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.nudPort.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.nudPort.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudPort.Value = New Decimal(New Integer() {8080, 0, 0, 0})
        Me.txtUsername.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtPassword.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtPassword.UseSystemPasswordChar = True
        Me.txtDomain.Dock = System.Windows.Forms.DockStyle.Fill
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Enabled = False
        Me.cmdOK.Location = New System.Drawing.Point(176, 162)
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.Text = "OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(257, 162)
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.Text = "Cancel"
        '
        'frmProxy
        '
        Me.AcceptButton = Me.cmdOK
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(344, 197)
        Me.Controls.Add(Me.tlpFields)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmProxy"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Proxy Settings"
        CType(Me.nudPort, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tlpFields.ResumeLayout(False)
        Me.tlpFields.PerformLayout()
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents tlpFields As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents txtServer As System.Windows.Forms.TextBox
    Friend WithEvents nudPort As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtUsername As System.Windows.Forms.TextBox
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents txtDomain As System.Windows.Forms.TextBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
End Class
End Namespace
