<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VMProgress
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
        Me.Label4 = New System.Windows.Forms.Label
        Me.lblRunTime = New System.Windows.Forms.Label
        Me.lblBackupSizeLabel = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.lblDownloaded = New System.Windows.Forms.Label
        Me.lblRate = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.Label19 = New System.Windows.Forms.Label
        Me.lblAvgRate = New System.Windows.Forms.Label
        Me.Label22 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblStatus = New System.Windows.Forms.Label
        Me.lblBackupSize = New System.Windows.Forms.Label
        Me.spcChart = New SuperPerformanceChart.SuperPerfChart
        Me.pbProgress = New System.Windows.Forms.ProgressBar
        Me.SuspendLayout()
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Segoe UI Semibold", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(0, 106)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(58, 15)
        Me.Label4.TabIndex = 12
        Me.Label4.Text = "Run Time"
        '
        'lblRunTime
        '
        Me.lblRunTime.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblRunTime.AutoSize = True
        Me.lblRunTime.Location = New System.Drawing.Point(72, 107)
        Me.lblRunTime.Name = "lblRunTime"
        Me.lblRunTime.Size = New System.Drawing.Size(27, 13)
        Me.lblRunTime.TabIndex = 13
        Me.lblRunTime.Text = "N/A"
        '
        'lblBackupSizeLabel
        '
        Me.lblBackupSizeLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblBackupSizeLabel.AutoSize = True
        Me.lblBackupSizeLabel.Font = New System.Drawing.Font("Segoe UI Semibold", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBackupSizeLabel.Location = New System.Drawing.Point(322, 124)
        Me.lblBackupSizeLabel.Name = "lblBackupSizeLabel"
        Me.lblBackupSizeLabel.Size = New System.Drawing.Size(71, 15)
        Me.lblBackupSizeLabel.TabIndex = 16
        Me.lblBackupSizeLabel.Text = "Backup Size"
        '
        'Label13
        '
        Me.Label13.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Segoe UI Semibold", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(322, 106)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(66, 15)
        Me.Label13.TabIndex = 18
        Me.Label13.Text = "Transferred"
        '
        'lblDownloaded
        '
        Me.lblDownloaded.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDownloaded.AutoSize = True
        Me.lblDownloaded.Location = New System.Drawing.Point(414, 107)
        Me.lblDownloaded.Name = "lblDownloaded"
        Me.lblDownloaded.Size = New System.Drawing.Size(27, 13)
        Me.lblDownloaded.TabIndex = 19
        Me.lblDownloaded.Text = "N/A"
        '
        'lblRate
        '
        Me.lblRate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblRate.AutoSize = True
        Me.lblRate.BackColor = System.Drawing.Color.Transparent
        Me.lblRate.Location = New System.Drawing.Point(125, 125)
        Me.lblRate.Name = "lblRate"
        Me.lblRate.Size = New System.Drawing.Size(27, 13)
        Me.lblRate.TabIndex = 21
        Me.lblRate.Text = "N/A"
        '
        'Label17
        '
        Me.Label17.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Segoe UI Semibold", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(0, 124)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(30, 15)
        Me.Label17.TabIndex = 20
        Me.Label17.Text = "Rate"
        '
        'Label19
        '
        Me.Label19.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.Location = New System.Drawing.Point(72, 124)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(47, 15)
        Me.Label19.TabIndex = 28
        Me.Label19.Text = "Current"
        '
        'lblAvgRate
        '
        Me.lblAvgRate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblAvgRate.AutoSize = True
        Me.lblAvgRate.Location = New System.Drawing.Point(244, 125)
        Me.lblAvgRate.Name = "lblAvgRate"
        Me.lblAvgRate.Size = New System.Drawing.Size(27, 13)
        Me.lblAvgRate.TabIndex = 29
        Me.lblAvgRate.Text = "N/A"
        '
        'Label22
        '
        Me.Label22.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label22.AutoSize = True
        Me.Label22.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.Location = New System.Drawing.Point(191, 124)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(51, 15)
        Me.Label22.TabIndex = 30
        Me.Label22.Text = "Average"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Segoe UI Semibold", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(40, 15)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "Status"
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Location = New System.Drawing.Point(69, 1)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(27, 13)
        Me.lblStatus.TabIndex = 15
        Me.lblStatus.Text = "N/A"
        '
        'lblBackupSize
        '
        Me.lblBackupSize.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblBackupSize.AutoSize = True
        Me.lblBackupSize.Location = New System.Drawing.Point(414, 125)
        Me.lblBackupSize.Name = "lblBackupSize"
        Me.lblBackupSize.Size = New System.Drawing.Size(27, 13)
        Me.lblBackupSize.TabIndex = 17
        Me.lblBackupSize.Text = "N/A"
        '
        'spcChart
        '
        Me.spcChart.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.spcChart.AntiAliasing = True
        Me.spcChart.BorderStyle = System.Windows.Forms.Border3DStyle.Flat
        Me.spcChart.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World)
        Me.spcChart.Location = New System.Drawing.Point(0, 18)
        Me.spcChart.MaxValues = 2048
        Me.spcChart.Name = "spcChart"
        Me.spcChart.Progress = 89
        Me.spcChart.ScaleAllSeries = False
        Me.spcChart.Size = New System.Drawing.Size(486, 68)
        Me.spcChart.TabIndex = 1
        Me.spcChart.TimerInterval = 100
        Me.spcChart.TimerMode = SuperPerformanceChart.TimerMode.Disabled
        Me.spcChart.ValueSpacing = 5
        '
        'pbProgress
        '
        Me.pbProgress.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbProgress.BackColor = System.Drawing.Color.White
        Me.pbProgress.Location = New System.Drawing.Point(0, 86)
        Me.pbProgress.Name = "pbProgress"
        Me.pbProgress.Size = New System.Drawing.Size(486, 17)
        Me.pbProgress.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.pbProgress.TabIndex = 73
        '
        'VMProgress
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.pbProgress)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.lblRunTime)
        Me.Controls.Add(Me.Label22)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.lblAvgRate)
        Me.Controls.Add(Me.lblBackupSizeLabel)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.spcChart)
        Me.Controls.Add(Me.lblBackupSize)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.lblDownloaded)
        Me.Controls.Add(Me.lblRate)
        Me.Controls.Add(Me.Label17)
        Me.MinimumSize = New System.Drawing.Size(425, 95)
        Me.Name = "VMProgress"
        Me.Size = New System.Drawing.Size(486, 141)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblRunTime As System.Windows.Forms.Label
    Friend WithEvents lblBackupSizeLabel As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents lblDownloaded As System.Windows.Forms.Label
    Friend WithEvents lblRate As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents spcChart As SuperPerformanceChart.SuperPerfChart
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents lblAvgRate As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents lblBackupSize As System.Windows.Forms.Label
    Friend WithEvents pbProgress As System.Windows.Forms.ProgressBar

End Class
