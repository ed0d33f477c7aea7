' Wraps an SFTP entry, a local drive root or a local path in one flat record of name, full path,
' kind and size, so remote and local items can be listed the same way. Each constructor copies or
' works out these values once, and the object keeps no link to its source. The other classes here
' are plain data holders for task timing and network pairs.
Imports System.IO
Imports Renci.SshNet.Sftp

Namespace Obmeno.Core
Public Class BasicRemoteFileInfo
    Public Sub New()

    End Sub

    Public Sub New(oFile As SftpFile)
        Me.Name = oFile.Name
        Me.FullName = oFile.FullName
        Me.IsDirectory = oFile.IsDirectory
        Me.IsRegularFile = oFile.IsRegularFile
        Me.Length = oFile.Length
    End Sub

    ''' <summary>
    ''' Uses the drive's root directory, so Name and FullName are both the root path; Length is not
    ''' set and stays 0.
    ''' </summary>
    Public Sub New(oDrive As DriveInfo)
        Me.Name = oDrive.RootDirectory.Name
        Me.FullName = oDrive.RootDirectory.FullName
        Me.IsDirectory = True
        Me.IsRegularFile = False
    End Sub

    Public Sub New(sPath As String)
        Me.Name = System.IO.Path.GetFileName(sPath)
        Me.FullName = sPath

        ' File.GetAttributes throws if the path does not exist, so this constructor fails on a
        ' missing path instead of returning an empty record.
        Dim oDirInfo = IO.File.GetAttributes(sPath)
        ' Directories are checked first and get Length 0, because FileInfo.Length cannot be read
        ' for a directory.
        If oDirInfo.HasFlag(FileAttributes.Directory) Then
            Me.IsDirectory = True
            Me.IsRegularFile = False
            Me.Length = 0
        ElseIf IO.File.Exists(sPath) Then
            Me.IsDirectory = False
            Me.IsRegularFile = True
            Dim oFileInfo = New FileInfo(sPath)
            Me.Length = oFileInfo.Length
        End If

    End Sub

    Public Property Name As String

    Public Property FullName As String

    Public Property IsDirectory As Boolean
    Public Property IsDrive As Boolean
    Public Property IsRegularFile As Boolean
    Public Property Length As Long
End Class

Public Class BasicTaskInfo
    Public Property NextRunTime As DateTime
    Public Property Id As String
    Public Property Enabled As Boolean
End Class

Public Class NetworkItem
    Public Property DisplayName As String
    Public Property UUID As String
End Class

''' <summary>
''' Carries display names as well as UUIDs, unlike the Jobs.NetworkMapping class, which pairs UUIDs
''' only.
''' </summary>
Public Class NetworkMapping
    Public Property DestinationNetworkName As String

    Public Property DestinationUUID As String

    Public Property SourceNetworkName As String

    Public Property SourceUUID As String
End Class


End Namespace
