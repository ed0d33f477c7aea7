Imports Owin
Imports Microsoft.Owin.Cors
Imports Microsoft.AspNet.SignalR

Public Class ObmenoStartUp

    Public Sub Configuration(app As IAppBuilder)
        app.UseCors(CorsOptions.AllowAll)
        ' 005's StartUp maps the Web API 2 routes and SignalR (this project's hub).
        Call New Obmeno.API.StartUp().Configuration(app)

    End Sub

End Class
