Imports Melvevan
Imports Melvevan.Libraries.VelviTia
Imports Obmeno.API.Proxy
Imports Melvevan.Libraries.VelviTia.UI.MessageDialog
Imports WindowsFormsAero.TaskDialog
Imports Obmeno.Core
Imports Obmeno.Core.Jobs
Namespace Obmeno
''' <summary>
''' Hosts the schedule editor for one job: LoadUI fills the controls from the job's ScheduleSettings
''' through a JobAPIProxy, and CommitSchedule copies the controls back into those settings before
''' passing them to the same proxy. m_oJob and m_oJobAPI are set only by LoadUI, so LoadUI must run
''' before CommitSchedule or UpdateUI.
''' </summary>
Public Class JobSchedule

    Private m_oJob As ObmenoJob
    Private m_oJobAPI As JobAPIProxy

    ''' <summary>
    ''' Only a weekly schedule with run-on-schedule checked can fail, and only when the weekly
    ''' control reports no days. A daily schedule or an unchecked box always passes.
    ''' </summary>
    Public Function IsSetupValid() As Boolean
        Dim bIsSetupValid As Boolean = True

        If chkRunOnSchedule.Checked = True Then
            If tbsPeriod.SelectedTab Is tpWeekly Then
                bIsSetupValid = ucWeeklySchedule.ScheduleHasDays()
            End If
        End If

        Return bIsSetupValid
    End Function

    ''' <summary>
    ''' The proxy's result replaces the job's ScheduleSettings outright, so later UI reads and
    ''' writes work on the returned object. The function returns True in every case.
    ''' </summary>
    Private Function GetOrRestoreAndSyncSettings(sJobUniqueId As String) As Boolean
        'NOTE: the settings may be returned but still unchanged during server install where a new job
        '      is being created and no scheduled task is present. In that case, we can treat the settings
        '      as if there is none on the server.
        Me.m_oJob.ScheduleSettings = Me.m_oJobAPI.GetOrRestoreAndSyncSettings(Me.m_oJob.ScheduleSettings, sJobUniqueId)
        Return True
    End Function

    ''' <summary>
    ''' Loads the job's schedule from this machine's scheduler.
    ''' </summary>
    Public Sub LoadUI(oJob As ObmenoJob)
        LoadUI(oJob, Nothing)
    End Sub

    ''' <summary>
    ''' A proxy is built on every load from the given server config; the single-argument overload
    ''' passes Nothing for it.
    ''' </summary>
    Public Sub LoadUI(oJob As ObmenoJob, oObmenoServerConfig As ObmenoServerConfig)
        Me.m_oJob = oJob
        Me.m_oJobAPI = New JobAPIProxy(oObmenoServerConfig)

        If Me.GetOrRestoreAndSyncSettings(Me.m_oJob.UniqueID) Then
            'settings were able to be restored..
            Me.UpdateUI()
        Else
            'no settings present for this job and could not be created..
            Me.chkRunOnSchedule.Checked = False
            Me.txtSchedUserName.Text = My.User.Name
            Me.cboSchedUserName.SelectedIndex = 0
            Me.kdtpStartDate.Value = Now
            Me.kdtpStartTime.Value = Now
        End If

        ' The panel is set here as well as in chkRunOnSchedule_CheckedChanged, because that
        ' handler runs only when the Checked value actually changes.
        Me.pnlSchedule.Enabled = Me.chkRunOnSchedule.Checked
    End Sub

    ''' <summary>
    ''' The controls are copied into ScheduleSettings first so the proxy receives the current edits.
    ''' On any exception a stop dialog shows the message and execution falls out of the Try, so the
    ''' function returns the default False.
    ''' </summary>
    Public Function CommitSchedule(sJobUniqueId As String, sDescription As String) As Boolean
        Try
            Me.SyncUIToSettings() 'gets all data from ui
            Return Me.m_oJobAPI.CommitSchedule(Me.m_oJob.ScheduleSettings, sJobUniqueId, sDescription)
        Catch ex As Exception
            DialogProxy.ShowDialog("Task Creation Error", "Error", "The following error occurred while creating the Task:" & ControlChars.NewLine & ControlChars.NewLine & ex.Message,
                       TaskDialogButton.OK, TaskDialogIcon.Stop)
        End Try
    End Function

    ''' <summary>
    ''' CommitSchedule for callers that await it.
    ''' </summary>
    Public Function CommitScheduleAsync(sJobUniqueId As String, sDescription As String) As Task(Of Boolean)
        ' CommitSchedule runs to completion on the calling thread, and the result is wrapped in an
        ' already-completed task.
        Return Task.FromResult(CommitSchedule(sJobUniqueId, sDescription))
    End Function

    Private Sub SyncUIToSettings()
        Me.m_oJob.ScheduleSettings.ScheduleEnabled = Me.chkRunOnSchedule.Checked
        Me.m_oJob.ScheduleSettings.TaskDefinition = ""
        ' Convert.ToInt32 rounds a fractional decimal to the nearest even integer before it is
        ' widened to Double, so 2.5 is stored as 2.
        Me.m_oJob.ScheduleSettings.ExecutionLimit = CType(Convert.ToInt32(Me.nudExecLimit.Value), Double) 'can grab for days from this..
        ' The date comes from one picker and the time from the other. Milliseconds are dropped, so
        ' a date of 5 March and a time of 14:30:15.700 give 5 March 14:30:15.
        Me.m_oJob.ScheduleSettings.StartingFrom = New DateTime(Me.kdtpStartDate.Value.Year,
                                                          Me.kdtpStartDate.Value.Month,
                                                          Me.kdtpStartDate.Value.Day,
                                                          Me.kdtpStartTime.Value.Hour,
                                                          Me.kdtpStartTime.Value.Minute,
                                                          Me.kdtpStartTime.Value.Second)
        Me.m_oJob.ScheduleSettings.Paused = Me.chkPaused.Checked
        Me.m_oJob.ScheduleSettings.UseRepetition = Me.chkRepeat.Checked

        If Me.chkRepeat.Checked = True Then
            ' The spinner values are whole hours: 3 in nudRepeat becomes a three-hour interval.
            Me.m_oJob.ScheduleSettings.RepeatInterval = New TimeSpan(Convert.ToInt32(Me.nudRepeat.Value), 0, 0)
            Me.m_oJob.ScheduleSettings.RepeatDuration = New TimeSpan(Convert.ToInt32(Me.nudDuration.Value), 0, 0)
        Else
            ' TimeSpan is a structure, so Nothing stores a zero span.
            Me.m_oJob.ScheduleSettings.RepeatInterval = Nothing
            Me.m_oJob.ScheduleSettings.RepeatDuration = Nothing
        End If

        'set period specific values. this is necessary for the scheduler...
        Select Case tbsPeriod.SelectedIndex
            Case 0 'daily
                Me.m_oJob.ScheduleSettings.Period = ScheduleSettings.PeriodEnum.Daily
                Me.m_oJob.ScheduleSettings.ReccuranceInterval = Me.ucDailySchedule.DaysInterval
            Case 1 'weekly
                Me.m_oJob.ScheduleSettings.Period = ScheduleSettings.PeriodEnum.Weekly
                Me.m_oJob.ScheduleSettings.ReccuranceInterval = Me.ucWeeklySchedule.WeeksInterval
                Me.m_oJob.ScheduleSettings.DaysOfWeek = Me.ucWeeklySchedule.DaysOfWeek
        End Select
        'end

        Select Case Me.cboSchedUserName.SelectedIndex
            Case 1
                Me.m_oJob.ScheduleSettings.UserName = "SYSTEM"
                Me.m_oJob.ScheduleSettings.Password = ""
            Case 2
                Me.m_oJob.ScheduleSettings.UserName = "LOCAL SERVICE"
                Me.m_oJob.ScheduleSettings.Password = ""
            Case 3
                Me.m_oJob.ScheduleSettings.UserName = "NETWORK SERVICE"
                Me.m_oJob.ScheduleSettings.Password = ""
            Case Else
                Me.m_oJob.ScheduleSettings.UserName = Me.txtSchedUserName.Text
                Me.m_oJob.ScheduleSettings.Password = Serialization.Utils.BinarySerializeObject(Me.txtSchedPassword.Text)
        End Select
    End Sub

    Private Sub UpdateUI()
        ' This is set before the account combo, so the combo handler below can disable the user
        ' and password boxes after the check-box handler has enabled them.
        Me.chkRunOnSchedule.Checked = Me.m_oJob.ScheduleSettings.ScheduleEnabled

        ' This is the reverse of the account mapping in SyncUIToSettings. Only the custom-account
        ' case (index 0) restores the name and the deserialized password.
        Select Case Me.m_oJob.ScheduleSettings.UserName
            Case "SYSTEM"
                Me.cboSchedUserName.SelectedIndex = 1
            Case "LOCAL SERVICE"
                Me.cboSchedUserName.SelectedIndex = 2
            Case "NETWORK SERVICE"
                Me.cboSchedUserName.SelectedIndex = 3
            Case Else
                Me.cboSchedUserName.SelectedIndex = 0
                Me.txtSchedUserName.Text = Me.m_oJob.ScheduleSettings.UserName
                Me.txtSchedPassword.Text = Serialization.Utils.BinaryDeserializeObject(Of String)(
                                                              Me.m_oJob.ScheduleSettings.Password, Nothing)
        End Select

        Me.chkPaused.Checked = Me.m_oJob.ScheduleSettings.Paused

        ' An unset Date compares equal to Nothing. A default start is replaced with the current
        ' time, both in the settings and in the pickers.
        If Me.m_oJob.ScheduleSettings.StartingFrom = Nothing Then
            Me.m_oJob.ScheduleSettings.StartingFrom = Date.Now
        End If

        Me.kdtpStartDate.Value = Me.m_oJob.ScheduleSettings.StartingFrom
        Me.kdtpStartTime.Value = Me.m_oJob.ScheduleSettings.StartingFrom

        If Me.m_oJob.ScheduleSettings.UseRepetition = True Then
            Me.chkRepeat.Checked = True
            ' The stored span is cut to whole hours and clamped to 1 through the spinner maximum.
            ' For example, 90 minutes gives 1.5, which truncates to 1, and 20 minutes gives 0,
            ' which is raised to 1.
            Me.nudRepeat.Value = Math.Max(1, Math.Min(Me.nudRepeat.Maximum, New Decimal(Math.Truncate(Me.m_oJob.ScheduleSettings.RepeatInterval.TotalHours))))
            Me.nudDuration.Value = Math.Max(1, Math.Min(Me.nudDuration.Maximum, New Decimal(Math.Truncate(Me.m_oJob.ScheduleSettings.RepeatDuration.TotalHours))))
        Else
            Me.chkRepeat.Checked = False
        End If

        ' The limit is loaded only when IsNewTS is true and the value lies within the spinner's
        ' range. Otherwise the spinner keeps its current value. When IsNewTS is false, the spinner
        ' is also disabled.
        If Me.m_oJobAPI.IsNewTS() Then
            If Me.m_oJob.ScheduleSettings.ExecutionLimit >= Me.nudExecLimit.Minimum AndAlso
               Me.m_oJob.ScheduleSettings.ExecutionLimit <= Me.nudExecLimit.Maximum Then
                Me.nudExecLimit.Value = CType(Me.m_oJob.ScheduleSettings.ExecutionLimit, Double)
            End If
        Else
            Me.nudExecLimit.Enabled = False
        End If

        ' The matching tab is selected before the child control's values are assigned. A Period
        ' other than Daily or Weekly leaves the tabs untouched.
        Select Case Me.m_oJob.ScheduleSettings.Period
            Case ScheduleSettings.PeriodEnum.Daily
                Me.SetForDaily()
                Me.ucDailySchedule.DaysInterval = Me.m_oJob.ScheduleSettings.ReccuranceInterval
            Case ScheduleSettings.PeriodEnum.Weekly
                Me.SetForWeekly()
                Me.ucWeeklySchedule.WeeksInterval = Me.m_oJob.ScheduleSettings.ReccuranceInterval
                Me.ucWeeklySchedule.DaysOfWeek = Me.m_oJob.ScheduleSettings.DaysOfWeek
        End Select
    End Sub

    ''' <summary>
    ''' This keeps child-control visibility in step when the user switches tabs. SetForDaily and
    ''' SetForWeekly set the tab again, but the index is already the same at that point.
    ''' </summary>
    Private Sub tbsPeriod_SelectedIndexChanged(sender As Object, e As EventArgs) Handles tbsPeriod.SelectedIndexChanged
        Select Case Me.tbsPeriod.SelectedIndex
            Case 0
                Me.SetForDaily()
            Case 1
                Me.SetForWeekly()
        End Select
    End Sub

    Private Sub kcboOccurs_SelectedIndexChanged(sender As Object, e As EventArgs)
    End Sub

    Private Sub SetForDaily()
        Me.tbsPeriod.SelectedTab = Me.tpDaily

        Me.ucWeeklySchedule.Visible = False
        Me.ucDailySchedule.Visible = True
    End Sub

    Private Sub SetForWeekly()
        Me.tbsPeriod.SelectedTab = Me.tpWeekly

        Me.ucWeeklySchedule.Visible = True
        Me.ucDailySchedule.Visible = False
    End Sub

    Private Sub cboSchedUserName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSchedUserName.SelectedIndexChanged
        ' The password box follows the user box, so both are editable only for the custom account
        ' at index 0.
        Me.txtSchedUserName.Enabled = (Me.cboSchedUserName.SelectedIndex = 0)
        Me.txtSchedPassword.Enabled = Me.txtSchedUserName.Enabled
    End Sub

    ''' <summary>
    ''' This enables the user and password boxes whenever scheduling is on, whatever account is
    ''' selected. The account combo handler narrows that again when the selection changes.
    ''' </summary>
    Private Sub chkRunOnSchedule_CheckedChanged(sender As Object, e As EventArgs) Handles chkRunOnSchedule.CheckedChanged
        Me.pnlSchedule.Enabled = Me.chkRunOnSchedule.Checked
        Me.chkPaused.Enabled = Me.chkRunOnSchedule.Checked
        Me.cboSchedUserName.Enabled = Me.chkRunOnSchedule.Checked
        Me.txtSchedUserName.Enabled = Me.chkRunOnSchedule.Checked
        Me.txtSchedPassword.Enabled = Me.chkRunOnSchedule.Checked
    End Sub

End Class
End Namespace
