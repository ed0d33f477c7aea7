Namespace Obmeno
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucBackupLocationType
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
        Me.Label20 = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.Label17 = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.Label16 = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.optSnapshotOnly = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
        Me.optServerExportToFile = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
        Me.optObmenoExportToFile = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
        Me.SuspendLayout()
        '
        'Label20
        '
        Me.Label20.AutoSize = False
        Me.Label20.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label20.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Italic)
        Me.Label20.ForeColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(91, Byte), Integer))
        Me.Label20.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.ItalicControl
        Me.Label20.Location = New System.Drawing.Point(0, 162)
        Me.Label20.Name = "Label20"
        Me.Label20.Padding = New System.Windows.Forms.Padding(15, 5, 5, 0)
        Me.Label20.Size = New System.Drawing.Size(431, 58)
        Me.Label20.Text = "This option will not create a backup file, rather the Snapshot will be left on th" & _
    "e server. This is useful for Disk and Memory snapshots or to quickly restore a " & _
    "machine without having to import it."
        '
        'Label17
        '
        Me.Label17.AutoSize = False
        Me.Label17.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label17.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Italic)
        Me.Label17.ForeColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(91, Byte), Integer))
        Me.Label17.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.ItalicControl
        Me.Label17.Location = New System.Drawing.Point(0, 84)
        Me.Label17.Name = "Label17"
        Me.Label17.Padding = New System.Windows.Forms.Padding(15, 5, 5, 0)
        Me.Label17.Size = New System.Drawing.Size(431, 58)
        Me.Label17.Text = "This option lets the XenServer control the export. Backups can be made directly t" & _
    "o NFS, CIFS, Storage Repositories or server Mounts. You cannot use Differential " & _
    "in this mode."
        '
        'Label16
        '
        Me.Label16.AutoSize = False
        Me.Label16.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label16.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Italic)
        Me.Label16.ForeColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(91, Byte), Integer))
        Me.Label16.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.ItalicControl
        Me.Label16.Location = New System.Drawing.Point(0, 20)
        Me.Label16.Name = "Label16"
        Me.Label16.Padding = New System.Windows.Forms.Padding(15, 5, 5, 0)
        Me.Label16.Size = New System.Drawing.Size(431, 44)
        Me.Label16.Text = "This option will allow Obmeno to control the backup process. It gives the most fle" & _
    "xibility and options but may cause higher network traffic."
        '
        'optSnapshotOnly
        '
        Me.optSnapshotOnly.Dock = System.Windows.Forms.DockStyle.Top
        Me.optSnapshotOnly.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optSnapshotOnly.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldControl
        Me.optSnapshotOnly.Location = New System.Drawing.Point(0, 142)
        Me.optSnapshotOnly.Name = "optSnapshotOnly"
        Me.optSnapshotOnly.Size = New System.Drawing.Size(431, 20)
        Me.optSnapshotOnly.TabIndex = 44
        Me.optSnapshotOnly.Values.Text = "Do not export the Backup, keep it on the server as a Snaphot"
        '
        'optServerExportToFile
        '
        Me.optServerExportToFile.Dock = System.Windows.Forms.DockStyle.Top
        Me.optServerExportToFile.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optServerExportToFile.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldControl
        Me.optServerExportToFile.Location = New System.Drawing.Point(0, 64)
        Me.optServerExportToFile.Name = "optServerExportToFile"
        Me.optServerExportToFile.Size = New System.Drawing.Size(431, 20)
        Me.optServerExportToFile.TabIndex = 42
        Me.optServerExportToFile.Values.Text = "Let XenServer export the Backup as a File"
        '
        'optObmenoExportToFile
        '
        Me.optObmenoExportToFile.Checked = True
        Me.optObmenoExportToFile.Dock = System.Windows.Forms.DockStyle.Top
        Me.optObmenoExportToFile.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optObmenoExportToFile.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldControl
        Me.optObmenoExportToFile.Location = New System.Drawing.Point(0, 0)
        Me.optObmenoExportToFile.Name = "optObmenoExportToFile"
        Me.optObmenoExportToFile.Size = New System.Drawing.Size(431, 20)
        Me.optObmenoExportToFile.TabIndex = 40
        Me.optObmenoExportToFile.Values.Text = "Let Obmeno export the Backup as a File"
        '
        'ucBackupLocationType
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.optSnapshotOnly)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.optServerExportToFile)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.optObmenoExportToFile)
        Me.Name = "ucBackupLocationType"
        Me.Size = New System.Drawing.Size(431, 220)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Protected WithEvents Label20 As ComponentFactory.Krypton.Toolkit.KryptonWrapLabel
    Protected WithEvents Label17 As ComponentFactory.Krypton.Toolkit.KryptonWrapLabel
    Protected WithEvents Label16 As ComponentFactory.Krypton.Toolkit.KryptonWrapLabel
    Protected WithEvents optSnapshotOnly As ComponentFactory.Krypton.Toolkit.KryptonRadioButton
    Protected WithEvents optServerExportToFile As ComponentFactory.Krypton.Toolkit.KryptonRadioButton
    Protected WithEvents optObmenoExportToFile As ComponentFactory.Krypton.Toolkit.KryptonRadioButton

End Class
End Namespace
