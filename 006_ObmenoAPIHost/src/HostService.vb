Imports Microsoft.Owin.Hosting

Public Class HostService

    Private m_oWebbApp As IDisposable

    Public Sub Start()
        Dim sHostUrl As String = String.Format("http://localhost:{0}", My.Settings.Port)
        Dim oOptions As New StartOptions
        oOptions.Urls.Add(sHostUrl)
        m_oWebbApp = WebApp.Start(Of ObmenoStartUp)(oOptions)
        Helpers.ShowConfiguration(sHostUrl)

    End Sub

    Public Sub [Stop]()
        m_oWebbApp.Dispose()
    End Sub

End Class
