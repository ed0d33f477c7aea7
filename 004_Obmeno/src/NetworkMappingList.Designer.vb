Namespace Obmeno
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NetworkMappingList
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(NetworkMappingList))
        Me.lvNets = New System.Windows.Forms.ListView()
        Me.hdrSrcNet = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.hdrDestNet = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.il16 = New System.Windows.Forms.ImageList(Me.components)
        Me.pnlSelection = New System.Windows.Forms.Panel()
        Me.cboDestNetworks = New ComponentFactory.Krypton.Toolkit.KryptonComboBox()
        Me.lblMappingLabel = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.pnlSelection.SuspendLayout()
        CType(Me.cboDestNetworks, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lvNets
        '
        Me.lvNets.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.hdrSrcNet, Me.hdrDestNet})
        Me.lvNets.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvNets.FullRowSelect = True
        Me.lvNets.Location = New System.Drawing.Point(0, 0)
        Me.lvNets.MultiSelect = False
        Me.lvNets.Name = "lvNets"
        Me.lvNets.Size = New System.Drawing.Size(409, 262)
        Me.lvNets.SmallImageList = Me.il16
        Me.lvNets.TabIndex = 10
        Me.lvNets.UseCompatibleStateImageBehavior = False
        Me.lvNets.View = System.Windows.Forms.View.Details
        '
        'hdrSrcNet
        '
        Me.hdrSrcNet.Text = "Source Network"
        Me.hdrSrcNet.Width = 200
        '
        'hdrDestNet
        '
        Me.hdrDestNet.Text = "Destination Network"
        Me.hdrDestNet.Width = 203
        '
        'il16
        '
        Me.il16.ImageStream = CType(resources.GetObject("il16.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.il16.TransparentColor = System.Drawing.Color.Transparent
        Me.il16.Images.SetKeyName(0, "000_Network_h32bit_16.png")
        '
        'pnlSelection
        '
        Me.pnlSelection.Controls.Add(Me.cboDestNetworks)
        Me.pnlSelection.Controls.Add(Me.lblMappingLabel)
        Me.pnlSelection.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlSelection.Location = New System.Drawing.Point(0, 262)
        Me.pnlSelection.Name = "pnlSelection"
        Me.pnlSelection.Size = New System.Drawing.Size(409, 57)
        Me.pnlSelection.TabIndex = 11
        '
        'cboDestNetworks
        '
        Me.cboDestNetworks.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDestNetworks.DropDownWidth = 331
        Me.cboDestNetworks.FormattingEnabled = True
        Me.cboDestNetworks.Location = New System.Drawing.Point(30, 27)
        Me.cboDestNetworks.Name = "cboDestNetworks"
        Me.cboDestNetworks.Size = New System.Drawing.Size(364, 21)
        Me.cboDestNetworks.TabIndex = 1
        '
        'lblMappingLabel
        '
        Me.lblMappingLabel.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalPanel
        Me.lblMappingLabel.Location = New System.Drawing.Point(3, 5)
        Me.lblMappingLabel.Name = "lblMappingLabel"
        Me.lblMappingLabel.Size = New System.Drawing.Size(273, 20)
        Me.lblMappingLabel.TabIndex = 0
        Me.lblMappingLabel.Values.Text = MAPPING_TEXT
        '
        'NetworkMappingList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lvNets)
        Me.Controls.Add(Me.pnlSelection)
        Me.Name = "NetworkMappingList"
        Me.Size = New System.Drawing.Size(409, 319)
        Me.pnlSelection.ResumeLayout(False)
        Me.pnlSelection.PerformLayout()
        CType(Me.cboDestNetworks, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lvNets As System.Windows.Forms.ListView
    Friend WithEvents hdrSrcNet As System.Windows.Forms.ColumnHeader
    Friend WithEvents hdrDestNet As System.Windows.Forms.ColumnHeader
    Friend WithEvents il16 As System.Windows.Forms.ImageList
    Friend WithEvents pnlSelection As System.Windows.Forms.Panel
    Friend WithEvents cboDestNetworks As ComponentFactory.Krypton.Toolkit.KryptonComboBox
    Friend WithEvents lblMappingLabel As ComponentFactory.Krypton.Toolkit.KryptonLabel

End Class
End Namespace
