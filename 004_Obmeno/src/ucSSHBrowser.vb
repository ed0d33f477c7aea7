' Browses a remote directory over SFTP, listing folders first and then only files ending in
' .obmeno, .xva or .xva.gz. Initialize stores the connection details, opens one SftpClient that
' every later listing reuses, and loads the starting path, which also becomes the root above which
' the user cannot climb. NavigateToPath fills the list on a BackgroundWorker between
' BeforePopulate and AfterPopulate, and it changes the current path only when the listing
' succeeds. Double-clicking a folder or '..' navigates to it, and each selection change records
' the chosen file and raises FileSelected. Initialize must run before any navigation, because the
' SFTP client is created there.
Option Explicit On
Imports Renci.SshNet
Imports Renci.SshNet.Sftp
Imports Melvevan.Libraries.VelviTia.General

Namespace Obmeno
Public Class ucSSHBrowser

#Region "Events"
    Public Event CurrentPathChanged(ByVal sPath As String)
    Public Event FileSelected(ByVal sFile As String)
    Public Event BeforePopulate()
    Public Event AfterPopulate()
#End Region

#Region "Member Variables"
    Private m_sServer As String
    Private m_iSSHPort As Integer
    Private m_sUserName As String
    Private m_sPassword As String
    Private m_sPath As String
    Private m_sRootPath As String
    Private m_sSelectedFile As String
    Private m_bFoldersOnly As Boolean
    Private m_bPopulating As Boolean
    Private m_oSFTP As SftpClient
    Private m_oBoldFont As System.Drawing.Font
#End Region

