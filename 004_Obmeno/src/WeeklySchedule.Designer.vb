Namespace Obmeno
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WeeklySchedule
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
        Me.chkFriday = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.chkSaturday = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.chkThursday = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.chkWednesday = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.chkTuesday = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.chkMonday = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.chkSunday = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.lblTimeType = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Label16 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.nudRecur = New ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown()
        Me.flpDays = New System.Windows.Forms.FlowLayoutPanel()
        Me.flpOccurance = New System.Windows.Forms.FlowLayoutPanel()
        Me.flpDays.SuspendLayout()
        Me.flpOccurance.SuspendLayout()
        Me.SuspendLayout()
        '
        'chkFriday
        '
        Me.chkFriday.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
        Me.chkFriday.Location = New System.Drawing.Point(3, 29)
        Me.chkFriday.Name = "chkFriday"
        Me.chkFriday.Size = New System.Drawing.Size(56, 20)
        Me.chkFriday.TabIndex = 18
        Me.chkFriday.Text = "Friday"
        Me.chkFriday.Values.Text = "Friday"
        '
        'chkSaturday
        '
        Me.chkSaturday.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
        Me.chkSaturday.Location = New System.Drawing.Point(65, 29)
        Me.chkSaturday.Name = "chkSaturday"
        Me.chkSaturday.Size = New System.Drawing.Size(71, 20)
        Me.chkSaturday.TabIndex = 17
        Me.chkSaturday.Text = "Saturday"
        Me.chkSaturday.Values.Text = "Saturday"
        '
        'chkThursday
        '
        Me.chkThursday.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
        Me.chkThursday.Location = New System.Drawing.Point(244, 3)
        Me.chkThursday.Name = "chkThursday"
        Me.chkThursday.Size = New System.Drawing.Size(73, 20)
        Me.chkThursday.TabIndex = 16
        Me.chkThursday.Text = "Thursday"
        Me.chkThursday.Values.Text = "Thursday"
        '
        'chkWednesday
        '
        Me.chkWednesday.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
        Me.chkWednesday.Location = New System.Drawing.Point(151, 3)
        Me.chkWednesday.Name = "chkWednesday"
        Me.chkWednesday.Size = New System.Drawing.Size(87, 20)
        Me.chkWednesday.TabIndex = 15
        Me.chkWednesday.Text = "Wednesday"
        Me.chkWednesday.Values.Text = "Wednesday"
        '
        'chkTuesday
        '
        Me.chkTuesday.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
        Me.chkTuesday.Location = New System.Drawing.Point(77, 3)
        Me.chkTuesday.Name = "chkTuesday"
        Me.chkTuesday.Size = New System.Drawing.Size(68, 20)
        Me.chkTuesday.TabIndex = 14
        Me.chkTuesday.Text = "Tuesday"
        Me.chkTuesday.Values.Text = "Tuesday"
        '
        'chkMonday
        '
        Me.chkMonday.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
        Me.chkMonday.Location = New System.Drawing.Point(3, 3)
        Me.chkMonday.Name = "chkMonday"
        Me.chkMonday.Size = New System.Drawing.Size(68, 20)
        Me.chkMonday.TabIndex = 13
        Me.chkMonday.Text = "Monday"
        Me.chkMonday.Values.Text = "Monday"
        '
        'chkSunday
        '
        Me.chkSunday.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
        Me.chkSunday.Location = New System.Drawing.Point(142, 29)
        Me.chkSunday.Name = "chkSunday"
        Me.chkSunday.Size = New System.Drawing.Size(64, 20)
        Me.chkSunday.TabIndex = 12
        Me.chkSunday.Text = "Sunday"
        Me.chkSunday.Values.Text = "Sunday"
        '
        'lblTimeType
        '
        Me.lblTimeType.Location = New System.Drawing.Point(173, 3)
        Me.lblTimeType.Name = "lblTimeType"
        Me.lblTimeType.Size = New System.Drawing.Size(64, 20)
        Me.lblTimeType.TabIndex = 48
        Me.lblTimeType.Values.Text = "weeks on:"
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(3, 3)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(74, 20)
        Me.Label16.TabIndex = 47
        Me.Label16.Values.Text = "Recur every"
        '
        'nudRecur
        '
        Me.nudRecur.Location = New System.Drawing.Point(83, 3)
        Me.nudRecur.Maximum = New Decimal(New Integer() {52, 0, 0, 0})
        Me.nudRecur.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudRecur.Name = "nudRecur"
        Me.nudRecur.Size = New System.Drawing.Size(84, 22)
        Me.nudRecur.TabIndex = 54
        Me.nudRecur.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'flpDays
        '
        Me.flpDays.Controls.Add(Me.chkMonday)
        Me.flpDays.Controls.Add(Me.chkTuesday)
        Me.flpDays.Controls.Add(Me.chkWednesday)
        Me.flpDays.Controls.Add(Me.chkThursday)
        Me.flpDays.Controls.Add(Me.chkFriday)
        Me.flpDays.Controls.Add(Me.chkSaturday)
        Me.flpDays.Controls.Add(Me.chkSunday)
        Me.flpDays.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flpDays.Location = New System.Drawing.Point(0, 28)
        Me.flpDays.Name = "flpDays"
        Me.flpDays.Size = New System.Drawing.Size(332, 57)
        Me.flpDays.TabIndex = 55
        '
        'flpOccurance
        '
        Me.flpOccurance.AutoSize = True
        Me.flpOccurance.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.flpOccurance.Controls.Add(Me.Label16)
        Me.flpOccurance.Controls.Add(Me.nudRecur)
        Me.flpOccurance.Controls.Add(Me.lblTimeType)
        Me.flpOccurance.Dock = System.Windows.Forms.DockStyle.Top
        Me.flpOccurance.Location = New System.Drawing.Point(0, 0)
        Me.flpOccurance.Name = "flpOccurance"
        Me.flpOccurance.Size = New System.Drawing.Size(332, 28)
        Me.flpOccurance.TabIndex = 56
        '
        'WeeklySchedule
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Controls.Add(Me.flpDays)
        Me.Controls.Add(Me.flpOccurance)
        Me.Name = "WeeklySchedule"
        Me.Size = New System.Drawing.Size(332, 85)
        Me.flpDays.ResumeLayout(False)
        Me.flpDays.PerformLayout()
        Me.flpOccurance.ResumeLayout(False)
        Me.flpOccurance.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkFriday As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Friend WithEvents chkSaturday As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Friend WithEvents chkThursday As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Friend WithEvents chkWednesday As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Friend WithEvents chkTuesday As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Friend WithEvents chkMonday As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Friend WithEvents chkSunday As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Friend WithEvents lblTimeType As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents Label16 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents nudRecur As ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown
    Friend WithEvents flpDays As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents flpOccurance As System.Windows.Forms.FlowLayoutPanel

End Class
End Namespace
