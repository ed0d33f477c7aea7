' Stores a server's address, ports and two sets of credentials. Only the encrypted passwords are
' serialized to JSON, and the plain-text Password and SSHPassword properties convert to and from
' them on each access.
Imports Melvevan.Libraries.VelviTia.Encryption
Imports Newtonsoft.Json

Namespace Obmeno.Core.Jobs
Public Class ServerDetails
    Public Property ServerAddress As String
    Public Property AlternateServers As List(Of String)
    Public Property SSHPort As Integer
    Public Property Port As Integer
    Public Property UserName As String
    Public Property EncryptedPassword As String

    Public Property SSHUserName As String
    Public Property EncryptedSSHPassword As String

    ''' <summary>
    ''' JsonIgnore keeps the plain text out of JSON. Setting this property replaces
    ''' EncryptedPassword, and reading it decrypts with the same key literal.
    ''' </summary>
    <JsonIgnore>
    Public Property Password As String
        Get
            Return Utils.Decrypt(EncryptedPassword, "ENCRYPTION_KEY_PLACEHOLDER")
        End Get
        Set(value As String)
            Me.EncryptedPassword = Utils.Encrypt(value, "ENCRYPTION_KEY_PLACEHOLDER")
        End Set
    End Property

    <JsonIgnore>
    Public Property SSHPassword As String
        Get
            Return Utils.Decrypt(EncryptedSSHPassword, "ENCRYPTION_KEY_PLACEHOLDER")
        End Get
        Set(value As String)
            Me.EncryptedSSHPassword = Utils.Encrypt(value, "ENCRYPTION_KEY_PLACEHOLDER")
        End Set
    End Property

    ''' <summary>
    ''' Default ports are 22 for SSH and 80 for the main connection. The empty AlternateServers list
    ''' means callers never get Nothing.
    ''' </summary>
    Public Sub New()
        SSHPort = 22
        Port = 80
        AlternateServers = New List(Of String)
    End Sub
End Class
End Namespace
