' Keeps a ScheduleSettings object and a Windows Task Scheduler task in step. The job's unique ID
' serves as the task name and as the only command-line argument of ObmenoJobRunner.exe.
' CommitSchedule writes settings into a task through CreateOrUpdate, which builds the principal,
' the action and one daily or weekly trigger, then stores the registered task's XML back in the
' settings. SyncSettingsFromTask reads a task's state, first trigger and account back into the
' settings. GetOrRestoreAndSyncSettings re-registers a missing task from that saved XML before
' syncing, and IsNewTS gates the fields only newer schedulers accept.
Imports Microsoft.Win32.TaskScheduler
Imports ObmenoCore.Jobs
Imports Melvevan.Libraries.VelviTia
Imports Melvevan.Libraries.VelviTia.Serialization

Public Class ScheduleTaskManager

    ''' <summary>
    ''' Prepended to every description CreateOrUpdate writes, so Obmeno-made tasks share a
    ''' recognisable description.
    ''' </summary>
    Public Const OBMENO_DESCRIPTION_PREFIX As String = "Obmeno Job - "
    ''' <summary>
    ''' The three account names below are compared exactly in CreateOrUpdate and
    ''' SyncSettingsFromTask. A match runs the task as a service account with no password.
    ''' </summary>
    Public Const SEC_SYSTEM As String = "SYSTEM"
    Public Const SEC_SERVICE As String = "LOCAL SERVICE"
    Public Const SEC_NETWORK_SERVICE As String = "NETWORK SERVICE"

    ''' <summary>
    ''' Looks the task up by name across all folders, then hands the result, possibly Nothing, to
    ''' the private overload, which marks the schedule disabled when no task is found.
    ''' </summary>
    Public Shared Sub SyncSettingsFromTask(ByVal oSettings As ScheduleSettings, ByVal sUniqueId As String)

        Dim oTask As Task = Nothing

        Using ts As New TaskService()

            oTask = ts.FindTask(sUniqueId, True)

        End Using

        SyncSettingsFromTask(oSettings, oTask)

    End Sub

    ''' <summary>
    ''' Overwrites the settings from a live task. Fields the task doesn't determine keep their
    ''' previous values, for example a non-built-in user name, or an execution limit outside whole
    ''' days 1 to 30.
    ''' </summary>
    Private Shared Sub SyncSettingsFromTask(ByVal oSettings As ScheduleSettings, ByVal oTask As Task)

        If oTask Is Nothing = False Then

            oSettings.ScheduleEnabled = True
            oSettings.TaskDefinition = oTask.Xml
            ' A disabled task reads back as paused, not as an unscheduled job.
            oSettings.Paused = Not oTask.Enabled

            ' Only the first trigger is read. CreateOrUpdate registers at most one and clears all
            ' others on the next commit.
            If oTask.Definition.Triggers.Count > 0 Then
            Dim oTrigger As Trigger = oTask.Definition.Triggers(0)

            oSettings.StartingFrom = oTrigger.StartBoundary

            If oTrigger.Repetition.IsSet = True Then

                oSettings.UseRepetition = True
                ' Only the Hours component is used, raised to at least 1: a 30-minute interval has
                ' Hours 0 and reads back as 1 hour.
                oSettings.RepeatInterval = TimeSpan.FromHours(Math.Max(1D, oTrigger.Repetition.Interval.Hours))
                oSettings.RepeatDuration = TimeSpan.FromHours(Math.Max(1D, oTrigger.Repetition.Duration.Hours))

            Else

                oSettings.UseRepetition = False

            End If

            ' The limit is read from the trigger, where CreateOrUpdate writes the same value it
            ' puts on the task settings. Only 1 to 30 days is copied: 2 days gives 2, while 12
            ' hours (0.5 days) or 45 days leave ExecutionLimit unchanged.
            If ScheduleTaskManager.IsNewTS = True Then

                Dim oTimeSpan As TimeSpan = oTrigger.ExecutionTimeLimit

                If oTimeSpan.TotalDays >= 1 Then

                    If oTimeSpan.TotalDays <= 30 Then

                        oSettings.ExecutionLimit = oTimeSpan.TotalDays

                    End If

                End If

            End If

            ' Other trigger types leave Period, ReccuranceInterval and DaysOfWeek as they were.
            Select Case oTrigger.TriggerType

                Case TaskTriggerType.Daily

                    oSettings.Period = ScheduleSettings.PeriodEnum.Daily

                    With CType(oTask.Definition.Triggers(0), DailyTrigger)
                        oSettings.ReccuranceInterval = .DaysInterval
                    End With

                Case TaskTriggerType.Weekly

                    oSettings.Period = ScheduleSettings.PeriodEnum.Weekly

                    With CType(oTask.Definition.Triggers(0), WeeklyTrigger)
                        oSettings.ReccuranceInterval = .WeeksInterval
                        ' Uses the public overload to map the library's day flags to the settings'
                        ' own enum.
                        oSettings.DaysOfWeek = ConvertDaysOfWeek(.DaysOfWeek)
                    End With


            End Select

            End If

            ' Only the built-in service accounts are copied back. For an ordinary user account the
            ' Case Else does nothing, and UserName keeps its stored value.
            Select Case oTask.Definition.Principal.UserId

                Case SEC_SYSTEM, SEC_SERVICE, SEC_NETWORK_SERVICE

                    oSettings.UserName = oTask.Definition.Principal.UserId

                Case Else

            End Select

        Else

            ' With TaskDefinition cleared, later calls to GetOrRestoreAndSyncSettings have no XML
            ' to restore from.
            oSettings.ScheduleEnabled = False
            oSettings.TaskDefinition = ""

        End If

    End Sub

    ''' <summary>
    ''' Builds the result by OR-ing one flag per day set in the input, starting from zero, so an
    ''' input with no days returns an enum with no days set.
    ''' </summary>
    Public Shared Function ConvertDaysOfWeek(ByVal eIn As DaysOfTheWeek) As Melvevan.Libraries.VelviTia.Enums.DaysOfWeekEnum

        Dim eOut As Melvevan.Libraries.VelviTia.Enums.DaysOfWeekEnum

        If eIn.HasFlag(DaysOfTheWeek.Sunday) = True Then

            eOut = eOut Or Enums.DaysOfWeekEnum.Sunday

        End If

        If eIn.HasFlag(DaysOfTheWeek.Monday) = True Then

            eOut = eOut Or Enums.DaysOfWeekEnum.Monday

        End If

        If eIn.HasFlag(DaysOfTheWeek.Tuesday) = True Then

            eOut = eOut Or Enums.DaysOfWeekEnum.Tuesday

        End If

        If eIn.HasFlag(DaysOfTheWeek.Wednesday) = True Then

            eOut = eOut Or Enums.DaysOfWeekEnum.Wednesday

        End If

        If eIn.HasFlag(DaysOfTheWeek.Thursday) = True Then

            eOut = eOut Or Enums.DaysOfWeekEnum.Thursday

        End If

        If eIn.HasFlag(DaysOfTheWeek.Friday) = True Then

            eOut = eOut Or Enums.DaysOfWeekEnum.Friday

        End If

        If eIn.HasFlag(DaysOfTheWeek.Saturday) = True Then

            eOut = eOut Or Enums.DaysOfWeekEnum.Saturday

        End If

        Return eOut

    End Function

    ''' <summary>
    ''' Reverse of the public overload, used by CreateOrUpdate to turn the stored days into the
    ''' library's flags. VB picks the overload by argument type.
    ''' </summary>
    Private Shared Function ConvertDaysOfWeek(ByVal eIn As Melvevan.Libraries.VelviTia.Enums.DaysOfWeekEnum) As DaysOfTheWeek

        Dim eOut As DaysOfTheWeek

        If eIn.HasFlag(Enums.DaysOfWeekEnum.Sunday) = True Then

            eOut = eOut Or DaysOfTheWeek.Sunday

        End If

        If eIn.HasFlag(Enums.DaysOfWeekEnum.Monday) = True Then

            eOut = eOut Or DaysOfTheWeek.Monday

        End If

        If eIn.HasFlag(Enums.DaysOfWeekEnum.Tuesday) = True Then

            eOut = eOut Or DaysOfTheWeek.Tuesday

        End If

        If eIn.HasFlag(Enums.DaysOfWeekEnum.Wednesday) = True Then

            eOut = eOut Or DaysOfTheWeek.Wednesday

        End If

        If eIn.HasFlag(Enums.DaysOfWeekEnum.Thursday) = True Then

            eOut = eOut Or DaysOfTheWeek.Thursday

        End If

        If eIn.HasFlag(Enums.DaysOfWeekEnum.Friday) = True Then

            eOut = eOut Or DaysOfTheWeek.Friday

        End If

        If eIn.HasFlag(Enums.DaysOfWeekEnum.Saturday) = True Then

            eOut = eOut Or DaysOfTheWeek.Saturday

        End If

        Return eOut

    End Function

    ''' <summary>
    ''' Registers the saved XML in the root folder under the job ID, creating or replacing any task
    ''' of that name, with S4U logon and no user or password supplied. Returns Nothing without
    ''' touching the scheduler when no XML was saved.
    ''' </summary>
    Private Shared Function RestoreTaskFromXML(ByVal sJobUniqueId As String, ByVal sXML As String) As Task

        Dim oTask As Task = Nothing

        If String.IsNullOrEmpty(sXML) = False Then

            oTask = TaskService.Instance.RootFolder.RegisterTask(sJobUniqueId, sXML, TaskCreation.CreateOrUpdate, Nothing, Nothing, TaskLogonType.S4U, Nothing)

        End If

        Return oTask

    End Function


    ''' <summary>
    ''' Returns True after syncing when the task exists or could be restored from
    ''' oSettings.TaskDefinition. Returns False, with settings untouched, when oSettings is Nothing
    ''' or there is neither a task nor saved XML.
    ''' </summary>
    Public Shared Function GetOrRestoreAndSyncSettings(ByVal sJobUniqueId As String, ByVal oSettings As ScheduleSettings) As Boolean

        If oSettings Is Nothing = False Then

            Dim oTask As Task = GetTask(sJobUniqueId)

            If oTask Is Nothing = True Then

                'Try to restore it...
                oTask = RestoreTaskFromXML(sJobUniqueId, oSettings.TaskDefinition)

            End If

            If oTask Is Nothing = False Then

                SyncSettingsFromTask(oSettings, oTask)

                Return True

            End If

        End If

        Return False

    End Function


    ''' <summary>
    ''' Returns True only when a task with this name was found and deleted. A missing task gives
    ''' False.
    ''' </summary>
    Public Shared Function RemoveSchedule(ByVal sUniqueId As String) As Boolean

        Dim bReturn As Boolean

        Using ts As New TaskService

            Dim oTask As Task = ts.FindTask(sUniqueId, True)

            If oTask Is Nothing = False Then

                ts.RootFolder.DeleteTask(oTask.Name, True)

                bReturn = True

            End If

        End Using

        Return bReturn

    End Function

    ''' <summary>
    ''' Snapshot of a task's next run time, name and enabled flag, so callers need no Task Scheduler
    ''' types.
    ''' </summary>
    Public Class BasicTaskInfo

        Public Property NextRunTime As DateTime
        Public Property Id As String
        Public Property Enabled As Boolean

    End Class


    ''' <summary>
    ''' Returns Nothing when no task has this job ID.
    ''' </summary>
    Public Shared Function GetBasicTaskInfo(ByVal sJobUniqueId As String) As BasicTaskInfo

        Dim oReturn As BasicTaskInfo = Nothing

        Using ts As New TaskService

            Dim oTask As Task = ts.FindTask(sJobUniqueId, True)

            If oTask Is Nothing = False Then

                oReturn = New BasicTaskInfo With {.NextRunTime = oTask.NextRunTime, .Id = oTask.Name, .Enabled = oTask.Enabled}

            End If

        End Using

        Return oReturn

    End Function

    ''' <summary>
    ''' The search covers all folders. Returns Nothing when the task doesn't exist.
    ''' </summary>
    Private Shared Function GetTask(ByVal sJobUniqueId As String) As Task

        Dim oTask As Task = Nothing

        Using ts As New TaskService

            oTask = ts.FindTask(sJobUniqueId, True)

        End Using

        Return oTask

    End Function

    Public Shared Function CommitSchedule(ByVal sJobUniqueId As String, ByVal oSettings As ScheduleSettings, ByVal sDescription As String) As Boolean

        'The same unique ID is used for both the Task Scheduler task and the Obmeno Job ID.
        'The job runner receives this ID as its command line argument.

        Dim sExePath As String = IO.Path.Combine(My.Application.Info.DirectoryPath, "ObmenoJobRunner.exe")
        ' Cleared first so the settings never keep stale XML. It is refilled only when the task is
        ' found after registration, and it stays empty after a removal.
        oSettings.TaskDefinition = ""

        Dim sUniqueId As String = sJobUniqueId
        Dim oTask As Task
        Dim bReturn As Boolean

        Using ts As New TaskService

            oTask = ts.FindTask(sUniqueId, True)

            If oSettings.ScheduleEnabled = True Then

                ' CreateOrUpdate receives the existing task, or Nothing, and reuses its definition
                ' when one is present.
                bReturn = CreateOrUpdate(sJobUniqueId, oSettings, ts, oTask, sExePath, sJobUniqueId, sDescription)

                ' Looked up again because the earlier oTask is outdated or Nothing. The fresh
                ' task's XML is what a later restore will register.
                oTask = ts.FindTask(sUniqueId, True)

                If oTask Is Nothing = False Then

                    oSettings.TaskDefinition = oTask.Xml

                    Return bReturn

                End If

            Else

                'remove
                If oTask Is Nothing = False Then

                    ts.RootFolder.DeleteTask(oTask.Name, True)

                End If

                ' Removing a schedule that has no task still counts as success.
                bReturn = True

            End If

        End Using

        ' Reached after a removal, or when the task isn't found after registering. In that second
        ' case CreateOrUpdate's result is still returned, and TaskDefinition stays empty.
        Return bReturn

    End Function

    ''' <summary>
    ''' Does nothing, and leaves oSettings unchanged, when the task doesn't exist. Otherwise it
    ''' re-syncs so Paused reflects the new state.
    ''' </summary>
    Public Shared Sub SetScheduleState(ByVal sJobUniqueId As String, ByVal oSettings As ScheduleSettings, ByVal bState As Boolean)

        Dim oTask As Task = GetTask(sJobUniqueId)

        If oTask Is Nothing = False Then

            oTask.Enabled = bState
            SyncSettingsFromTask(oSettings, oTask)

        End If

    End Sub

    ''' <summary>
    ''' The test is strictly greater than 1.2, so a scheduler reporting exactly 1.2 counts as old
    ''' and gets no run level or execution limits.
    ''' </summary>
    Public Shared Function IsNewTS(ByVal ts As TaskService) As Boolean

        Return CBool(ts.HighestSupportedVersion > New Version(1, 2))

    End Function


    ''' <summary>
    ''' Opens its own TaskService on each call. SyncSettingsFromTask uses this form because it holds
    ''' none.
    ''' </summary>
    Public Shared Function IsNewTS() As Boolean

        Using ts As New TaskService

            Return IsNewTS(ts)

        End Using

    End Function


    ''' <summary>
    ''' Fills a new or existing definition from the settings, registers it under sUniqueId, then
    ''' applies the paused state. The only return value is True.
    ''' </summary>
    Private Shared Function CreateOrUpdate(ByVal sJobUniqueId As String, ByVal oSettings As ScheduleSettings, ByVal ts As TaskService, ByVal oTask As Task, ByVal sExePath As String, ByVal sUniqueId As String, ByVal sDescription As String) As Boolean

        Dim oTaskDef As TaskDefinition
        Dim sPassword As String = Nothing

        If oTask Is Nothing = True Then

            oTaskDef = ts.NewTask

        Else

            ' An existing definition keeps its other settings. Actions and triggers are cleared so
            ' each commit leaves exactly one action and at most one trigger, instead of
            ' accumulating them.
            oTaskDef = oTask.Definition
            oTaskDef.Actions.Clear()
            oTaskDef.Triggers.Clear()

        End If

        Select Case oSettings.UserName

            Case SEC_SYSTEM

                oTaskDef.Principal.LogonType = TaskLogonType.ServiceAccount
                oTaskDef.Principal.UserId = SEC_SYSTEM
                sPassword = Nothing


            Case SEC_SERVICE

                oTaskDef.Principal.LogonType = TaskLogonType.ServiceAccount
                oTaskDef.Principal.UserId = SEC_SERVICE
                sPassword = Nothing

            Case SEC_NETWORK_SERVICE

                oTaskDef.Principal.LogonType = TaskLogonType.ServiceAccount
                oTaskDef.Principal.UserId = SEC_NETWORK_SERVICE
                sPassword = Nothing

            ' Any other name is treated as a real account. The stored password is deserialized
            ' from oSettings.Password, with Nothing as the fallback, and passed to registration.
            Case Else

                oTaskDef.Principal.LogonType = TaskLogonType.InteractiveTokenOrPassword
                oTaskDef.Principal.UserId = oSettings.UserName
                sPassword = BinaryDeserializeObject(Of String)(oSettings.Password, Nothing)

        End Select

        oTaskDef.RegistrationInfo.Author = My.Application.Info.ProductName
        oTaskDef.RegistrationInfo.Description = OBMENO_DESCRIPTION_PREFIX + sDescription

        If IsNewTS(ts) = True Then

            oTaskDef.Principal.RunLevel = TaskRunLevel.Highest
            ' With ExecutionLimit 3 this gives 3 days. The same value also goes on the trigger
            ' below, which is where SyncSettingsFromTask reads it back.
            oTaskDef.Settings.ExecutionTimeLimit = TimeSpan.FromDays(oSettings.ExecutionLimit)

        End If

        ' The runner starts in its own folder and receives the job ID as its only argument.
        oTaskDef.Actions.Add(New ExecAction(sExePath, sUniqueId, IO.Path.GetDirectoryName(sExePath)))


        ' Only Daily and Weekly create a trigger. Any other Period value registers the task with
        ' none.
        Select Case oSettings.Period

            Case ScheduleSettings.PeriodEnum.Daily

                Dim oDailyTrigger As DailyTrigger = CType(oTaskDef.Triggers.AddNew(TaskTriggerType.Daily), DailyTrigger)

                With oDailyTrigger
                    .Enabled = True
                    .StartBoundary = oSettings.StartingFrom
                    .DaysInterval = oSettings.ReccuranceInterval

                    If IsNewTS(ts) = True Then
                        .ExecutionTimeLimit = TimeSpan.FromDays(oSettings.ExecutionLimit)
                    End If

                    SetRepetition(oSettings, oDailyTrigger)

                End With


            Case ScheduleSettings.PeriodEnum.Weekly

                Dim oWeeklyTrigger As WeeklyTrigger = CType(oTaskDef.Triggers.AddNew(TaskTriggerType.Weekly), WeeklyTrigger)

                With oWeeklyTrigger
                    .Enabled = True
                    .StartBoundary = oSettings.StartingFrom
                    .DaysOfWeek = ConvertDaysOfWeek(oSettings.DaysOfWeek)
                    .WeeksInterval = oSettings.ReccuranceInterval

                    If IsNewTS(ts) = True Then
                        .ExecutionTimeLimit = TimeSpan.FromDays(oSettings.ExecutionLimit)
                    End If

                    SetRepetition(oSettings, oWeeklyTrigger)

                End With

        End Select


        oTask = ts.RootFolder.RegisterTaskDefinition(sUniqueId, oTaskDef, TaskCreation.CreateOrUpdate, oTaskDef.Principal.UserId.Replace("\\", "\"), sPassword, oTaskDef.Principal.LogonType, Nothing)
        ' Set after registration from Paused, so a paused schedule stays registered but won't run.
        oTask.Enabled = Not oSettings.Paused

        Return True

    End Function

    ''' <summary>
    ''' Nothing for a TimeSpan is TimeSpan.Zero in VB, so the Else branch sets both values to zero,
    ''' leaving the trigger with no repetition.
    ''' </summary>
    Private Shared Sub SetRepetition(ByVal oSettings As ScheduleSettings, ByVal oTrigger As Trigger)

        If oSettings.UseRepetition = True Then
            oTrigger.Repetition.Interval = oSettings.RepeatInterval
            oTrigger.Repetition.Duration = oSettings.RepeatDuration
        Else
            oTrigger.Repetition.Interval = Nothing
            oTrigger.Repetition.Duration = Nothing
        End If

    End Sub

End Class
