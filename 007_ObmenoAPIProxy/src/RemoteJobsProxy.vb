Imports Newtonsoft.Json
Imports System.Net.Http
Imports System.Timers
Imports Obmeno.Core
Imports Obmeno.Core.Models

''' <summary>
''' Jobs proxy to access server jobs through the server API
''' </summary>
Public Class RemoteJobsProxy
    Inherits Proxy.BaseAPIProxy
    Implements Proxy.IJobsProxy
    ''' <summary>
    ''' Create a new instance for the given server properties
    ''' </summary>
    ''' <param name="oObmenoServerConfig">a server properties instance</param>
    Public Sub New(ByVal oObmenoServerConfig As ObmenoServerConfig, ByVal oProxyInfo As ProxyInfo)
        MyBase.New(oObmenoServerConfig, oProxyInfo)
    End Sub

    ''' <summary>
    ''' This constructor takes only host and port, without any server config or proxy info.
    ''' </summary>
    Sub New(ByVal sHost As String, ByVal iPort As Integer)
        MyBase.New(sHost, iPort)
    End Sub

    ''' <summary>
    ''' The relative paths used in this class, such as "getjob/?id=...", carry no "job" segment
    ''' of their own.
    ''' </summary>
    Protected Overrides ReadOnly Property RoutePrefix() As String
        Get
            Return "job"
        End Get
    End Property

    ''' <summary>
    ''' Query the server version to know the version, server name, jobs count, etc
    ''' </summary>
    ''' <param name="oObmenoServerConfig">a server properties instance</param>
    Public Async Function ResolveServerDetailsAsync(ByVal oObmenoServerConfig As ObmenoServerConfig) As Threading.Tasks.Task Implements Proxy.IJobsProxy.ResolveServerDetailsAsync
        ' The timestamp is set before the request, so it is recorded even when the call fails
        ' or throws.
        oObmenoServerConfig.SetLastTested(DateTime.Now)

        Dim oRemoteServerVersion As ServerVersionInfo

        Try
            Dim apiResult = Await GetAPIResultAsync(Of ServerVersionInfo)("GetServerVersion")
            oRemoteServerVersion = apiResult.Content

            ' All values are copied from one response, so the version, job count and license
            ' state always describe the same moment.
            oObmenoServerConfig.SetVersion(oRemoteServerVersion.Version)
            oObmenoServerConfig.SetJobCount(oRemoteServerVersion.JobCount)
            oObmenoServerConfig.SetLicenseInfo(oRemoteServerVersion.LicenseInfo)
            oObmenoServerConfig.SetIsLicensed(oRemoteServerVersion.IsLicensed)
            ' This clears the message left by an earlier failed check, so a reconnect shows no
            ' old error.
            oObmenoServerConfig.SetErrorMessage(Nothing)
            oObmenoServerConfig.SetImageIndex(ObmenoServerConfig.ImageIndexes.Connected)
        Catch ex As ObmenoAPIException
            ' On failure every field from an earlier successful check is overwritten, so the
            ' console never shows a stale version, job count or license next to the
            ' NotConnected icon. "Error" marks the version as unknown.
            oObmenoServerConfig.SetVersion("Error")
            oObmenoServerConfig.SetJobCount(Nothing)
            oObmenoServerConfig.SetLicenseInfo(Nothing)
            oObmenoServerConfig.SetIsLicensed(Nothing)
            oObmenoServerConfig.SetErrorMessage(ex.Message)
            oObmenoServerConfig.SetImageIndex(ObmenoServerConfig.ImageIndexes.NotConnected)
        End Try

    End Function

    ''' <summary>
    ''' Get basic task information of a job. This is the minimum information needed for scheduling
    ''' </summary>
    ''' <param name="sJobUniqueId">Job UID</param>
    ''' <returns>the basic information of a job</returns>
    Public Async Function GetBasicTaskInfoAsync(ByVal sJobUniqueId As String) As Threading.Tasks.Task(Of BasicTaskInfo) Implements Proxy.IJobsProxy.GetBasicTaskInfoAsync
        Dim oRes As BasicTaskInfo

        ' The job ID is appended to the path exactly as passed, e.g. "basictaskinfo/?id="
        ' followed by the UID.
        Dim apiResult = Await GetAPIResultAsync(Of BasicTaskInfo)("basictaskinfo/?id=" & sJobUniqueId)
        oRes = apiResult.Content

        Return oRes
    End Function

    ''' <summary>
    ''' Retrieve a full Job instance from JSON data
    ''' </summary>
    ''' <param name="sUniqueID">the job ID of a previously created job</param>
    ''' <returns>an instance of a fully loaded backup job</returns>
    Public Async Function GetJobAsync(ByVal sUniqueID As String) As Threading.Tasks.Task(Of Jobs.ObmenoJob) Implements Proxy.IJobsProxy.GetJobAsync
        Dim oRes As Jobs.ObmenoJob

        Dim apiResult = Await GetAPIResultAsync(Of Jobs.ObmenoJob)("getjob/?id=" & sUniqueID)
        oRes = apiResult.Content

        Return oRes
    End Function

    ''' <summary>
    ''' Import a job from a JSON blob. The job might not yet be registered with the server
    ''' </summary>
    ''' <param name="sJSONData">The job data in JSON format</param>
    ''' <param name="sDisplayName">An optional display name to assign if the unique ID is already used</param>
    ''' <returns>A new ObmenoJob instance</returns>
    Public Async Function ImportJSONJobAsync(ByVal sJSONData As String, Optional sDisplayName As String = Nothing) As Threading.Tasks.Task(Of Jobs.ObmenoJob) Implements Proxy.IJobsProxy.ImportJSONJobAsync
        Dim oRes As Jobs.ObmenoJob

        ' An empty display name is treated like Nothing, so "" sends plain "importjob" with no
        ' displayname parameter.
        Dim sPath As String = If(String.IsNullOrEmpty(sDisplayName),
                            "importjob",
                            "importjob/?displayname=" & sDisplayName)

        ' The JSON text is posted as the request body. The server decides whether the job is
        ' new or whether the display name applies, and the returned job comes from its
        ' response.
        Dim apiResult = Await PostAPIResultAsync(Of String, Jobs.ObmenoJob)(sPath, sJSONData)
        oRes = apiResult.Content

        Return oRes
    End Function

    ''' <summary>
    ''' Clone a backup job with a new UID and no task information
    ''' </summary>
    ''' <param name="oJob">The job to be cloned</param>
    ''' <returns>A new ObmenoJob instance</returns>
    Public Async Function CloneJobAsync(ByVal oJob As Jobs.ObmenoJob) As Threading.Tasks.Task(Of Jobs.ObmenoJob) Implements Proxy.IJobsProxy.CloneJobAsync
        Dim oRes As Jobs.ObmenoJob

        ' The server builds the clone from the posted job. The new UID is only known from the
        ' returned instance, not from oJob.
        Dim apiResult = Await PostAPIResultAsync(Of Jobs.ObmenoJob, Jobs.ObmenoJob)("clonejob", oJob)
        oRes = apiResult.Content

        Return oRes
    End Function

    ''' <summary>
    ''' Save a job to disk. If the job doesn exist, then it gets created.
    ''' </summary>
    ''' <param name="oJob">The job to be saved</param>
    ''' <returns>True if the jobs was saved successfully</returns>
    Public Async Function SaveJobAsync(ByVal oJob As Jobs.ObmenoJob, Optional ByVal bForce As Boolean = False) As Threading.Tasks.Task(Of Boolean) Implements Proxy.IJobsProxy.SaveJobAsync
        ' The Boolean is joined into the path as text, so the default call requests
        ' "savejob?force=False" and a forced save requests "savejob?force=True".
        Dim apiResult = Await PostAPIResultAsync(Of Jobs.ObmenoJob, String)("savejob?force=" & bForce, oJob)
        ' Only the Success flag is returned. No response content is read for a save.
        Return apiResult.Success
    End Function

    ''' <summary>
    ''' Delete a job and all related settings
    ''' </summary>
    ''' <param name="sUniqueID">Job UID to be deleted</param>
    ''' <returns>True if the jobs was deleted successfully</returns>
    Public Async Function DeleteJobAsync(ByVal sUniqueID As String) As Threading.Tasks.Task(Of Boolean) Implements Proxy.IJobsProxy.DeleteJobAsync
        Dim apiResult = Await GetAPIResultAsync(Of Boolean)("deletejob/?id=" & sUniqueID)
        ' A False result covers a locked job and any unsuccessful request, and the caller gets no
        ' reason for it.
        Return apiResult.Content
    End Function

    ''' <summary>
    ''' Retrieve a server description
    ''' </summary>
    ''' <returns>The server info including version, server name, jobs count, etc</returns>
    Public Async Function GetServerDetailsAsync() As Threading.Tasks.Task(Of ServerVersionInfo) Implements Proxy.IJobsProxy.GetServerDetailsAsync
        Dim oRes As ServerVersionInfo

        ' This uses the same endpoint as ResolveServerDetailsAsync but neither catches errors
        ' nor touches any ObmenoServerConfig. The caller gets the raw info or the exception.
        Dim apiResult = Await GetAPIResultAsync(Of ServerVersionInfo)("GetServerVersion")
        oRes = apiResult.Content

        Return oRes
    End Function

    ''' <summary>
    ''' Retrieve all jobs of type "Backup"
    ''' </summary>
    ''' <returns>all existing backup jobs</returns>
    Public Async Function GetBackupJobsAsync() As Threading.Tasks.Task(Of System.Collections.Generic.List(Of Jobs.ObmenoJob)) Implements Proxy.IJobsProxy.GetBackupJobsAsync
        Dim oRes As System.Collections.Generic.List(Of Jobs.ObmenoJob)

        Dim apiResult = Await GetAPIResultAsync(Of Generic.List(Of Jobs.ObmenoJob))("getbackupjobs")
        oRes = apiResult.Content

        Return oRes
    End Function

    ''' <summary>
    ''' Retrieve all jobs of type "Migration"
    ''' </summary>
    ''' <returns>all existing migration jobs</returns>
    Public Async Function GetMigrationJobsAsync() As Threading.Tasks.Task(Of System.Collections.Generic.List(Of Jobs.ObmenoJob)) Implements Proxy.IJobsProxy.GetMigrationJobsAsync
        Dim oRes As System.Collections.Generic.List(Of Jobs.ObmenoJob)

        Dim apiResult = Await GetAPIResultAsync(Of Generic.List(Of Jobs.ObmenoJob))("getmigrationjobs")
        oRes = apiResult.Content

        Return oRes
    End Function

    ''' <summary>
    ''' Retrieve all jobs of type "Replication"
    ''' </summary>
    ''' <returns>all existing replication jobs</returns>
    Public Async Function GetReplicationJobsAsync() As Threading.Tasks.Task(Of System.Collections.Generic.List(Of Jobs.ObmenoJob)) Implements Proxy.IJobsProxy.GetReplicationJobsAsync
        Dim oRes As System.Collections.Generic.List(Of Jobs.ObmenoJob)

        Dim apiResult = Await GetAPIResultAsync(Of Generic.List(Of Jobs.ObmenoJob))("getreplicationjobs")
        oRes = apiResult.Content

        Return oRes
    End Function

    ''' <summary>
    ''' Retrieve the status of a running job
    ''' </summary>
    ''' <param name="sUniqueID">Job ID for which to return the status</param>
    ''' <returns>a status instance</returns>
    Public Async Function GetJobStatusAsync(ByVal sUniqueID As String) As Threading.Tasks.Task(Of JobProcessors.JobStatus) Implements Proxy.IJobsProxy.GetJobStatusAsync
        Dim oRes As JobProcessors.JobStatus

        Dim apiResult = Await GetAPIResultAsync(Of JobProcessors.JobStatus)("getjobstatus/?id=" & sUniqueID)
        oRes = apiResult.Content

        Return oRes
    End Function

    ''' <summary>
    ''' Stop a running job and cancel the backup/restore operation
    ''' </summary>
    ''' <param name="sUniqueID">Job ID to cancel</param>
    ''' <returns>True if the job was canceled successfully</returns>
    Public Async Function AbortJobAsync(ByVal sUniqueID As String) As Threading.Tasks.Task(Of Boolean) Implements Proxy.IJobsProxy.AbortJobAsync
        ' True when the server found the job running and raised its abort flag.
        Dim apiResult = Await GetAPIResultAsync(Of Boolean)("stopjob/?id=" & sUniqueID)
        Return apiResult.Content
    End Function

    ''' <summary>
    ''' Get the schedule settings for a given job. If settings aren found 
    ''' on the server, then they get restored (pre-1.1 format) on the server and the default settings for that job type are returned
    ''' </summary>
    ''' <param name="oSettings">the default settings for a given job type</param>
    ''' <param name="sJobUniqueId">the job ID that will be checked for schedule settings</param>
    ''' <returns>the newly migrated schedule settings for a given job</returns>
    ''' <remarks>This is used only for data migration caused by 1.1 schedule structure.
    ''' Call this once during the application sturtup for all jobs for which "CanBeScheduled" is true</remarks>
    Public Async Function GetOrRestoreAndSyncSettingsAsync(ByVal oSettings As Jobs.ScheduleSettings, ByVal sJobUniqueId As String) As Threading.Tasks.Task(Of Jobs.ScheduleSettings) Implements Proxy.IJobsProxy.GetOrRestoreAndSyncSettingsAsync
        Dim oRes As Jobs.ScheduleSettings
        ' The defaults go in the body and the job ID in the query. The returned settings are
        ' whatever the server holds or restored for that job, so they can differ from
        ' oSettings.
        Dim apiResult = Await PostAPIResultAsync(Of Jobs.ScheduleSettings, Jobs.ScheduleSettings)("getorrestoreandsyncsettings/?id=" & sJobUniqueId, oSettings)
        oRes = apiResult.Content

        Return oRes
    End Function

    ''' <summary>
    ''' Save the schedule settings of a job to disk and apply the new schedule if necessary
    ''' </summary>
    ''' <param name="oSettings">the scheduling settings instance of a job</param>
    ''' <param name="sJobUniqueId">the job UID for which the schedule settings will be saved</param>
    ''' <param name="sDescription">An optional description</param>
    ''' <returns>True if the schedule was applied successfully</returns>
    Public Async Function CommitScheduleAsync(ByVal oSettings As Jobs.ScheduleSettings, ByVal sJobUniqueId As String, ByVal sDescription As String) As Threading.Tasks.Task(Of Boolean) Implements Proxy.IJobsProxy.CommitScheduleAsync
        Dim apiResult = Await PostAPIResultAsync(Of Jobs.ScheduleSettings, Boolean)("commitschedule/?id=" & sJobUniqueId & "&descr=" & sDescription, oSettings)
        Return apiResult.Content
    End Function

    ''' <summary>
    ''' Remove the schedule for a job by deleting the schedule setttings file
    ''' </summary>
    ''' <param name="sJobUniqueId">the job UID for which the schedule will be removed</param>
    ''' <returns>True if the schedule settings were deleted successfully</returns>
    Public Async Function RemoveScheduleAsync(ByVal sJobUniqueId As String) As Threading.Tasks.Task(Of Boolean) Implements Proxy.IJobsProxy.RemoveScheduleAsync
        ' True when the server removed the schedule (False when it had none). The schedule settings are not
        ' returned.
        Dim apiResult = Await GetAPIResultAsync(Of Boolean)("removeschedule/?id=" & sJobUniqueId)
        Return apiResult.Content
    End Function

    ''' <summary>
    ''' Check if the local Task Scheduler is available on the current system
    ''' </summary>
    ''' <returns>True if the Scheduler is available for use</returns>
    Public Async Function IsSchedulingAvailableAsync() As Threading.Tasks.Task(Of Boolean) Implements Proxy.IJobsProxy.IsSchedulingAvailableAsync
        Dim apiResult = Await GetAPIResultAsync(Of Boolean)("isschedulingavailable")
        Return apiResult.Content
    End Function

    ''' <summary>
    ''' Check New Task Scheduler is available (vista and up)
    ''' </summary>
    ''' <returns>True if the TS is available on the local machine</returns>
    Public Async Function IsNewTSAsync() As Threading.Tasks.Task(Of Boolean) Implements Proxy.IJobsProxy.IsNewTSAsync
        Dim apiResult = Await GetAPIResultAsync(Of Boolean)("isnewts")
        Return apiResult.Content
    End Function

    ''' <summary>
    ''' Activate a new license on the server
    ''' </summary>
    ''' <param name="sSerialNumber">the serial number to be activated on the server</param>
    ''' <returns>An error message if the activation failed, nothing if activated successfully</returns>
    Public Async Function ActivateLicenseAsync(ByVal sSerialNumber As String) As Threading.Tasks.Task(Of String) Implements Proxy.IJobsProxy.ActivateLicenseAsync
        Dim apiResult = Await GetAPIResultAsync(Of String)("activatelicense/?serial=" & sSerialNumber)
        Return apiResult.Content
    End Function

    ''' <summary>
    ''' Deactivate a an existing license on the server
    ''' </summary>
    ''' <returns>An error message if the deactivation failed, nothing if deactivated successfully</returns>
    Public Async Function DeactivateLicenseAsync() As Threading.Tasks.Task(Of String) Implements Proxy.IJobsProxy.DeactivateLicenseAsync
        Dim apiResult = Await GetAPIResultAsync(Of String)("deactivatelicense")
        Return apiResult.Content
    End Function
End Class
