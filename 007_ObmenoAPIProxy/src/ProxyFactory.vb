' Picks between in-process and server-backed location and job proxies: a Nothing server config, or
' the parameterless overload, yields a local proxy, while a config or a host and port yields a
' remote one.
Imports Obmeno.Core

Public Class ProxyFactory

    ''' <summary>
    ''' Creates a ILocationsProxy depending on the Obmeno server in place
    ''' </summary>
    ''' <param name="oObmenoServerConfig">The ObmenoServerConfig. If null created a Local Proxy</param>
    ''' <returns>ILocationsProxy</returns>
    Public Shared Function CreateLocatonProxy(oObmenoServerConfig As ObmenoServerConfig, oProxyInfo As ProxyInfo) As ILocationsProxy
        ' oProxyInfo is used only on the remote branch; the local proxy ignores it.
        If oObmenoServerConfig Is Nothing Then
            Return New LocalLocationsProxy
        Else
            Return New RemoteLocationsProxy(oObmenoServerConfig, oProxyInfo)
        End If
    End Function

    Public Shared Function CreateJobsProxy(oObmenoServerConfig As ObmenoServerConfig, oProxyInfo As ProxyInfo) As IJobsProxy
        If oObmenoServerConfig Is Nothing Then
            Return New LocalJobsProxy
        Else
            Return New RemoteJobsProxy(oObmenoServerConfig, oProxyInfo)
        End If
    End Function

    Public Shared Function CreateJobsProxy() As IJobsProxy
        Return New LocalJobsProxy
    End Function

    ''' <summary>
    ''' Builds the remote proxy from host and port alone, without a config or ProxyInfo.
    ''' </summary>
    Public Shared Function CreateJobsProxy(sHost As String, iPort As Integer) As IJobsProxy
        Return New RemoteJobsProxy(sHost, iPort)
    End Function
End Class
