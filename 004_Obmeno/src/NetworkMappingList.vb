' Lets the user map each source network to a destination network. A list view shows one row per
' source network with its chosen destination, and a combo box of destination networks edits the
' selected row. The BuildDefaultMapping overloads fill both controls from XenAPI network listings,
' pre-matching by saved selection or by display name without regard to case, and GetMappings reads
' the result back. The NetworkMapping in each row's Tag is the real state; the subitem text only
' mirrors it.
Imports Obmeno.Core

Namespace Obmeno
Public Class NetworkMappingList

    ''' <summary>
    ''' Set while the code itself moves the combo selection, so cboDestNetworks_SelectedIndexChanged
    ''' ignores those changes and does not overwrite a row's mapping.
    ''' </summary>
    Private m_bUpdating As Boolean

    ''' <summary>
    ''' {0} receives the selected source network's display name.
    ''' </summary>
    Private Const MAPPING_TEXT As String = "The Source Network [{0}] will be mapped to :"

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Both listings use the destination server's details, and the second call also passes sVMRef.
    ''' A listed network whose name matches a destination network ignoring case, for example
    ''' Pool-Net against pool-net, is pre-mapped to it; otherwise the row shows &lt;&lt;None&gt;&gt;
    ''' and its mapping holds only the source UUID.
    ''' </summary>
    Public Sub BuildDefaultMapping(ByVal oObmenoServerConfig As ObmenoServerConfig, ByVal oDestXenServerDetails As SavedServer, ByVal sVMRef As String)
        Dim oAPIProxy As New API.Proxy.XenAPIProxy(oObmenoServerConfig)
        Dim lviNet As ListViewItem
        Me.lvNets.Items.Clear()

        Dim lstDestNetworks As List(Of NetworkItem) = oAPIProxy.ListNetworks(oDestXenServerDetails.Server, oDestXenServerDetails.Port, oDestXenServerDetails.Username, oDestXenServerDetails.Password)
        Dim lstVMNetworks As List(Of NetworkItem) = oAPIProxy.ListNetworks(oDestXenServerDetails.Server, oDestXenServerDetails.Port, oDestXenServerDetails.Username, oDestXenServerDetails.Password, sVMRef)
        For Each oSourceNetwork As NetworkItem In lstVMNetworks
            Dim res = lstDestNetworks.FirstOrDefault(Function(n) n.DisplayName.ToLower = oSourceNetwork.DisplayName.ToLower)
            lviNet = Me.lvNets.Items.Add(oSourceNetwork.DisplayName)

            If Not IsNothing(res) Then
                lviNet.SubItems.Add(res.DisplayName)
                lviNet.Tag = New Core.Jobs.NetworkMapping() With {.SrcNetworkUUID = oSourceNetwork.UUID, .DestNetworkUUID = res.UUID}
            Else
                lviNet.SubItems.Add("<<None>>")
                lviNet.Tag = New Core.Jobs.NetworkMapping() With {.SrcNetworkUUID = oSourceNetwork.UUID}
            End If
            lviNet.ImageIndex = 0
        Next

        m_bUpdating = True
        ' The placeholder with an empty UUID is inserted only after matching, so no source network
        ' can match it, and it sits at index 0 so SelectedIndex 0 means no destination.
        lstDestNetworks.Insert(0, New NetworkItem() With {.DisplayName = "<<None>>", .UUID = ""})
        Me.cboDestNetworks.DataSource = lstDestNetworks
        Me.cboDestNetworks.DisplayMember = "DisplayName"
        Me.cboDestNetworks.ValueMember = "UUID"
        Me.cboDestNetworks.SelectedIndex = 0
        m_bUpdating = False

        ' Rows are sorted by source name before the first is selected, and that selection fires
        ' lvNets_SelectedIndexChanged, which loads the row into the label and the combo.
        Me.lvNets.Sorting = SortOrder.Ascending
        Me.lvNets.Sort()
        If Me.lvNets.Items.Count > 0 Then Me.lvNets.Items(0).Selected = True


    End Sub

    ''' <summary>
    ''' BuildDefaultMapping for this machine's XenAPI proxy, for callers that await it.
    ''' </summary>
    Public Function BuildDefaultMappingAsync(ByVal oDestServer As Core.Jobs.ServerDetails, ByVal sVMRef As String) As Task
        ' Runs synchronously on the calling thread and returns a task that is already complete;
        ' the proxy is given Nothing for its configuration.
        BuildDefaultMapping(Nothing, New SavedServer(oDestServer), sVMRef)
        Return Task.CompletedTask
    End Function

    Public Function BuildDefaultMappingAsync(ByVal oSrcServer As Core.Jobs.ServerDetails, ByVal oDestServer As Core.Jobs.ServerDetails, ByVal bReset As Boolean, ByVal lstSelection As List(Of Core.Jobs.NetworkMapping)) As Task
        BuildDefaultMapping(Nothing, New SavedServer(oSrcServer), New SavedServer(oDestServer), bReset, lstSelection)
        Return Task.CompletedTask
    End Function

    Public Sub BuildDefaultMapping(ByVal oObmenoServerConfig As ObmenoServerConfig, ByVal oSrcXenServerDetails As SavedServer, ByVal oDestXenServerDetails As SavedServer, ByVal bReset As Boolean, ByVal lstSelection As List(Of Core.Jobs.NetworkMapping))
        Dim oAPIProxy As New API.Proxy.XenAPIProxy(oObmenoServerConfig)
        Dim lviNet As ListViewItem

        ' When rows are already present and bReset is False, nothing is reloaded, so edits the
        ' user made survive repeated calls.
        If Me.lvNets.Items.Count = 0 OrElse bReset Then
            Me.lvNets.Items.Clear()

            Dim lstDestNetworks As List(Of NetworkItem) = oAPIProxy.ListNetworks(oDestXenServerDetails.Server, oDestXenServerDetails.Port, oDestXenServerDetails.Username, oDestXenServerDetails.Password)
            Dim lstSrcNetworks As List(Of NetworkItem) = oAPIProxy.ListNetworks(oSrcXenServerDetails.Server, oSrcXenServerDetails.Port, oSrcXenServerDetails.Username, oSrcXenServerDetails.Password)

            For Each oSourceNetwork As NetworkItem In lstSrcNetworks
                ' A saved mapping for this source UUID wins over name matching. If its destination
                ' UUID is not among the destination networks, the row gets <<None>> and does not
                ' fall back to the name. lstSelection must not be Nothing.
                Dim mapping = lstSelection.FirstOrDefault(Function(kvp) kvp.SrcNetworkUUID = oSourceNetwork.UUID)
                Dim oCurrent As NetworkItem
                If Not IsNothing(mapping) Then
                    oCurrent = lstDestNetworks.FirstOrDefault(Function(n) n.UUID = mapping.DestNetworkUUID)
                Else
                    oCurrent = lstDestNetworks.FirstOrDefault(Function(n) n.DisplayName.ToLower = oSourceNetwork.DisplayName.ToLower)
                End If

                lviNet = Me.lvNets.Items.Add(oSourceNetwork.DisplayName)

                If Not IsNothing(oCurrent) Then
                    lviNet.SubItems.Add(oCurrent.DisplayName)
                    lviNet.Tag = New Core.Jobs.NetworkMapping() With {.SrcNetworkUUID = oSourceNetwork.UUID, .DestNetworkUUID = oCurrent.UUID}
                Else
                    lviNet.SubItems.Add("<<None>>")
                    lviNet.Tag = New Core.Jobs.NetworkMapping() With {.SrcNetworkUUID = oSourceNetwork.UUID}
                End If
                lviNet.ImageIndex = 0
            Next

            m_bUpdating = True
            lstDestNetworks.Insert(0, New NetworkItem() With {.DisplayName = "<<None>>", .UUID = ""})
            Me.cboDestNetworks.DataSource = lstDestNetworks
            Me.cboDestNetworks.DisplayMember = "DisplayName"
            Me.cboDestNetworks.ValueMember = "UUID"
            Me.cboDestNetworks.SelectedIndex = 0
            m_bUpdating = False

            Me.lvNets.Sorting = SortOrder.Ascending
            Me.lvNets.Sort()
            If Me.lvNets.Items.Count > 0 Then Me.lvNets.Items(0).Selected = True
        End If
    End Sub

    ''' <summary>
    ''' Returns the row Tags in the list's current sorted order. A row left unmatched while building
    ''' has no destination UUID set, while a row set to &lt;&lt;None&gt;&gt; through the combo
    ''' carries an empty string.
    ''' </summary>
    Public Function GetMappings() As List(Of Core.Jobs.NetworkMapping)
        Dim lstNetMapping As New List(Of Core.Jobs.NetworkMapping)
        Dim oksNM As Core.Jobs.NetworkMapping
        For Each lvi As ListViewItem In Me.lvNets.Items
            oksNM = lvi.Tag
            lstNetMapping.Add(oksNM)
        Next
        Return lstNetMapping
    End Function

    Public ReadOnly Property SelectedItems As ListView.SelectedListViewItemCollection
        Get
            Return Me.lvNets.SelectedItems
        End Get
    End Property

    Private Sub lvNets_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvNets.SelectedIndexChanged
        If Me.lvNets.SelectedItems.Count = 1 Then
            ' Moving the combo to match the row is guarded, so it is not written back into the row
            ' being shown.
            m_bUpdating = True
            Dim lviNet As ListViewItem = lvNets.SelectedItems(0)
            Dim oCurrent As Core.Jobs.NetworkMapping = lviNet.Tag
            Me.lblMappingLabel.Text = String.Format(MAPPING_TEXT, lviNet.Text)
            ' An empty destination UUID and a missing one both select the <<None>> entry at index
            ' 0.
            If Not String.IsNullOrEmpty(oCurrent.DestNetworkUUID) Then
                Me.cboDestNetworks.SelectedValue = oCurrent.DestNetworkUUID
            Else
                Me.cboDestNetworks.SelectedIndex = 0
            End If
            m_bUpdating = False
        End If
    End Sub

    Private Sub cboDestNetworks_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboDestNetworks.SelectedIndexChanged
        If Not m_bUpdating Then
            If lvNets.SelectedItems.Count = 1 Then
                Dim lviNet As ListViewItem = lvNets.SelectedItems(0)
                Dim oCurrent As Core.Jobs.NetworkMapping = lviNet.Tag
                ' SelectedIndex is -1 when the combo has no selection, and such a change is
                ' ignored.
                If Me.cboDestNetworks.SelectedIndex >= 0 Then
                    ' A new NetworkMapping replaces the Tag rather than changing the old one. It
                    ' keeps the source UUID and takes the combo's value, which is an empty string
                    ' for <<None>>.
                    lviNet.Tag = New Core.Jobs.NetworkMapping() With {.SrcNetworkUUID = oCurrent.SrcNetworkUUID, .DestNetworkUUID = CStr(Me.cboDestNetworks.SelectedValue)}
                    lviNet.SubItems(1).Text = Me.cboDestNetworks.Text
                End If
            End If
        End If
    End Sub
End Class
End Namespace
