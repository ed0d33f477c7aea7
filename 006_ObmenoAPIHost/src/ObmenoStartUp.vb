Imports Owin
Imports Microsoft.Owin.Cors
Imports Microsoft.AspNet.SignalR

Public Class ObmenoStartUp

    Public Sub Configuration(app As IAppBuilder)
        app.UseCors(CorsOptions.AllowAll)
        Dim oConfig = New HubConfiguration
        oConfig.EnableDetailedErrors = True
        app.MapSignalR(oConfig)

    End Sub

End Class
