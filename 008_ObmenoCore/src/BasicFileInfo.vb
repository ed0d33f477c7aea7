' Gives local files, local drives and SFTP listing entries one common shape, so callers can handle
' remote and local entries the same way. Each constructor fills the name, full path, display name
' and type flags from its own source. The parameterless constructor leaves every property at its
' default value.
Imports System.IO
Imports Renci.SshNet.Sftp
Namespace Obmeno.Core
Public Class BasicFileInfo

    Public Property Name As String
    Public Property FullName As String
    Public Property IsDirectory As Boolean
    Public Property IsDrive As Boolean
    Public Property IsRegularFile As Boolean
    Public Property Length As Long
    Public Property DisplayName As String

    Public Sub New()
        'Do nothing
    End Sub
    Public Sub New(oFile As SftpFile)
        Me.Name = oFile.Name
        Me.DisplayName = oFile.Name
        Me.FullName = oFile.FullName
        Me.IsDirectory = oFile.IsDirectory
        Me.IsRegularFile = oFile.IsRegularFile
        Me.Length = oFile.Length

    End Sub
    ''' <summary>
    ''' A drive counts as a directory. Its volume label can only be read when the drive is ready; a
    ''' ready drive "C:\" with the label "Data" shows as "C:\ [Data]". A drive that is not ready
    ''' shows just its root directory name.
    ''' </summary>
    Public Sub New(oDrive As DriveInfo)
        Me.Name = oDrive.RootDirectory.Name
        Me.FullName = oDrive.RootDirectory.FullName
        Me.IsDirectory = True
        Me.IsDrive = True
        Me.IsRegularFile = False

        If oDrive.IsReady Then
            Me.DisplayName = oDrive.Name
            If Not String.IsNullOrEmpty(oDrive.VolumeLabel) Then
                Me.DisplayName &= " [" & oDrive.VolumeLabel & "]"
            End If
        Else
            Me.DisplayName = Me.Name
        End If

    End Sub
    ''' <summary>
    ''' File.GetAttributes throws if the path does not exist. A path that is neither a directory nor
    ''' an existing file leaves both type flags False and Length 0.
    ''' </summary>
    Public Sub New(sPath As String)
        Me.Name = Path.GetFileName(sPath)
        Me.FullName = sPath
        Me.DisplayName = Me.Name

        Dim oAttrib As FileAttributes = File.GetAttributes(sPath)
        If oAttrib.HasFlag(FileAttributes.Directory) Then
            Me.IsDirectory = True
            Me.IsRegularFile = False
            Me.Length = 0
        Else
            If File.Exists(sPath) Then
                Me.IsDirectory = False
                Me.IsRegularFile = True
                Dim oFile As FileInfo = New FileInfo(sPath)
                Me.Length = oFile.Length
            End If
        End If
    End Sub

End Class
End Namespace
