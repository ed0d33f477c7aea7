Namespace Obmeno
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmServerUtils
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
        Me.components = New System.ComponentModel.Container()
        Dim TreeNode5 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Node1")
        Dim TreeNode6 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Node0", New System.Windows.Forms.TreeNode() {TreeNode5})
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmServerUtils))
        Me.tvServers = New WindowsFormsAero.TreeView()
        Me.il16 = New System.Windows.Forms.ImageList(Me.components)
        Me.cmdRefresh = New WindowsFormsAero.Button()
        Me.ucSessionUtils = New Obmeno.ucSessionUtils()
        Me.ucHostUtils = New Obmeno.ucHostUtils()
        Me.SuspendLayout()
        '
        'tvServers
        '
        Me.tvServers.HotTracking = True
        Me.tvServers.ImageIndex = 0
        Me.tvServers.ImageList = Me.il16
        Me.tvServers.Location = New System.Drawing.Point(12, 12)
        Me.tvServers.Name = "tvServers"
        TreeNode5.Name = "Node1"
        TreeNode5.Text = "Node1"
        TreeNode6.Name = "Node0"
        TreeNode6.Text = "Node0"
        Me.tvServers.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode6})
        Me.tvServers.SelectedImageIndex = 0
        Me.tvServers.ShowLines = False
        Me.tvServers.ShowRootLines = False
        Me.tvServers.Size = New System.Drawing.Size(224, 418)
        Me.tvServers.TabIndex = 0
        '
        'il16
        '
        Me.il16.ImageStream = CType(resources.GetObject("il16.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.il16.TransparentColor = System.Drawing.Color.Transparent
        Me.il16.Images.SetKeyName(0, "")
        Me.il16.Images.SetKeyName(1, "")
        Me.il16.Images.SetKeyName(2, "")
        Me.il16.Images.SetKeyName(3, "")
        Me.il16.Images.SetKeyName(4, "")
        Me.il16.Images.SetKeyName(5, "")
        Me.il16.Images.SetKeyName(6, "")
        Me.il16.Images.SetKeyName(7, "")
        Me.il16.Images.SetKeyName(8, "")
        Me.il16.Images.SetKeyName(9, "")
        '
        'cmdRefresh
        '
        Me.cmdRefresh.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdRefresh.Image = CType(resources.GetObject("cmdRefresh.Image"), System.Drawing.Bitmap)
        Me.cmdRefresh.Location = New System.Drawing.Point(12, 436)
        Me.cmdRefresh.Name = "cmdRefresh"
        Me.cmdRefresh.Size = New System.Drawing.Size(78, 30)
        Me.cmdRefresh.TabIndex = 1
        Me.cmdRefresh.Text = "Refresh"
        Me.cmdRefresh.UseVisualStyleBackColor = True
        '
        'ucSessionUtils
        '
        Me.ucSessionUtils.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ucSessionUtils.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ucSessionUtils.Location = New System.Drawing.Point(242, 12)
        Me.ucSessionUtils.Name = "ucSessionUtils"
        Me.ucSessionUtils.Size = New System.Drawing.Size(396, 418)
        Me.ucSessionUtils.TabIndex = 4
        '
        'ucHostUtils
        '
        Me.ucHostUtils.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ucHostUtils.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ucHostUtils.Location = New System.Drawing.Point(242, 12)
        Me.ucHostUtils.Name = "ucHostUtils"
        Me.ucHostUtils.Size = New System.Drawing.Size(396, 418)
        Me.ucHostUtils.TabIndex = 2
        '
        'frmServerUtils
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(650, 478)
        Me.Controls.Add(Me.cmdRefresh)
        Me.Controls.Add(Me.tvServers)
        Me.Controls.Add(Me.ucHostUtils)
        Me.Controls.Add(Me.ucSessionUtils)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmServerUtils"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Server Utilities"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tvServers As WindowsFormsAero.TreeView
    Friend WithEvents il16 As System.Windows.Forms.ImageList
    Friend WithEvents cmdRefresh As WindowsFormsAero.Button
    Friend WithEvents ucHostUtils As ucHostUtils
    Friend WithEvents ucSessionUtils As ucSessionUtils
End Class
End Namespace