#Region "Methods"
    Public Sub Initialize(ByVal sPath As String, ByVal sServer As String, ByVal iSSHPort As Integer, ByVal sUserName As String, ByVal sPassword As String, ByVal bPathIsFixed As Boolean, ByVal bFoldersOnly As Boolean)
        m_sServer = sServer
        m_iSSHPort = iSSHPort
        m_sUserName = sUserName
        m_sPassword = sPassword
        m_sPath = sPath
        ' The root is the starting path. PopulateList compares paths to it as exact strings to
        ' decide whether to hide '..'.
        m_sRootPath = sPath
        m_bFoldersOnly = bFoldersOnly


        m_oSFTP = New SftpClient(m_sServer, m_iSSHPort, m_sUserName, m_sPassword)
        m_oSFTP.Connect()

        NavigateToPath(m_sPath)
    End Sub

    Public Sub Clear()
        lvBrowse.Items.Clear()
    End Sub

    Private Sub ucSSHBrowser_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        If m_oBoldFont IsNot Nothing Then m_oBoldFont.Dispose()
    End Sub

    Private Sub PopulateList(ByVal sPath As String)
        Dim oListViewItems As List(Of ListViewItem)
        Dim oItem As ListViewItem
        Dim oBoldFont As System.Drawing.Font

        oListViewItems = New List(Of ListViewItem)
        ' The bold font is built once from the list's font and reused for file rows. It is
        ' disposed when the control is disposed.
        If m_oBoldFont Is Nothing Then m_oBoldFont = New System.Drawing.Font(lvBrowse.Font, FontStyle.Bold)
        oBoldFont = m_oBoldFont

        Try
            'Clear the list.
            ControlHelper.ControlInvoke(lvBrowse, Sub() lvBrowse.Items.Clear())

            ' The ordering query is deferred, so it is enumerated again by each of the two loops
            ' below.
            Dim fsSortedList = From f In m_oSFTP.ListDirectory(sPath) Order By f.Name
            'Show the directories first.
            For Each oFile In (From f In fsSortedList Where f.IsDirectory)
                If oFile.Name <> "." Then
                    ' '.' is always skipped, and '..' is hidden only at the root. With root
                    ' "/backups", '..' is hidden in "/backups" but shown in "/backups/vm1".
                    If sPath <> m_sRootPath OrElse oFile.Name <> ".." Then
                        oItem = New ListViewItem(oFile.Name)

                        Select Case oFile.Name
                            Case ".."
                                ' Image indices: 0 for the parent entry, 1 for folders, 2 for
                                ' files.
                                oItem.ImageIndex = 0
                            Case Else
                                oItem.ImageIndex = 1
                        End Select
                        ' Folders leave the size column blank so that each row has the same number
                        ' of subitems.
                        oItem.SubItems.Add("")
                        oItem.Tag = oFile

                        oListViewItems.Add(oItem)
                    End If
                End If
            Next

            'Show the files next, if desired.
            If Not m_bFoldersOnly Then
                For Each oFile In (From f In fsSortedList Where f.IsRegularFile)
                    ' EndsWith is case-sensitive here, so a name such as "VM.XVA" is not listed.
                    If oFile.Name.EndsWith(".obmeno") OrElse oFile.Name.EndsWith(".xva") OrElse oFile.Name.EndsWith(".xva.gz") Then
                        oItem = New ListViewItem(oFile.Name)
                        oItem.ImageIndex = 2
                        oItem.SubItems.Add(ReduceBytes(oFile.Length))
                        oItem.Tag = oFile
                        oItem.Font = oBoldFont

                        oListViewItems.Add(oItem)
                    End If
                Next
            End If

            ' Rows are built on the worker thread and added in a single call through
            ' ControlInvoke, as is the Clear above.
            ControlHelper.ControlInvoke(lvBrowse, Sub() lvBrowse.Items.AddRange(oListViewItems.ToArray()))

        Catch ex As Exception
            ' Rethrowing lets the BackgroundWorker hand the exception to RunWorkerCompleted as
            ' e.Error.
            Throw
        End Try

    End Sub

    Private Sub NavigateToPath(ByVal sPath As String)
        Dim oWorker As New System.ComponentModel.BackgroundWorker()

        m_sSelectedFile = ""
        RaiseEvent BeforePopulate()
        AddHandler oWorker.DoWork, Sub(s, e) PopulateList(sPath)
        AddHandler oWorker.RunWorkerCompleted, Sub(s, e)
                                                   ' On failure the old path stays current and no
                                                   ' CurrentPathChanged is raised. AfterPopulate is
                                                   ' raised either way, so every BeforePopulate gets a
                                                   ' matching AfterPopulate.
                                                   If e.Error IsNot Nothing Then
                                                       MessageBox.Show(e.Error.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                                   Else
                                                       m_sPath = sPath
                                                       RaiseEvent CurrentPathChanged(m_sPath)
                                                   End If
                                                   RaiseEvent AfterPopulate()
                                               End Sub

        ' This returns at once, so SelectedPath still holds the previous path until the worker
        ' completes.
        oWorker.RunWorkerAsync()
    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' This is the last path that was listed successfully.
    ''' </summary>
    Public ReadOnly Property SelectedPath() As String
        Get
            Return m_sPath
        End Get
    End Property

    Public ReadOnly Property RootPath() As String
        Get
            Return m_sRootPath
        End Get
    End Property

    Public ReadOnly Property SelectedFile() As String
        Get
            Return m_sSelectedFile
        End Get
    End Property
#End Region

#Region "Events"

    Private Sub lvBrowse_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvBrowse.MouseDoubleClick
        Dim oItem As SftpFile
        Dim sFullPath As String

        'Has an item ('..' or a sub-directory) been double-clicked?
        If lvBrowse.SelectedItems.Count = 1 Then
            oItem = lvBrowse.SelectedItems(0).Tag
            If oItem.IsDirectory Then

                Select Case oItem.Name
                    Case ".."
                        'Remove everything after (and including) the second-to-last occurrance of '/'.  Helps to account for double-slashes ('//folder').
                        sFullPath = System.IO.Path.GetDirectoryName(oItem.FullName.Replace("/..", "")).Replace("\", "/")
                        NavigateToPath(sFullPath)

                    Case Else
                        NavigateToPath(oItem.FullName)

                End Select

            End If
        End If
    End Sub

    Private Sub lvBrowse_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvBrowse.SelectedIndexChanged
        Dim oItem As SftpFile

        ' FileSelected is raised on every selection change, with an empty string whenever other
        ' than exactly one item is selected.
        If lvBrowse.SelectedItems.Count = 1 Then
            oItem = lvBrowse.SelectedItems(0).Tag
            If oItem.IsRegularFile Then m_sSelectedFile = oItem.FullName
        Else
            m_sSelectedFile = ""
        End If

        RaiseEvent FileSelected(m_sSelectedFile)

    End Sub

#End Region
End Class
End Namespace
