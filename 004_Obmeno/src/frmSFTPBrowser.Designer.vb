Namespace Obmeno
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSFTPBrowser
    Inherits WindowsFormsAero.AeroForm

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSFTPBrowser))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Cancel_Button = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.txtLocationUserName = New WindowsFormsAero.TextBox()
        Me.txtLocationPassword = New WindowsFormsAero.TextBox()
        Me.Label24 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Label25 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Label21 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.cboLocationType = New System.Windows.Forms.ComboBox()
        Me.Label22 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.cmdGo = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.cboLocation = New System.Windows.Forms.ComboBox()
        Me.ucSSHBrowser = New Obmeno.ucRemoteBrowser()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(275, 516)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(170, 33)
        Me.TableLayoutPanel1.TabIndex = 6
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(78, 27)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Values.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(88, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(78, 27)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Values.Text = "Cancel"
        '
        'txtLocationUserName
        '
        Me.txtLocationUserName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtLocationUserName.CueBannerText = "User Name"
        Me.txtLocationUserName.Enabled = False
        Me.txtLocationUserName.Location = New System.Drawing.Point(106, 70)
        Me.txtLocationUserName.Name = "txtLocationUserName"
        Me.txtLocationUserName.ShowCueFocused = True
        Me.txtLocationUserName.Size = New System.Drawing.Size(195, 23)
        Me.txtLocationUserName.TabIndex = 2
        '
        'txtLocationPassword
        '
        Me.txtLocationPassword.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtLocationPassword.CueBannerText = "Password"
        Me.txtLocationPassword.Enabled = False
        Me.txtLocationPassword.Location = New System.Drawing.Point(106, 99)
        Me.txtLocationPassword.Name = "txtLocationPassword"
        Me.txtLocationPassword.ShowCueFocused = True
        Me.txtLocationPassword.Size = New System.Drawing.Size(195, 23)
        Me.txtLocationPassword.TabIndex = 3
        Me.txtLocationPassword.UseSystemPasswordChar = True
        '
        'Label24
        '
        Me.Label24.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldControl
        Me.Label24.Location = New System.Drawing.Point(9, 100)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(66, 20)
        Me.Label24.TabIndex = 60
        Me.Label24.Values.Text = "Password"
        '
        'Label25
        '
        Me.Label25.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldControl
        Me.Label25.Location = New System.Drawing.Point(8, 71)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(36, 20)
        Me.Label25.TabIndex = 58
        Me.Label25.Values.Text = "User"
        '
        'Label21
        '
        Me.Label21.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldControl
        Me.Label21.Location = New System.Drawing.Point(8, 41)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(60, 20)
        Me.Label21.TabIndex = 57
        Me.Label21.Values.Text = "Location"
        '
        'cboLocationType
        '
        Me.cboLocationType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLocationType.DropDownWidth = 339
        Me.cboLocationType.FormattingEnabled = True
        Me.cboLocationType.Items.AddRange(New Object() {"File System", "Common Internet File System (CIFS)", "Network File System (NFS)", "Mount Points / Storage Repositories"})
        Me.cboLocationType.Location = New System.Drawing.Point(106, 12)
        Me.cboLocationType.Name = "cboLocationType"
        Me.cboLocationType.Size = New System.Drawing.Size(339, 23)
        Me.cboLocationType.TabIndex = 0
        '
        'Label22
        '
        Me.Label22.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldControl
        Me.Label22.Location = New System.Drawing.Point(9, 12)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(92, 20)
        Me.Label22.TabIndex = 63
        Me.Label22.Values.Text = "Location Type"
        '
        'cmdGo
        '
        Me.cmdGo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdGo.Location = New System.Drawing.Point(367, 97)
        Me.cmdGo.Name = "cmdGo"
        Me.cmdGo.Size = New System.Drawing.Size(78, 27)
        Me.cmdGo.TabIndex = 4
        Me.cmdGo.Values.Text = "Go"
        '
        'cboLocation
        '
        Me.cboLocation.FormattingEnabled = True
        Me.cboLocation.Location = New System.Drawing.Point(106, 40)
        Me.cboLocation.Name = "cboLocation"
        Me.cboLocation.Size = New System.Drawing.Size(339, 23)
        Me.cboLocation.TabIndex = 65
        '
        'ucSSHBrowser
        '
        Me.ucSSHBrowser.Location = New System.Drawing.Point(12, 131)
        Me.ucSSHBrowser.Name = "ucSSHBrowser"
        Me.ucSSHBrowser.Size = New System.Drawing.Size(433, 378)
        Me.ucSSHBrowser.TabIndex = 5
        '
        'frmSFTPBrowser
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(452, 556)
        Me.Controls.Add(Me.cboLocation)
        Me.Controls.Add(Me.cmdGo)
        Me.Controls.Add(Me.cboLocationType)
        Me.Controls.Add(Me.Label22)
        Me.Controls.Add(Me.txtLocationUserName)
        Me.Controls.Add(Me.txtLocationPassword)
        Me.Controls.Add(Me.Label24)
        Me.Controls.Add(Me.Label25)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.ucSSHBrowser)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(468, 424)
        Me.Name = "frmSFTPBrowser"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Browse"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents Cancel_Button As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents ucSSHBrowser As Obmeno.ucRemoteBrowser
    Protected WithEvents txtLocationUserName As WindowsFormsAero.TextBox
    Protected WithEvents txtLocationPassword As WindowsFormsAero.TextBox
    Protected WithEvents Label24 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Protected WithEvents Label25 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents Label21 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents cboLocationType As System.Windows.Forms.ComboBox
    Friend WithEvents Label22 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents cmdGo As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents cboLocation As System.Windows.Forms.ComboBox
End Class
End Namespace
