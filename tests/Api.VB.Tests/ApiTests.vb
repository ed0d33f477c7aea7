Imports System.Net
Imports System.Net.Http
Imports System.Text
Imports Microsoft.AspNet.SignalR.Client
Imports Newtonsoft.Json
Imports Obmeno.API.Proxy
Imports Obmeno.Core
Imports Obmeno.Core.JobProcessors
Imports Obmeno.Core.Jobs
Imports Obmeno.Core.Models
Imports Xunit

''' <summary>
''' Every class in the "Api" collection receives the same ApiServer instance, so these tests share
''' one running host, one data folder and one simulated pool, and xUnit does not run them in
''' parallel with each other.
''' </summary>
<Collection("Api")>
Public Class ApiTests

    Private ReadOnly m_oServer As ApiServer

    ''' <summary>
    ''' xUnit passes in the collection's ApiServer instance; the tests reach the host only through
    ''' its Url and Port.
    ''' </summary>
    Public Sub New(oServer As ApiServer)
        m_oServer = oServer
    End Sub

    ''' <summary>
    ''' Blocks on .Result for both the send and the body read. Each call uses a fresh HttpClient
    ''' whose base address is the server's Url, so relative paths such as "job/getjob" resolve under
    ''' it. SendAsync does not throw on error status codes, so callers can assert on BadRequest or
    ''' ExpectationFailed directly.
    ''' </summary>
    Private Function Send(oRequest As HttpRequestMessage) As (Status As HttpStatusCode, Body As String)
        Using oClient As New HttpClient With {.BaseAddress = New Uri(m_oServer.Url)}
            Dim oResponse = oClient.SendAsync(oRequest).Result
            Return (oResponse.StatusCode, oResponse.Content.ReadAsStringAsync().Result)
        End Using
    End Function

    Private Function GetRoute(sPath As String) As (Status As HttpStatusCode, Body As String)
        Return Send(New HttpRequestMessage(HttpMethod.Get, sPath))
    End Function

    ''' <summary>
    ''' The body is serialized with Json.NET and sent as UTF-8 "application/json", the form the job
    ''' routes bind from.
    ''' </summary>
    Private Function PostRoute(sPath As String, oBody As Object) As (Status As HttpStatusCode, Body As String)
        Return Send(New HttpRequestMessage(HttpMethod.Post, sPath) With {.Content = New StringContent(JsonConvert.SerializeObject(oBody), Encoding.UTF8, "application/json")})
    End Function

    <Fact>
    Public Sub AJobIsSavedReadLockedAndDeletedThroughTheJobRoutes()
        ' The job's UniqueID is the id passed to every route below, so the whole sequence acts on
        ' this one stored job.
        Dim oJob As New ObmenoJob(ObmenoJob.JobTypeEnum.Backup) With {.DisplayName = "Job of the API"}

        ' A job that is new and not locked is saved without needing force=true.
        Assert.Equal(HttpStatusCode.OK, PostRoute("job/savejob?force=false", oJob).Status)
        ' Round trip: the GET body is the job's JSON, which deserializes back with the same
        ' DisplayName.
        Assert.Equal("Job of the API", JsonConvert.DeserializeObject(Of ObmenoJob)(GetRoute("job/getjob?id=" & oJob.UniqueID).Body).DisplayName)
        ' The list of ids is checked as raw text, so it is enough that the id appears anywhere in
        ' the body.
        Assert.Contains(oJob.UniqueID, GetRoute("job/getbackupjobids").Body)

        Assert.Equal(HttpStatusCode.OK, GetRoute("job/lockjob?id=" & oJob.UniqueID & "&force=false").Status)
        ' A second lock without force is refused with BadRequest, so holding a lock cannot be
        ' repeated by a caller that does not force it.
        Assert.Equal(HttpStatusCode.BadRequest, GetRoute("job/lockjob?id=" & oJob.UniqueID & "&force=false").Status)
        ' getjobstate answers with the enum's numeric value as text, which is why the expected
        ' value is CInt(...).ToString().
        Assert.Equal(CInt(JobManager.JobStateEnum.Locked).ToString(), GetRoute("job/getjobstate?id=" & oJob.UniqueID).Body)
        ' A locked job is not saved over (unless forced) and not deleted.
        Assert.Equal(HttpStatusCode.ExpectationFailed, PostRoute("job/savejob?force=false", oJob).Status)
        ' deletejob answers with a boolean body rather than an error status.
        Assert.Equal("false", GetRoute("job/deletejob?id=" & oJob.UniqueID).Body)

        Assert.Equal(HttpStatusCode.OK, GetRoute("job/unlockjob?id=" & oJob.UniqueID).Status)
        Assert.Equal("true", GetRoute("job/deletejob?id=" & oJob.UniqueID).Body)
        ' After unlock and delete, the state route reports NotFound rather than failing.
        Assert.Equal(CInt(JobManager.JobStateEnum.NotFound).ToString(), GetRoute("job/getjobstate?id=" & oJob.UniqueID).Body)
        ' No licence server answers here: the serial is not activated.
        Assert.NotEqual(HttpStatusCode.OK, GetRoute("job/activatelicense?serial=ABC-123").Status)
        Assert.Equal("false", GetRoute("job/islicensed").Body)
    End Sub

    <Fact>
    Public Sub TheSamplePoolIsListedAndTestedThroughTheXenRoutes()
        ' The proxy talks to the API server's port; each call carries the stub pool's address and
        ' credentials, which the server uses to reach the pool on PoolPort.
        Dim oProxy As New XenAPIProxy(New ObmenoServerConfig With {.Host = "localhost", .Port = m_oServer.Port})

        Dim lstVMs As List(Of VMItem) = oProxy.ListVMs("localhost", ApiServer.PoolPort, ApiServer.PoolUser, ApiServer.PoolPassword)
        ' Assert.Subset requires the expected names to be contained in the listed names, so the
        ' pool may hold more machines than these three.
        Assert.Subset(lstVMs.Select(Function(v) v.DisplayName).ToHashSet(), New HashSet(Of String) From {"Build Agent", "Debian Small", "Web Server"})
        ' A machine already running counts as started; a start the pool refuses for a suspended one does not.
        Assert.True(oProxy.SafeStart("localhost", ApiServer.PoolPort, ApiServer.PoolUser, ApiServer.PoolPassword, lstVMs.First(Function(v) v.DisplayName = "Debian Small").Ref, False))
        Assert.False(oProxy.SafeStart("localhost", ApiServer.PoolPort, ApiServer.PoolUser, ApiServer.PoolPassword, lstVMs.First(Function(v) v.DisplayName = "Build Agent").Ref, False))
        ' The storage of one host, named by its UUID, is the pool's SR.
        Dim oSession As New XenAPI.Session("localhost", ApiServer.PoolPort)
        ' A direct XenAPI session to the stub pool, bypassing the API, is used only to find the
        ' host's UUID.
        oSession.login_with_password(ApiServer.PoolUser, ApiServer.PoolPassword)
        ' Single() makes the test fail unless the pool has exactly one host.
        Dim sHostUUID As String = XenAPI.Host.get_all_records(oSession).Values.Single().uuid
        oSession.logout()
        ' Assert.Single both checks that exactly one SR is returned and hands it back for the name
        ' check.
        Assert.Equal("Local storage", Assert.Single(oProxy.ListSRs("localhost", ApiServer.PoolPort, ApiServer.PoolUser, ApiServer.PoolPassword, sHostUUID)).Name)

        ' The login works; no SSH answers on the port given, so the test as a whole fails.
        Dim oResult As XenServerTestResult = oProxy.TestXenServer("localhost", ApiServer.PoolPort, ApiServer.PoolUser, ApiServer.PoolPassword, ApiServer.FreePort(), "root", "none")
        ' FreePort returns a port that nothing listens on, so the SSH part of the test cannot
        ' connect, while the XenAPI login still reports "Connected to".
        Assert.Contains("Connected to", oResult.Message)
        oResult = oProxy.TestXenServer("localhost", ApiServer.PoolPort, ApiServer.PoolUser, "wrong", ApiServer.FreePort(), "root", "none")
        ' With a wrong password the XenAPI login already fails, so the message never reaches
        ' "Connected to".
        Assert.Equal(XenServerTestResult.ResultStatus.Failure, oResult.Status)
        Assert.DoesNotContain("Connected to", oResult.Message)

        ' A route that fails gives the caller the server's error and its cause.
        Assert.Contains("SESSION_AUTHENTICATION_FAILED", Assert.Throws(Of ObmenoAPIException)(Function() oProxy.ListVMs("localhost", ApiServer.PoolPort, ApiServer.PoolUser, "wrong")).Message)
    End Sub

    <Fact>
    Public Sub ASignalR2ClientStartsAJobByIdAndReceivesItsStatus()
        ' The job names the stub pool as its source and an unused SSH port.
        Dim oJob As New ObmenoJob(ObmenoJob.JobTypeEnum.Backup)
        oJob.SourceServer = New ServerDetails With {.ServerAddress = "localhost", .Port = ApiServer.PoolPort, .UserName = ApiServer.PoolUser, .Password = ApiServer.PoolPassword, .SSHPort = ApiServer.FreePort(), .SSHUserName = "root", .SSHPassword = "none"}
        oJob.Backup.SnapshotOnly = True
        ' Saved in-process with JobManager: this process shares the server's data folder through
        ' XDG_DATA_HOME, so the hub finds the job by its id.
        JobManager.SaveJob(oJob)
        ' Each TaskCompletionSource keeps only the first event of its name, because TrySetResult
        ' ignores any later calls.
        Dim oStarted As New TaskCompletionSource(Of JobStatus)
        Dim oComplete As New TaskCompletionSource(Of JobStatus)

        Using oConnection As New HubConnection(m_oServer.Url)
            ' The hub proxy and its handlers are set up before Start, as the SignalR 2 client
            ' requires, so no "Started" or "Complete" event can be missed.
            Dim oHub As IHubProxy = oConnection.CreateHubProxy("ProcessingHub")
            oHub.On(Of JobStatus)("Started", Sub(s) oStarted.TrySetResult(s))
            oHub.On(Of JobStatus)("Complete", Sub(s) oComplete.TrySetResult(s))
            oConnection.Start().Wait()

            Assert.True(oHub.Invoke(Of Boolean)("StartJobById", oJob.UniqueID, False).Result)

            ' Waits at most 60000 ms (60 s); on timeout Wait returns False and the assertion fails
            ' rather than hanging.
            Assert.True(oComplete.Task.Wait(60000))
            ' The Started event must already have arrived; otherwise Result blocks until it does.
            Assert.Equal(oJob.UniqueID, oStarted.Task.Result.JobUniqueId)
            Assert.Equal(oJob.UniqueID, oComplete.Task.Result.JobUniqueId)
            Assert.True(oComplete.Task.Result.Complete)
            ' A completed job has left the running jobs, and an unknown job does not start.
            Assert.False(oHub.Invoke(Of Boolean)("IsRunning", oJob.UniqueID).Result)
            ' An unknown id makes StartJobById return False instead of raising a hub error.
            Assert.False(oHub.Invoke(Of Boolean)("StartJobById", "no-such-job", False).Result)
        End Using
    End Sub

    <Fact>
    Public Sub TheRemoteAndTheLocalProxyGiveTheSameJob()
        Dim oJob As New ObmenoJob(ObmenoJob.JobTypeEnum.Migration) With {.DisplayName = "Job of the proxies"}
        ' Stored directly with JobManager, so both proxies below read the same stored job.
        JobManager.SaveJob(oJob)

        ' The remote proxy reaches the job over HTTP through the API server's port.
        Dim oRemote As IJobsProxy = ProxyFactory.CreateJobsProxy("localhost", m_oServer.Port)
        Dim oRemoteJob As ObmenoJob = oRemote.GetJobAsync(oJob.UniqueID).Result
        Dim oLocalJob As ObmenoJob = ProxyFactory.CreateJobsProxy().GetJobAsync(oJob.UniqueID).Result

        Assert.Equal("Job of the proxies", oRemoteJob.DisplayName)
        ' Comparing the two JSON serializations checks every serialized field, not just the name.
        Assert.Equal(JsonConvert.SerializeObject(oLocalJob), JsonConvert.SerializeObject(oRemoteJob))

        ' The server's details reach the config; a server that does not answer marks it not connected.
        Dim oConfig As New ObmenoServerConfig With {.Host = "localhost", .Port = m_oServer.Port}
        ' ResolveServerDetailsAsync fills the passed config in place: image index, licence flag
        ' and error message.
        oRemote.ResolveServerDetailsAsync(oConfig).Wait()
        Assert.Equal(ObmenoServerConfig.ImageIndexes.Connected, oConfig.ImageIndex)
        Assert.False(oConfig.IsLicensed)
        ' FreePort gives a port with no listener, so resolving against it must fail and be
        ' recorded on the config.
        Dim oDown As New ObmenoServerConfig With {.Host = "localhost", .Port = ApiServer.FreePort()}
        ProxyFactory.CreateJobsProxy(oDown, Nothing).ResolveServerDetailsAsync(oDown).Wait()
        Assert.Equal(ObmenoServerConfig.ImageIndexes.NotConnected, oDown.ImageIndex)
        Assert.NotNull(oDown.ErrorMessage)
    End Sub

End Class
