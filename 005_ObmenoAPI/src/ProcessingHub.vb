Imports Microsoft.AspNet.SignalR
Imports Obmeno.Core
Imports Melvevan.Libraries.VelviTia.ErrorHandling
Imports System.Threading
Imports Obmeno.Core.Jobs

Namespace Obmeno.API
Public Class ProcessingHub
    Inherits Hub
    ''' <summary>
    ''' Shared because SignalR creates a new hub instance per call, so an instance field would not
    ''' survive between connections.
    ''' </summary>
    Private Shared m_iClients As Integer = 0

    ''' <summary>
    ''' Prefixes messages with this hub's connection id.
    ''' </summary>
    Private Sub Trace(ByVal sMessage As String)
        Logger.WriteLine(Context.ConnectionId & " : " & sMessage)
    End Sub

    ''' <summary>
    ''' Handlers are bound to this hub instance, so the processor's later events log under the
    ''' starting client's connection id. True comes back as soon as ProcessJobAsync is called, not
    ''' when the job finishes.
    ''' </summary>
    Public Function StartJob(ByVal oJob As Core.Jobs.ObmenoJob, ByVal oJobManager As BackupJobManager) As Boolean
        Trace("Hub --> StartJob")

        ''We create the processor for the job
        Dim oProcessor = BaseProcessor.CreateProcessor(oJob)

        ' Subscribing before ProcessJobAsync means no event can fire while it still lacks a
        ' handler.
        AddHandler oProcessor.Started, AddressOf Started
        AddHandler oProcessor.Complete, AddressOf Complete
        AddHandler oProcessor.Update, AddressOf UpdateStatus
        AddHandler oProcessor.Progress, AddressOf Progress


        AddHandler oProcessor.VMStarted, AddressOf VMStarted
        AddHandler oProcessor.VMComplete, AddressOf VMComplete
        AddHandler oProcessor.VMProgress, AddressOf VMProgress

        ''We start asynchronous processsing
        oProcessor.ProcessJobAsync(oJob, oJobManager)
        Return True
    End Function


    ''' <summary>
    ''' Client-callable entry point that loads a job by its unique id and starts it. On any
    ''' exception the error is traced and the function ends without a Return, giving the Boolean
    ''' default False.
    ''' </summary>
    Public Function StartJobById(ByVal sUniqueId As String) As Boolean
        Try
            Dim oJobManager = Helpers.CreateJobManager()
            Dim oJob = oJobManager.GetJob(sUniqueId)
            Return StartJob(oJob, oJobManager)
        Catch Ex As Exception
            Trace(Ex.ToString)
        End Try
    End Function


    ''' <summary>
    ''' Broadcasts the final status to every connected client and then takes the processor off the
    ''' running list that Started added it to.
    ''' </summary>
    Private Sub Complete(ByVal sender As BaseProcessor, ByVal oStatus As ProcessorStatus)
        Clients.All().Complete(oStatus)
        Trace("Job with id : " & sender.Job.UniqueID & " has stopped")

        Helpers.RunningJobs.Remove(sender)
    End Sub

    Private Sub Started(ByVal sender As BaseProcessor, ByVal oStatus As ProcessorStatus)
        Trace("Job with id : " & sender.Job.UniqueID & " has been started")

        ' Registered before the broadcast, so a client reacting to Started already finds the job
        ' listed.
        Helpers.RunningJobs.Add(sender)
        Clients.All().Started(oStatus)
    End Sub
    ''' <summary>
    ''' The remaining handlers only relay the status to every connected client, with no logging.
    ''' </summary>
    Private Sub UpdateStatus(ByVal sender As BaseProcessor, ByVal oStatus As ProcessorStatus)
        Clients.All().UpdateStatus(oStatus)
    End Sub
    Private Sub Progress(ByVal sender As BaseProcessor, ByVal oStatus As ProcessorStatus)
        Clients.All().Progress(oStatus)
    End Sub


    Private Sub VMStarted(ByVal sender As BaseProcessor, ByVal oStatus As ProcessorStatus)
        Clients.All().VMStarted(oStatus)
    End Sub
    Private Sub VMComplete(ByVal sender As BaseProcessor, ByVal oStatus As ProcessorStatus)
        Clients.All().VMComplete(oStatus)
    End Sub
    Private Sub VMProgress(ByVal sender As BaseProcessor, ByVal oStatus As ProcessorStatus)
        Clients.All().VMProgress(oStatus)
    End Sub


    Public Overrides Function OnConnected() As System.Threading.Tasks.Task
        ' Interlocked keeps concurrent connects and disconnects from losing updates to the shared
        ' counter.
        Interlocked.Increment(m_iClients)
        Trace("Client " & Context.ConnectionId & " Connected at " & DateTime.Now.ToString)
        Trace("There are " & CStr(m_iClients) & " clients connected")
        Return MyBase.OnConnected
    End Function

    Public Overrides Function OnDisconnected(stopCalled As Boolean) As System.Threading.Tasks.Task
        Interlocked.Decrement(m_iClients)
        Trace("Client " & Context.ConnectionId & " Disconnected at " & DateTime.Now.ToString)
        Trace("There are " & CStr(m_iClients) & " clients connected")
        Return MyBase.OnDisconnected(stopCalled)
    End Function


    ''' <summary>
    ''' A reconnect leaves the counter unchanged, since the client was already counted.
    ''' </summary>
    Public Overrides Function OnReconnected() As System.Threading.Tasks.Task
        Trace("Client " & Context.ConnectionId & " Reconnected at " & DateTime.Now.ToString)
        Trace("There are " & CStr(m_iClients) & " clients connected")
        Return MyBase.OnReconnected
    End Function

End Class
End Namespace
