' Fills the lvNets list with the networks reported by a XenAPI server and keeps the user's
' selection across reloads. The three ListNetworks overloads form one chain: the ucServerDetails
' overload passes on its connection fields, the credentials overload opens and closes a session,
' and the session overload does the listing. Selection changes in the list are re-raised as this
' control's own SelectedIndexChanged event.
Option Explicit On
Imports XenAPI

Namespace Obmeno
Public Class NetworkList

#Region "Events"
    Public Event SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
#End Region

#Region "Methods"
    Public Sub ListNetworks(ByVal ucServerDetails As Obmeno.ucServerDetails, Optional ByVal sCurrentSelection As String = Nothing)
        ListNetworks(ucServerDetails.Server, ucServerDetails.Port, ucServerDetails.Username, ucServerDetails.Password, sCurrentSelection)
    End Sub

    ''' <summary>
    ''' Login happens before the Try, so if it fails there is no logout; once logged in, the Finally
    ''' logs out even when listing throws.
    ''' </summary>
    Public Sub ListNetworks(ByVal sServer As String, ByVal iPort As Integer, ByVal sUserName As String, ByVal sPassword As String, Optional ByVal sCurrentSelection As String = Nothing)
        Dim oSession As New XenAPI.Session(sServer, iPort)
        oSession.login_with_password(sUserName, sPassword)
        Try
            ListNetworks(oSession, sCurrentSelection)
        Finally
            oSession.logout()
        End Try
    End Sub

    Public Sub ListNetworks(ByVal oSession As XenAPI.Session, Optional ByVal sCurrentSelection As String = Nothing)
        Dim oList As New List(Of String)
        Dim oItem As ListViewItem
        ' The selected uuids are captured first, because clearing the items below also drops the
        ' selection.
        For Each oItem In lvNets.SelectedItems
            oList.Add(oItem.Tag)
        Next

        lvNets.Items.Clear()
        For Each oNetRecord As KeyValuePair(Of XenAPI.XenRef(Of XenAPI.Network), XenAPI.Network) In XenAPI.Network.get_all_records(oSession)
            With oNetRecord.Value
                oItem = lvNets.Items.Add(.name_label)
                oItem.SubItems.Add(.name_description)
                oItem.Tag = .uuid
                oItem.ImageIndex = 0
                ' A row is selected if its uuid was selected before the reload or equals
                ' sCurrentSelection; for example, with nothing previously selected and
                ' sCurrentSelection Nothing, no row is selected.
                oItem.Selected = Not (Not oList.Contains(.uuid) AndAlso (IsNothing(sCurrentSelection) OrElse sCurrentSelection <> .uuid))
            End With
        Next

        ' Rows are sorted by their first column, the network name label.
        lvNets.Sorting = SortOrder.Ascending
        lvNets.Sort()
    End Sub

#End Region

#Region "Properties"
    Public ReadOnly Property SelectedItems() As ListView.SelectedListViewItemCollection
        Get
            Return lvNets.SelectedItems
        End Get
    End Property
#End Region

#Region "Events"
    Private Sub lvSRs_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvNets.SelectedIndexChanged
        RaiseEvent SelectedIndexChanged(sender, e)
    End Sub
#End Region

End Class
End Namespace
