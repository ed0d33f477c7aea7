' A WinForms control for browsing a location through a locations proxy, either on the server's own
' file system or on an SSH host, showing folders and backup files. One of the Initialize overloads
' must run first: it creates the proxy, reads the server's directory separator and navigates to
' the starting path. NavigateToPath normalises a path and lists it with PopulateList on a worker
' thread. Only on success does it store the path, rebuild the breadcrumb bar and raise
' CurrentPathChanged and AfterPopulate. Double-clicks, the buttons and breadcrumb clicks all lead
' into NavigateToPath, while list selection sets SelectedFile and raises FileSelected.
Imports ComponentFactory.Krypton.Toolkit
Imports Melvevan.Libraries.VelviTia
Imports Obmeno.API.Proxy
Imports Obmeno.Core
Namespace Obmeno
Public Class ucRemoteBrowser

    Public Event CurrentPathChanged(ByVal sPath As String)
    Public Event FileSelected(ByVal sFile As String)
    Public Event BeforePopulate()
    Public Event AfterPopulate()

    ''' <summary>
    ''' Separator reported by the proxy; it is used for local browsing, while SSH browsing always
    ''' uses "/".
    ''' </summary>
    Private m_sDirectorySeparatorChar As String

    Private m_sPath As String
    ''' <summary>
    ''' Path treated as the root: the parent button stops here, breadcrumbs strip it as a prefix,
    ''' and it becomes the root crumb's tag.
    ''' </summary>
    Private m_sPathLimit As String
    Private m_sSelectedFile As String

    Private m_bFoldersOnly As Boolean
    Private m_fntBold As System.Drawing.Font
    ''' <summary>
    ''' True while the breadcrumbs are being rebuilt, so that the selection changes SetBreadCrumbs
    ''' causes do not start a navigation. It starts True so nothing navigates before the first
    ''' listing ends.
    ''' </summary>
    Private m_bPopulating As Boolean = True

    Private m_oLocationAPIProxy As ILocationsProxy
    ''' <summary>
    ''' Set only by the SSH overload of Initialize; PopulateList reads its server, port and
    ''' credentials.
    ''' </summary>
    Private m_oXenDetails As SavedServer
    Private m_bUseSSH As Boolean

    Public ReadOnly Property SelectedPath As String
        Get
            Return m_sPath
        End Get
    End Property

    Public ReadOnly Property SelectedFile As String
        Get
            Return m_sSelectedFile
        End Get
    End Property

    Private Sub ucRemoteBrowser_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        If m_fntBold IsNot Nothing Then m_fntBold.Dispose()
    End Sub

    ''' <summary>
    ''' Local-browsing overload. The separator lookup blocks on .Result, so the caller waits on the
    ''' network call and a failure surfaces as an AggregateException.
    ''' </summary>
    Public Sub Initialize(ByVal oObmenoServerConfig As ObmenoServerConfig, ByVal sPath As String, ByVal sPathLimit As String, ByVal bPathIsFixed As Boolean, ByVal bFoldersOnly As Boolean)

        m_oLocationAPIProxy = ProxyFactory.CreateLocatonProxy(oObmenoServerConfig, Nothing)
        m_oXenDetails = Nothing
        m_bUseSSH = False

        m_sDirectorySeparatorChar = Task.Run(Function() m_oLocationAPIProxy.DirectorySeparatorCharAsync()).Result

        m_sPath = sPath
        m_sPathLimit = sPathLimit
        m_bFoldersOnly = bFoldersOnly
        NavigateToPath(m_sPath)
    End Sub

    ''' <summary>
    ''' SSH overload: the same proxy is used, but listings go through BrowseSSHAsync and paths are
    ''' built with "/".
    ''' </summary>
    Public Sub Initialize(ByVal oObmenoServerConfig As ObmenoServerConfig, ByVal oXenServerDetails As SavedServer, ByVal sPath As String, ByVal sPathLimit As String, ByVal bPathIsFixed As Boolean, ByVal bFoldersOnly As Boolean)

        m_oLocationAPIProxy = ProxyFactory.CreateLocatonProxy(oObmenoServerConfig, Nothing)
        m_oXenDetails = oXenServerDetails
        m_bUseSSH = True

        m_sDirectorySeparatorChar = Task.Run(Function() m_oLocationAPIProxy.DirectorySeparatorCharAsync()).Result

        m_sPath = sPath
        m_sPathLimit = sPathLimit
        m_bFoldersOnly = bFoldersOnly
        NavigateToPath(m_sPath)
    End Sub

    Public Sub Clear()
        lvBrowse.Items.Clear()
    End Sub

    ''' <summary>
    ''' Runs on a worker thread started by NavigateToPath, so every ListView change is marshalled
    ''' through ControlInvoke. Items are collected first and added in a single AddRange.
    ''' </summary>
    Private Sub PopulateList(ByVal sPath As String)

        Dim lDirectories As New List(Of ListViewItem)
        Dim item As ListViewItem
        ' One bold font is shared by every backup-file row in every listing.
        If m_fntBold Is Nothing Then m_fntBold = New System.Drawing.Font(lvBrowse.Font, FontStyle.Bold)
        Dim fnt As System.Drawing.Font = m_fntBold

        Try
            ControlHelper.ControlInvoke(Me.lvBrowse,
                           Sub()
                               lvBrowse.UseWaitCursor = True
                               lvBrowse.Items.Clear()
                           End Sub)

            Dim lDirStuff As List(Of LocationBrowsing.BasicFileInfo)
            If m_bUseSSH Then
                lDirStuff = m_oLocationAPIProxy.BrowseSSHAsync(m_oXenDetails.Server, m_oXenDetails.SSHPort, m_oXenDetails.EffectiveSSHUsername, m_oXenDetails.EffectiveSSHPassword, sPath).Result
            Else
                lDirStuff = m_oLocationAPIProxy.BrowseLocalAsync(sPath).Result
            End If

            Dim lDirs As IEnumerable(Of LocationBrowsing.BasicFileInfo)
            ' Folders-only keeps the order the service returned. Otherwise sorting on
            ' IsRegularFile puts False first, so directories lead, and names break ties: "z",
            ' "b.xva", "a.obmeno" becomes "z", "a.obmeno", "b.xva".
            If (m_bFoldersOnly) Then
                lDirs = lDirStuff.Where(Function(f) f.IsDirectory)
            Else
                lDirs = lDirStuff.OrderBy(Function(f) f.IsRegularFile).ThenBy(Function(f) f.Name)
            End If

            For Each di As LocationBrowsing.BasicFileInfo In lDirs
                ' "." is dropped, while ".." stays with image 0 and acts as the way up.
                If di.Name = "." Then Continue For

                item = New ListViewItem(di.Name)
                If (di.IsDirectory) Then
                    If di.Name = ".." Then
                        item.ImageIndex = 0
                    Else
                        item.ImageIndex = 1
                    End If

                    ' The Tag carries the BasicFileInfo that the double-click and selection
                    ' handlers read back.
                    item.Tag = di
                    ' An empty size column keeps directory rows aligned with file rows.
                    item.SubItems.Add("")
                    lDirectories.Add(item)
                Else
                    If (di.IsRegularFile) Then

                        ' Only regular files with these suffixes are shown and all others are
                        ' dropped. The EndsWith check is case-sensitive, so "backup.XVA" is not
                        ' listed.
                        If di.Name.EndsWith(".obmeno") OrElse di.Name.EndsWith(".xva") OrElse di.Name.EndsWith(".xva.gz") Then

                            item.ImageIndex = 2
                            item.SubItems.Add(General.ReduceBytes(di.Length))
                            item.Font = fnt
                            item.Tag = di

                            lDirectories.Add(item)
                        End If
                    End If
                End If

            Next

            ControlHelper.ControlInvoke(Me.lvBrowse,
                           Sub()
                               lvBrowse.Items.AddRange(lDirectories.ToArray)
                               lvBrowse.UseWaitCursor = False
                           End Sub)

        Catch ex As Exception
            ' The list was already cleared, so it stays empty. Rethrowing faults the task, which
            ' makes NavigateToPath's continuation keep the old path.
            ControlHelper.ControlInvoke(Me.lvBrowse, Sub() lvBrowse.UseWaitCursor = False)
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Throw
        End Try

    End Sub

#Region "UI"

    Private Sub NavigateToPath(ByVal sPath As String)
        m_bPopulating = True
        ' The selection is reset here without raising FileSelected.
        m_sSelectedFile = ""

        If String.IsNullOrEmpty(sPath) Then sPath = ""
        Dim sDirSep As String = If(m_bUseSSH, "/", m_sDirectorySeparatorChar)
        ' Backslashes become the active separator, so with SSH "\mnt\backups" becomes
        ' "/mnt/backups".
        sPath = sPath.Replace("\", sDirSep)
        ' A bare drive such as "C:" gets the server separator appended, giving "C:\" when that
        ' separator is "\".
        If sPath.EndsWith(":") Then
            sPath = sPath & m_sDirectorySeparatorChar
        End If

        ' The listing runs on a worker thread, and the continuation runs on the context captured
        ' here, so this must be called from the UI thread. After a failed listing the path and
        ' breadcrumbs stay as they were.
        Task.Run(Sub() Me.PopulateList(sPath)).ContinueWith(Sub(prevTask)
                                                                             If prevTask.IsFaulted Then
                                                                                 RaiseEvent AfterPopulate()
                                                                                 m_bPopulating = False
                                                                                 Return
                                                                             End If
                                                                             ' The stored path changes only after a successful
                                                                             ' listing.
                                                                             m_sPath = sPath
                                                                             ' Another listing's end may have cleared the flag.
                                                                             m_bPopulating = True
                                                                             If String.IsNullOrEmpty(m_sPath) Then
                                                                                 kbcPath.Text = "Root"
                                                                                 SetBreadCrumbs("")
                                                                             Else
                                                                                 kbcPath.Text = m_sPath
                                                                                 SetBreadCrumbs(m_sPath)
                                                                             End If

                                                                             RaiseEvent CurrentPathChanged(m_sPath)
                                                                             RaiseEvent AfterPopulate()
                                                                             m_bPopulating = False
                                                                         End Sub, TaskScheduler.FromCurrentSynchronizationContext)
    End Sub

    ''' <summary>
    ''' Rebuilds the crumb chain from the root. Because the root's tag is the path limit, joining
    ''' all the tags reproduces the full path.
    ''' </summary>
    Private Sub SetBreadCrumbs(ByVal sPath As String)
        kbcPath.RootItem.Image = il.Images.Item(3)
        kbcPath.RootItem.Items.Clear()
        kbcPath.RootItem.ShortText = "Root"
        kbcPath.RootItem.Tag = m_sPathLimit

        If Not String.IsNullOrEmpty(sPath) Then

            Dim sPathSegments() As String

            Dim sDirSep As String = If(m_bUseSSH, "/", m_sDirectorySeparatorChar)

            If m_sPathLimit <> "" Then
                ' Worked example: limit "/srv" and path "/srv/a/b" leave "/a/b", which splits into
                ' "", "a", "b". The empty segment is skipped, giving Root > a > b with tags
                ' "/srv", "a", "b".
                sPathSegments = If(sPath.StartsWith(m_sPathLimit), sPath.Substring(m_sPathLimit.Length), sPath).Split(sDirSep)
            Else
                sPathSegments = sPath.Split(sDirSep)
            End If

            Dim oItem As KryptonBreadCrumbItem = kbcPath.RootItem

            For Each s As String In sPathSegments
                If s <> "" Then
                    Dim oSubItem As New KryptonBreadCrumbItem(s, "", Me.il.Images.Item(1))
                    oSubItem.Tag = s
                    oItem.Items.Add(oSubItem)
                    oItem = oSubItem
                End If
            Next

            ' Selecting the last crumb raises SelectedItemChanged, which m_bPopulating suppresses
            ' during a rebuild.
            kbcPath.SelectedItem = oItem
        Else
            kbcPath.RootItem.ShortText = "Root"
        End If

    End Sub

#End Region

#Region "Button handlers"

    ''' <summary>
    ''' Only directories react to a double-click. ".." goes through the parent handler so the path
    ''' limit still applies.
    ''' </summary>
    Private Sub lvBrowse_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvBrowse.MouseDoubleClick
        If lvBrowse.SelectedItems.Count = 1 Then
            Dim oFiz As LocationBrowsing.BasicFileInfo = lvBrowse.SelectedItems(0).Tag

            If oFiz.IsDirectory Then
                Dim sTarget As String = oFiz.Name

                Select Case sTarget
                    Case ".."
                        btnParent_Click(sender, EventArgs.Empty)
                    Case Else
                        NavigateToPath(CType(oFiz, LocationBrowsing.BasicFileInfo).FullName)
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' FileSelected is raised on every selection change: with a full name for a regular file, and
    ''' with "" for a directory, no selection or multiple selections.
    ''' </summary>
    Private Sub lvBrowse_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvBrowse.SelectedIndexChanged
        If lvBrowse.SelectedItems.Count = 1 Then
            Dim oFiz As LocationBrowsing.BasicFileInfo = lvBrowse.SelectedItems(0).Tag

            If oFiz.IsRegularFile Then

                m_sSelectedFile = oFiz.FullName
            Else
                m_sSelectedFile = ""
            End If
        Else
            m_sSelectedFile = ""
        End If

        RaiseEvent FileSelected(m_sSelectedFile)
    End Sub

    ''' <summary>
    ''' At the limit this simply reloads the same path. Otherwise the service computes the parent,
    ''' blocking the UI thread until it answers.
    ''' </summary>
    Private Sub btnParent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnParent.Click
        Dim sParentPath As String = m_sPath

        If m_sPath <> m_sPathLimit Then
            sParentPath = Task.Run(Function() m_oLocationAPIProxy.GetDirectoryNameAsync(m_sPath)).Result
        End If

        NavigateToPath(sParentPath)
    End Sub

    Private Sub btnRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        NavigateToPath(m_sPath)
    End Sub

    ''' <summary>
    ''' Walks from the clicked crumb up to the root, collecting tags root-first and skipping empty
    ''' ones, such as the root when no limit is set.
    ''' </summary>
    Private Sub kbcPath_SelectedItemChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles kbcPath.SelectedItemChanged
        If Not m_bPopulating Then

            Dim oItem As KryptonBreadCrumbItem = kbcPath.SelectedItem
            Dim lPath As New List(Of String)

            While oItem IsNot Nothing
                Dim sTag As String = oItem.Tag
                If Not String.IsNullOrEmpty(sTag) Then lPath.Insert(0, sTag)
                oItem = oItem.Parent
            End While

            Dim sDirSep As String = If(m_bUseSSH, "/", m_sDirectorySeparatorChar)

            Dim sJoined As String = String.Join(sDirSep, lPath.ToArray)
            ' SSH paths without a limit need their leading slash back, so tags "a", "b" give
            ' "/a/b". Locally, "C:" and "x" join to "C:\x" with no prefix.
            If sDirSep = "/" AndAlso String.IsNullOrEmpty(m_sPathLimit) AndAlso lPath.Count > 0 Then sJoined = sDirSep & sJoined

            NavigateToPath(sJoined)

        End If
    End Sub

    Private Sub btnCustomLocation_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCustomLocation.Click
        Dim sPath As String = ComponentFactory.Krypton.Toolkit.KryptonInputBox.Show("Enter a custom location", "Custom Path", m_sPath)
        ' A cancelled or blank entry leaves the view unchanged.
        If String.IsNullOrEmpty(sPath) Then Exit Sub
        NavigateToPath(sPath)
    End Sub

    Private Sub btnSystemBrowser_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSystemBrowser.Click
        ' This is the local machine's folder dialog; NavigateToPath converts its backslashes when
        ' browsing over SSH.
        Dim fld As New FolderBrowserDialog
        With fld
            .Description = "Choose Location"
            .SelectedPath = m_sPath
            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                NavigateToPath(.SelectedPath)
            End If
        End With
    End Sub

#End Region

End Class
End Namespace
