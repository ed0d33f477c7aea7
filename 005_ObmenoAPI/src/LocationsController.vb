Imports System.Web.Http
Imports Obmeno.Core
Imports Obmeno.Core.LocationBrowsing

Namespace Obmeno.API
''' <summary>
''' Folders as this server sees them, for RemoteLocationsProxy: the answers that
''' LocalLocationsProxy gives in-process.
''' </summary>
<RoutePrefix("locations")>
Public Class LocationsController
    Inherits BaseObmenoController

    ''' <summary>
    ''' The SSH login comes from the query string, under the names given in FromUri. The folder is
    ''' then listed on the XenServer host through ServerTools.
    ''' </summary>
    <HttpGet, Route("browsessh")>
    Public Function BrowseSSH(<FromUri(Name:="server")> sServer As String,
                              <FromUri(Name:="sshport")> iSSHPort As Integer,
                              <FromUri(Name:="sshusername")> sSSHUsername As String,
                              <FromUri(Name:="sshpassword")> sSSHPassword As String,
                              <FromUri(Name:="path")> sPath As String) As List(Of BasicFileInfo)
        Trace()
        Return ServerTools.BrowseSSH(sServer, iSSHPort, sSSHUsername, sSSHPassword, sPath)
    End Function

    <HttpGet, Route("browselocal")>
    Public Function BrowseLocal(<FromUri(Name:="path")> sPath As String) As List(Of BasicFileInfo)
        Trace()
        ' Lists the folder on this API server's own disks, not on the caller's machine.
        Return ServerTools.BrowseLocal(sPath)
    End Function

    <HttpGet, Route("directoryseparatorchar")>
    Public Function DirectorySeparatorChar() As String
        ' This is the separator of the machine running the API, for example a backslash on
        ' Windows. Callers join remote paths with it rather than with their own.
        Return IO.Path.DirectorySeparatorChar.ToString()
    End Function

    <HttpGet, Route("getdirectoryname")>
    Public Function GetDirectoryName(<FromUri(Name:="path")> sPath As String) As String
        ' Uses this server's path rules. For example, C:\Jobs\a gives C:\Jobs, and a root such as
        ' C:\ gives Nothing.
        Return IO.Path.GetDirectoryName(sPath)
    End Function

    <HttpGet, Route("pathexists")>
    Public Function PathExists(<FromUri(Name:="path")> sPath As String) As Boolean
        ' True only for an existing directory. A file path, or a path that cannot be accessed,
        ' gives False.
        Return IO.Directory.Exists(sPath)
    End Function

End Class
End Namespace
