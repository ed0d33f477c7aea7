Imports Obmeno.Core
Imports Obmeno.Core.Jobs

''' <summary>
''' The synchronous face of the jobs proxies, for the screens: each call runs the IJobsProxy that
''' ProxyFactory gives for the server (RemoteJobsProxy, or LocalJobsProxy for Nothing) and waits for
''' it. GetJobState, which IJobsProxy lacks, asks the job/getjobstate route or, in-process, the job
''' store.
''' </summary>
Public Class JobAPIProxy
    Inherits BaseAPIProxy

    Private ReadOnly m_oJobsProxy As IJobsProxy

    Public Sub New(oObmenoServerConfig As ObmenoServerConfig)
        MyBase.New(oObmenoServerConfig, Nothing)
        m_oJobsProxy = ProxyFactory.CreateJobsProxy(oObmenoServerConfig, Nothing)
    End Sub

    Protected Overrides ReadOnly Property RoutePrefix As String
        Get
            Return "job"
        End Get
    End Property

    Public Function GetJobState(sUniqueID As String) As JobManager.JobStateEnum
        If UseRemoteAPI Then Return GetAPIObject(Of JobManager.JobStateEnum)("getjobstate/?id=" & Uri.EscapeDataString(sUniqueID))
        Return JobManager.GetJobState(sUniqueID)
    End Function

    Public Function GetOrRestoreAndSyncSettings(oSettings As ScheduleSettings, sJobUniqueId As String) As ScheduleSettings
        Return Task.Run(Function() m_oJobsProxy.GetOrRestoreAndSyncSettingsAsync(oSettings, sJobUniqueId)).Result
    End Function

    Public Function CommitSchedule(oSettings As ScheduleSettings, sJobUniqueId As String, sDescription As String) As Boolean
        Return Task.Run(Function() m_oJobsProxy.CommitScheduleAsync(oSettings, sJobUniqueId, sDescription)).Result
    End Function

    Public Function IsNewTS() As Boolean
        Return Task.Run(Function() m_oJobsProxy.IsNewTSAsync()).Result
    End Function

End Class
