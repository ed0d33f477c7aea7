' A user control that browses a folder tree through a locations service, either as local paths or
' over SSH, and lists the folders and recognised backup files in each folder. InitializeAsync
' chooses the mode, fetches the separator and then calls NavigateToPathAsync. Every navigation
' control sends its path through that method, which normalises the path, fills the list with
' PopulateListAsync and only then stores the path, rebuilds the breadcrumbs and raises events.
' While a navigation runs, m_bPopulating is set so that breadcrumb changes made during the rebuild
' do not start another navigation.
Imports Obmeno.Core
Imports Obmeno.Core.ObmenoFiles
Imports Obmeno.API.Proxy
Imports Melvevan.Libraries.VelviTia
Imports ComponentFactory.Krypton.Toolkit

Namespace Obmeno
Public Class ucRestoreBrowser

#Region " Member Variables "
    ''' <summary>
    ''' Separator returned by the service, used for non-SSH paths; in SSH mode "/" is used instead,
    ''' except when a trailing separator is appended after a drive colon.
    ''' </summary>
    Private m_sDirectorySeparatorChar As String
    Private m_sPath As String
    ''' <summary>
    ''' Root prefix for browsing: it is stripped from breadcrumb text and stored as the root crumb's
    ''' Tag, and Up or ".." stop when m_sPath equals it exactly.
    ''' </summary>
    Private m_sPathLimit As String
    Private m_sSelectedFile As String
    ''' <summary>
    ''' Only show folders
    ''' </summary>
    Private m_bFoldersOnly As Boolean
    ''' <summary>
    ''' Currently Populating the list
    ''' </summary>
    Private m_bPopulating As Boolean = True
    Private m_oLocationAPIProxy As ILocationsProxy
    ''' <summary>
    ''' Nothing in local mode; in SSH mode it supplies the server, port and credentials for every
    ''' BrowseSSHAsync call.
    ''' </summary>
    Private m_oXenDetails As SavedServer
    ' Are we useing SSH
    Private m_bUseSSH As Boolean
    ''' <summary>
    ''' Font given to file rows by AssginFileItem and by the .xva.gz branch.
    ''' </summary>
    Private m_fntFile As Font

#End Region

#Region " Events "

    ''' <summary>
    ''' CurrentPathChanged and AfterPopulate are raised only after a successful listing;
    ''' FileSelected is raised on every selection change, with an empty string when the selection is
    ''' not a single regular file.
    ''' </summary>
    Public Event CurrentPathChanged(ByVal sPath As String)
    Public Event FileSelected(ByVal sFile As String)
    Public Event BeforePopulate()
    Public Event AfterPopulate()

#End Region

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' The cast needs the toolstrip renderer to be a ToolStripProfessionalRenderer, otherwise
        ' it throws InvalidCastException.
        CType(tsMain.Renderer, ToolStripProfessionalRenderer).RoundedEdges = False
    End Sub

