Namespace Obmeno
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
        Me.Label4 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblRunTime = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblDownloaded = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblRate = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Label17 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Label19 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblAvgRate = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Label22 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblBackupSize = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.pbProgress = New System.Windows.Forms.ProgressBar()
        Me.lblETA = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.spcChart = New SuperPerformanceChart.SuperPerfChart()
        Me.Label2 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Label3 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Label5 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblStored = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblTransferred = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.tlpStats = New System.Windows.Forms.TableLayoutPanel()
        Me.tlpTop = New System.Windows.Forms.TableLayoutPanel()
        Me.Label1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblStatus = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.tlpStats.SuspendLayout()
        Me.tlpTop.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Segoe UI Semibold", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalPanel
        Me.Label4.Location = New System.Drawing.Point(4, 9)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(62, 20)
        Me.Label4.TabIndex = 12
        Me.Label4.Values.Text = "Duration"
        '
        'lblRunTime
        '
        Me.lblRunTime.Location = New System.Drawing.Point(73, 36)
        Me.lblRunTime.Name = "lblRunTime"
        Me.lblRunTime.Size = New System.Drawing.Size(33, 20)
        Me.lblRunTime.TabIndex = 13
        Me.lblRunTime.Values.Text = "N/A"
        '
        'lblDownloaded
        '
        Me.lblDownloaded.Location = New System.Drawing.Point(303, 36)
        Me.lblDownloaded.Name = "lblDownloaded"
        Me.lblDownloaded.Size = New System.Drawing.Size(33, 20)
        Me.lblDownloaded.TabIndex = 19
        Me.lblDownloaded.Values.Text = "N/A"
        '
        'lblRate
        '
        Me.lblRate.Location = New System.Drawing.Point(178, 36)
        Me.lblRate.Name = "lblRate"
        Me.lblRate.Size = New System.Drawing.Size(33, 20)
        Me.lblRate.TabIndex = 21
        Me.lblRate.Values.Text = "N/A"
        '
        'Label17
        '
        Me.Label17.Font = New System.Drawing.Font("Segoe UI Semibold", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalPanel
        Me.Label17.Location = New System.Drawing.Point(113, 9)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(37, 20)
        Me.Label17.TabIndex = 20
        Me.Label17.Values.Text = "Rate"
        '
        'Label19
        '
        Me.Label19.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalPanel
        Me.Label19.Location = New System.Drawing.Point(113, 36)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(54, 20)
        Me.Label19.TabIndex = 28
        Me.Label19.Values.Text = "Current"
        '
        'lblAvgRate
        '
        Me.lblAvgRate.Location = New System.Drawing.Point(178, 63)
        Me.lblAvgRate.Name = "lblAvgRate"
        Me.lblAvgRate.Size = New System.Drawing.Size(33, 20)
        Me.lblAvgRate.TabIndex = 29
        Me.lblAvgRate.Values.Text = "N/A"
        '
        'Label22
        '
        Me.Label22.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalPanel
        Me.Label22.Location = New System.Drawing.Point(113, 63)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(58, 20)
        Me.Label22.TabIndex = 30
        Me.Label22.Values.Text = "Average"
        '
        'lblBackupSize
        '
        Me.lblBackupSize.Location = New System.Drawing.Point(303, 63)
        Me.lblBackupSize.Name = "lblBackupSize"
        Me.lblBackupSize.Size = New System.Drawing.Size(33, 20)
        Me.lblBackupSize.TabIndex = 17
        Me.lblBackupSize.Values.Text = "N/A"
        '
        'pbProgress
        '
        Me.pbProgress.BackColor = System.Drawing.Color.White
        Me.pbProgress.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pbProgress.Location = New System.Drawing.Point(0, 275)
        Me.pbProgress.Name = "pbProgress"
        Me.pbProgress.Size = New System.Drawing.Size(486, 17)
        Me.pbProgress.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.pbProgress.TabIndex = 73
        '
        'lblETA
        '
        Me.lblETA.Location = New System.Drawing.Point(73, 63)
        Me.lblETA.Name = "lblETA"
        Me.lblETA.Size = New System.Drawing.Size(33, 20)
        Me.lblETA.TabIndex = 75
        Me.lblETA.Values.Text = "N/A"
        '
        'spcChart
        '
        Me.spcChart.AntiAliasing = True
        Me.spcChart.BorderStyle = System.Windows.Forms.Border3DStyle.Flat
        Me.spcChart.Dock = System.Windows.Forms.DockStyle.Fill
        Me.spcChart.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World)
        Me.spcChart.Location = New System.Drawing.Point(0, 34)
        Me.spcChart.MaxValues = 2048
        Me.spcChart.Name = "spcChart"
        Me.spcChart.Progress = 89
        Me.spcChart.ScaleAllSeries = False
        Me.spcChart.Size = New System.Drawing.Size(486, 241)
        Me.spcChart.TabIndex = 1
        Me.spcChart.TimerInterval = 100
        Me.spcChart.TimerMode = SuperPerformanceChart.TimerMode.Disabled
        Me.spcChart.ValueSpacing = 5
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalPanel
        Me.Label2.Location = New System.Drawing.Point(4, 63)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(60, 20)
        Me.Label2.TabIndex = 77
        Me.Label2.Values.Text = "Estimate"
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalPanel
        Me.Label3.Location = New System.Drawing.Point(4, 36)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(54, 20)
        Me.Label3.TabIndex = 76
        Me.Label3.Values.Text = "Current"
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Segoe UI Semibold", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalPanel
        Me.Label5.Location = New System.Drawing.Point(218, 9)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(38, 20)
        Me.Label5.TabIndex = 78
        Me.Label5.Values.Text = "Data"
        '
        'lblStored
        '
        Me.lblStored.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStored.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalPanel
        Me.lblStored.Location = New System.Drawing.Point(218, 63)
        Me.lblStored.Name = "lblStored"
        Me.lblStored.Size = New System.Drawing.Size(49, 20)
        Me.lblStored.TabIndex = 80
        Me.lblStored.Values.Text = "Stored"
        '
        'lblTransferred
        '
        Me.lblTransferred.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTransferred.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalPanel
        Me.lblTransferred.Location = New System.Drawing.Point(218, 36)
        Me.lblTransferred.Name = "lblTransferred"
        Me.lblTransferred.Size = New System.Drawing.Size(78, 20)
        Me.lblTransferred.TabIndex = 79
        Me.lblTransferred.Values.Text = "Transferred"
        '
        'tlpStats
        '
        Me.tlpStats.AutoSize = True
        Me.tlpStats.CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.[Single]
        Me.tlpStats.ColumnCount = 6
        Me.tlpStats.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpStats.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpStats.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpStats.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpStats.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpStats.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpStats.Controls.Add(Me.Label4, 0, 0)
        Me.tlpStats.Controls.Add(Me.lblStored, 4, 2)
        Me.tlpStats.Controls.Add(Me.Label17, 2, 0)
        Me.tlpStats.Controls.Add(Me.Label5, 4, 0)
        Me.tlpStats.Controls.Add(Me.lblETA, 1, 2)
        Me.tlpStats.Controls.Add(Me.lblBackupSize, 5, 2)
        Me.tlpStats.Controls.Add(Me.Label2, 0, 2)
        Me.tlpStats.Controls.Add(Me.lblDownloaded, 5, 1)
        Me.tlpStats.Controls.Add(Me.Label22, 2, 2)
        Me.tlpStats.Controls.Add(Me.lblAvgRate, 3, 2)
        Me.tlpStats.Controls.Add(Me.Label3, 0, 1)
        Me.tlpStats.Controls.Add(Me.lblRunTime, 1, 1)
        Me.tlpStats.Controls.Add(Me.Label19, 2, 1)
        Me.tlpStats.Controls.Add(Me.lblRate, 3, 1)
        Me.tlpStats.Controls.Add(Me.lblTransferred, 4, 1)
        Me.tlpStats.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.tlpStats.Location = New System.Drawing.Point(0, 292)
        Me.tlpStats.Name = "tlpStats"
        Me.tlpStats.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.tlpStats.RowCount = 3
        Me.tlpStats.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpStats.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpStats.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpStats.Size = New System.Drawing.Size(486, 87)
        Me.tlpStats.TabIndex = 81
        '
        'tlpTop
        '
        Me.tlpTop.AutoSize = True
        Me.tlpTop.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.tlpTop.ColumnCount = 2
        Me.tlpTop.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpTop.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpTop.Controls.Add(Me.Label1, 0, 0)
        Me.tlpTop.Controls.Add(Me.lblStatus, 1, 0)
        Me.tlpTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.tlpTop.Location = New System.Drawing.Point(0, 0)
        Me.tlpTop.Name = "tlpTop"
        Me.tlpTop.Padding = New System.Windows.Forms.Padding(0, 3, 0, 5)
        Me.tlpTop.RowCount = 1
        Me.tlpTop.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpTop.Size = New System.Drawing.Size(486, 34)
        Me.tlpTop.TabIndex = 82
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Segoe UI Semibold", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(3, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(44, 20)
        Me.Label1.TabIndex = 14
        Me.Label1.Values.Text = "Status"
        '
        'lblStatus
        '
        Me.lblStatus.Location = New System.Drawing.Point(53, 6)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(33, 20)
        Me.lblStatus.TabIndex = 15
        Me.lblStatus.Values.Text = "N/A"
        '
        'VMProgress
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.spcChart)
        Me.Controls.Add(Me.tlpTop)
        Me.Controls.Add(Me.pbProgress)
        Me.Controls.Add(Me.tlpStats)
        Me.MinimumSize = New System.Drawing.Size(425, 95)
        Me.Name = "VMProgress"
        Me.Size = New System.Drawing.Size(486, 379)
        Me.tlpStats.ResumeLayout(False)
        Me.tlpStats.PerformLayout()
        Me.tlpTop.ResumeLayout(False)
        Me.tlpTop.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label4 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents lblRunTime As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents lblDownloaded As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents lblRate As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents Label17 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents spcChart As SuperPerformanceChart.SuperPerfChart
    Friend WithEvents Label19 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents lblAvgRate As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents Label22 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents lblBackupSize As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents pbProgress As System.Windows.Forms.ProgressBar
    Friend WithEvents lblETA As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents Label2 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents Label3 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents Label5 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents lblStored As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents lblTransferred As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents tlpStats As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents tlpTop As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents lblStatus As ComponentFactory.Krypton.Toolkit.KryptonLabel

End Class
End Namespace
