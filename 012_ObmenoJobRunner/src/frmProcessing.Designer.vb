<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmProcessing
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmProcessing))
        Me.wiz = New AeroWizard.WizardControl()
        Me.wpProc = New AeroWizard.WizardPage()
        Me.ucVMProgress = New Global.Obmeno.VMProgress()
        Me.lblCurrent = New WindowsFormsAero.LabeledDivider()
        Me.pnlSep = New System.Windows.Forms.Panel()
        Me.pbOverallProgress = New System.Windows.Forms.ProgressBar()
        Me.spcChart = New SuperPerformanceChart.SuperPerfChart()
        Me.LabeledDivider1 = New WindowsFormsAero.LabeledDivider()
        Me.pnlTop = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblJobName = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.lblRunMode = New System.Windows.Forms.Label()
        Me.wpResults = New AeroWizard.WizardPage()
        Me.txtResults = New System.Windows.Forms.TextBox()
        Me.lnkToLog = New System.Windows.Forms.LinkLabel()
        Me.niNotifyIcon = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.pcCPU = New System.Diagnostics.PerformanceCounter()
        CType(Me.wiz, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.wpProc.SuspendLayout()
        Me.pnlTop.SuspendLayout()
        Me.wpResults.SuspendLayout()
        CType(Me.pcCPU, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'wiz
        '
        Me.wiz.CancelButtonText = "Abort"
        Me.wiz.Location = New System.Drawing.Point(0, 0)
        Me.wiz.Name = "wiz"
        Me.wiz.Pages.Add(Me.wpProc)
        Me.wiz.Pages.Add(Me.wpResults)
        Me.wiz.Size = New System.Drawing.Size(609, 513)
        Me.wiz.TabIndex = 0
        Me.wiz.Title = "Backup Job Runner"
        Me.wiz.TitleIcon = CType(resources.GetObject("wiz.TitleIcon"), System.Drawing.Icon)
        '
        'wpProc
        '
        Me.wpProc.AllowNext = False
        Me.wpProc.Controls.Add(Me.ucVMProgress)
        Me.wpProc.Controls.Add(Me.lblCurrent)
        Me.wpProc.Controls.Add(Me.pnlSep)
        Me.wpProc.Controls.Add(Me.pbOverallProgress)
        Me.wpProc.Controls.Add(Me.spcChart)
        Me.wpProc.Controls.Add(Me.LabeledDivider1)
        Me.wpProc.Controls.Add(Me.pnlTop)
        Me.wpProc.Name = "wpProc"
        Me.wpProc.ShowNext = False
        Me.wpProc.Size = New System.Drawing.Size(562, 358)
        Me.wpProc.TabIndex = 0
        Me.wpProc.Text = "Processing Job"
        '
        'ucVMProgress
        '
        Me.ucVMProgress.BackColor = System.Drawing.Color.White
        Me.ucVMProgress.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ucVMProgress.Job = Nothing
        Me.ucVMProgress.Location = New System.Drawing.Point(0, 158)
        Me.ucVMProgress.MinimumSize = New System.Drawing.Size(425, 95)
        Me.ucVMProgress.Name = "ucVMProgress"
        Me.ucVMProgress.Size = New System.Drawing.Size(562, 200)
        Me.ucVMProgress.TabIndex = 1
        '
        'lblCurrent
        '
        Me.lblCurrent.DividerColor = System.Drawing.Color.FromArgb(CType(CType(176, Byte), Integer), CType(CType(191, Byte), Integer), CType(CType(222, Byte), Integer))
        Me.lblCurrent.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblCurrent.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCurrent.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(170, Byte), Integer))
        Me.lblCurrent.Location = New System.Drawing.Point(0, 136)
        Me.lblCurrent.Name = "lblCurrent"
        Me.lblCurrent.Size = New System.Drawing.Size(562, 22)
        Me.lblCurrent.TabIndex = 27
        Me.lblCurrent.Text = "Current Virtual Machine"
        '
        'pnlSep
        '
        Me.pnlSep.BackColor = System.Drawing.Color.Transparent
        Me.pnlSep.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlSep.Location = New System.Drawing.Point(0, 126)
        Me.pnlSep.Name = "pnlSep"
        Me.pnlSep.Size = New System.Drawing.Size(562, 10)
        Me.pnlSep.TabIndex = 1
        '
        'pbOverallProgress
        '
        Me.pbOverallProgress.BackColor = System.Drawing.Color.White
        Me.pbOverallProgress.Dock = System.Windows.Forms.DockStyle.Top
        Me.pbOverallProgress.Location = New System.Drawing.Point(0, 109)
        Me.pbOverallProgress.Name = "pbOverallProgress"
        Me.pbOverallProgress.Size = New System.Drawing.Size(562, 17)
        Me.pbOverallProgress.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.pbOverallProgress.TabIndex = 72
        '
        'spcChart
        '
        Me.spcChart.AntiAliasing = True
        Me.spcChart.BorderStyle = System.Windows.Forms.Border3DStyle.Flat
        Me.spcChart.Dock = System.Windows.Forms.DockStyle.Top
        Me.spcChart.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World)
        Me.spcChart.Location = New System.Drawing.Point(0, 70)
        Me.spcChart.MaxValues = CType(2048, Long)
        Me.spcChart.Name = "spcChart"
        Me.spcChart.Progress = CType(89, Long)
        Me.spcChart.ScaleAllSeries = False
        Me.spcChart.Size = New System.Drawing.Size(562, 39)
        Me.spcChart.TabIndex = 71
        Me.spcChart.TimerInterval = CType(100, Long)
        Me.spcChart.TimerMode = SuperPerformanceChart.TimerMode.Auto
        Me.spcChart.ValueSpacing = CType(5, Long)
        '
        'LabeledDivider1
        '
        Me.LabeledDivider1.DividerColor = System.Drawing.Color.FromArgb(CType(CType(176, Byte), Integer), CType(CType(191, Byte), Integer), CType(CType(222, Byte), Integer))
        Me.LabeledDivider1.Dock = System.Windows.Forms.DockStyle.Top
        Me.LabeledDivider1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabeledDivider1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(170, Byte), Integer))
        Me.LabeledDivider1.Location = New System.Drawing.Point(0, 47)
        Me.LabeledDivider1.Name = "LabeledDivider1"
        Me.LabeledDivider1.Size = New System.Drawing.Size(562, 23)
        Me.LabeledDivider1.TabIndex = 1
        Me.LabeledDivider1.Text = "Overall"
        '
        'pnlTop
        '
        Me.pnlTop.Controls.Add(Me.Label1)
        Me.pnlTop.Controls.Add(Me.lblJobName)
        Me.pnlTop.Controls.Add(Me.Label3)
        Me.pnlTop.Controls.Add(Me.lblDescription)
        Me.pnlTop.Controls.Add(Me.Label8)
        Me.pnlTop.Controls.Add(Me.lblRunMode)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(562, 47)
        Me.pnlTop.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(-3, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(62, 15)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Job Name"
        '
        'lblJobName
        '
        Me.lblJobName.AutoSize = True
        Me.lblJobName.Location = New System.Drawing.Point(73, 0)
        Me.lblJobName.Name = "lblJobName"
        Me.lblJobName.Size = New System.Drawing.Size(60, 15)
        Me.lblJobName.TabIndex = 9
        Me.lblJobName.Text = "Job Name"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(-3, 19)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(71, 15)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "Description"
        '
        'lblDescription
        '
        Me.lblDescription.AutoSize = True
        Me.lblDescription.Location = New System.Drawing.Point(73, 19)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(88, 15)
        Me.lblDescription.TabIndex = 11
        Me.lblDescription.Text = "Job Description"
        '
        'Label8
        '
        Me.Label8.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(414, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(64, 15)
        Me.Label8.TabIndex = 22
        Me.Label8.Text = "Run Mode"
        '
        'lblRunMode
        '
        Me.lblRunMode.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblRunMode.AutoSize = True
        Me.lblRunMode.Location = New System.Drawing.Point(490, 0)
        Me.lblRunMode.Name = "lblRunMode"
        Me.lblRunMode.Size = New System.Drawing.Size(62, 15)
        Me.lblRunMode.TabIndex = 23
        Me.lblRunMode.Text = "Run Mode"
        '
        'wpResults
        '
        Me.wpResults.AllowBack = False
        Me.wpResults.Controls.Add(Me.txtResults)
        Me.wpResults.Controls.Add(Me.lnkToLog)
        Me.wpResults.Name = "wpResults"
        Me.wpResults.ShowNext = False
        Me.wpResults.Size = New System.Drawing.Size(563, 265)
        Me.wpResults.TabIndex = 1
        Me.wpResults.Text = "Results"
        '
        'txtResults
        '
        Me.txtResults.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtResults.Font = New System.Drawing.Font("Consolas", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtResults.Location = New System.Drawing.Point(0, 0)
        Me.txtResults.Multiline = True
        Me.txtResults.Name = "txtResults"
        Me.txtResults.ReadOnly = True
        Me.txtResults.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtResults.Size = New System.Drawing.Size(563, 242)
        Me.txtResults.TabIndex = 1
        Me.txtResults.WordWrap = False
        '
        'lnkToLog
        '
        Me.lnkToLog.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lnkToLog.Location = New System.Drawing.Point(0, 242)
        Me.lnkToLog.Name = "lnkToLog"
        Me.lnkToLog.Size = New System.Drawing.Size(563, 23)
        Me.lnkToLog.TabIndex = 1
        Me.lnkToLog.TabStop = True
        Me.lnkToLog.Text = "Log File"
        Me.lnkToLog.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'niNotifyIcon
        '
        Me.niNotifyIcon.Icon = CType(resources.GetObject("niNotifyIcon.Icon"), System.Drawing.Icon)
        Me.niNotifyIcon.Text = "Obmeno Job Status"
        Me.niNotifyIcon.Visible = True
        '
        'pcCPU
        '
        Me.pcCPU.CategoryName = "Processor"
        Me.pcCPU.CounterName = "% Processor Time"
        Me.pcCPU.InstanceName = "_Total"
        '
        'frmProcessing
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(609, 513)
        Me.Controls.Add(Me.wiz)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimumSize = New System.Drawing.Size(625, 460)
        Me.Name = "frmProcessing"
        Me.Text = "Obmeno Job Runner [{0}]"
        CType(Me.wiz, System.ComponentModel.ISupportInitialize).EndInit()
        Me.wpProc.ResumeLayout(False)
        Me.pnlTop.ResumeLayout(False)
        Me.pnlTop.PerformLayout()
        Me.wpResults.ResumeLayout(False)
        Me.wpResults.PerformLayout()
        CType(Me.pcCPU, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents wiz As AeroWizard.WizardControl
    Friend WithEvents wpProc As AeroWizard.WizardPage
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblJobName As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents wpResults As AeroWizard.WizardPage
    Friend WithEvents lblRunMode As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents LabeledDivider1 As WindowsFormsAero.LabeledDivider
    Friend WithEvents lblCurrent As WindowsFormsAero.LabeledDivider
    Friend WithEvents niNotifyIcon As System.Windows.Forms.NotifyIcon
    Friend WithEvents pcCPU As System.Diagnostics.PerformanceCounter
    Friend WithEvents txtResults As System.Windows.Forms.TextBox
    Friend WithEvents lnkToLog As System.Windows.Forms.LinkLabel
    Friend WithEvents ucVMProgress As Global.Obmeno.VMProgress
    Friend WithEvents spcChart As SuperPerformanceChart.SuperPerfChart
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents pnlSep As System.Windows.Forms.Panel
    Friend WithEvents pbOverallProgress As System.Windows.Forms.ProgressBar
End Class
