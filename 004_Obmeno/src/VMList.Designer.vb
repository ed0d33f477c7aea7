Namespace Obmeno
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VMList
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(VMList))
        Me.il16 = New System.Windows.Forms.ImageList(Me.components)
        Me.cmnuMain = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.MachinesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TemplatesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.pnlBottom = New System.Windows.Forms.Panel()
        Me.txtDynamicFilter = New System.Windows.Forms.TextBox()
        Me.Label2 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tlvVMs = New BrightIdeasSoftware.ObjectListView()
        Me.olvcName = New BrightIdeasSoftware.OLVColumn()
        Me.olvcState = New BrightIdeasSoftware.OLVColumn()
        Me.olvcDisks = New BrightIdeasSoftware.OLVColumn()
        Me.olvcDescr = New BrightIdeasSoftware.OLVColumn()
        Me.cmnuMain.SuspendLayout()
        Me.pnlBottom.SuspendLayout()
        CType(Me.tlvVMs, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'il16
        '
        Me.il16.ImageStream = CType(resources.GetObject("il16.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.il16.TransparentColor = System.Drawing.Color.Transparent
        Me.il16.Images.SetKeyName(0, "000_StoppedVM_h32bit_16.png")
        Me.il16.Images.SetKeyName(1, "000_SuspendVM_h32bit_16.png")
        Me.il16.Images.SetKeyName(2, "000_StartVM_h32bit_16.png")
        Me.il16.Images.SetKeyName(3, "000_VM_h32bit_16.png")
        Me.il16.Images.SetKeyName(4, "000_UserTemplate_h32bit_16.png")
        '
        'cmnuMain
        '
        Me.cmnuMain.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.cmnuMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MachinesToolStripMenuItem, Me.TemplatesToolStripMenuItem})
        Me.cmnuMain.Name = "cmnuMain"
        Me.cmnuMain.Size = New System.Drawing.Size(153, 70)
        '
        'MachinesToolStripMenuItem
        '
        Me.MachinesToolStripMenuItem.Checked = True
        Me.MachinesToolStripMenuItem.CheckOnClick = True
        Me.MachinesToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.MachinesToolStripMenuItem.Image = My.Resources.Resources._000_VM_h32bit_16
        Me.MachinesToolStripMenuItem.Name = "MachinesToolStripMenuItem"
        Me.MachinesToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.MachinesToolStripMenuItem.Text = "Machines"
        '
        'TemplatesToolStripMenuItem
        '
        Me.TemplatesToolStripMenuItem.CheckOnClick = True
        Me.TemplatesToolStripMenuItem.Image = My.Resources.Resources._000_UserTemplate_h32bit_16
        Me.TemplatesToolStripMenuItem.Name = "TemplatesToolStripMenuItem"
        Me.TemplatesToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.TemplatesToolStripMenuItem.Text = "Templates"
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.txtDynamicFilter)
        Me.pnlBottom.Controls.Add(Me.Label2)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 212)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Padding = New System.Windows.Forms.Padding(2, 6, 2, 2)
        Me.pnlBottom.Size = New System.Drawing.Size(403, 30)
        Me.pnlBottom.TabIndex = 10
        '
        'txtDynamicFilter
        '
        Me.txtDynamicFilter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtDynamicFilter.Location = New System.Drawing.Point(90, 6)
        Me.txtDynamicFilter.Name = "txtDynamicFilter"
        Me.txtDynamicFilter.Size = New System.Drawing.Size(311, 20)
        Me.txtDynamicFilter.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.txtDynamicFilter, "Use wildcards '*' and '?' to form your Filter. " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "The Name, Description and Tags will be searched." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "i.e" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "*Linux" & _
                    "* - Find VMs containing 'Linux'" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "*x64 - Any VM ending with 'x64'")
        '
        'Label2
        '
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label2.Location = New System.Drawing.Point(2, 6)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(88, 22)
        Me.Label2.TabIndex = 2
        Me.Label2.Values.Text = "Dynamic Filter"
        '
        'ToolTip1
        '
        Me.ToolTip1.AutoPopDelay = 10000
        Me.ToolTip1.InitialDelay = 500
        Me.ToolTip1.IsBalloon = True
        Me.ToolTip1.ReshowDelay = 100
        Me.ToolTip1.ShowAlways = True
        Me.ToolTip1.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.ToolTip1.ToolTipTitle = "Information"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Info
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Label1.Image = CType(resources.GetObject("Label1.Image"), System.Drawing.Image)
        Me.Label1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label1.Location = New System.Drawing.Point(0, 192)
        Me.Label1.Name = "Label1"
        Me.Label1.Padding = New System.Windows.Forms.Padding(2)
        Me.Label1.Size = New System.Drawing.Size(403, 20)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "Right click to select VMs/Templates or both."
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tlvVMs
        '
        Me.tlvVMs.AllColumns.Add(Me.olvcName)
        Me.tlvVMs.AllColumns.Add(Me.olvcState)
        Me.tlvVMs.AllColumns.Add(Me.olvcDisks)
        Me.tlvVMs.AllColumns.Add(Me.olvcDescr)
        Me.tlvVMs.CellEditUseWholeCell = False
        Me.tlvVMs.CheckBoxes = True
        Me.tlvVMs.CheckedAspectName = "Included"
        Me.tlvVMs.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.olvcName, Me.olvcState, Me.olvcDisks, Me.olvcDescr})
        Me.tlvVMs.Cursor = System.Windows.Forms.Cursors.Default
        Me.tlvVMs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlvVMs.FullRowSelect = True
        Me.tlvVMs.Location = New System.Drawing.Point(0, 0)
        Me.tlvVMs.Name = "tlvVMs"
        Me.tlvVMs.RowHeight = 24
        Me.tlvVMs.SelectColumnsOnRightClick = False
        Me.tlvVMs.SelectColumnsOnRightClickBehaviour = BrightIdeasSoftware.ObjectListView.ColumnSelectBehaviour.None
        Me.tlvVMs.ShowFilterMenuOnRightClick = False
        Me.tlvVMs.ShowGroups = False
        Me.tlvVMs.ShowImagesOnSubItems = True
        Me.tlvVMs.Size = New System.Drawing.Size(403, 192)
        Me.tlvVMs.SmallImageList = Me.il16
        Me.tlvVMs.TabIndex = 38
        Me.tlvVMs.TintSortColumn = True
        Me.tlvVMs.UseCellFormatEvents = True
        Me.tlvVMs.UseCompatibleStateImageBehavior = False
        Me.tlvVMs.UseFiltering = True
        Me.tlvVMs.UseHyperlinks = True
        Me.tlvVMs.View = System.Windows.Forms.View.Details
        '
        'olvcName
        '
        Me.olvcName.AspectName = "DisplayName"
        Me.olvcName.Text = "Name"
        Me.olvcName.Width = 158
        '
        'olvcState
        '
        Me.olvcState.AspectName = "State"
        Me.olvcState.Text = "State"
        Me.olvcState.Width = 98
        '
        'olvcDisks
        '
        Me.olvcDisks.AspectName = "DiskLink"
        Me.olvcDisks.Hyperlink = True
        Me.olvcDisks.Text = "Disks"
        Me.olvcDisks.Width = 124
        '
        'olvcDescr
        '
        Me.olvcDescr.AspectName = "Description"
        Me.olvcDescr.Text = "Description"
        '
        'VMList
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.Controls.Add(Me.tlvVMs)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.pnlBottom)
        Me.Name = "VMList"
        Me.Size = New System.Drawing.Size(403, 242)
        Me.cmnuMain.ResumeLayout(False)
        Me.pnlBottom.ResumeLayout(False)
        Me.pnlBottom.PerformLayout()
        CType(Me.tlvVMs, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents il16 As System.Windows.Forms.ImageList
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents txtDynamicFilter As System.Windows.Forms.TextBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents cmnuMain As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents MachinesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TemplatesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tlvVMs As BrightIdeasSoftware.ObjectListView
    Private WithEvents olvcName As BrightIdeasSoftware.OLVColumn
    Friend WithEvents olvcState As BrightIdeasSoftware.OLVColumn
    Friend WithEvents olvcDisks As BrightIdeasSoftware.OLVColumn
    Friend WithEvents Label2 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents olvcDescr As BrightIdeasSoftware.OLVColumn
End Class
End Namespace
