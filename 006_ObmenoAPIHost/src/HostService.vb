Imports Microsoft.Owin.Hosting
Imports Microsoft.AspNetCore.Hosting

''' <summary>
''' Windows-service body that Topshelf creates once and drives through Start and Stop, running two
''' web hosts side by side in one process.
''' </summary>
Public Class HostService

    Private m_oWebbApp As IDisposable
    Private m_oCoreHost As IWebHost

    Public Sub Start()
        Dim sHostUrl As String = String.Format("http://localhost:{0}", My.Settings.Port)
        Dim oOptions As New StartOptions
        oOptions.Urls.Add(sHostUrl)
        ' OWIN self-host on localhost at the configured port; the returned handle is kept so Stop
        ' can shut it down.
        m_oWebbApp = WebApp.Start(Of ObmenoStartUp)(oOptions)
        ' The ASP.NET Core app (api/*, /processingHub) at the URL its clients are configured with.
        m_oCoreHost = New WebHostBuilder().UseKestrel().UseUrls(My.Settings.APIHostURL).UseStartup(Of Obmeno.API.Services.Startup)().Build()
        m_oCoreHost.Start()
        Helpers.ShowConfiguration(sHostUrl & " and " & My.Settings.APIHostURL)

    End Sub

    ''' <summary>
    ''' Expects Start to have finished, because both fields are only assigned there.
    ''' </summary>
    Public Sub [Stop]()
        m_oWebbApp.Dispose()
        m_oCoreHost.Dispose()
    End Sub

End Class
