Imports System.Windows.Forms

Namespace Obmeno
<Serializable>
Public Class SavedServer

    Public Property LastContacted As Date?
    Public Property Server As String
    Public Property Username As String
    Public Property Password As String
    ''' <summary>
    ''' These defaults stay only with the parameterless constructor; the details-screen constructor
    ''' overwrites both ports.
    ''' </summary>
    Public Property Port As Integer = 80
    Public Property SSHPort As Integer = 22

    Public Property SSHUsername As String
    Public Property SSHPassword As String
    Public Property Description As String

    Public Property Version As String

    Public Overrides Function ToString() As String
        ' VB treats Nothing as equal to "", so an unset or empty Description falls through to the
        ' formatted form, e.g. Username "admin", Server "host", Port 80 gives "admin@host:80".
        If Me.Description <> "" Then Return Me.Description

        Return String.Format("{0}@{1}:{2}", Username, Server, Port)
    End Function

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Copies every connection field from the details control but leaves LastContacted and Version
    ''' unset.
    ''' </summary>
    Public Sub New(ucServerDetails As ucServerDetails)

        Me.Server = ucServerDetails.Server
        Me.Port = ucServerDetails.Port
        Me.SSHPort = ucServerDetails.SSHPort
        Me.Username = ucServerDetails.Username
        Me.Password = ucServerDetails.Password
        ' Description takes the server name, so ToString on an object built here shows just the
        ' server unless that name is empty.
        Me.Description = ucServerDetails.Server
        Me.SSHUsername = ucServerDetails.SSHUsername
        Me.SSHPassword = ucServerDetails.SSHPassword
    End Sub


End Class
End Namespace
