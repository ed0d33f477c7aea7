Namespace Obmeno
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucSSHBrowser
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucSSHBrowser))
        Me.lvBrowse = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.il = New System.Windows.Forms.ImageList(Me.components)
        Me.SuspendLayout()
        '
        'lvBrowse
        '
        Me.lvBrowse.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader3})
        Me.lvBrowse.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvBrowse.FullRowSelect = True
        Me.lvBrowse.Location = New System.Drawing.Point(0, 0)
        Me.lvBrowse.Name = "lvBrowse"
        Me.lvBrowse.Size = New System.Drawing.Size(432, 335)
        Me.lvBrowse.SmallImageList = Me.il
        Me.lvBrowse.TabIndex = 67
        Me.lvBrowse.UseCompatibleStateImageBehavior = False
        Me.lvBrowse.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Name"
        Me.ColumnHeader1.Width = 342
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Size"
        Me.ColumnHeader3.Width = 84
        '
        'il
        '
        Me.il.ImageStream = CType(resources.GetObject("il.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.il.TransparentColor = System.Drawing.Color.Transparent
        Me.il.Images.SetKeyName(0, "arrow-up-icon.png")
        Me.il.Images.SetKeyName(1, "directory2-icon.png")
        Me.il.Images.SetKeyName(2, "backup16.png")
        '
        'ucSSHBrowser
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lvBrowse)
        Me.Name = "ucSSHBrowser"
        Me.Size = New System.Drawing.Size(432, 335)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lvBrowse As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents il As System.Windows.Forms.ImageList

End Class
End Namespace
