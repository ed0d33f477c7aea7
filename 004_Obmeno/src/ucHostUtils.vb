' Fills a host details panel from a XenAPI host record, showing labels, address, product version
' and CPU and VM counts, then hands the same session, host and update data to the patch management
' control.
Namespace Obmeno
Public Class ucHostUtils

    Private m_oSession As XenAPI.Session
    Private m_oHost As XenAPI.Host

    Public Sub Initialize(ByVal oSession As XenAPI.Session, ByVal oHost As XenAPI.Host, ByVal sUpdateData As String)
        m_oSession = oSession
        m_oHost = oHost

        lblHost.Text = "Host Details - " + m_oHost.name_label
        lblDescription.Text = m_oHost.name_description
        lblAddress.Text = m_oHost.address
        lblVersion.Text = m_oHost.software_version("product_version")

        ' Both counts come from list sizes on the host object passed in, so they show the state it
        ' held when it was given.
        lblCPUs.Text = m_oHost.host_CPUs.Count.ToString
        lblVMs.Text = m_oHost.resident_VMs.Count.ToString

        ' sUpdateData is not read here; it is only passed on.
        Me.ucPatchManagment.Initialize(m_oSession, m_oHost, sUpdateData)
    End Sub

End Class
End Namespace
