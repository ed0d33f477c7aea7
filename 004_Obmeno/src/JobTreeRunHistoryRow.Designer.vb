Namespace Obmeno
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class JobTreeRunHistoryRow
    Inherits BaseJobTreeRow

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(JobTreeRunHistoryRow))
        Me.ilStatus16 = New System.Windows.Forms.ImageList(Me.components)
        Me.kbdr = New ComponentFactory.Krypton.Toolkit.KryptonBorderEdge()
        Me.klblDescription = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.klblRunDate = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.klblStatus = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.kbdrTop = New ComponentFactory.Krypton.Toolkit.KryptonBorderEdge()
        Me.SuspendLayout()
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
        Me.kbdr.Location = New System.Drawing.Point(0, 1)
        Me.kbdr.Name = "kbdr"
        Me.kbdr.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.kbdr.Size = New System.Drawing.Size(3, 25)
        Me.kbdr.Text = "KryptonBorderEdge1"
        '
        'klblDescription
        '
        Me.klblDescription.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.klblDescription.AutoSize = False
        Me.klblDescription.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalPanel
        Me.klblDescription.Location = New System.Drawing.Point(521, 2)
        Me.klblDescription.Name = "klblDescription"
        Me.klblDescription.Size = New System.Drawing.Size(272, 19)
        Me.klblDescription.StateCommon.ShortText.MultiLine = ComponentFactory.Krypton.Toolkit.InheritBool.[True]
        Me.klblDescription.StateCommon.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.klblDescription.StateCommon.ShortText.Trim = ComponentFactory.Krypton.Toolkit.PaletteTextTrim.EllipsisCharacter
        Me.klblDescription.TabIndex = 13
        Me.klblDescription.Values.Text = "KryptonLabel1fghdfghdfghdfghdfhg"
        '
        'klblRunDate
        '
        Me.klblRunDate.AutoSize = False
        Me.klblRunDate.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalPanel
        Me.klblRunDate.Location = New System.Drawing.Point(9, 1)
        Me.klblRunDate.Name = "klblRunDate"
        Me.klblRunDate.Size = New System.Drawing.Size(233, 20)
        Me.klblRunDate.StateCommon.ShortText.Trim = ComponentFactory.Krypton.Toolkit.PaletteTextTrim.EllipsisCharacter
        Me.klblRunDate.TabIndex = 17
        Me.klblRunDate.Values.Text = "KryptonLabel1"
        '
        'klblStatus
        '
        Me.klblStatus.AutoSize = False
        Me.klblStatus.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalPanel
        Me.klblStatus.Location = New System.Drawing.Point(274, 1)
        Me.klblStatus.Name = "klblStatus"
        Me.klblStatus.Size = New System.Drawing.Size(169, 20)
        Me.klblStatus.StateCommon.ShortText.Trim = ComponentFactory.Krypton.Toolkit.PaletteTextTrim.EllipsisCharacter
        Me.klblStatus.TabIndex = 23
        Me.klblStatus.Values.Image = CType(resources.GetObject("klblStatus.Values.Image"), System.Drawing.Image)
        Me.klblStatus.Values.Text = "This job has never run."
        '
        'kbdrTop
        '
        Me.kbdrTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.kbdrTop.Location = New System.Drawing.Point(0, 0)
        Me.kbdrTop.Name = "kbdrTop"
        Me.kbdrTop.Size = New System.Drawing.Size(796, 1)
        Me.kbdrTop.Text = "KryptonBorderEdge1"
        '
        'ucRunHistory
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.klblStatus)
        Me.Controls.Add(Me.klblRunDate)
        Me.Controls.Add(Me.kbdr)
        Me.Controls.Add(Me.klblDescription)
        Me.Controls.Add(Me.kbdrTop)
        Me.Name = "ucRunHistory"
        Me.Size = New System.Drawing.Size(796, 26)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ilStatus16 As System.Windows.Forms.ImageList
    Friend WithEvents kbdr As ComponentFactory.Krypton.Toolkit.KryptonBorderEdge
    Friend WithEvents klblDescription As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents klblRunDate As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents klblStatus As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents kbdrTop As ComponentFactory.Krypton.Toolkit.KryptonBorderEdge

End Class
End Namespace
