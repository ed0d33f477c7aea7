Namespace Obmeno
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NetworkList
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(NetworkList))
        Me.lvNets = New System.Windows.Forms.ListView()
        Me.hdrName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.hdrDesc = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.il16 = New System.Windows.Forms.ImageList(Me.components)
        Me.SuspendLayout()
        '
        'lvNets
        '
        Me.lvNets.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.hdrName, Me.hdrDesc})
        Me.lvNets.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvNets.Location = New System.Drawing.Point(0, 0)
        Me.lvNets.MultiSelect = False
        Me.lvNets.Name = "lvNets"
        Me.lvNets.Size = New System.Drawing.Size(409, 319)
        Me.lvNets.SmallImageList = Me.il16
        Me.lvNets.TabIndex = 10
        Me.lvNets.UseCompatibleStateImageBehavior = False
        Me.lvNets.View = System.Windows.Forms.View.Details
        '
        'hdrName
        '
        Me.hdrName.Text = "Name"
        Me.hdrName.Width = 208
        '
        'hdrDesc
        '
        Me.hdrDesc.Text = "Description"
        Me.hdrDesc.Width = 196
        '
        'il16
        '
        Me.il16.ImageStream = CType(resources.GetObject("il16.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.il16.TransparentColor = System.Drawing.Color.Transparent
        Me.il16.Images.SetKeyName(0, "000_Network_h32bit_16.png")
        '
        'NetworkList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lvNets)
        Me.Name = "NetworkList"
        Me.Size = New System.Drawing.Size(409, 319)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lvNets As System.Windows.Forms.ListView
    Friend WithEvents hdrName As System.Windows.Forms.ColumnHeader
    Friend WithEvents hdrDesc As System.Windows.Forms.ColumnHeader
    Friend WithEvents il16 As System.Windows.Forms.ImageList

End Class
End Namespace
