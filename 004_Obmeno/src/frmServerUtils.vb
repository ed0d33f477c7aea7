' Shows each saved server in a tree, logs in to each one on a thread-pool thread, and adds its
' hosts as child nodes, giving the pool master its own icon. A node's Tag moves through stages:
' SavedServer when listed, Session once login succeeds, and Host for child nodes; selection,
' logout and the worker all switch on that type. The update list downloaded on each rebuild is
' held in m_sUpdateData and handed to the host panel. Worker threads reach the tree only through
' Invoke.
Imports System.Net
Imports System.Threading
Imports System.Xml
Imports XenAPI

Namespace Obmeno
Public Class frmServerUtils
    ''' <summary>
    ''' These delegates let AddNode and SetNodeState re-invoke themselves on the UI thread when
    ''' called from a worker.
    ''' </summary>
    Private Delegate Function AddNode_Delegate(ByVal ndNode As TreeNode, ByVal sText As String, ByVal oTagObject As Object) As TreeNode
    Private Delegate Sub SetNodeState_Delegate(ByVal ndNode As TreeNode, ByVal iIndex As Integer, ByVal sText As String)

    Private m_bLoading As Boolean = False
    Private m_sUpdateData As String = ""

    Private Sub frmServerUtils_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        RebuildServerList()
    End Sub

    Private Sub RebuildServerList()
        m_bLoading = True

        GatherServerUpdates()
        ' Sessions are logged out before the nodes are cleared, since the nodes' Tags are the only
        ' references to them here.
        LogoutSessions()
        tvServers.Nodes.Clear()

        For Each sServer As SavedServer In ObmenoCoreSettings.Instance.SavedServers
            Dim ndItem As TreeNode
            ndItem = tvServers.Nodes.Add(sServer.Description + " [" + sServer.Server + "]")
            ndItem.ImageIndex = 9
            ndItem.SelectedImageIndex = 9
            ndItem.Tag = sServer
        Next

        ' Logins run on the thread pool, so this returns, and the first node is selected, before
        ' any server has answered.
        GatherServerStatus()

        If tvServers.Nodes.Count > 0 Then tvServers.SelectedNode = tvServers.Nodes(0)

        m_bLoading = False
    End Sub

    Private Sub LogoutSessions()
        For Each ndOld As TreeNode In tvServers.Nodes
            If TypeOf ndOld.Tag Is Session Then
                Try
                    ' A failing logout is ignored so the remaining sessions are still logged out.
                    DirectCast(ndOld.Tag, Session).logout()
                Catch ex As Exception
                End Try
            End If
        Next
    End Sub

    Private Sub frmServerUtils_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        LogoutSessions()
    End Sub

    Private Sub GatherServerUpdates()
        Dim oWC As New WebClient
        Try
            ' The cache is bypassed, so a newly published list is read. On any failure the
            ' previous update data is kept, which is empty on first load.
            oWC.CachePolicy = New System.Net.Cache.RequestCachePolicy(System.Net.Cache.RequestCacheLevel.NoCacheNoStore)
            m_sUpdateData = oWC.DownloadString(New Uri(ucPatchManagment.UpdateURL))
        Catch ex As Exception
        End Try
    End Sub

#Region " Server Connectivity "
    Private Sub GatherServerStatus()
        For Each ndNode In tvServers.Nodes
            ThreadPool.QueueUserWorkItem(New WaitCallback(AddressOf GatherServerStatusWorker), DirectCast(ndNode, Object))
        Next
    End Sub

    Private Sub GatherServerStatusWorker(ByVal oServerNode As Object)
        Dim ndServer As TreeNode = DirectCast(oServerNode, TreeNode)
        Dim oDetails As SavedServer = DirectCast(ndServer.Tag, SavedServer)
        Dim xrMaster As XenRef(Of Host)
        Dim oSession As Session
        Dim oHost As Host
        Dim ndHost As TreeNode

        xrMaster = Nothing

        SetNodeState(ndServer, 3, "")

        Try
            oSession = New Session(oDetails.Server, oDetails.Port)
            oSession.login_with_password(oDetails.Username, oDetails.Password)

            ' The Tag switches to the Session right after login, before hosts are read, so a later
            ' failure still leaves the session to be logged out.
            ndServer.Tag = oSession

            ' With several pools, the master of the last one returned is kept.
            For Each xrPool As XenRef(Of Pool) In Pool.get_all(oSession)
                xrMaster = Pool.get_master(oSession, CStr(xrPool))
            Next

            For Each xrHost As XenRef(Of Host) In Host.get_all(oSession)
                oHost = Host.get_record(oSession, CStr(xrHost))
                ' The record is given its reference so the Host object handed to the host panel
                ' carries it.
                oHost.opaque_ref = xrHost
                ndHost = AddNode(ndServer, oHost.name_label, oHost)
                If Not IsNothing(xrMaster) AndAlso xrHost.opaque_ref = xrMaster.opaque_ref Then
                    SetNodeState(ndHost, 2, "")
                Else
                    SetNodeState(ndHost, 6, "")
                End If
            Next

            SetNodeState(ndServer, 9, "")

            tvServers.Invoke(Sub()
                                 ndServer.ExpandAll()
                                 ' A node selected before login finished had a SavedServer Tag,
                                 ' which AfterSelect ignores, so the session panel is opened here
                                 ' instead.
                                 If tvServers.SelectedNode Is ndServer Then
                                     ucSessionUtils.Initialize(ndServer.Text, oSession)
                                     ucSessionUtils.BringToFront()
                                 End If
                             End Sub)
        Catch fEx As Failure
            ' A XenAPI Failure becomes the node's tooltip with image 1; other exceptions are shown
            ' in a message box from this worker thread and leave the node at image 3.
            SetNodeState(ndServer, 1, fEx.Message)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Function AddNode(ByVal ndNode As TreeNode, ByVal sText As String, ByVal oTagObject As Object) As TreeNode
        If Me.InvokeRequired Then
            Dim d As New AddNode_Delegate(AddressOf AddNode)
            ' Invoke waits for the call on the UI thread and returns the node created there.
            Return Me.Invoke(d, New Object() {ndNode, sText, oTagObject})
        End If

        Dim ndSubNode As TreeNode

        ndSubNode = ndNode.Nodes.Add(sText)

        ndSubNode.Tag = oTagObject

        Return ndSubNode
    End Function

    Private Sub SetNodeState(ByVal ndNode As TreeNode, ByVal iIndex As Integer, ByVal sText As String)
        If Me.InvokeRequired Then
            Dim d As New SetNodeState_Delegate(AddressOf SetNodeState)
            Me.Invoke(d, New Object() {ndNode, iIndex, sText})
        Else
            ndNode.ImageIndex = iIndex
            ndNode.SelectedImageIndex = iIndex
            ndNode.ToolTipText = sText
        End If
    End Sub

    Private Sub cmdRefresh_Click(sender As Object, e As EventArgs) Handles cmdRefresh.Click
        RebuildServerList()
    End Sub

#End Region


    Private Sub tvServers_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles tvServers.AfterSelect
        If TypeOf e.Node.Tag Is Host Then
            ' A host node's parent Tag is the Session that read it, passed along with the host and
            ' the downloaded update data.
            ucHostUtils.Initialize(e.Node.Parent.Tag, e.Node.Tag, m_sUpdateData)
            ucHostUtils.BringToFront()
        ElseIf TypeOf e.Node.Tag Is Session Then
            ucSessionUtils.Initialize(e.Node.Text, e.Node.Tag)
            ucSessionUtils.BringToFront()
        End If
    End Sub
End Class
End Namespace
