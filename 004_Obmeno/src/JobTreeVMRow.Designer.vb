Namespace Obmeno
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JobTreeVMRow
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(JobTreeVMRow))
        Me.klblVMInfo = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.klblDescription = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.klblRunDate = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.ilStatus16 = New System.Windows.Forms.ImageList(Me.components)
        Me.KryptonLabel2 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.klblSuccessRate = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.kbdr = New ComponentFactory.Krypton.Toolkit.KryptonBorderEdge()
        Me.pnlHistory = New System.Windows.Forms.Panel()
        Me.klblChevron = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.klblStatus = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.kbdrTop = New ComponentFactory.Krypton.Toolkit.KryptonBorderEdge()
        Me.SuspendLayout()
        '
        'klblVMInfo
        '
        Me.klblVMInfo.AutoSize = False
        Me.klblVMInfo.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldControl
        Me.klblVMInfo.Location = New System.Drawing.Point(23, 3)
        Me.klblVMInfo.Name = "klblVMInfo"
        Me.klblVMInfo.Size = New System.Drawing.Size(255, 20)
        Me.klblVMInfo.StateCommon.LongText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.klblVMInfo.TabIndex = 1
        Me.klblVMInfo.Values.ExtraText = "99 Runs"
        Me.klblVMInfo.Values.Image = CType(resources.GetObject("klblVMInfo.Values.Image"), System.Drawing.Image)
        Me.klblVMInfo.Values.Text = "KryptonLabel1"
        '
        'klblDescription
        '
        Me.klblDescription.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.klblDescription.AutoSize = False
        Me.klblDescription.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.KeyTip
        Me.klblDescription.Location = New System.Drawing.Point(445, 4)
        Me.klblDescription.Name = "klblDescription"
        Me.klblDescription.Size = New System.Drawing.Size(348, 19)
        Me.klblDescription.StateCommon.ShortText.MultiLine = ComponentFactory.Krypton.Toolkit.InheritBool.[False]
        Me.klblDescription.StateCommon.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.klblDescription.StateCommon.ShortText.Trim = ComponentFactory.Krypton.Toolkit.PaletteTextTrim.Word
        Me.klblDescription.TabIndex = 13
        Me.klblDescription.Values.Text = "KryptonLabel1fghdfghdfghdfghdfhg"
        '
        'klblRunDate
        '
        Me.klblRunDate.AutoSize = False
        Me.klblRunDate.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.KeyTip
        Me.klblRunDate.Location = New System.Drawing.Point(107, 25)
        Me.klblRunDate.Name = "klblRunDate"
        Me.klblRunDate.Size = New System.Drawing.Size(186, 20)
        Me.klblRunDate.StateCommon.ShortText.Trim = ComponentFactory.Krypton.Toolkit.PaletteTextTrim.Word
        Me.klblRunDate.TabIndex = 15
        Me.klblRunDate.Values.Text = "KryptonLabel1"
        '
        'KryptonLabel1
        '
        Me.KryptonLabel1.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.SuperTip
        Me.KryptonLabel1.Location = New System.Drawing.Point(39, 23)
        Me.KryptonLabel1.Name = "KryptonLabel1"
        Me.KryptonLabel1.Size = New System.Drawing.Size(62, 26)
        Me.KryptonLabel1.TabIndex = 16
        Me.KryptonLabel1.Values.Text = "Last Run"
        '
        'ilStatus16
        '
        Me.ilStatus16.ImageStream = CType(resources.GetObject("ilStatus16.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilStatus16.TransparentColor = System.Drawing.Color.Transparent
        Me.ilStatus16.Images.SetKeyName(0, "tickstatus.png")
        Me.ilStatus16.Images.SetKeyName(1, "errorstatus.png")
        '
        'KryptonLabel2
        '
        Me.KryptonLabel2.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.SuperTip
        Me.KryptonLabel2.Location = New System.Drawing.Point(289, 23)
        Me.KryptonLabel2.Name = "KryptonLabel2"
        Me.KryptonLabel2.Size = New System.Drawing.Size(86, 26)
        Me.KryptonLabel2.TabIndex = 25
        Me.KryptonLabel2.Values.Text = "Success Rate"
        '
        'klblSuccessRate
        '
        Me.klblSuccessRate.AutoSize = False
        Me.klblSuccessRate.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.KeyTip
        Me.klblSuccessRate.Location = New System.Drawing.Point(381, 25)
        Me.klblSuccessRate.Name = "klblSuccessRate"
        Me.klblSuccessRate.Size = New System.Drawing.Size(98, 20)
        Me.klblSuccessRate.StateCommon.ShortText.Trim = ComponentFactory.Krypton.Toolkit.PaletteTextTrim.Word
        Me.klblSuccessRate.TabIndex = 24
        Me.klblSuccessRate.Values.Text = "KryptonLabel1"
        '
        'kbdr
        '
        Me.kbdr.AutoSize = False
        Me.kbdr.Dock = System.Windows.Forms.DockStyle.Left
        Me.kbdr.Location = New System.Drawing.Point(0, 1)
        Me.kbdr.Name = "kbdr"
        Me.kbdr.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.kbdr.Size = New System.Drawing.Size(3, 136)
        Me.kbdr.Text = "KryptonBorderEdge1"
        '
        'pnlHistory
        '
        Me.pnlHistory.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlHistory.AutoScroll = True
        Me.pnlHistory.Location = New System.Drawing.Point(40, 51)
        Me.pnlHistory.Name = "pnlHistory"
        Me.pnlHistory.Size = New System.Drawing.Size(753, 82)
        Me.pnlHistory.TabIndex = 26
        '
        'klblChevron
        '
        Me.klblChevron.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldPanel
        Me.klblChevron.Location = New System.Drawing.Point(4, 3)
        Me.klblChevron.Name = "klblChevron"
        Me.klblChevron.Size = New System.Drawing.Size(21, 20)
        Me.klblChevron.TabIndex = 27
        Me.klblChevron.Values.Text = "▼"
        '
        'klblStatus
        '
        Me.klblStatus.AutoSize = False
        Me.klblStatus.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.KeyTip
        Me.klblStatus.Location = New System.Drawing.Point(289, 3)
        Me.klblStatus.Name = "klblStatus"
        Me.klblStatus.Size = New System.Drawing.Size(161, 20)
        Me.klblStatus.StateCommon.ShortText.Trim = ComponentFactory.Krypton.Toolkit.PaletteTextTrim.Word
        Me.klblStatus.TabIndex = 29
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
        'ucVMRow
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.klblStatus)
        Me.Controls.Add(Me.klblChevron)
        Me.Controls.Add(Me.pnlHistory)
        Me.Controls.Add(Me.kbdr)
        Me.Controls.Add(Me.KryptonLabel2)
        Me.Controls.Add(Me.klblSuccessRate)
        Me.Controls.Add(Me.KryptonLabel1)
        Me.Controls.Add(Me.klblRunDate)
        Me.Controls.Add(Me.klblDescription)
        Me.Controls.Add(Me.klblVMInfo)
        Me.Controls.Add(Me.kbdrTop)
        Me.DoubleBuffered = True
        Me.Name = "ucVMRow"
        Me.Size = New System.Drawing.Size(796, 137)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents klblVMInfo As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents klblDescription As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents klblRunDate As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents KryptonLabel1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents ilStatus16 As System.Windows.Forms.ImageList
    Friend WithEvents KryptonLabel2 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents klblSuccessRate As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents kbdr As ComponentFactory.Krypton.Toolkit.KryptonBorderEdge
    Friend WithEvents pnlHistory As System.Windows.Forms.Panel
    Friend WithEvents klblChevron As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents klblStatus As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents kbdrTop As ComponentFactory.Krypton.Toolkit.KryptonBorderEdge
End Class
End Namespace
