Imports System.Windows.Forms
Imports Melvevan.Libraries.VelviTia.Enums
Imports Obmeno
Imports Obmeno.Core
Imports Obmeno.Core.Jobs
Imports Xunit

''' <summary>
''' D15: the schedule a job's schedule page commits through ScheduleTaskManager: the task that runs
''' the job runner for the job, its next run from the days chosen, paused, changed, read back into
''' the page, and removed.
''' </summary>
<Collection("PoolScreens")>
Public Class ScheduleTests

    Public Sub New(oEnv As PoolScreens)
    End Sub

    <Fact>
    Public Sub AScheduleIsCommittedWithItsNextRunPausedChangedReadBackAndRemoved()
        Dim oJob As New ObmenoJob(ObmenoJob.JobTypeEnum.Backup)
        ' Weekly on Monday and Friday, starting Tuesday 8 January 2030 at 10:30, the first run is
        ' Friday 11 January at 10:30, as checked below.
        Dim dtStart As New DateTime(2030, 1, 8, 10, 30, 0) ' a Tuesday

        PoolScreens.OnUIThread(
            Sub()
                Using oForm As New Form, oSchedule As New JobSchedule
                    oForm.Controls.Add(oSchedule)
                    oForm.Show()
                    oSchedule.LoadUI(oJob)
                    oSchedule.chkRunOnSchedule.Checked = True
                    oSchedule.cboSchedUserName.SelectedIndex = 1
                    oSchedule.tbsPeriod.SelectedTab = oSchedule.tpWeekly
                    oSchedule.ucWeeklySchedule.DaysOfWeek = DaysOfWeekEnum.Monday Or DaysOfWeekEnum.Friday
                    oSchedule.kdtpStartDate.Value = dtStart
                    oSchedule.kdtpStartTime.Value = dtStart
                    Assert.True(oSchedule.IsSetupValid())
                    ' A successful commit creates the scheduled task and also fills
                    ' oJob.ScheduleSettings.TaskDefinition, whose XML is checked below.
                    Assert.True(oSchedule.CommitSchedule(oJob.UniqueID, "Nightly"))

                    Dim oInfo = ScheduleTaskManager.GetBasicTaskInfo(oJob.UniqueID)
                    Assert.Equal(New DateTime(2030, 1, 11, 10, 30, 0), oInfo.NextRunTime)
                    Assert.Contains("Obmeno.JobRunner.exe</Command>", oJob.ScheduleSettings.TaskDefinition)
                    ' The task starts the job runner with "-u" and the job's ID, and its
                    ' description is "Obmeno Job - " followed by the name given to CommitSchedule.
                    Assert.Contains("<Arguments>-u " & oJob.UniqueID & "</Arguments>", oJob.ScheduleSettings.TaskDefinition)
                    Assert.Contains("<Description>Obmeno Job - Nightly</Description>", oJob.ScheduleSettings.TaskDefinition)

                    oSchedule.chkPaused.Checked = True
                    oSchedule.CommitSchedule(oJob.UniqueID, "Nightly")
                    oInfo = ScheduleTaskManager.GetBasicTaskInfo(oJob.UniqueID)
                    Assert.True(oInfo.Paused)
                    ' A paused task reports no next run, which reads back as DateTime.MinValue.
                    Assert.Equal(DateTime.MinValue, oInfo.NextRunTime)

                    ' Every second day from three days ago: the next run is tomorrow.
                    oSchedule.chkPaused.Checked = False
                    oSchedule.tbsPeriod.SelectedTab = oSchedule.tpDaily
                    ' With a start three days ago and an interval of 2, runs fall on day -3, day
                    ' -1 and then day +1. The start time of Date.Today is midnight, so the next
                    ' run is exactly tomorrow at 00:00.
                    oSchedule.ucDailySchedule.DaysInterval = 2
                    oSchedule.kdtpStartDate.Value = Date.Today.AddDays(-3)
                    oSchedule.kdtpStartTime.Value = Date.Today
                    oSchedule.CommitSchedule(oJob.UniqueID, "Nightly")
                    Assert.Equal(Date.Today.AddDays(1), ScheduleTaskManager.GetBasicTaskInfo(oJob.UniqueID).NextRunTime)
                End Using

                Using oForm As New Form, oSchedule As New JobSchedule
                    oForm.Controls.Add(oSchedule)
                    oForm.Show()
                    ' A new job object that carries only the same UniqueID proves the page
                    ' rebuilds its settings from the scheduled task, not from the job object used
                    ' above.
                    oSchedule.LoadUI(New ObmenoJob(ObmenoJob.JobTypeEnum.Backup) With {.UniqueID = oJob.UniqueID})
                    Assert.True(oSchedule.chkRunOnSchedule.Checked)
                    Assert.Same(oSchedule.tpDaily, oSchedule.tbsPeriod.SelectedTab)
                    ' 2S is a Short literal, matching the type of DaysInterval.
                    Assert.Equal(2S, oSchedule.ucDailySchedule.DaysInterval)
                    oSchedule.chkRunOnSchedule.Checked = False
                    ' Committing with Run on schedule unchecked removes the task, so
                    ' GetBasicTaskInfo returns Nothing afterwards.
                    Assert.True(oSchedule.CommitSchedule(oJob.UniqueID, "Nightly"))
                End Using
            End Sub)
        Assert.Null(ScheduleTaskManager.GetBasicTaskInfo(oJob.UniqueID))

        ' A monthly schedule (the core's third period): a day that February lacks is skipped.
        Dim oMonthly As New ScheduleSettings With {.ScheduleEnabled = True, .UserName = "SYSTEM", .Period = ScheduleSettings.PeriodEnum.Monthly,
            .DaysOfMonth = {31}, .MonthsOfYear = MonthsOfYearEnum.All, .StartingFrom = New DateTime(2030, 2, 1, 6, 0, 0), .ExecutionLimit = 1}
        ' Commits directly through ScheduleTaskManager without the page. Starting 1 February 2030,
        ' day 31 of every month skips February, so the next run is 31 March 2030 at 06:00.
        Assert.True(ScheduleTaskManager.CommitSchedule(oJob.UniqueID, oMonthly, "Monthly"))
        Assert.Equal(New DateTime(2030, 3, 31, 6, 0, 0), ScheduleTaskManager.GetBasicTaskInfo(oJob.UniqueID).NextRunTime)

        ' Repeated every 13 hours: read back into the page, which shows its largest interval, 12 hours.
        oMonthly.UseRepetition = True
        oMonthly.RepeatInterval = TimeSpan.FromHours(13)
        oMonthly.RepeatDuration = TimeSpan.FromHours(24)
        ' A 13-hour interval repeated over 24 hours is committed to the same task ID.
        Assert.True(ScheduleTaskManager.CommitSchedule(oJob.UniqueID, oMonthly, "Monthly"))
        PoolScreens.OnUIThread(
            Sub()
                Using oForm As New Form, oSchedule As New JobSchedule
                    oForm.Controls.Add(oSchedule)
                    oForm.Show()
                    oSchedule.LoadUI(New ObmenoJob(ObmenoJob.JobTypeEnum.Backup) With {.UniqueID = oJob.UniqueID})
                    Assert.True(oSchedule.chkRepeat.Checked)
                    ' 12D is a Decimal literal because NumericUpDown.Value is a Decimal; the page
                    ' shows 12, not the 13 that was committed.
                    Assert.Equal(12D, oSchedule.nudRepeat.Value)
                End Using
            End Sub)
        ' Cleanup: the schedule is removed from the task scheduler so it does not outlive the
        ' test.
        Assert.True(ScheduleTaskManager.RemoveSchedule(oJob.UniqueID))
    End Sub
End Class
