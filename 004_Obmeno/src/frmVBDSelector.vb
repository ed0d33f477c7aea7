' Dialog for choosing which of a VM's disks to exclude. When shown, it loads the VM's disks
' through the proxy using the saved server's credentials. It flags each disk whose VDI UUID is
' already excluded and lists them sorted by name. Clicking OK writes the checked rows back into
' the VM item it was given, replacing its excluded list and snapshot option.
Imports Obmeno.Core
Imports Obmeno.API.Proxy

Namespace Obmeno
Public Class frmVBDSelector

    Dim m_oVMItem As VMItem
    Dim m_oXenAPIProxy As XenAPIProxy
    Dim m_oXenServerDetails As SavedServer

    Public Sub New(ByVal oXenAPIProxy As XenAPIProxy, ByVal oXenServerDetails As SavedServer, ByVal oVMItem As VMItem)
        MyBase.New()
        InitializeComponent()
        m_oVMItem = oVMItem
        m_oXenAPIProxy = oXenAPIProxy
        m_oXenServerDetails = oXenServerDetails
    End Sub

    Private Sub frmVBDSelector_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        Text = "Excluded Disks [" & m_oVMItem.DisplayName & "]"
        olvDisks.ConfigureStandardOptions(Nothing, Nothing)
        olvcName.ImageGetter = Function(o) 0
        olvDisks.PopulateObjects(GetVBDItems(), olvcName, System.Windows.Forms.SortOrder.Ascending, System.Windows.Forms.ColumnHeaderAutoResizeStyle.ColumnContent)

        chkExcludeBeforeSnapshot.Checked = m_oVMItem.ExcludeBeforeSnapshot

    End Sub

    Private Function GetVBDItems() As IEnumerable

        Dim items = m_oXenAPIProxy.GetVBDItems(m_oVMItem, m_oXenServerDetails.Server, m_oXenServerDetails.Port, m_oXenServerDetails.Username, m_oXenServerDetails.Password)

        For Each vbdItem In items
            ' A disk is flagged only when the list exists and holds its VDI UUID; a null list
            ' flags nothing.
            vbdItem.Excluded = (m_oVMItem.ExcludedVDIs IsNot Nothing) AndAlso m_oVMItem.ExcludedVDIs.Contains(vbdItem.VDIUUID)
        Next

        Return items
    End Function

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        ' Creates the list on first use so Clear and Add below never act on null.
        If m_oVMItem.ExcludedVDIs Is Nothing Then
            m_oVMItem.ExcludedVDIs = New List(Of String)
        End If
        m_oVMItem.ExcludedVDIs.Clear()
        For Each oItem As VBDItem In olvDisks.CheckedObjects
            m_oVMItem.ExcludedVDIs.Add(oItem.VDIUUID)
        Next

        m_oVMItem.ExcludeBeforeSnapshot = chkExcludeBeforeSnapshot.Checked

    End Sub

End Class
End Namespace
