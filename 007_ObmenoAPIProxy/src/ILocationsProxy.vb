''' <summary>
''' Declares asynchronous operations for listing a directory's entries as BasicFileInfo lists,
''' either on a server reached over SSH with port and credentials or at a local path, plus helpers
''' returning the directory separator, a path's directory name and whether a path exists.
''' </summary>
Public Interface ILocationsProxy
    Function BrowseSSHAsync(sServer As String, iSSHPort As Integer, sSSHUsername As String, sSSHPassword As String, sPath As String) As System.Threading.Tasks.Task(Of System.Collections.Generic.List(Of Obmeno.Core.LocationBrowsing.BasicFileInfo))
    Function BrowseLocalAsync(sPath As String) As System.Threading.Tasks.Task(Of System.Collections.Generic.List(Of Obmeno.Core.LocationBrowsing.BasicFileInfo))
    Function DirectorySeparatorCharAsync() As System.Threading.Tasks.Task(Of String)
    Function GetDirectoryNameAsync(sPath As String) As System.Threading.Tasks.Task(Of String)
    Function PathExistsAsync(sPath As String) As System.Threading.Tasks.Task(Of Boolean)
End Interface
