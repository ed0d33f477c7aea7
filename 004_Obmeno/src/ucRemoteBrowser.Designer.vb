Namespace Obmeno
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucRemoteBrowser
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucRemoteBrowser))
        Me.lvBrowse = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.il = New System.Windows.Forms.ImageList(Me.components)
        Me.kbcPath = New ComponentFactory.Krypton.Toolkit.KryptonBreadCrumb()
        Me.btnRefresh = New ComponentFactory.Krypton.Toolkit.ButtonSpecAny()
        Me.btnParent = New ComponentFactory.Krypton.Toolkit.ButtonSpecAny()
        Me.btnCustomLocation = New ComponentFactory.Krypton.Toolkit.ButtonSpecAny()
        Me.btnSystemBrowser = New ComponentFactory.Krypton.Toolkit.ButtonSpecAny()
        CType(Me.kbcPath, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lvBrowse
        '
        Me.lvBrowse.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader3})
        Me.lvBrowse.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvBrowse.FullRowSelect = True
        Me.lvBrowse.Location = New System.Drawing.Point(0, 29)
        Me.lvBrowse.Name = "lvBrowse"
        Me.lvBrowse.Size = New System.Drawing.Size(432, 306)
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
        Me.il.Images.SetKeyName(3, "diskdrive.png")
        '
        'kbcPath
        '
        Me.kbcPath.AutoSize = False
        Me.kbcPath.ButtonSpecs.AddRange(New ComponentFactory.Krypton.Toolkit.ButtonSpecAny() {Me.btnRefresh, Me.btnParent, Me.btnCustomLocation, Me.btnSystemBrowser})
        Me.kbcPath.ControlBackStyle = CType(59, Global.ComponentFactory.Krypton.Toolkit.PaletteBackStyle)
        Me.kbcPath.Dock = System.Windows.Forms.DockStyle.Top
        Me.kbcPath.DropDownNavigation = False
        Me.kbcPath.Location = New System.Drawing.Point(0, 0)
        Me.kbcPath.Name = "kbcPath"
        Me.kbcPath.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.kbcPath.RootItem.ShortText = "Root"
        Me.kbcPath.SelectedItem = Me.kbcPath.RootItem
        Me.kbcPath.Size = New System.Drawing.Size(432, 29)
        Me.kbcPath.StateCommon.Border.Draw = Global.ComponentFactory.Krypton.Toolkit.InheritBool.[True]
        Me.kbcPath.StateCommon.Border.DrawBorders = CType(((Global.ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or Global.ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
            Or Global.ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), Global.ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.kbcPath.TabIndex = 73
        '
        'btnRefresh
        '
        Me.btnRefresh.Edge = Global.ComponentFactory.Krypton.Toolkit.PaletteRelativeEdgeAlign.Near
        Me.btnRefresh.Image = CType(resources.GetObject("btnRefresh.Image"), System.Drawing.Image)
        Me.btnRefresh.UniqueName = "00C782DA66104BFCBB9AEA7123BEC9EB"
        '
        'btnParent
        '
        Me.btnParent.Edge = Global.ComponentFactory.Krypton.Toolkit.PaletteRelativeEdgeAlign.Near
        Me.btnParent.Image = CType(resources.GetObject("btnParent.Image"), System.Drawing.Image)
        Me.btnParent.UniqueName = "3014BA4ED8E845DC65AE15AE0414B468"
        '
        'btnCustomLocation
        '
        Me.btnCustomLocation.Edge = Global.ComponentFactory.Krypton.Toolkit.PaletteRelativeEdgeAlign.Near
        Me.btnCustomLocation.Image = My.Resources.Resources.edit16
        Me.btnCustomLocation.UniqueName = "A354A56C37964DAAB4A6AA7C6CA1B10F"
        '
        'btnSystemBrowser
        '
        Me.btnSystemBrowser.Edge = Global.ComponentFactory.Krypton.Toolkit.PaletteRelativeEdgeAlign.Near
        Me.btnSystemBrowser.Image = My.Resources.Resources.folder_explore
        Me.btnSystemBrowser.ToolTipBody = "Use System Dialog"
        Me.btnSystemBrowser.UniqueName = "0DF3ECCF6503469E6D85C67F183381AD"
        '
        'ucRemoteBrowser
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lvBrowse)
        Me.Controls.Add(Me.kbcPath)
        Me.Name = "ucRemoteBrowser"
        Me.Size = New System.Drawing.Size(432, 335)
        CType(Me.kbcPath, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lvBrowse As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents il As System.Windows.Forms.ImageList
    Friend WithEvents kbcPath As ComponentFactory.Krypton.Toolkit.KryptonBreadCrumb
    Friend WithEvents btnRefresh As ComponentFactory.Krypton.Toolkit.ButtonSpecAny
    Friend WithEvents btnParent As ComponentFactory.Krypton.Toolkit.ButtonSpecAny
    Friend WithEvents btnCustomLocation As ComponentFactory.Krypton.Toolkit.ButtonSpecAny
    Friend WithEvents btnSystemBrowser As ComponentFactory.Krypton.Toolkit.ButtonSpecAny
End Class
End Namespace
