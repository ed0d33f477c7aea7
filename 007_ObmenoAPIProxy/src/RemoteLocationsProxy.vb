' Runs the same location queries as the local proxy, but through the inherited GetAPIResultAsync
' under the "locations" route prefix. Each method builds a relative route with a query string and
' escapes every string argument through EncodeQueryValue. It then awaits the call and returns the
' response's Content unchanged. The ObmenoServerConfig and ProxyInfo are handed to BaseAPIProxy at
' construction.
Imports Obmeno.Core
Imports Obmeno.Core.LocationBrowsing

Public Class RemoteLocationsProxy
    Inherits BaseAPIProxy
    Implements ILocationsProxy

    Public Sub New(oObmenoServerConfig As ObmenoServerConfig, oProxyInfo As ProxyInfo)
        MyBase.New(oObmenoServerConfig, oProxyInfo)
    End Sub

    Protected Overrides ReadOnly Property RoutePrefix As String
        Get
            Return "locations"
        End Get
    End Property

    Public Async Function BrowseSSHAsync(sServer As String, iSSHPort As Integer, sSSHUsername As String, sSSHPassword As String, sPath As String) As Task(Of List(Of BasicFileInfo)) Implements ILocationsProxy.BrowseSSHAsync
        ' The port is an Integer and formats as plain digits, so only the four strings need
        ' escaping; a Nothing argument becomes an empty value, e.g. "path=".
        Dim oReturn As APIResponse(Of List(Of BasicFileInfo)) = Await GetAPIResultAsync(Of List(Of BasicFileInfo))(String.Format("browsessh/?server={0}&sshport={1}&sshusername={2}&sshpassword={3}&path={4}", EncodeQueryValue(sServer), iSSHPort, EncodeQueryValue(sSSHUsername), EncodeQueryValue(sSSHPassword), EncodeQueryValue(sPath)))
        Return oReturn.Content
    End Function

    Public Async Function BrowseLocalAsync(sPath As String) As Task(Of List(Of BasicFileInfo)) Implements ILocationsProxy.BrowseLocalAsync
        Dim oReturn As APIResponse(Of List(Of BasicFileInfo)) = Await GetAPIResultAsync(Of List(Of BasicFileInfo))(String.Format("browselocal?path={0}", EncodeQueryValue(sPath)))
        Return oReturn.Content
    End Function

    Public Async Function DirectorySeparatorCharAsync() As Task(Of String) Implements ILocationsProxy.DirectorySeparatorCharAsync
        Dim oReturn As APIResponse(Of String) = Await GetAPIResultAsync(Of String)("directoryseparatorchar")
        Return oReturn.Content
    End Function

    Public Async Function GetDirectoryNameAsync(sPath As String) As Task(Of String) Implements ILocationsProxy.GetDirectoryNameAsync
        Dim oReturn As APIResponse(Of String) = Await GetAPIResultAsync(Of String)(String.Format("getdirectoryname/?path={0}", EncodeQueryValue(sPath)))
        Return oReturn.Content
    End Function

    Public Async Function PathExistsAsync(sPath As String) As Task(Of Boolean) Implements ILocationsProxy.PathExistsAsync
        Dim oReturn As APIResponse(Of Boolean) = Await GetAPIResultAsync(Of Boolean)(String.Format("pathexists/?path={0}", EncodeQueryValue(sPath)))
        Return oReturn.Content
    End Function

    Private Shared Function EncodeQueryValue(sValue As String) As String
        ' Nothing becomes an empty value. Otherwise reserved characters are percent-encoded, e.g.
        ' "C:\My Docs" becomes "C%3A%5CMy%20Docs", so an & or = inside a value cannot split the
        ' query.
        If sValue Is Nothing Then Return String.Empty
        Return Uri.EscapeDataString(sValue)
    End Function
End Class
