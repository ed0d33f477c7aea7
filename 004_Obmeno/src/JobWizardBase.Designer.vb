Namespace Obmeno
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JobWizardBase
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
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.BarberPoleProgressPainter1 = New ProgressODoom.BarberPoleProgressPainter()
        Me.pb = New System.Windows.Forms.ProgressBar()
        Me.pnlWorking = New System.Windows.Forms.Panel()
        Me.lblPleaseWait = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.pnlWorking.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(209, Byte), Integer))
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(430, 10)
        Me.Panel1.TabIndex = 19
        '
        'BarberPoleProgressPainter1
        '
        Me.BarberPoleProgressPainter1.Color = System.Drawing.Color.FromArgb(CType(CType(226, Byte), Integer), CType(CType(138, Byte), Integer), CType(CType(78, Byte), Integer))
        Me.BarberPoleProgressPainter1.GlossPainter = Nothing
        Me.BarberPoleProgressPainter1.ProgressBorderPainter = Nothing
        '
        'pb
        '
        Me.pb.BackColor = System.Drawing.Color.White
        Me.pb.Location = New System.Drawing.Point(3, 31)
        Me.pb.Name = "pb"
        Me.pb.Size = New System.Drawing.Size(307, 23)
        Me.pb.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.pb.TabIndex = 0
        '
        'pnlWorking
        '
        Me.pnlWorking.BackColor = System.Drawing.Color.White
        Me.pnlWorking.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlWorking.Controls.Add(Me.lblPleaseWait)
        Me.pnlWorking.Controls.Add(Me.pb)
        Me.pnlWorking.Location = New System.Drawing.Point(103, 185)
        Me.pnlWorking.Name = "pnlWorking"
        Me.pnlWorking.Size = New System.Drawing.Size(315, 64)
        Me.pnlWorking.TabIndex = 22
        '
        'lblPleaseWait
        '
        Me.lblPleaseWait.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.GroupBoxCaption
        Me.lblPleaseWait.Location = New System.Drawing.Point(3, 3)
        Me.lblPleaseWait.Name = "lblPleaseWait"
        Me.lblPleaseWait.Size = New System.Drawing.Size(80, 26)
        Me.lblPleaseWait.TabIndex = 1
        Me.lblPleaseWait.Values.Text = "Please Wait"
        '
        'JobWizardBase
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(430, 319)
        Me.Controls.Add(Me.pnlWorking)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "JobWizardBase"
        Me.Text = "WizardBase"
        Me.pnlWorking.ResumeLayout(False)
        Me.pnlWorking.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents BarberPoleProgressPainter1 As ProgressODoom.BarberPoleProgressPainter
    Friend WithEvents pb As ProgressBar
    Friend WithEvents pnlWorking As Panel
    Friend WithEvents lblPleaseWait As ComponentFactory.Krypton.Toolkit.KryptonLabel
End Class
End Namespace
