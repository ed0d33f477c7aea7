Imports Obmeno.Core
Imports Obmeno.Core.Jobs
Imports Obmeno.Core.Models

''' <summary>
''' Implemented by LocalJobsProxy and RemoteJobsProxy (see ProxyFactory), so callers can run
''' job, schedule and license operations on this machine or on a server without knowing which.
''' </summary>
Public Interface IJobsProxy
    ''' <summary>
    ''' Gets a BasicTaskInfo object representing the job's current status
    ''' </summary>
    ''' <param name="sJobUniqueId"></param>
    Function GetBasicTaskInfoAsync(sJobUniqueId As String) As Task(Of BasicTaskInfo)

    ''' <summary>
    ''' Gets a Job by its ID
    ''' </summary>
    ''' <param name="sUniqueID">Unique id of the job</param>
    Function GetJobAsync(sUniqueID As String) As Task(Of ObmenoJob)

    Function ImportJSONJobAsync(sJSONData As String, Optional sDisplayName As String = Nothing) As Task(Of ObmenoJob)

    Function CloneJobAsync(oJob As ObmenoJob) As Task(Of ObmenoJob)

    ''' <summary>
    ''' Saves a Job
    ''' </summary>
    ''' <param name="oJob">The Job to save</param>
    ''' <param name="bForce">Forces the save</param>
    ''' <returns>True on success</returns>
    Function SaveJobAsync(oJob As ObmenoJob, Optional bForce As Boolean = False) As Task(Of Boolean)

    ''' <summary>
    ''' Deletes a job
    ''' </summary>
    ''' <param name="sUniqueID">Unique id of the job to delete</param>
    ''' <returns>true on success</returns>
    Function DeleteJobAsync(sUniqueID As String) As Task(Of Boolean)

    Function GetServerDetailsAsync() As Task(Of ServerVersionInfo)

    ''' <summary>
    ''' Gets the list of backup jobs
    ''' </summary>
    Function GetBackupJobsAsync() As Task(Of List(Of ObmenoJob))

    ''' <summary>
    ''' Gets the list of migration jobs
    ''' </summary>
    Function GetMigrationJobsAsync() As Task(Of List(Of ObmenoJob))

    Function GetReplicationJobsAsync() As Task(Of List(Of ObmenoJob))
    Function GetJobStatusAsync(sUniqueID As String) As Task(Of JobProcessors.JobStatus)
    Function AbortJobAsync(sUniqueID As String) As Task(Of Boolean)
    Function ResolveServerDetailsAsync(oObmenoServerConfig As ObmenoServerConfig) As Task

    ''' <summary>
    ''' The schedule members identify the job by its unique id string, not by an ObmenoJob
    ''' instance.
    ''' </summary>
    Function GetOrRestoreAndSyncSettingsAsync(oSettings As ScheduleSettings, sJobUniqueId As String) As Task(Of ScheduleSettings)
    Function CommitScheduleAsync(oSettings As ScheduleSettings, sJobUniqueId As String, sDescription As String) As Task(Of Boolean)
    Function RemoveScheduleAsync(sJobUniqueId As String) As Task(Of Boolean)
    Function IsSchedulingAvailableAsync() As Task(Of Boolean)
    Function IsNewTSAsync() As Task(Of Boolean)

    ''' <summary>
    ''' The license calls return text rather than the Boolean success flag used by the job
    ''' calls, so callers have to interpret the returned string themselves.
    ''' </summary>
    Function ActivateLicenseAsync(sSerialNumber As String) As Task(Of String)
    Function DeactivateLicenseAsync() As Task(Of String)
End Interface
