Namespace Obmeno
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JobSchedule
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
        Me.txtSchedUserName = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.Label17 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.cboSchedUserName = New ComponentFactory.Krypton.Toolkit.KryptonComboBox()
        Me.chkRunOnSchedule = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.txtSchedPassword = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.Label14 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Label13 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.pnlSchedule = New System.Windows.Forms.Panel()
        Me.kdtpStartDate = New ComponentFactory.Krypton.Toolkit.KryptonDateTimePicker()
        Me.KryptonLabel4 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.kdtpStartTime = New ComponentFactory.Krypton.Toolkit.KryptonDateTimePicker()
        Me.flpRepeat = New System.Windows.Forms.FlowLayoutPanel()
        Me.chkRepeat = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.nudRepeat = New ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown()
        Me.Label2 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.nudDuration = New ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown()
        Me.Label1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.tbsPeriod = New System.Windows.Forms.TabControl()
        Me.tpDaily = New System.Windows.Forms.TabPage()
        Me.tpWeekly = New System.Windows.Forms.TabPage()
        Me.KryptonLabel5 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonLabel3 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonLabel2 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.nudExecLimit = New ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown()
        Me.Label4 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Label3 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.chkPaused = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.ucDailySchedule = New DailySchedule()
        Me.ucWeeklySchedule = New WeeklySchedule()
        CType(Me.cboSchedUserName, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlSchedule.SuspendLayout()
        Me.flpRepeat.SuspendLayout()
        Me.tbsPeriod.SuspendLayout()
        Me.tpDaily.SuspendLayout()
        Me.tpWeekly.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtSchedUserName
        '
        Me.txtSchedUserName.Location = New System.Drawing.Point(77, 55)
        Me.txtSchedUserName.Name = "txtSchedUserName"
        Me.txtSchedUserName.Size = New System.Drawing.Size(143, 23)
        Me.txtSchedUserName.TabIndex = 49
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(9, 55)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(49, 20)
        Me.Label17.TabIndex = 48
        Me.Label17.Values.Text = "User Id"
        '
        'cboSchedUserName
        '
        Me.cboSchedUserName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboSchedUserName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSchedUserName.DropDownWidth = 364
        Me.cboSchedUserName.FormattingEnabled = True
        Me.cboSchedUserName.Items.AddRange(New Object() {"Specific User (Recommended)", "Local System", "Local Service", "Network Service"})
        Me.cboSchedUserName.Location = New System.Drawing.Point(77, 26)
        Me.cboSchedUserName.Name = "cboSchedUserName"
        Me.cboSchedUserName.Size = New System.Drawing.Size(429, 21)
        Me.cboSchedUserName.TabIndex = 47
        '
        'chkRunOnSchedule
        '
        Me.chkRunOnSchedule.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalPanel
        Me.chkRunOnSchedule.Location = New System.Drawing.Point(0, 0)
        Me.chkRunOnSchedule.Name = "chkRunOnSchedule"
        Me.chkRunOnSchedule.Size = New System.Drawing.Size(185, 20)
        Me.chkRunOnSchedule.TabIndex = 46
        Me.chkRunOnSchedule.Text = "Run this Task on a Schedule"
        Me.chkRunOnSchedule.Values.Text = "Run this Task on a Schedule"
        '
        'txtSchedPassword
        '
        Me.txtSchedPassword.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSchedPassword.Location = New System.Drawing.Point(288, 55)
        Me.txtSchedPassword.Name = "txtSchedPassword"
        Me.txtSchedPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(9679)
        Me.txtSchedPassword.Size = New System.Drawing.Size(218, 23)
        Me.txtSchedPassword.TabIndex = 38
        Me.txtSchedPassword.UseSystemPasswordChar = True
        '
        'Label14
        '
        Me.Label14.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label14.Location = New System.Drawing.Point(226, 55)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(62, 20)
        Me.Label14.TabIndex = 37
        Me.Label14.Values.Text = "Password"
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(9, 26)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(48, 20)
        Me.Label13.TabIndex = 36
        Me.Label13.Values.Text = "Run As"
        '
        'pnlSchedule
        '
        Me.pnlSchedule.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlSchedule.Controls.Add(Me.kdtpStartDate)
        Me.pnlSchedule.Controls.Add(Me.KryptonLabel4)
        Me.pnlSchedule.Controls.Add(Me.kdtpStartTime)
        Me.pnlSchedule.Controls.Add(Me.flpRepeat)
        Me.pnlSchedule.Controls.Add(Me.KryptonLabel1)
        Me.pnlSchedule.Controls.Add(Me.tbsPeriod)
        Me.pnlSchedule.Controls.Add(Me.KryptonLabel5)
        Me.pnlSchedule.Controls.Add(Me.KryptonLabel3)
        Me.pnlSchedule.Controls.Add(Me.KryptonLabel2)
        Me.pnlSchedule.Controls.Add(Me.nudExecLimit)
        Me.pnlSchedule.Controls.Add(Me.txtSchedUserName)
        Me.pnlSchedule.Controls.Add(Me.Label17)
        Me.pnlSchedule.Controls.Add(Me.Label4)
        Me.pnlSchedule.Controls.Add(Me.cboSchedUserName)
        Me.pnlSchedule.Controls.Add(Me.Label3)
        Me.pnlSchedule.Controls.Add(Me.txtSchedPassword)
        Me.pnlSchedule.Controls.Add(Me.Label14)
        Me.pnlSchedule.Controls.Add(Me.Label13)
        Me.pnlSchedule.Location = New System.Drawing.Point(0, 26)
        Me.pnlSchedule.Name = "pnlSchedule"
        Me.pnlSchedule.Size = New System.Drawing.Size(515, 333)
        Me.pnlSchedule.TabIndex = 54
        '
        'kdtpStartDate
        '
        Me.kdtpStartDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.kdtpStartDate.Location = New System.Drawing.Point(77, 243)
        Me.kdtpStartDate.Name = "kdtpStartDate"
        Me.kdtpStartDate.Size = New System.Drawing.Size(104, 21)
        Me.kdtpStartDate.TabIndex = 76
        '
        'KryptonLabel4
        '
        Me.KryptonLabel4.Location = New System.Drawing.Point(9, 244)
        Me.KryptonLabel4.Name = "KryptonLabel4"
        Me.KryptonLabel4.Size = New System.Drawing.Size(53, 20)
        Me.KryptonLabel4.TabIndex = 75
        Me.KryptonLabel4.Values.Text = "Starting"
        '
        'kdtpStartTime
        '
        Me.kdtpStartTime.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.kdtpStartTime.Location = New System.Drawing.Point(187, 243)
        Me.kdtpStartTime.Name = "kdtpStartTime"
        Me.kdtpStartTime.ShowUpDown = True
        Me.kdtpStartTime.Size = New System.Drawing.Size(117, 21)
        Me.kdtpStartTime.TabIndex = 74
        '
        'flpRepeat
        '
        Me.flpRepeat.AutoSize = True
        Me.flpRepeat.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.flpRepeat.Controls.Add(Me.chkRepeat)
        Me.flpRepeat.Controls.Add(Me.nudRepeat)
        Me.flpRepeat.Controls.Add(Me.Label2)
        Me.flpRepeat.Controls.Add(Me.nudDuration)
        Me.flpRepeat.Controls.Add(Me.Label1)
        Me.flpRepeat.Location = New System.Drawing.Point(77, 271)
        Me.flpRepeat.Name = "flpRepeat"
        Me.flpRepeat.Size = New System.Drawing.Size(287, 28)
        Me.flpRepeat.TabIndex = 73
        '
        'chkRepeat
        '
        Me.chkRepeat.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
        Me.chkRepeat.Location = New System.Drawing.Point(3, 3)
        Me.chkRepeat.Name = "chkRepeat"
        Me.chkRepeat.Size = New System.Drawing.Size(52, 20)
        Me.chkRepeat.TabIndex = 57
        Me.chkRepeat.Text = "Every"
        Me.chkRepeat.Values.Text = "Every"
        '
        'nudRepeat
        '
        Me.nudRepeat.Location = New System.Drawing.Point(61, 3)
        Me.nudRepeat.Maximum = New Decimal(New Integer() {12, 0, 0, 0})
        Me.nudRepeat.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudRepeat.Name = "nudRepeat"
        Me.nudRepeat.Size = New System.Drawing.Size(43, 22)
        Me.nudRepeat.TabIndex = 63
        Me.nudRepeat.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(110, 3)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(68, 20)
        Me.Label2.TabIndex = 56
        Me.Label2.Values.Text = "hour(s) for"
        '
        'nudDuration
        '
        Me.nudDuration.Location = New System.Drawing.Point(184, 3)
        Me.nudDuration.Maximum = New Decimal(New Integer() {24, 0, 0, 0})
        Me.nudDuration.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudDuration.Name = "nudDuration"
        Me.nudDuration.Size = New System.Drawing.Size(43, 22)
        Me.nudDuration.TabIndex = 64
        Me.nudDuration.Value = New Decimal(New Integer() {24, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(233, 3)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(51, 20)
        Me.Label1.TabIndex = 59
        Me.Label1.Values.Text = "hour(s)."
        '
        'KryptonLabel1
        '
        Me.KryptonLabel1.Location = New System.Drawing.Point(9, 123)
        Me.KryptonLabel1.Name = "KryptonLabel1"
        Me.KryptonLabel1.Size = New System.Drawing.Size(48, 20)
        Me.KryptonLabel1.TabIndex = 72
        Me.KryptonLabel1.Values.Text = "Occurs"
        '
        'tbsPeriod
        '
        Me.tbsPeriod.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbsPeriod.Controls.Add(Me.tpDaily)
        Me.tbsPeriod.Controls.Add(Me.tpWeekly)
        Me.tbsPeriod.Location = New System.Drawing.Point(77, 121)
        Me.tbsPeriod.Name = "tbsPeriod"
        Me.tbsPeriod.SelectedIndex = 0
        Me.tbsPeriod.Size = New System.Drawing.Size(429, 117)
        Me.tbsPeriod.TabIndex = 71
        '
        'tpDaily
        '
        Me.tpDaily.Controls.Add(Me.ucDailySchedule)
        Me.tpDaily.Location = New System.Drawing.Point(4, 22)
        Me.tpDaily.Name = "tpDaily"
        Me.tpDaily.Padding = New System.Windows.Forms.Padding(3)
        Me.tpDaily.Size = New System.Drawing.Size(421, 91)
        Me.tpDaily.TabIndex = 0
        Me.tpDaily.Text = "Daily"
        Me.tpDaily.UseVisualStyleBackColor = True
        '
        'tpWeekly
        '
        Me.tpWeekly.Controls.Add(Me.ucWeeklySchedule)
        Me.tpWeekly.Location = New System.Drawing.Point(4, 22)
        Me.tpWeekly.Name = "tpWeekly"
        Me.tpWeekly.Padding = New System.Windows.Forms.Padding(3)
        Me.tpWeekly.Size = New System.Drawing.Size(421, 91)
        Me.tpWeekly.TabIndex = 1
        Me.tpWeekly.Text = "Weekly"
        Me.tpWeekly.UseVisualStyleBackColor = True
        '
        'KryptonLabel5
        '
        Me.KryptonLabel5.Location = New System.Drawing.Point(9, 275)
        Me.KryptonLabel5.Name = "KryptonLabel5"
        Me.KryptonLabel5.Size = New System.Drawing.Size(49, 20)
        Me.KryptonLabel5.TabIndex = 70
        Me.KryptonLabel5.Values.Text = "Repeat"
        '
        'KryptonLabel3
        '
        Me.KryptonLabel3.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalPanel
        Me.KryptonLabel3.Location = New System.Drawing.Point(0, 95)
        Me.KryptonLabel3.Name = "KryptonLabel3"
        Me.KryptonLabel3.Size = New System.Drawing.Size(106, 20)
        Me.KryptonLabel3.TabIndex = 67
        Me.KryptonLabel3.Values.Text = "Schedule Details"
        '
        'KryptonLabel2
        '
        Me.KryptonLabel2.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalPanel
        Me.KryptonLabel2.Location = New System.Drawing.Point(0, 0)
        Me.KryptonLabel2.Name = "KryptonLabel2"
        Me.KryptonLabel2.Size = New System.Drawing.Size(57, 20)
        Me.KryptonLabel2.TabIndex = 66
        Me.KryptonLabel2.Values.Text = "Security"
        '
        'nudExecLimit
        '
        Me.nudExecLimit.Location = New System.Drawing.Point(217, 305)
        Me.nudExecLimit.Maximum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.nudExecLimit.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudExecLimit.Name = "nudExecLimit"
        Me.nudExecLimit.Size = New System.Drawing.Size(43, 22)
        Me.nudExecLimit.TabIndex = 65
        Me.nudExecLimit.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(266, 306)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(45, 20)
        Me.Label4.TabIndex = 62
        Me.Label4.Values.Text = "day(s)."
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(9, 306)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(208, 20)
        Me.Label3.TabIndex = 60
        Me.Label3.Values.Text = "Stop the task if it runs for more than"
        '
        'chkPaused
        '
        Me.chkPaused.Enabled = False
        Me.chkPaused.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalPanel
        Me.chkPaused.Location = New System.Drawing.Point(217, 0)
        Me.chkPaused.Name = "chkPaused"
        Me.chkPaused.Size = New System.Drawing.Size(138, 20)
        Me.chkPaused.TabIndex = 55
        Me.chkPaused.Text = "Pause this Schedule"
        Me.chkPaused.Values.Text = "Pause this Schedule"
        '
        'ucDailySchedule
        '
        Me.ucDailySchedule.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ucDailySchedule.Location = New System.Drawing.Point(3, 3)
        Me.ucDailySchedule.Name = "ucDailySchedule"
        Me.ucDailySchedule.Size = New System.Drawing.Size(415, 85)
        Me.ucDailySchedule.TabIndex = 53
        '
        'ucWeeklySchedule
        '
        Me.ucWeeklySchedule.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ucWeeklySchedule.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ucWeeklySchedule.Location = New System.Drawing.Point(3, 3)
        Me.ucWeeklySchedule.Name = "ucWeeklySchedule"
        Me.ucWeeklySchedule.Size = New System.Drawing.Size(415, 85)
        Me.ucWeeklySchedule.TabIndex = 52
        '
        'JobSchedule
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.chkPaused)
        Me.Controls.Add(Me.pnlSchedule)
        Me.Controls.Add(Me.chkRunOnSchedule)
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "JobSchedule"
        Me.Size = New System.Drawing.Size(519, 363)
        CType(Me.cboSchedUserName, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlSchedule.ResumeLayout(False)
        Me.pnlSchedule.PerformLayout()
        Me.flpRepeat.ResumeLayout(False)
        Me.flpRepeat.PerformLayout()
        Me.tbsPeriod.ResumeLayout(False)
        Me.tpDaily.ResumeLayout(False)
        Me.tpWeekly.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtSchedUserName As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents Label17 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents cboSchedUserName As ComponentFactory.Krypton.Toolkit.KryptonComboBox
    Friend WithEvents chkRunOnSchedule As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Friend WithEvents txtSchedPassword As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents Label14 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents Label13 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents ucWeeklySchedule As WeeklySchedule
    Friend WithEvents ucDailySchedule As DailySchedule
    Friend WithEvents pnlSchedule As System.Windows.Forms.Panel
    Friend WithEvents Label2 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents chkRepeat As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Friend WithEvents Label1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents chkPaused As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Friend WithEvents Label4 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents Label3 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents nudDuration As ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown
    Friend WithEvents nudRepeat As ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown
    Friend WithEvents nudExecLimit As ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown
    Friend WithEvents KryptonLabel3 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents KryptonLabel2 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents KryptonLabel5 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents tbsPeriod As TabControl
    Friend WithEvents tpDaily As TabPage
    Friend WithEvents tpWeekly As TabPage
    Friend WithEvents KryptonLabel1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents flpRepeat As FlowLayoutPanel
    Friend WithEvents KryptonLabel4 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents kdtpStartTime As ComponentFactory.Krypton.Toolkit.KryptonDateTimePicker
    Friend WithEvents kdtpStartDate As ComponentFactory.Krypton.Toolkit.KryptonDateTimePicker
End Class
End Namespace
