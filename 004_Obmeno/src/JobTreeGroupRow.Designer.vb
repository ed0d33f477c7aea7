Namespace Obmeno
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JobTreeGroupRow
    Inherits BaseJobTreeRow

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(JobTreeGroupRow))
        Me.klblGroup = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.kbdrHorizontalLine = New ComponentFactory.Krypton.Toolkit.KryptonBorderEdge()
        Me.klblChevron = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.pnlJobList = New System.Windows.Forms.Panel()
        Me.ilStatus16 = New System.Windows.Forms.ImageList(Me.components)
        Me.kbdr = New ComponentFactory.Krypton.Toolkit.KryptonBorderEdge()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.SuspendLayout()
        '
        'klblGroup
        '
        Me.klblGroup.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalPanel
        Me.klblGroup.Location = New System.Drawing.Point(21, 3)
        Me.klblGroup.Name = "klblGroup"
        Me.klblGroup.Size = New System.Drawing.Size(172, 20)
        Me.klblGroup.StateCommon.LongText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.klblGroup.TabIndex = 1
        Me.klblGroup.Values.ExtraText = "999 Items"
        Me.klblGroup.Values.Image = CType(resources.GetObject("klblGroup.Values.Image"), System.Drawing.Image)
        Me.klblGroup.Values.Text = "KryptonLabel1"
        '
        'kbdrHorizontalLine
        '
        Me.kbdrHorizontalLine.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.kbdrHorizontalLine.Location = New System.Drawing.Point(0, 13)
        Me.kbdrHorizontalLine.Name = "kbdrHorizontalLine"
        Me.kbdrHorizontalLine.Size = New System.Drawing.Size(450, 1)
        Me.kbdrHorizontalLine.Text = "KryptonBorderEdge1"
        '
        'klblChevron
        '
        Me.klblChevron.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalPanel
        Me.klblChevron.Location = New System.Drawing.Point(0, 3)
        Me.klblChevron.Name = "klblChevron"
        Me.klblChevron.Size = New System.Drawing.Size(21, 20)
        Me.klblChevron.TabIndex = 8
        Me.klblChevron.Values.Text = "▼"
        '
        'pnlJobList
        '
        Me.pnlJobList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlJobList.Location = New System.Drawing.Point(21, 29)
        Me.pnlJobList.Name = "pnlJobList"
        Me.pnlJobList.Size = New System.Drawing.Size(425, 65)
        Me.pnlJobList.TabIndex = 12
        '
        'ilStatus16
        '
        Me.ilStatus16.ImageStream = CType(resources.GetObject("ilStatus16.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilStatus16.TransparentColor = System.Drawing.Color.Transparent
        Me.ilStatus16.Images.SetKeyName(0, "tickstatus.png")
        Me.ilStatus16.Images.SetKeyName(1, "errorstatus.png")
        '
        'kbdr
        '
        Me.kbdr.AutoSize = False
        Me.kbdr.Dock = System.Windows.Forms.DockStyle.Left
        Me.kbdr.Location = New System.Drawing.Point(0, 0)
        Me.kbdr.Name = "kbdr"
        Me.kbdr.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.kbdr.Size = New System.Drawing.Size(3, 97)
        Me.kbdr.Text = "KryptonBorderEdge1"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "tickstatus.png")
        Me.ImageList1.Images.SetKeyName(1, "errorstatus.png")
        '
        'JobTreeGroupRow
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.kbdr)
        Me.Controls.Add(Me.pnlJobList)
        Me.Controls.Add(Me.klblChevron)
        Me.Controls.Add(Me.klblGroup)
        Me.Controls.Add(Me.kbdrHorizontalLine)
        Me.DoubleBuffered = True
        Me.Name = "JobTreeGroupRow"
        Me.Size = New System.Drawing.Size(449, 97)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents klblGroup As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents kbdrHorizontalLine As ComponentFactory.Krypton.Toolkit.KryptonBorderEdge
    Friend WithEvents klblChevron As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents pnlJobList As System.Windows.Forms.Panel
    Friend WithEvents ilStatus16 As System.Windows.Forms.ImageList
    Friend WithEvents kbdr As ComponentFactory.Krypton.Toolkit.KryptonBorderEdge
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
End Class
End Namespace
