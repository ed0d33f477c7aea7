Imports Owin
Imports System.Web.Http


Namespace Obmeno.API
''' <summary>
''' OWIN startup that hosts Web API and SignalR together in one pipeline.
''' </summary>
Public Class StartUp

    Public Sub Configuration(ByVal app As IAppBuilder)
        Dim config As New HttpConfiguration()
        ' Only attribute-routed controllers are reachable, since no convention routes are added.
        config.MapHttpAttributeRoutes()
        config.IncludeErrorDetailPolicy = IncludeErrorDetailPolicy.Always

        app.UseWebApi(config)

        Dim oHubConfiguration As New Microsoft.AspNet.SignalR.HubConfiguration()
        oHubConfiguration.EnableDetailedErrors = True
        ' Maps hubs at SignalR's default /signalr path.
        app.MapSignalR(oHubConfiguration)

    End Sub
End Class
End Namespace
