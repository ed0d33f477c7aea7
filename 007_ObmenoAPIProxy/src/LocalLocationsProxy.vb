' Serves location browsing in-process by calling ServerTools or System.IO directly, so paths and
' the separator follow the local machine's OS. No method awaits anything, so each runs
' synchronously on the caller's thread and returns an already-completed task.
Imports Obmeno.Core
Imports Obmeno.Core.LocationBrowsing

Public Class LocalLocationsProxy
    Implements ILocationsProxy

    Public Async Function BrowseSSHAsync(sServer As String, iSSHPort As Integer, sSSHUsername As String, sSSHPassword As String, sPath As String) As Task(Of List(Of BasicFileInfo)) Implements ILocationsProxy.BrowseSSHAsync
        Return ServerTools.BrowseSSH(sServer, iSSHPort, sSSHUsername, sSSHPassword, sPath)
    End Function

    Public Async Function BrowseLocalAsync(sPath As String) As Task(Of List(Of BasicFileInfo)) Implements ILocationsProxy.BrowseLocalAsync
        Return ServerTools.BrowseLocal(sPath)
    End Function

    Public Async Function DirectorySeparatorCharAsync() As Task(Of String) Implements ILocationsProxy.DirectorySeparatorCharAsync
        Return System.IO.Path.DirectorySeparatorChar.ToString()
    End Function

    Public Async Function GetDirectoryNameAsync(sPath As String) As Task(Of String) Implements ILocationsProxy.GetDirectoryNameAsync
        ' Returns Nothing for a root such as C:\.
        Return System.IO.Path.GetDirectoryName(sPath)
    End Function

    Public Async Function PathExistsAsync(sPath As String) As Task(Of Boolean) Implements ILocationsProxy.PathExistsAsync
        ' Directory.Exists tests folders only, so a path naming an existing file yields False.
        Return System.IO.Directory.Exists(sPath)
    End Function
End Class