#Region " Public Properties "
    ''' <summary>
    ''' Get the file path currently selected
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property SelectedPath() As String
        Get
            ' The last path that listed successfully, or the raw initial path if the first listing
            ' failed.
            Return m_sPath
        End Get
    End Property

    ''' <summary>
    ''' Get the file selected
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property SelectedFile() As String
        Get
            ' Empty when a folder or several items are selected, and reset on each navigation.
            Return m_sSelectedFile
        End Get
    End Property

    ''' <summary>
    ''' Only the rows are removed; the path, breadcrumbs and selected file are kept.
    ''' </summary>
    Public Sub Clear()
        lvBrowse.Items.Clear()
    End Sub

#End Region

#Region " Private Methods "
    ''' <summary>
    ''' Columns are filled in a fixed order (name, type, extension, backup date, size), which must
    ''' match the list view's columns and the .xva.gz branch in PopulateListAsync.
    ''' </summary>
    Private Sub AssginFileItem(ByVal lvItem As ListViewItem, ByVal oFile As BaseObmenoFile, ByVal lLength As Long, ByVal iImageIndex As Integer)
        lvItem.Text = oFile.DisplayName
        lvItem.SubItems.Add(oFile.FileType)
        lvItem.SubItems.Add(oFile.Extension)
        lvItem.SubItems.Add(oFile.BackupDateString)
        lvItem.SubItems.Add(General.ReduceBytes(lLength, "0.00"))
        lvItem.ImageIndex = iImageIndex
        lvItem.Font = m_fntFile
    End Sub

    ''' <summary>
    ''' Sets the path control so the various sectiosn line up nicely
    ''' </summary>
    Private Sub SetBreadCrumbs(ByVal sPath As String)
        kbcPath.RootItem.Image = il.Images(3)

        kbcPath.RootItem.Items.Clear()
        kbcPath.RootItem.ShortText = "Root"
        ' The limit is the root's Tag, so joining Tags from the root puts it first in the rebuilt
        ' path.
        kbcPath.RootItem.Tag = m_sPathLimit
        If Not String.IsNullOrEmpty(sPath) Then
            Dim sPathToUse As String
            Dim sSeparatorChar As String
            Dim sPrefix As String = ""

            If m_bUseSSH Then
                sSeparatorChar = "/"
            Else
                sSeparatorChar = m_sDirectorySeparatorChar
            End If

            If m_sPathLimit <> "" Then
                ' Replace removes every occurrence of the limit, not only the prefix; for example,
                ' limit "/backups" and path "/backups/vm1" leave "/vm1", giving one crumb "vm1"
                ' whose Tag is "vm1".
                sPathToUse = sPath.Replace(m_sPathLimit, "")
            Else
                sPathToUse = sPath
                ' With no limit, the leading separators are kept as a prefix for the first crumb
                ' only; for example, "/var/bk" gives Tags "/var" and "bk", which join back to
                ' "/var/bk".
                sPrefix = sPath.Substring(0, sPath.Length - sPath.TrimStart(sSeparatorChar.ToCharArray()).Length)
            End If
            Dim arrSectons As String() = sPathToUse.Split(sSeparatorChar)
            Dim kbcCurItem As KryptonBreadCrumbItem = kbcPath.RootItem
            For Each sSection As String In arrSectons
                ' Empty sections from leading or doubled separators are skipped, so they create no
                ' crumb.
                If sSection <> "" Then
                    Dim oKBCIPath As New KryptonBreadCrumbItem(sSection, "", il.Images.Item(1))
                    oKBCIPath.Tag = sPrefix & sSection
                    sPrefix = ""
                    kbcCurItem.Items.Add(oKBCIPath)
                    kbcCurItem = oKBCIPath
                End If
            Next
            ' This selection raises SelectedItemChanged, but the handler ignores it because
            ' m_bPopulating is still True here.
            kbcPath.SelectedItem = kbcCurItem
        Else
            kbcPath.RootItem.ShortText = "Root"
        End If

    End Sub
#End Region

#Region " Form Control Events "


    Private Sub lvBrowse_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvBrowse.SelectedIndexChanged
        Dim oFSI As BasicFileInfo

        ' Each row's Tag is the BasicFileInfo set in PopulateListAsync.
        If lvBrowse.SelectedItems.Count = 1 Then
            oFSI = lvBrowse.SelectedItems(0).Tag
            If oFSI.IsRegularFile Then
                m_sSelectedFile = oFSI.FullName
            Else
                m_sSelectedFile = ""
            End If
        Else
            m_sSelectedFile = ""
        End If
        RaiseEvent FileSelected(m_sSelectedFile)
    End Sub

