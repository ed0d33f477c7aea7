Namespace Obmeno
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ucRestoreBrowser
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucRestoreBrowser))
        Me.lvBrowse = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader5 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.il = New System.Windows.Forms.ImageList(Me.components)
        Me.kbcPath = New ComponentFactory.Krypton.Toolkit.KryptonBreadCrumb()
        Me.tsMain = New System.Windows.Forms.ToolStrip()
        Me.tsbBrowse = New System.Windows.Forms.ToolStripButton()
        Me.tsbPath = New System.Windows.Forms.ToolStripButton()
        Me.tsbUp = New System.Windows.Forms.ToolStripButton()
        Me.tsbRefresh = New System.Windows.Forms.ToolStripButton()
        CType(Me.kbcPath, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tsMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'lvBrowse
        '
        Me.lvBrowse.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader4, Me.ColumnHeader5, Me.ColumnHeader2, Me.ColumnHeader3})
        Me.lvBrowse.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvBrowse.FullRowSelect = True
        Me.lvBrowse.Location = New System.Drawing.Point(0, 54)
        Me.lvBrowse.Name = "lvBrowse"
        Me.lvBrowse.Size = New System.Drawing.Size(438, 281)
        Me.lvBrowse.SmallImageList = Me.il
        Me.lvBrowse.TabIndex = 67
        Me.lvBrowse.UseCompatibleStateImageBehavior = False
        Me.lvBrowse.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Name"
        Me.ColumnHeader1.Width = 205
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Type"
        Me.ColumnHeader4.Width = 69
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "Ext"
        Me.ColumnHeader5.Width = 69
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Date"
        Me.ColumnHeader2.Width = 135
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
        Me.il.Images.SetKeyName(3, "diskdrive.png")
        Me.il.Images.SetKeyName(4, "master.png")
        Me.il.Images.SetKeyName(5, "delta16.png")
        '
        'kbcPath
        '
        Me.kbcPath.AutoSize = False
        Me.kbcPath.ControlBackStyle = ComponentFactory.Krypton.Toolkit.PaletteBackStyle.HeaderSecondaryForm
        Me.kbcPath.Dock = System.Windows.Forms.DockStyle.Top
        Me.kbcPath.DropDownNavigation = False
        Me.kbcPath.Location = New System.Drawing.Point(0, 25)
        Me.kbcPath.Name = "kbcPath"
        Me.kbcPath.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.kbcPath.RootItem.ShortText = "Root"
        Me.kbcPath.SelectedItem = Me.kbcPath.RootItem
        Me.kbcPath.Size = New System.Drawing.Size(438, 29)
        Me.kbcPath.StateCommon.Border.Draw = ComponentFactory.Krypton.Toolkit.InheritBool.[True]
        Me.kbcPath.StateCommon.Border.DrawBorders = CType((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.kbcPath.TabIndex = 74
        '
        'tsMain
        '
        Me.tsMain.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.tsMain.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbBrowse, Me.tsbPath, Me.tsbUp, Me.tsbRefresh})
        Me.tsMain.Location = New System.Drawing.Point(0, 0)
        Me.tsMain.Name = "tsMain"
        Me.tsMain.Size = New System.Drawing.Size(438, 25)
        Me.tsMain.TabIndex = 75
        Me.tsMain.Text = "ToolStrip1"
        '
        'tsbBrowse
        '
        Me.tsbBrowse.Image = CType(resources.GetObject("tsbBrowse.Image"), System.Drawing.Image)
        Me.tsbBrowse.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbBrowse.Name = "tsbBrowse"
        Me.tsbBrowse.Size = New System.Drawing.Size(65, 22)
        Me.tsbBrowse.Text = "Browse"
        '
        'tsbPath
        '
        Me.tsbPath.Image = Global.My.Resources.Resources.edit16
        Me.tsbPath.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbPath.Name = "tsbPath"
        Me.tsbPath.Size = New System.Drawing.Size(51, 22)
        Me.tsbPath.Text = "Path"
        '
        'tsbUp
        '
        Me.tsbUp.Image = CType(resources.GetObject("tsbUp.Image"), System.Drawing.Image)
        Me.tsbUp.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbUp.Name = "tsbUp"
        Me.tsbUp.Size = New System.Drawing.Size(61, 22)
        Me.tsbUp.Text = "Parent"
        '
        'tsbRefresh
        '
        Me.tsbRefresh.Image = CType(resources.GetObject("tsbRefresh.Image"), System.Drawing.Image)
        Me.tsbRefresh.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbRefresh.Name = "tsbRefresh"
        Me.tsbRefresh.Size = New System.Drawing.Size(66, 22)
        Me.tsbRefresh.Text = "Refresh"
        '
        'ucRestoreBrowser
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lvBrowse)
        Me.Controls.Add(Me.kbcPath)
        Me.Controls.Add(Me.tsMain)
        Me.Name = "ucRestoreBrowser"
        Me.Size = New System.Drawing.Size(438, 335)
        CType(Me.kbcPath, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tsMain.ResumeLayout(False)
        Me.tsMain.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lvBrowse As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents il As System.Windows.Forms.ImageList
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents kbcPath As ComponentFactory.Krypton.Toolkit.KryptonBreadCrumb
    Friend WithEvents tsMain As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbBrowse As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbPath As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbUp As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbRefresh As System.Windows.Forms.ToolStripButton
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader

End Class
End Namespace
