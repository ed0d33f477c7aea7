Imports Obmeno.Core
Imports Obmeno.API.Proxy
Imports Obmeno.Core.Jobs

Namespace Obmeno
''' <summary>
''' Lists the storage repositories of a XenServer pool to pick one from; each item's Tag is the SR's
''' UUID.
''' </summary>
Public Class SRList
    Inherits ListView

    Public Sub New()
        View = View.Details
        FullRowSelect = True
        MultiSelect = False
        HideSelection = False
        Columns.Add("Storage Repository", 260)
        Columns.Add("Type", 80)
        Columns.Add("Host", 120)
        Columns.Add("Size", 90)
        Columns.Add("Used", 90)
    End Sub

    ''' <summary>
    ''' The selected SR's item, or Nothing (also before the list is first shown, when SelectedItems
    ''' is still empty).
    ''' </summary>
    Public ReadOnly Property SelectedItem As ListViewItem
        Get
            Return Items.Cast(Of ListViewItem)().FirstOrDefault(Function(i) i.Selected)
        End Get
    End Property

    ''' <summary>
    ''' Lists the SRs of the server (those the host sForHostUUID can use, when given) through the Obmeno
    ''' server oObmenoServerConfig (this machine when Nothing) and selects sSelectedId.
    ''' </summary>
    Public Sub ListSRs(oObmenoServerConfig As ObmenoServerConfig, oServer As SavedServer, sForHostUUID As String, sSelectedId As String)
        Dim oProxy As New XenAPIProxy(oObmenoServerConfig)
        Populate(oProxy.ListSRs(oServer.Server, oServer.Port, oServer.Username, oServer.Password, sForHostUUID), sSelectedId)
    End Sub

    Public Async Function ListSRsAsync(oServer As ServerDetails, sForHostUUID As String, sSelectedId As String) As Task
        Dim oProxy As New XenAPIProxy(Nothing)
        Dim lstSRs = Await Task.Run(Function() oProxy.ListSRs(oServer.ServerAddress, oServer.Port, oServer.UserName, oServer.Password, sForHostUUID))
        Populate(lstSRs, sSelectedId)
    End Function

    Private Sub Populate(lstSRs As IEnumerable(Of SRItem), sSelectedId As String)
        BeginUpdate()
        Items.Clear()
        For Each oSR In lstSRs
            Dim oItem As New ListViewItem(oSR.DisplayName) With {.Tag = oSR.UUID}
            oItem.SubItems.Add(oSR.Type)
            oItem.SubItems.Add(oSR.Host)
            oItem.SubItems.Add(Melvevan.Libraries.VelviTia.General.ReduceBytes(oSR.PhysicalSize))
            oItem.SubItems.Add(Melvevan.Libraries.VelviTia.General.ReduceBytes(oSR.PhysicalUtilisation))
            Items.Add(oItem)
            oItem.Selected = oSR.UUID = sSelectedId
        Next
        EndUpdate()
    End Sub

End Class
End Namespace
