' Keeps the XenAPI session and pool from Initialize and shows the pool's name_label in lblPool.
Namespace Obmeno
Public Class ucPoolUtils

    Private m_oSession As XenAPI.Session
    Private m_oPool As XenAPI.Pool

    Public Sub Initialize(ByVal oSession As XenAPI.Session, ByVal oPool As XenAPI.Pool)
        m_oSession = oSession
        m_oPool = oPool
        ' Must follow the field assignments, because SetupUI reads m_oPool.
        Me.SetupUI()
    End Sub

    Private Sub SetupUI()
        Me.lblPool.Text = m_oPool.name_label
    End Sub

End Class
End Namespace
