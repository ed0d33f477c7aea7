Imports Obmeno.Core
Imports Obmeno.Core.Models
Imports Melvevan.Libraries.VelviTia

''' <summary>
''' Runs every job and schedule call in-process. None of the Async members await anything, so each
''' runs synchronously and returns an already completed task.
''' </summary>
Public Class LocalJobsProxy
    Implements IJobsProxy
    ''' <summary>
    ''' Completes at once without touching oObmenoServerConfig.
    ''' </summary>
    Public Async Function ResolveServerDetailsAsync(oObmenoServerConfig As ObmenoServerConfig) As Threading.Tasks.Task Implements IJobsProxy.ResolveServerDetailsAsync
        'N/A
    End Function

    Public Async Function GetBasicTaskInfoAsync(sUniqueID As String) As Threading.Tasks.Task(Of BasicTaskInfo) Implements IJobsProxy.GetBasicTaskInfoAsync
        ' ScheduleTaskManager is called through its type name, so schedule state is not tied to
        ' this proxy instance.
        Return Obmeno.Core.ScheduleTaskManager.GetBasicTaskInfo(sUniqueID)
    End Function

    Public Async Function GetJobAsync(sUniqueID As String) As Threading.Tasks.Task(Of Obmeno.Core.Jobs.ObmenoJob) Implements IJobsProxy.GetJobAsync
        Return JobManager.GetJob(sUniqueID)
    End Function

    Public Async Function ImportJSONJobAsync(sJSONData As String, Optional sDisplayName As String = Nothing) As Threading.Tasks.Task(Of Obmeno.Core.Jobs.ObmenoJob) Implements IJobsProxy.ImportJSONJobAsync
        Return JobManager.ImportJSONJob(sJSONData, sDisplayName)
    End Function

    Public Async Function CloneJobAsync(oJob As Obmeno.Core.Jobs.ObmenoJob) As Threading.Tasks.Task(Of Obmeno.Core.Jobs.ObmenoJob) Implements IJobsProxy.CloneJobAsync
        Return JobManager.CloneJob(oJob)
    End Function

    Public Async Function SaveJobAsync(oJob As Obmeno.Core.Jobs.ObmenoJob, Optional bForce As Boolean = False) As Threading.Tasks.Task(Of Boolean) Implements IJobsProxy.SaveJobAsync
        Return JobManager.SaveJob(oJob)
    End Function

    Public Async Function DeleteJobAsync(sUniqueID As String) As Threading.Tasks.Task(Of Boolean) Implements IJobsProxy.DeleteJobAsync
        Return JobManager.DeleteJob(sUniqueID)
    End Function

    Public Async Function GetServerDetailsAsync() As Threading.Tasks.Task(Of Core.Models.ServerVersionInfo) Implements IJobsProxy.GetServerDetailsAsync
        ' Because the function is Async, the exception faults the returned task and surfaces where
        ' the task is awaited, not at the call.
        Throw New NotImplementedException
    End Function

    Public Async Function GetBackupJobsAsync() As Threading.Tasks.Task(Of System.Collections.Generic.List(Of Obmeno.Core.Jobs.ObmenoJob)) Implements IJobsProxy.GetBackupJobsAsync
        Return JobManager.GetJobs(Obmeno.Core.Jobs.ObmenoJob.JobTypeEnum.Backup)
    End Function

    Public Async Function GetMigrationJobsAsync() As Threading.Tasks.Task(Of System.Collections.Generic.List(Of Obmeno.Core.Jobs.ObmenoJob)) Implements IJobsProxy.GetMigrationJobsAsync
        Return JobManager.GetJobs(Obmeno.Core.Jobs.ObmenoJob.JobTypeEnum.Migration)
    End Function

    Public Async Function GetReplicationJobsAsync() As Threading.Tasks.Task(Of System.Collections.Generic.List(Of Obmeno.Core.Jobs.ObmenoJob)) Implements IJobsProxy.GetReplicationJobsAsync
        ' Replication jobs are the ones of type Replication.
        Return JobManager.GetJobs(Obmeno.Core.Jobs.ObmenoJob.JobTypeEnum.Replication)
    End Function

    Public Async Function GetJobStatusAsync(sUniqueID As String) As Threading.Tasks.Task(Of JobProcessors.JobStatus) Implements IJobsProxy.GetJobStatusAsync
        Throw New NotImplementedException
    End Function

    ''' <summary>
    ''' With no Return, the task completes with False.
    ''' </summary>
    Public Async Function AbortJobAsync(sUniqueID As String) As Threading.Tasks.Task(Of Boolean) Implements IJobsProxy.AbortJobAsync
    End Function

    ''' <summary>
    ''' Gets the existing server side settings for a scheduled task.
    ''' </summary>
    ''' <param name="oSettings">If the server returns settings, oSettings will be replaced with the server values.</param>
    ''' <param name="sUniqueId">The unique identifier of the task.</param>
    Public Async Function GetOrRestoreAndSyncSettingsAsync(oSettings As Jobs.ScheduleSettings, sUniqueId As String) As Task(Of Jobs.ScheduleSettings) Implements IJobsProxy.GetOrRestoreAndSyncSettingsAsync
        ScheduleTaskManager.GetOrRestoreAndSyncSettings(sUniqueId, oSettings)
        ' Returns the oSettings variable as it stands after the call, not a separate result
        ' object.
        Return oSettings
    End Function

    ''' <summary>
    ''' Commits settings for a given task.
    ''' </summary>
    ''' <param name="oSettings">The settings to commit.</param>
    ''' <param name="sUniqueId">The unique Id of the task.</param>
    ''' <param name="sDescription">The description of the task.</param>
    Public Async Function CommitScheduleAsync(oSettings As Jobs.ScheduleSettings, sUniqueId As String, sDescription As String) As Task(Of Boolean) Implements IJobsProxy.CommitScheduleAsync
        Return ScheduleTaskManager.CommitSchedule(sUniqueId, oSettings, sDescription)
    End Function

    ''' <summary>
    ''' Removes the schedule of a task.
    ''' </summary>
    ''' <param name="sUniqueId">The unique Id of the task.</param>
    Public Async Function RemoveScheduleAsync(sUniqueId As String) As Threading.Tasks.Task(Of Boolean) Implements IJobsProxy.RemoveScheduleAsync
        Return ScheduleTaskManager.RemoveSchedule(sUniqueId)
    End Function

    ''' <summary>
    ''' Checks to see if scheduling is available.
    ''' </summary>
    Public Async Function IsSchedulingAvailableAsync() As Threading.Tasks.Task(Of Boolean) Implements IJobsProxy.IsSchedulingAvailableAsync
        ' The result depends only on General.IsLinux, not on any task or setting: no scheduling on
        ' Linux, as the server answers.
        Return Not General.IsLinux
    End Function

    Public Async Function IsNewTSAsync() As Threading.Tasks.Task(Of Boolean) Implements IJobsProxy.IsNewTSAsync
        Return ScheduleTaskManager.IsNewTS
    End Function

    Public Async Function ActivateLicenseAsync(sSerialNumber As String) As Threading.Tasks.Task(Of String) Implements IJobsProxy.ActivateLicenseAsync
        Throw New NotImplementedException
    End Function

    Public Async Function DeactivateLicenseAsync() As Threading.Tasks.Task(Of String) Implements IJobsProxy.DeactivateLicenseAsync
        Throw New NotImplementedException
    End Function
End Class
