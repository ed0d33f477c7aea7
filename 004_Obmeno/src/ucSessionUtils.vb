' Keeps the XenAPI session from Initialize and shows the given label text in lblHost.
Namespace Obmeno
Public Class ucSessionUtils

    Private m_oSession As XenAPI.Session

    Public Sub Initialize(ByVal sLabel As String, ByVal oSession As XenAPI.Session)
        m_oSession = oSession
        Me.lblHost.Text = sLabel

    End Sub

End Class
End Namespace
