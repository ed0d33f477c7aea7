Namespace Obmeno
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmProcess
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmProcess))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Cancel_Button = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.KryptonLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.txtProcess = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.cmdBrowse = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.txtArgs = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.KryptonLabel2 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.txtWorkingFolder = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.KryptonLabel3 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.cmdBrowseFolder = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.chkWait = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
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
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(267, 246)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(156, 30)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(72, 24)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Values.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(81, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(72, 24)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Values.Text = "Cancel"
        '
        'KryptonLabel1
        '
        Me.KryptonLabel1.Location = New System.Drawing.Point(12, 12)
        Me.KryptonLabel1.Name = "KryptonLabel1"
        Me.KryptonLabel1.Size = New System.Drawing.Size(214, 20)
        Me.KryptonLabel1.TabIndex = 1
        Me.KryptonLabel1.Values.Text = "Script, Executable, Batch File or Other"
        '
        'txtProcess
        '
        Me.txtProcess.Location = New System.Drawing.Point(25, 32)
        Me.txtProcess.Name = "txtProcess"
        Me.txtProcess.Size = New System.Drawing.Size(368, 23)
        Me.txtProcess.TabIndex = 2
        '
        'cmdBrowse
        '
        Me.cmdBrowse.Location = New System.Drawing.Point(396, 31)
        Me.cmdBrowse.Name = "cmdBrowse"
        Me.cmdBrowse.Size = New System.Drawing.Size(27, 24)
        Me.cmdBrowse.TabIndex = 3
        Me.cmdBrowse.Values.Text = "..."
        '
        'txtArgs
        '
        Me.txtArgs.Location = New System.Drawing.Point(25, 93)
        Me.txtArgs.Name = "txtArgs"
        Me.txtArgs.Size = New System.Drawing.Size(395, 23)
        Me.txtArgs.TabIndex = 5
        '
        'KryptonLabel2
        '
        Me.KryptonLabel2.Location = New System.Drawing.Point(12, 73)
        Me.KryptonLabel2.Name = "KryptonLabel2"
        Me.KryptonLabel2.Size = New System.Drawing.Size(194, 20)
        Me.KryptonLabel2.TabIndex = 4
        Me.KryptonLabel2.Values.Text = "Command line arguments to pass"
        '
        'txtWorkingFolder
        '
        Me.txtWorkingFolder.Location = New System.Drawing.Point(26, 157)
        Me.txtWorkingFolder.Name = "txtWorkingFolder"
        Me.txtWorkingFolder.Size = New System.Drawing.Size(364, 23)
        Me.txtWorkingFolder.TabIndex = 7
        '
        'KryptonLabel3
        '
        Me.KryptonLabel3.Location = New System.Drawing.Point(13, 137)
        Me.KryptonLabel3.Name = "KryptonLabel3"
        Me.KryptonLabel3.Size = New System.Drawing.Size(95, 20)
        Me.KryptonLabel3.TabIndex = 6
        Me.KryptonLabel3.Values.Text = "Working Folder"
        '
        'cmdBrowseFolder
        '
        Me.cmdBrowseFolder.Location = New System.Drawing.Point(396, 156)
        Me.cmdBrowseFolder.Name = "cmdBrowseFolder"
        Me.cmdBrowseFolder.Size = New System.Drawing.Size(27, 24)
        Me.cmdBrowseFolder.TabIndex = 8
        Me.cmdBrowseFolder.Values.Text = "..."
        '
        'chkWait
        '
        Me.chkWait.Checked = True
        Me.chkWait.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkWait.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
        Me.chkWait.Location = New System.Drawing.Point(13, 196)
        Me.chkWait.Name = "chkWait"
        Me.chkWait.Size = New System.Drawing.Size(260, 20)
        Me.chkWait.TabIndex = 9
        Me.chkWait.Text = "Wait for Process to finish before continuing"
        Me.chkWait.Values.Text = "Wait for Process to finish before continuing"
        '
        'frmProcess
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(435, 281)
        Me.Controls.Add(Me.chkWait)
        Me.Controls.Add(Me.cmdBrowseFolder)
        Me.Controls.Add(Me.txtWorkingFolder)
        Me.Controls.Add(Me.KryptonLabel3)
        Me.Controls.Add(Me.txtArgs)
        Me.Controls.Add(Me.KryptonLabel2)
        Me.Controls.Add(Me.cmdBrowse)
        Me.Controls.Add(Me.txtProcess)
        Me.Controls.Add(Me.KryptonLabel1)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmProcess"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Process Properties"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Protected WithEvents KryptonLabel1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Protected WithEvents txtProcess As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Protected WithEvents cmdBrowse As ComponentFactory.Krypton.Toolkit.KryptonButton
    Protected WithEvents txtArgs As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Protected WithEvents KryptonLabel2 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Protected WithEvents txtWorkingFolder As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Protected WithEvents KryptonLabel3 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Protected WithEvents cmdBrowseFolder As ComponentFactory.Krypton.Toolkit.KryptonButton
    Protected WithEvents chkWait As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Protected WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Protected WithEvents OK_Button As ComponentFactory.Krypton.Toolkit.KryptonButton
    Protected WithEvents Cancel_Button As ComponentFactory.Krypton.Toolkit.KryptonButton

End Class
End Namespace
