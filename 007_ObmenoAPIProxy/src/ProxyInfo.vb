''' <summary>
''' Plain holder for a proxy's host, port, domain and login credentials.
''' </summary>
Public Class ProxyInfo

    Property Host As String
    Property Port As Integer
    Property Domain As String
    Property UserName As String
    Property Password As String

End Class