#End Region

    ''' <summary>
    ''' Local mode: the separator is awaited before navigating, because NavigateToPathAsync and
    ''' SetBreadCrumbs both depend on it.
    ''' </summary>
    Public Async Function InitializeAsync(ByVal oObmenoServerConfig As ObmenoServerConfig, ByVal sPath As String, ByVal sPathLimit As String, ByVal bPathIsFixed As Boolean, ByVal bFoldersOnly As Boolean) As Task

        m_fntFile = New Font(lvBrowse.Font, FontStyle.Regular)

        ' Just set the root location for basic networking
        m_oLocationAPIProxy = ProxyFactory.CreateLocatonProxy(oObmenoServerConfig, Nothing)
        m_oXenDetails = Nothing
        m_bUseSSH = False

        m_sDirectorySeparatorChar = Await m_oLocationAPIProxy.DirectorySeparatorCharAsync()

        ' m_sPath is stored before navigating, so a failed first listing still leaves this raw
        ' value in SelectedPath.
        m_sPath = sPath
        m_sPathLimit = sPathLimit
        m_bFoldersOnly = bFoldersOnly
        Await NavigateToPathAsync(m_sPath)
    End Function

    ''' <summary>
    ''' SSH mode follows the same order as the local overload, but keeps the server details for
    ''' browsing and uses "/" as the path separator.
    ''' </summary>
    Public Async Function InitializeAsync(ByVal oObmenoServerConfig As ObmenoServerConfig, ByVal oXenServerDetails As SavedServer, ByVal sPath As String, ByVal sPathLimit As String, ByVal bPathIsFixed As Boolean, ByVal bFoldersOnly As Boolean) As Task

        m_oLocationAPIProxy = ProxyFactory.CreateLocatonProxy(oObmenoServerConfig, Nothing)
        m_oXenDetails = oXenServerDetails
        m_bUseSSH = True

        m_sDirectorySeparatorChar = Await m_oLocationAPIProxy.DirectorySeparatorCharAsync()

        m_sPath = sPath
        m_sPathLimit = sPathLimit
        m_bFoldersOnly = bFoldersOnly
        Await NavigateToPathAsync(m_sPath)
    End Function


    ''' <summary>
    ''' Rows are built in a local list and added with one AddRange; on failure the error is shown
    ''' and rethrown so the caller keeps the old path.
    ''' </summary>
    Private Async Function PopulateListAsync(ByVal sPath As String) As Task
        Dim lvItems As New List(Of ListViewItem)
        Try
            ControlHelper.ControlInvoke(lvBrowse,
                                        Sub()
                                            lvBrowse.UseWaitCursor = True
                                            lvBrowse.Items.Clear()
                                        End Sub)

            Dim lvItem As ListViewItem
            Dim oItemList As List(Of BasicFileInfo)

            If m_bUseSSH Then
                ' SSH credentials are passed to the service on every listing.
                oItemList = Await m_oLocationAPIProxy.BrowseSSHAsync(m_oXenDetails.Server, m_oXenDetails.SSHPort, m_oXenDetails.SSHUsername, m_oXenDetails.SSHPassword, sPath)
            Else
                oItemList = Await m_oLocationAPIProxy.BrowseLocalAsync(sPath)
            End If

            Dim oItems As IEnumerable(Of BasicFileInfo)

            ' Sort first
            If m_bFoldersOnly Then
                ' The folders-only view is filtered but not sorted, so it keeps the service's
                ' order.
                oItems = From f In oItemList Where f.IsDirectory
            Else
                ' False sorts before True, so folders come first and files after them, each group
                ' ordered by name.
                oItems = From f In oItemList Order By f.IsRegularFile, f.Name
            End If

            ' Line up the listview data
            For Each oFSI As BasicFileInfo In oItems
                ' "." is never shown; ".." gets image 0 so that it reads as the way up.
                If oFSI.Name <> "." Then
                    lvItem = New ListViewItem(oFSI.DisplayName)
                    If oFSI.IsDirectory Then
                        If oFSI.Name = ".." Then
                            lvItem.ImageIndex = 0
                        Else
                            lvItem.ImageIndex = 1
                        End If
                        lvItem.Tag = oFSI
                        lvItem.SubItems.Add("")
                        lvItems.Add(lvItem)

                    ElseIf oFSI.IsRegularFile Then

                        ' Suffix checks are case-sensitive, and the first match wins; a regular
                        ' file matching no suffix is not listed. "x.xva.gz" does not end with
                        ' ".xva", so it reaches the last branch.
                        If oFSI.Name.EndsWith(".xva") OrElse oFSI.Name.EndsWith(".obmeno") Then
                            Dim oFile As Obmeno.Core.ObmenoFiles.ObmenoStandardFile = New Obmeno.Core.ObmenoFiles.ObmenoStandardFile(oFSI.FullName)
                            AssginFileItem(lvItem, oFile, oFSI.Length, 2)
                            lvItem.Tag = oFSI
                            lvItems.Add(lvItem)
                        ElseIf oFSI.Name.EndsWith("xmaster") Then
                            Dim oFile As Obmeno.Core.ObmenoFiles.ObmenoMasterFile = New Obmeno.Core.ObmenoFiles.ObmenoMasterFile(oFSI.FullName)
                            AssginFileItem(lvItem, oFile, oFSI.Length, 4)
                            lvItem.Tag = oFSI
                            lvItems.Add(lvItem)
                        ElseIf oFSI.Name.EndsWith("xdiff") Then
                            Dim oFile As Obmeno.Core.ObmenoFiles.ObmenoDiffFile = New Obmeno.Core.ObmenoFiles.ObmenoDiffFile(oFSI.FullName)
                            AssginFileItem(lvItem, oFile, oFSI.Length, 5)
                            lvItem.Tag = oFSI
                            lvItems.Add(lvItem)
                        ElseIf oFSI.Name.EndsWith("x2m") Then
                            Dim oFile As TruDiffMasterFile = New TruDiffMasterFile(oFSI.FullName)
                            AssginFileItem(lvItem, oFile, oFSI.Length, 4)
                            lvItem.Tag = oFSI
                            lvItems.Add(lvItem)
                        ElseIf oFSI.Name.EndsWith("x2d") Then
                            Dim oFile As TruDiffDeltaFile = New TruDiffDeltaFile(oFSI.FullName)
                            AssginFileItem(lvItem, oFile, oFSI.Length, 5)
                            lvItem.Tag = oFSI
                            lvItems.Add(lvItem)
                        ElseIf oFSI.Name.EndsWith(".xva.gz") Then
                            ' .xva.gz files are not opened as backup objects; their columns are
                            ' filled directly, with a blank backup date.
                            lvItem.SubItems.Add("Backup")
                            lvItem.SubItems.Add(".xva.gz")
                            lvItem.SubItems.Add("")
                            lvItem.SubItems.Add(General.ReduceBytes(oFSI.Length, "0.00"))
                            lvItem.ImageIndex = 2
                            lvItem.Font = m_fntFile
                            lvItem.Tag = oFSI
                            lvItems.Add(lvItem)
                        End If
                    End If
                End If
            Next

            ControlHelper.ControlInvoke(lvBrowse,
                                        Sub()
                                            lvBrowse.Items.AddRange(lvItems.ToArray)
                                            lvBrowse.UseWaitCursor = False
                                        End Sub)

        Catch ex As Exception
            ' The wait cursor is cleared before rethrowing, because the AddRange block that
            ' normally clears it did not run.
            MessageBox.Show(ex.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ControlHelper.ControlInvoke(lvBrowse, Sub() lvBrowse.UseWaitCursor = False)
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Example: in local mode with separator "\", input "C:" becomes "C:\"; in SSH mode "a\b"
    ''' becomes "a/b". Null or empty input lists the service's root.
    ''' </summary>
    Private Async Function NavigateToPathAsync(ByVal sPath As String) As Task
        m_bPopulating = True

        m_sSelectedFile = ""
        Dim sSeparator As String
        If String.IsNullOrEmpty(sPath) Then
            sPath = ""
        End If

        If m_bUseSSH Then
            sSeparator = "/"
        Else
            sSeparator = m_sDirectorySeparatorChar
        End If

        sPath = sPath.Replace("\", sSeparator)

        ' The service separator is appended even in SSH mode.
        If sPath.EndsWith(":") Then
            sPath = sPath & m_sDirectorySeparatorChar
        End If

        Try
            Await PopulateListAsync(sPath)
        Catch
            m_bPopulating = False
            Return
        End Try

        ' Set after the listing. A failed listing returns above, so the path and breadcrumbs stay
        ' as they were.
        m_sPath = sPath
        If String.IsNullOrEmpty(m_sPath) Then
            kbcPath.Text = "Root"
            SetBreadCrumbs("")

        Else
            kbcPath.Text = m_sPath
            SetBreadCrumbs(m_sPath)
        End If
        ' Raised after the breadcrumbs are rebuilt, so handlers see the new SelectedPath.
        RaiseEvent CurrentPathChanged(m_sPath)

        RaiseEvent AfterPopulate()
        lvBrowse.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
        lvBrowse.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize)

        ' Cleared last so that the breadcrumb selection made during the rebuild is ignored.
        m_bPopulating = False
    End Function

    ' Directory with ListView selection de.
    Private Async Sub lvBrowse_MouseDoubleClickAsync(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvBrowse.MouseDoubleClick
        Dim oFI As BasicFileInfo
        Dim sName As String

        ' Only a single selected directory acts; double-clicking a file does nothing.
        If lvBrowse.SelectedItems.Count = 1 Then
            oFI = lvBrowse.SelectedItems(0).Tag

            If oFI.IsDirectory Then
                sName = oFI.Name
                If sName = ".." Then
                    Dim sParent As String = m_sPath
                    ' At the limit, ".." reloads the same path instead of going above it; the
                    ' string match is exact, so a trailing separator would not count as the limit.
                    If m_sPath <> m_sPathLimit Then
                        sParent = Await m_oLocationAPIProxy.GetDirectoryNameAsync(m_sPath)
                    End If
                    Await NavigateToPathAsync(sParent)
                Else
                    Await NavigateToPathAsync(oFI.FullName)
                End If
            End If
        End If
    End Sub

    Private Async Sub btnParent_ClickAsync(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbUp.Click
        Dim sParent As String
        sParent = m_sPath
        ' Same stop-at-limit rule as the ".." entry in the list.
        If m_sPath <> m_sPathLimit Then
            sParent = Await m_oLocationAPIProxy.GetDirectoryNameAsync(m_sPath)
        End If
        Await NavigateToPathAsync(sParent)
    End Sub

    Private Async Sub btnRefresh_ClickAsync(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbRefresh.Click
        ' Lists the stored path again, for example to pick up new backup files.
        Await NavigateToPathAsync(m_sPath)
    End Sub

    Private Async Sub kbcPath_SelectedItemChangedAsync(ByVal sender As Object, ByVal e As System.EventArgs) Handles kbcPath.SelectedItemChanged
        Dim kbcItem As KryptonBreadCrumbItem
        Dim kbcPaths As List(Of String)
        Dim sPath As String
        Dim sSeparator As String

        ' Ignores the selection made by SetBreadCrumbs during a navigation and any change before
        ' the first navigation finishes.
        If m_bPopulating Then Return
        kbcItem = kbcPath.SelectedItem

        kbcPaths = New List(Of String)

        ' Walks from the chosen crumb up to the root, inserting each Tag at the front so the
        ' root's Tag comes first; an empty root Tag (no limit) is skipped.
        Do While Not kbcItem Is Nothing
            sPath = kbcItem.Tag
            If Not String.IsNullOrEmpty(sPath) Then
                kbcPaths.Insert(0, sPath)
            End If
            kbcItem = kbcItem.Parent
        Loop

        If m_bUseSSH Then
            sSeparator = "/"
        Else
            sSeparator = m_sDirectorySeparatorChar
        End If
        ' For example, Tags "/backups" and "vm1" give "/backups/vm1" in SSH mode.
        sPath = String.Join(sSeparator, kbcPaths.ToArray)

        Await NavigateToPathAsync(sPath)
    End Sub

    Private Async Sub btnCustomLocation_ClickAsync(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbPath.Click
        Dim sLocation As String
        sLocation = KryptonInputBox.Show("Enter a custom location", "Custom Path", m_sPath)
        ' Empty input does not navigate.
        If sLocation <> "" Then
            Await NavigateToPathAsync(sLocation)
        End If
    End Sub

    Private Async Sub btnSystemBrowser_ClickAsync(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbBrowse.Click
        Dim ofbd As FolderBrowserDialog
        ' Use system dialog to browse if allowed
        ofbd = New FolderBrowserDialog()
        ofbd.Description = "Choose Location"
        ' FolderBrowserDialog shows this machine's folders even in SSH mode; the chosen path goes
        ' through the same navigation as every other control.
        ofbd.SelectedPath = m_sPath
        If ofbd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Await NavigateToPathAsync(ofbd.SelectedPath)
        End If
    End Sub
End Class
End Namespace
