Namespace Obmeno
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JobTreeJobRow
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(JobTreeJobRow))
        Me.il16 = New System.Windows.Forms.ImageList(Me.components)
        Me.klblJobName = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.klblChevron = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.klblDescription = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.pnlVMs = New System.Windows.Forms.Panel()
        Me.klblLastRun = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonLabel2 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.klblNextRun = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.klblStatus = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.kbdr = New ComponentFactory.Krypton.Toolkit.KryptonBorderEdge()
        Me.kbdrTop = New ComponentFactory.Krypton.Toolkit.KryptonBorderEdge()
        Me.SuspendLayout()
        '
        'il16
        '
        Me.il16.ImageStream = CType(resources.GetObject("il16.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.il16.TransparentColor = System.Drawing.Color.Transparent
        Me.il16.Images.SetKeyName(0, "User.png")
        Me.il16.Images.SetKeyName(1, "scheduledtask-3-16.png")
        Me.il16.Images.SetKeyName(2, "Locked.png")
        Me.il16.Images.SetKeyName(3, "scheduledtask-3-dark-16.png")
        Me.il16.Images.SetKeyName(4, "bullet-green.png")
        Me.il16.Images.SetKeyName(5, "run16.png")
        Me.il16.Images.SetKeyName(6, "tickstatus.png")
        Me.il16.Images.SetKeyName(7, "errorstatus.png")
        Me.il16.Images.SetKeyName(8, "info16.png")
        '
        'klblJobName
        '
        Me.klblJobName.AutoSize = False
        Me.klblJobName.Cursor = System.Windows.Forms.Cursors.Hand
        Me.klblJobName.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalPanel
        Me.klblJobName.Location = New System.Drawing.Point(22, 3)
        Me.klblJobName.Name = "klblJobName"
        Me.klblJobName.Size = New System.Drawing.Size(294, 20)
        Me.klblJobName.StateCommon.LongText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.klblJobName.TabIndex = 1
        Me.klblJobName.Values.ExtraText = "99 Vms"
        Me.klblJobName.Values.Image = CType(resources.GetObject("klblJobName.Values.Image"), System.Drawing.Image)
        Me.klblJobName.Values.Text = "KryptonLabel1"
        '
        'klblChevron
        '
        Me.klblChevron.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.ItalicPanel
        Me.klblChevron.Location = New System.Drawing.Point(1, 3)
        Me.klblChevron.Name = "klblChevron"
        Me.klblChevron.Size = New System.Drawing.Size(21, 20)
        Me.klblChevron.TabIndex = 8
        Me.klblChevron.Values.Text = "▼"
        '
        'klblDescription
        '
        Me.klblDescription.AutoSize = False
        Me.klblDescription.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.KeyTip
        Me.klblDescription.Location = New System.Drawing.Point(41, 26)
        Me.klblDescription.Name = "klblDescription"
        Me.klblDescription.Size = New System.Drawing.Size(444, 19)
        Me.klblDescription.StateCommon.ShortText.MultiLine = ComponentFactory.Krypton.Toolkit.InheritBool.[False]
        Me.klblDescription.StateCommon.ShortText.Trim = ComponentFactory.Krypton.Toolkit.PaletteTextTrim.EllipsisCharacter
        Me.klblDescription.TabIndex = 13
        Me.klblDescription.Values.Text = "KryptonLabel1fghdfghdfghdfghdfhg"
        '
        'pnlVMs
        '
        Me.pnlVMs.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlVMs.Location = New System.Drawing.Point(41, 51)
        Me.pnlVMs.Name = "pnlVMs"
        Me.pnlVMs.Size = New System.Drawing.Size(978, 53)
        Me.pnlVMs.TabIndex = 14
        '
        'klblLastRun
        '
        Me.klblLastRun.AutoSize = False
        Me.klblLastRun.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.KeyTip
        Me.klblLastRun.Location = New System.Drawing.Point(585, 4)
        Me.klblLastRun.Name = "klblLastRun"
        Me.klblLastRun.Size = New System.Drawing.Size(155, 20)
        Me.klblLastRun.StateCommon.ShortText.Trim = ComponentFactory.Krypton.Toolkit.PaletteTextTrim.EllipsisCharacter
        Me.klblLastRun.TabIndex = 15
        Me.klblLastRun.Values.Text = "KryptonLabel1"
        '
        'KryptonLabel1
        '
        Me.KryptonLabel1.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.SuperTip
        Me.KryptonLabel1.Location = New System.Drawing.Point(512, 3)
        Me.KryptonLabel1.Name = "KryptonLabel1"
        Me.KryptonLabel1.Size = New System.Drawing.Size(62, 26)
        Me.KryptonLabel1.TabIndex = 16
        Me.KryptonLabel1.Values.Text = "Last Run"
        '
        'KryptonLabel2
        '
        Me.KryptonLabel2.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.SuperTip
        Me.KryptonLabel2.Location = New System.Drawing.Point(512, 25)
        Me.KryptonLabel2.Name = "KryptonLabel2"
        Me.KryptonLabel2.Size = New System.Drawing.Size(67, 26)
        Me.KryptonLabel2.TabIndex = 18
        Me.KryptonLabel2.Values.Text = "Next Run"
        '
        'klblNextRun
        '
        Me.klblNextRun.AutoSize = False
        Me.klblNextRun.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.KeyTip
        Me.klblNextRun.Location = New System.Drawing.Point(585, 26)
        Me.klblNextRun.Name = "klblNextRun"
        Me.klblNextRun.Size = New System.Drawing.Size(155, 20)
        Me.klblNextRun.StateCommon.ShortText.Trim = ComponentFactory.Krypton.Toolkit.PaletteTextTrim.EllipsisCharacter
        Me.klblNextRun.TabIndex = 17
        Me.klblNextRun.Values.Text = "KryptonLabel1"
        '
        'klblStatus
        '
        Me.klblStatus.AutoSize = False
        Me.klblStatus.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.KeyTip
        Me.klblStatus.Location = New System.Drawing.Point(318, 3)
        Me.klblStatus.Name = "klblStatus"
        Me.klblStatus.Size = New System.Drawing.Size(169, 20)
        Me.klblStatus.StateCommon.ShortText.Trim = ComponentFactory.Krypton.Toolkit.PaletteTextTrim.EllipsisCharacter
        Me.klblStatus.TabIndex = 22
        Me.klblStatus.Values.Image = CType(resources.GetObject("klblStatus.Values.Image"), System.Drawing.Image)
        Me.klblStatus.Values.Text = "This job has never run."
        '
        'kbdr
        '
        Me.kbdr.AutoSize = False
        Me.kbdr.Dock = System.Windows.Forms.DockStyle.Left
        Me.kbdr.Location = New System.Drawing.Point(0, 0)
        Me.kbdr.Name = "kbdr"
        Me.kbdr.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.kbdr.Size = New System.Drawing.Size(3, 136)
        Me.kbdr.Text = "KryptonBorderEdge1"
        '
        'kbdrTop
        '
        Me.kbdrTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.kbdrTop.Location = New System.Drawing.Point(3, 0)
        Me.kbdrTop.Name = "kbdrTop"
        Me.kbdrTop.Size = New System.Drawing.Size(1019, 1)
        Me.kbdrTop.Text = "KryptonBorderEdge1"
        '
        'JobTreeJobRow
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.kbdrTop)
        Me.Controls.Add(Me.klblDescription)
        Me.Controls.Add(Me.kbdr)
        Me.Controls.Add(Me.klblStatus)
        Me.Controls.Add(Me.KryptonLabel2)
        Me.Controls.Add(Me.klblNextRun)
        Me.Controls.Add(Me.KryptonLabel1)
        Me.Controls.Add(Me.klblLastRun)
        Me.Controls.Add(Me.pnlVMs)
        Me.Controls.Add(Me.klblChevron)
        Me.Controls.Add(Me.klblJobName)
        Me.DoubleBuffered = True
        Me.Name = "JobTreeJobRow"
        Me.Size = New System.Drawing.Size(1022, 136)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents il16 As System.Windows.Forms.ImageList
    Friend WithEvents klblJobName As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents klblChevron As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents klblDescription As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents pnlVMs As System.Windows.Forms.Panel
    Friend WithEvents klblLastRun As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents KryptonLabel1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents KryptonLabel2 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents klblNextRun As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents klblStatus As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents kbdr As ComponentFactory.Krypton.Toolkit.KryptonBorderEdge
    Friend WithEvents kbdrTop As ComponentFactory.Krypton.Toolkit.KryptonBorderEdge
End Class
End Namespace
