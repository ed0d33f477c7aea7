Namespace Obmeno
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DailySchedule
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
        Me.lblTimeType = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Label16 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.nudRecur = New ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown()
        Me.flpOccurs = New System.Windows.Forms.FlowLayoutPanel()
        Me.flpOccurs.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblTimeType
        '
        Me.lblTimeType.Location = New System.Drawing.Point(173, 3)
        Me.lblTimeType.Name = "lblTimeType"
        Me.lblTimeType.Size = New System.Drawing.Size(35, 20)
        Me.lblTimeType.TabIndex = 51
        Me.lblTimeType.Values.Text = "days"
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(3, 3)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(74, 20)
        Me.Label16.TabIndex = 50
        Me.Label16.Values.Text = "Recur every"
        '
        'nudRecur
        '
        Me.nudRecur.Location = New System.Drawing.Point(83, 3)
        Me.nudRecur.Maximum = New Decimal(New Integer() {365, 0, 0, 0})
        Me.nudRecur.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudRecur.Name = "nudRecur"
        Me.nudRecur.Size = New System.Drawing.Size(84, 22)
        Me.nudRecur.TabIndex = 53
        Me.nudRecur.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'flpOccurs
        '
        Me.flpOccurs.Controls.Add(Me.Label16)
        Me.flpOccurs.Controls.Add(Me.nudRecur)
        Me.flpOccurs.Controls.Add(Me.lblTimeType)
        Me.flpOccurs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flpOccurs.Location = New System.Drawing.Point(0, 0)
        Me.flpOccurs.Name = "flpOccurs"
        Me.flpOccurs.Size = New System.Drawing.Size(217, 29)
        Me.flpOccurs.TabIndex = 54
        '
        'DailySchedule
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.flpOccurs)
        Me.Name = "DailySchedule"
        Me.Size = New System.Drawing.Size(217, 29)
        Me.flpOccurs.ResumeLayout(False)
        Me.flpOccurs.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblTimeType As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents Label16 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents nudRecur As ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown
    Friend WithEvents flpOccurs As System.Windows.Forms.FlowLayoutPanel

End Class
End Namespace
