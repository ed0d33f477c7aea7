Namespace Obmeno
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucSavedServers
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
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucSavedServers))
		Me.olvSavedServers = New BrightIdeasSoftware.FastObjectListView()
		Me.olvcDisplayName = New BrightIdeasSoftware.OLVColumn()
		Me.olvcHost = New BrightIdeasSoftware.OLVColumn()
		Me.olvcPort = New BrightIdeasSoftware.OLVColumn()
		Me.olvcVersion = New BrightIdeasSoftware.OLVColumn()
		Me.olvcLastContacted = New BrightIdeasSoftware.OLVColumn()
		Me.il16 = New System.Windows.Forms.ImageList(Me.components)
		Me.pnl = New System.Windows.Forms.Panel()
		Me.kbtnRemove = New ComponentFactory.Krypton.Toolkit.KryptonButton()
		Me.kbtnInlineTest = New ComponentFactory.Krypton.Toolkit.KryptonButton()
		Me.kbtnEdit = New ComponentFactory.Krypton.Toolkit.KryptonButton()
		Me.kbtnAdd = New ComponentFactory.Krypton.Toolkit.KryptonButton()
		CType(Me.olvSavedServers, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.pnl.SuspendLayout()
		Me.SuspendLayout()
		'
		'olvSavedServers
		'
		Me.olvSavedServers.AllColumns.Add(Me.olvcDisplayName)
		Me.olvSavedServers.AllColumns.Add(Me.olvcHost)
		Me.olvSavedServers.AllColumns.Add(Me.olvcPort)
		Me.olvSavedServers.AllColumns.Add(Me.olvcVersion)
		Me.olvSavedServers.AllColumns.Add(Me.olvcLastContacted)
		Me.olvSavedServers.CellEditUseWholeCell = False
		Me.olvSavedServers.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.olvcDisplayName, Me.olvcHost, Me.olvcPort, Me.olvcVersion, Me.olvcLastContacted})
		Me.olvSavedServers.Cursor = System.Windows.Forms.Cursors.Default
		Me.olvSavedServers.Dock = System.Windows.Forms.DockStyle.Fill
		Me.olvSavedServers.EmptyListMsg = "There are no Saved Servers defined."
		Me.olvSavedServers.EmptyListMsgFont = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.olvSavedServers.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.olvSavedServers.FullRowSelect = True
		Me.olvSavedServers.HideSelection = False
		Me.olvSavedServers.Location = New System.Drawing.Point(0, 0)
		Me.olvSavedServers.Name = "olvSavedServers"
		Me.olvSavedServers.ShowGroups = False
		Me.olvSavedServers.ShowItemCountOnGroups = True
		Me.olvSavedServers.Size = New System.Drawing.Size(559, 346)
		Me.olvSavedServers.SmallImageList = Me.il16
		Me.olvSavedServers.TabIndex = 16
		Me.olvSavedServers.UseCompatibleStateImageBehavior = False
		Me.olvSavedServers.View = System.Windows.Forms.View.Details
		Me.olvSavedServers.VirtualMode = True
		'
		'olvcDisplayName
		'
		Me.olvcDisplayName.AspectName = "Description"
		Me.olvcDisplayName.Text = "Name"
		Me.olvcDisplayName.Width = 108
		'
		'olvcHost
		'
		Me.olvcHost.AspectName = "Server"
		Me.olvcHost.ImageAspectName = ""
		Me.olvcHost.Text = "Host"
		Me.olvcHost.Width = 197
		'
		'olvcPort
		'
		Me.olvcPort.AspectName = "Port"
		Me.olvcPort.Groupable = False
		Me.olvcPort.Sortable = False
		Me.olvcPort.Text = "Port"
		'
		'olvcVersion
		'
		Me.olvcVersion.AspectName = "Version"
		Me.olvcVersion.Groupable = False
		Me.olvcVersion.IsEditable = False
		Me.olvcVersion.Text = "Version"
		'
		'olvcLastContacted
		'
		Me.olvcLastContacted.AspectName = "LastContacted"
		Me.olvcLastContacted.ImageAspectName = "ImageIndex"
		Me.olvcLastContacted.IsEditable = False
		Me.olvcLastContacted.Text = "Contacted"
		Me.olvcLastContacted.Width = 117
		'
		'il16
		'
		Me.il16.ImageStream = CType(resources.GetObject("il16.ImageStream"), System.Windows.Forms.ImageListStreamer)
		Me.il16.TransparentColor = System.Drawing.Color.Transparent
		Me.il16.Images.SetKeyName(0, "no-power_on.png")
		Me.il16.Images.SetKeyName(1, "power_on.png")
		'
		'pnl
		'
		Me.pnl.BackColor = System.Drawing.Color.FromArgb(CType(CType(246, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(252, Byte), Integer))
		Me.pnl.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.pnl.Controls.Add(Me.kbtnRemove)
		Me.pnl.Controls.Add(Me.kbtnInlineTest)
		Me.pnl.Controls.Add(Me.kbtnEdit)
		Me.pnl.Controls.Add(Me.kbtnAdd)
		Me.pnl.Dock = System.Windows.Forms.DockStyle.Bottom
		Me.pnl.Location = New System.Drawing.Point(0, 346)
		Me.pnl.Name = "pnl"
		Me.pnl.Padding = New System.Windows.Forms.Padding(3)
		Me.pnl.Size = New System.Drawing.Size(559, 37)
		Me.pnl.TabIndex = 18
		'
		'kbtnRemove
		'
		Me.kbtnRemove.ButtonStyle = ComponentFactory.Krypton.Toolkit.ButtonStyle.InputControl
		Me.kbtnRemove.Dock = System.Windows.Forms.DockStyle.Left
		Me.kbtnRemove.Enabled = False
		Me.kbtnRemove.Location = New System.Drawing.Point(228, 3)
		Me.kbtnRemove.Name = "kbtnRemove"
		Me.kbtnRemove.Size = New System.Drawing.Size(115, 29)
		Me.kbtnRemove.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
		Me.kbtnRemove.StateCommon.Border.Rounding = 2
		Me.kbtnRemove.TabIndex = 20
		Me.kbtnRemove.Values.Image = CType(resources.GetObject("kbtnRemove.Values.Image"), System.Drawing.Image)
		Me.kbtnRemove.Values.Text = "Remove"
		'
		'kbtnInlineTest
		'
		Me.kbtnInlineTest.ButtonStyle = ComponentFactory.Krypton.Toolkit.ButtonStyle.InputControl
		Me.kbtnInlineTest.Dock = System.Windows.Forms.DockStyle.Left
		Me.kbtnInlineTest.Enabled = False
		Me.kbtnInlineTest.Location = New System.Drawing.Point(153, 3)
		Me.kbtnInlineTest.Name = "kbtnInlineTest"
		Me.kbtnInlineTest.Size = New System.Drawing.Size(75, 29)
		Me.kbtnInlineTest.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
		Me.kbtnInlineTest.StateCommon.Border.Rounding = 2
		Me.kbtnInlineTest.TabIndex = 19
		Me.kbtnInlineTest.Values.Image = CType(resources.GetObject("kbtnInlineTest.Values.Image"), System.Drawing.Image)
		Me.kbtnInlineTest.Values.Text = "Test"
		'
		'kbtnEdit
		'
		Me.kbtnEdit.ButtonStyle = ComponentFactory.Krypton.Toolkit.ButtonStyle.InputControl
		Me.kbtnEdit.Dock = System.Windows.Forms.DockStyle.Left
		Me.kbtnEdit.Enabled = False
		Me.kbtnEdit.Location = New System.Drawing.Point(78, 3)
		Me.kbtnEdit.Name = "kbtnEdit"
		Me.kbtnEdit.Size = New System.Drawing.Size(75, 29)
		Me.kbtnEdit.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
		Me.kbtnEdit.StateCommon.Border.Rounding = 2
		Me.kbtnEdit.TabIndex = 21
		Me.kbtnEdit.Values.Image = CType(resources.GetObject("kbtnEdit.Values.Image"), System.Drawing.Image)
		Me.kbtnEdit.Values.Text = "Edit"
		'
		'kbtnAdd
		'
		Me.kbtnAdd.ButtonStyle = ComponentFactory.Krypton.Toolkit.ButtonStyle.InputControl
		Me.kbtnAdd.Dock = System.Windows.Forms.DockStyle.Left
		Me.kbtnAdd.Location = New System.Drawing.Point(3, 3)
		Me.kbtnAdd.Name = "kbtnAdd"
		Me.kbtnAdd.Size = New System.Drawing.Size(75, 29)
		Me.kbtnAdd.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
		Me.kbtnAdd.StateCommon.Border.Rounding = 2
		Me.kbtnAdd.TabIndex = 17
		Me.kbtnAdd.Values.Image = CType(resources.GetObject("kbtnAdd.Values.Image"), System.Drawing.Image)
		Me.kbtnAdd.Values.Text = "Add"
		'
		'ucSavedServers
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.Controls.Add(Me.olvSavedServers)
		Me.Controls.Add(Me.pnl)
		Me.Name = "ucSavedServers"
		Me.Size = New System.Drawing.Size(559, 383)
		CType(Me.olvSavedServers, System.ComponentModel.ISupportInitialize).EndInit()
		Me.pnl.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents olvSavedServers As BrightIdeasSoftware.FastObjectListView
	Friend WithEvents olvcDisplayName As BrightIdeasSoftware.OLVColumn
	Friend WithEvents olvcLastContacted As BrightIdeasSoftware.OLVColumn
	Friend WithEvents olvcHost As BrightIdeasSoftware.OLVColumn
	Friend WithEvents olvcPort As BrightIdeasSoftware.OLVColumn
	Friend WithEvents olvcVersion As BrightIdeasSoftware.OLVColumn
	Friend WithEvents pnl As Panel
	Friend WithEvents kbtnRemove As ComponentFactory.Krypton.Toolkit.KryptonButton
	Friend WithEvents kbtnInlineTest As ComponentFactory.Krypton.Toolkit.KryptonButton
	Friend WithEvents kbtnAdd As ComponentFactory.Krypton.Toolkit.KryptonButton
	Friend WithEvents il16 As ImageList
	Friend WithEvents kbtnEdit As ComponentFactory.Krypton.Toolkit.KryptonButton
End Class
End Namespace
