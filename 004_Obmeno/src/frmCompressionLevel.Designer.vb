Namespace Obmeno
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCompressionLevel
    Inherits System.Windows.Forms.Form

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCompressionLevel))
        Me.Label30 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Label28 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Label27 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Label26 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Label20 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Label19 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Label18 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Label17 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Label16 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Label9 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Label8 = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.Label2 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblMaxCompression = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.tbCompression = New ComponentFactory.Krypton.Toolkit.KryptonTrackBar()
        Me.lblCompression = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.pnlFooter = New System.Windows.Forms.Panel()
        Me.cmdClose = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.pnlFooter.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label30
        '
        Me.Label30.Location = New System.Drawing.Point(83, 90)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(17, 20)
        Me.Label30.TabIndex = 100
        Me.Label30.Values.Text = "0"
        '
        'Label28
        '
        Me.Label28.Location = New System.Drawing.Point(481, 90)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(17, 20)
        Me.Label28.TabIndex = 99
        Me.Label28.Values.Text = "9"
        '
        'Label27
        '
        Me.Label27.Location = New System.Drawing.Point(437, 90)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(17, 20)
        Me.Label27.TabIndex = 98
        Me.Label27.Values.Text = "8"
        '
        'Label26
        '
        Me.Label26.Location = New System.Drawing.Point(392, 90)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(17, 20)
        Me.Label26.TabIndex = 97
        Me.Label26.Values.Text = "7"
        '
        'Label20
        '
        Me.Label20.Location = New System.Drawing.Point(348, 90)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(17, 20)
        Me.Label20.TabIndex = 96
        Me.Label20.Values.Text = "6"
        '
        'Label19
        '
        Me.Label19.Location = New System.Drawing.Point(304, 90)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(17, 20)
        Me.Label19.TabIndex = 95
        Me.Label19.Values.Text = "5"
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(261, 90)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(17, 20)
        Me.Label18.TabIndex = 94
        Me.Label18.Values.Text = "4"
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(216, 90)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(17, 20)
        Me.Label17.TabIndex = 93
        Me.Label17.Values.Text = "3"
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(171, 90)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(17, 20)
        Me.Label16.TabIndex = 92
        Me.Label16.Values.Text = "2"
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(127, 90)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(17, 20)
        Me.Label9.TabIndex = 91
        Me.Label9.Values.Text = "1"
        '
        'Label8
        '
        Me.Label8.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label8.AutoSize = False
        Me.Label8.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Italic)
        Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(91, Byte), Integer))
        Me.Label8.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.ItalicControl
        Me.Label8.Location = New System.Drawing.Point(28, 128)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(472, 130)
        Me.Label8.Text = resources.GetString("Label8.Text")
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(28, 38)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(40, 20)
        Me.Label2.TabIndex = 89
        Me.Label2.Values.Text = "None"
        '
        'lblMaxCompression
        '
        Me.lblMaxCompression.Location = New System.Drawing.Point(367, 38)
        Me.lblMaxCompression.Name = "lblMaxCompression"
        Me.lblMaxCompression.Size = New System.Drawing.Size(143, 20)
        Me.lblMaxCompression.TabIndex = 88
        Me.lblMaxCompression.Values.Text = "<-- Faster      Slower -->"
        '
        'tbCompression
        '
        Me.tbCompression.AutoSize = False
        Me.tbCompression.BackStyle = CType(19, ComponentFactory.Krypton.Toolkit.PaletteBackStyle)
        Me.tbCompression.DrawBackground = True
        Me.tbCompression.LargeChange = 1
        Me.tbCompression.Location = New System.Drawing.Point(31, 58)
        Me.tbCompression.Maximum = 9
        Me.tbCompression.Minimum = -1
        Me.tbCompression.Name = "tbCompression"
        Me.tbCompression.Size = New System.Drawing.Size(469, 29)
        Me.tbCompression.TabIndex = 87
        Me.tbCompression.Value = 6
        '
        'lblCompression
        '
        Me.lblCompression.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCompression.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldControl
        Me.lblCompression.Location = New System.Drawing.Point(12, 9)
        Me.lblCompression.Name = "lblCompression"
        Me.lblCompression.Size = New System.Drawing.Size(175, 20)
        Me.lblCompression.TabIndex = 101
        Me.lblCompression.Values.Text = "Choose a Compression Level"
        '
        'pnlFooter
        '
        Me.pnlFooter.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(209, Byte), Integer))
        Me.pnlFooter.Controls.Add(Me.cmdClose)
        Me.pnlFooter.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlFooter.Location = New System.Drawing.Point(0, 261)
        Me.pnlFooter.Name = "pnlFooter"
        Me.pnlFooter.Padding = New System.Windows.Forms.Padding(3)
        Me.pnlFooter.Size = New System.Drawing.Size(522, 45)
        Me.pnlFooter.TabIndex = 102
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdClose.Location = New System.Drawing.Point(420, 14)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(90, 25)
        Me.cmdClose.TabIndex = 2
        Me.cmdClose.Values.Text = "Confirm"
        '
        'frmCompressionLevel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(522, 306)
        Me.Controls.Add(Me.pnlFooter)
        Me.Controls.Add(Me.lblCompression)
        Me.Controls.Add(Me.Label30)
        Me.Controls.Add(Me.Label28)
        Me.Controls.Add(Me.Label27)
        Me.Controls.Add(Me.Label26)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lblMaxCompression)
        Me.Controls.Add(Me.tbCompression)
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmCompressionLevel"
        Me.Text = "Compression Level"
        Me.pnlFooter.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label30 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents Label28 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents Label27 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents Label26 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents Label20 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents Label19 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents Label18 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents Label17 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents Label16 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents Label9 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents Label8 As ComponentFactory.Krypton.Toolkit.KryptonWrapLabel
    Friend WithEvents Label2 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents lblMaxCompression As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents tbCompression As ComponentFactory.Krypton.Toolkit.KryptonTrackBar
    Friend WithEvents lblCompression As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents pnlFooter As System.Windows.Forms.Panel
    Friend WithEvents cmdClose As ComponentFactory.Krypton.Toolkit.KryptonButton
End Class
End Namespace
