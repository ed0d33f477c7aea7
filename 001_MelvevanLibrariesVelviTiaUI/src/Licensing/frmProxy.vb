Imports Melvevan.Libraries.VelviTia.Licensing

Namespace Licensing
''' <summary>
''' Asks for the proxy server that licensing calls go through. ProxyInfo fills the boxes and, after
''' OK, returns what was entered.
''' </summary>
Public Class frmProxy

    ''' <summary>
    ''' Reading builds a new ProxyInfo from the trimmed boxes each time, so later edits show up on
    ''' the next read. Writing fills the boxes.
    ''' </summary>
    Public Property ProxyInfo As ProxyInfo
        Get
            Return New ProxyInfo With {.Host = ProxyServer, .Port = ProxyPort, .UserName = ProxyUsername, .Password = ProxyPassword, .Domain = ProxyDomain}
        End Get
        Set(value As ProxyInfo)
            ' Nothing leaves the boxes as they are.
            If value Is Nothing Then Return
            txtServer.Text = value.Host
            ' Setting NumericUpDown.Value outside its range throws, so the port is clamped first.
            ' A port below Minimum shows as Minimum, and one above Maximum shows as Maximum.
            nudPort.Value = Math.Max(nudPort.Minimum, Math.Min(nudPort.Maximum, value.Port))
            txtUsername.Text = value.UserName
            txtPassword.Text = value.Password
            txtDomain.Text = value.Domain
        End Set
    End Property

    Public ReadOnly Property ProxyServer As String
        Get
            Return txtServer.Text.Trim()
        End Get
    End Property

    Public ReadOnly Property ProxyPort As Integer
        Get
            Return CInt(nudPort.Value)
        End Get
    End Property

    Public ReadOnly Property ProxyUsername As String
        Get
            Return txtUsername.Text.Trim()
        End Get
    End Property

    Public ReadOnly Property ProxyPassword As String
        Get
            ' The password is the only value not trimmed, so any spaces the user types around it
            ' are kept.
            Return txtPassword.Text
        End Get
    End Property

    Public ReadOnly Property ProxyDomain As String
        Get
            Return txtDomain.Text.Trim()
        End Get
    End Property

    Private Sub txtServer_TextChanged(sender As Object, e As EventArgs) Handles txtServer.TextChanged
        ' A server of only spaces counts as empty, so OK stays disabled until a real host name is
        ' entered.
        cmdOK.Enabled = (txtServer.Text.Trim() <> "")
    End Sub
End Class
End Namespace
