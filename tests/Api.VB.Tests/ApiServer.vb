Imports System.Configuration
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports Melvevan.Libraries.VelviTia.ApplicationFeedback
Imports Obmeno.API.Host
Imports Xunit

''' <summary>
''' The API server started in this process as its service starts it (HostService), on free
''' loopback ports, over one temp folder: the data folder (jobs, licence) through XDG_DATA_HOME,
''' the simulated pool through XENAPI_STUB_POOL and the logs.
''' </summary>
Public NotInheritable Class ApiServer
    Implements IDisposable

    Public Const PoolPort As Integer = 8580
    Public Const PoolUser As String = "root"
    Public Const PoolPassword As String = "xenstub"

    Public ReadOnly Property Root As String = Path.Combine(Path.GetTempPath(), "obmeno-api-vb-tests-" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' The port of the Web API 2 routes and the SignalR 2 hub.
    ''' </summary>
    Public ReadOnly Property Port As Integer = FreePort()
    Public ReadOnly Property Url As String = "http://localhost:" & Port & "/"

    Private ReadOnly m_oHost As New HostService()

    Public Sub New()
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", Path.Combine(Root, "data"))
        Environment.SetEnvironmentVariable("XENAPI_STUB_POOL", Path.Combine(Root, "pool"))
        Logging.CompanyName = Path.Combine(Root, "logs")
        ' The server's own settings (My.Settings), as its app.config would give them.
        Dim oSettings = CType(GetType(HostService).Assembly.GetType("Obmeno.API.Host.My.MySettings").GetProperty("Default").GetValue(Nothing), ApplicationSettingsBase)
        oSettings("Port") = Port
        oSettings("APIHostURL") = "http://localhost:" & FreePort()
        m_oHost.Start()
    End Sub

    Public Shared Function FreePort() As Integer
        Dim oListener As New TcpListener(IPAddress.Loopback, 0)
        oListener.Start()
        Dim iPort As Integer = CType(oListener.LocalEndpoint, IPEndPoint).Port
        oListener.Stop()
        Return iPort
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        m_oHost.Stop()
        Try
            Directory.Delete(Root, True)
        Catch ex As Exception
        End Try
    End Sub
End Class

<CollectionDefinition("Api")>
Public Class ApiCollection
    Implements ICollectionFixture(Of ApiServer)
End Class
