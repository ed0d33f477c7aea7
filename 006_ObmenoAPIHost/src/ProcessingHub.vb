Imports Microsoft.AspNet.SignalR
Imports Obmeno.Core.VMProcessors
Imports Obmeno.Core.JobProcessors
Imports Obmeno.Core.Jobs

''' <summary>
''' SignalR hub through which clients start, stop and query jobs; job state is not kept on the hub
''' but in Main.ExecutingJobs and the shared client counter.
''' </summary>
Public Class ProcessingHub

    Inherits Hub
    ''' <summary>
    ''' Shared, so the count covers all connections rather than one hub instance.
    ''' </summary>
    Private Shared m_iClients As Integer
    Private Sub Trace(sMessage As String)
        Melvevan.Libraries.VelviTia.ApplicationFeedback.Logging.LogDebug(Context.ConnectionId & " : " + sMessage)
    End Sub

    ''' <summary>
    ''' Reads the entry assembly's file description and version and appends the number of jobs in
    ''' ExecutingJobs.
    ''' </summary>
    Public Function CollectServerInfo() As String
        Dim oAssembly = Reflection.Assembly.GetEntryAssembly
        Dim oInfo = FileVersionInfo.GetVersionInfo(oAssembly.Location)
        Dim oBuilder As New Text.StringBuilder

        oBuilder.AppendLine(oInfo.FileDescription)
        oBuilder.AppendLine(oInfo.FileVersion)
        oBuilder.AppendLine()
        oBuilder.AppendLine($"Managed Jobs : {Main.ExecutingJobs.Count()}")
        Return oBuilder.ToString
    End Function
    ''' <summary>
    ''' Subscribes the broadcast handlers before the job is registered and started, so no event
    ''' raised during processing is missed.
    ''' </summary>
    Public Function StartJob(oJob As ObmenoJob, resumeFailedVMs As Boolean) As Boolean
        Trace("Hub --> StartJob")
        Dim oActiveJob = BaseJobProcessor.CreateProcessor(oJob)
        AddHandler oActiveJob.Started, AddressOf Started
        AddHandler oActiveJob.Complete, AddressOf Complete
        AddHandler oActiveJob.Update, AddressOf UpdateStatus
        AddHandler oActiveJob.VMStarted, AddressOf VMStarted
        AddHandler oActiveJob.VMComplete, AddressOf VMComplete
        AddHandler oActiveJob.VMProgress, AddressOf VMProgress
        ' Dictionary.Add throws on a duplicate UniqueID, so a job that is still registered cannot
        ' be started twice; StartJobById turns that exception into False.
        Main.ExecutingJobs.Add(oJob.UniqueID, oActiveJob)
        ' The call is not awaited, so True only means the job was launched, not that it succeeded.
        oActiveJob.ProcessJobAsync(oJob, resumeFailedVMs)
        Return True
    End Function

    ''' <summary>
    ''' Any failure, from looking up the job or from StartJob itself, is logged and reported as
    ''' False.
    ''' </summary>
    Public Function StartJobById(sUniqueId As String, resumeFailedVMs As Boolean) As Boolean
        Try
            Dim oJob = Obmeno.Core.JobManager.GetJob(sUniqueId)

            Return StartJob(oJob, resumeFailedVMs)
        Catch ex As Exception
            Trace(ex.ToString)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Only sets the processor's Aborted flag and tells the caller; the entry stays in
    ''' ExecutingJobs until the processor raises Complete.
    ''' </summary>
    Public Function StopJob(sUniqueId As String) As Boolean

        Dim oActiveJob As BaseJobProcessor = Nothing
        Main.ExecutingJobs.TryGetValue(sUniqueId, oActiveJob)
        If oActiveJob Is Nothing Then
            Trace("Job '" & sUniqueId & "' was not running.")
            Return False
        End If

        Trace("Aborting " & oActiveJob.Job.DisplayName)
        oActiveJob.Aborted = True
        Clients.Caller.JobAborted()
        Return True
    End Function


    ''' <summary>
    ''' The statuses go back through the caller's UpdateJobVMStatuses callback, while the Boolean
    ''' only says whether the job was found.
    ''' </summary>
    Public Function GetVMStatuses(sUniqueId As String) As Boolean
        Dim oStatuses As New List(Of VMStatus)
        Dim oActiveJob As BaseJobProcessor = Nothing
        Main.ExecutingJobs.TryGetValue(sUniqueId, oActiveJob)
        If oActiveJob Is Nothing Then
            Trace("Job '" & sUniqueId & "' was not running.")
            Return False
        End If

        oStatuses = oActiveJob.Status.VMStatuses.ToList
        Clients.Caller.UpdateJobVMStatuses(oStatuses)
        Return True
    End Function

    Public Sub GetRunningJobStatuses()
        ' Sends the caller a list holding the status of each registered processor; if no jobs are
        ' running, the list is empty.
        Clients.Caller.OnGetRunningJobStatuses((Main.ExecutingJobs.Values.Select(Function(x) x.Status).ToList))
    End Sub

    Public Function GetJobCount() As Integer
        Dim iResult = Main.ExecutingJobs.Count
        ' The count is both pushed to the caller and returned to it.
        Clients.Caller.GetJobCount(iResult)
        Return iResult
    End Function

    Public Function IsRunning(sUniqueId As String) As Boolean
        Dim oActiveJob As BaseJobProcessor = Nothing
        Main.ExecutingJobs.TryGetValue(sUniqueId, oActiveJob)
        Return oActiveJob IsNot Nothing
    End Function

    ''' <summary>
    ''' Broadcasts the final status to every client, then unregisters the job so IsRunning returns
    ''' False and the ID can be started again; the ContainsKey check makes a repeated Complete for
    ''' the same ID harmless.
    ''' </summary>
    Private Sub Complete(sender As Object, status As Obmeno.Core.JobProcessors.JobStatus)
        Trace("Job with id : " & status.JobUniqueId & " has stopped")
        Clients.All.Complete(status)
        If Main.ExecutingJobs.ContainsKey(status.JobUniqueId) = True Then
            Main.ExecutingJobs.Remove(status.JobUniqueId)
        End If
    End Sub

    Private Sub Started(sender As Object, oStatus As JobStatus)
        Trace("Job with id : " & oStatus.JobUniqueId & " has been started")
        Clients.All.Started(oStatus)
    End Sub

    Private Sub UpdateStatus(sender As Object, oStatus As JobStatus)
        Clients.All.UpdateStatus(oStatus)
    End Sub

    Private Sub VMStarted(sender As Object, vmStatus As VMStatus)
        Clients.All.VMStarted(vmStatus)
    End Sub

    Private Sub VMComplete(sender As Object, vmStatus As VMStatus)
        Clients.All.VMComplete(vmStatus)
    End Sub

    Private Sub VMProgress(sender As Object, vmStatus As VMStatus)
        Clients.All.VMProgress(vmStatus)
    End Sub

    Public Overrides Function OnConnected() As Threading.Tasks.Task
        ' For example, two connects followed by one disconnect leave the count at 1; reconnects do
        ' not change it.
        m_iClients += 1
        Trace("Client " & Context.ConnectionId & " Connected at " & Date.Now.ToString)
        Trace("There are " & m_iClients & " clients connected")
        Return MyBase.OnConnected()
    End Function

    Public Overrides Function OnDisconnected(stopCalled As Boolean) As Threading.Tasks.Task
        m_iClients -= 1
        Trace("Client " & Context.ConnectionId & " Disconnected at " & Date.Now.ToString)
        Trace("There are " & m_iClients & " clients connected")
        Return MyBase.OnDisconnected(stopCalled)
    End Function

    Public Overrides Function OnReconnected() As Threading.Tasks.Task
        Trace("Client " & Context.ConnectionId & " Reconnected at " & Date.Now.ToString)
        Trace("There are " & m_iClients & " clients connected")
        Return MyBase.OnReconnected()
    End Function

End Class
