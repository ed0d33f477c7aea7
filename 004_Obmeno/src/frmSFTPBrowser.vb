' Lets the user pick a folder or file on a remote host by browsing it through the ucSSHBrowser
' control. A caller first calls an Initialize overload to store the server details, start path and
' flags, then shows the form. The Shown handler loads the browser and selects location type 3,
' whose change handler lists mount points from the proxy and clicks cmdGo. cmdGo turns the
' location type and cboLocation into m_sPath, mounting a CIFS or NFS share over SSH when needed,
' and re-initializes the browser at that path. Afterwards the caller reads the Selected*
' properties.
Imports Obmeno.Core
Imports Obmeno.Core.Jobs.RestoreSettings
Imports Obmeno.Core.Models.MultiFSBrowser
Imports Obmeno.Core.Jobs
Imports Obmeno.API.Proxy

Namespace Obmeno
Public Class frmSFTPBrowser


    ''' <summary>
    ''' Closing with a DialogResult hands OK or Cancel back to a ShowDialog caller.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' The current browse root. cmdGo_Click replaces it on each Go, it is passed to ucSSHBrowser as
    ''' both root and start path, and SelectedSubPath strips it as a prefix.
    ''' </summary>
    Private m_sPath As String
    Private m_bPathIsFixed As Boolean
    Private m_bFoldersOnly As Boolean
    Private m_eLocationType As AccessibilityTypeEnum
    ''' <summary>
    ''' Created in the core Initialize overload; location type 3 needs it to list mount points, so
    ''' Initialize must run before the form is shown.
    ''' </summary>
    Private m_oXenAPIProxy As XenAPIProxy
    Private m_oXenDetails As SavedServer
    Private m_oObmenoServerConfig As ObmenoServerConfig
    ''' <summary>
    ''' Only stored and handed back through SelectedDomain; the mount commands do not use it.
    ''' </summary>
    Private m_sDomain As String
    ''' <summary>
    ''' The browser first opens at m_sPath; selecting index 3 then runs the type-change handler,
    ''' which may re-initialize the browser at the first listed mount point.
    ''' </summary>
    Private Sub frmSFTPBrowser_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        ucSSHBrowser.Initialize(m_oObmenoServerConfig, m_oXenDetails, m_sPath, m_sPath, m_bPathIsFixed, m_bFoldersOnly)
        cboLocationType.SelectedIndex = 3
    End Sub

    ''' <summary>
    ''' Every other overload ends here; it builds a fresh proxy from the given config.
    ''' </summary>
    Public Sub Initialize(ByVal oObmenoServerConfig As ObmenoServerConfig, ByVal oXenServerDetails As SavedServer, ByVal sPath As String, ByVal bPathIsFixed As Boolean, ByVal bFoldersOnly As Boolean)
        m_oObmenoServerConfig = oObmenoServerConfig
        m_oXenAPIProxy = New XenAPIProxy(oObmenoServerConfig)
        m_oXenDetails = oXenServerDetails
        m_sPath = sPath
        m_bPathIsFixed = bPathIsFixed
        m_bFoldersOnly = bFoldersOnly
    End Sub

    ''' <summary>
    ''' Browses the host of oServer through this machine's proxy, starting at sRootPath joined with
    ''' sSubPath; with hostOnly, only the host's own file system is offered.
    ''' </summary>
    Public Sub Initialize(ByVal oServer As ServerDetails, ByVal sRootPath As String, ByVal sDomain As String, ByVal sUserName As String, ByVal sPassword As String, ByVal hostOnly As Boolean, ByVal bFoldersOnly As Boolean)
        ' Passes an empty sub path, so browsing starts at sRootPath alone.
        Initialize(oServer, sRootPath, "", sDomain, sUserName, sPassword, hostOnly, bFoldersOnly)
    End Sub

    Public Sub Initialize(ByVal oServer As ServerDetails, ByVal sRootPath As String, ByVal sSubPath As String, ByVal sDomain As String, ByVal sUserName As String, ByVal sPassword As String, ByVal hostOnly As Boolean, ByVal bFoldersOnly As Boolean)
        ' Example: root "/data" and sub "/x" give "/data/x"; a null or empty root gives "/" and
        ' the sub path is ignored. A null server becomes a new SavedServer, the config is Nothing
        ' and the path is never fixed here.
        Initialize(Nothing, If(oServer Is Nothing, New SavedServer(), New SavedServer(oServer)), If(String.IsNullOrEmpty(sRootPath), "/", sRootPath & sSubPath), False, bFoldersOnly)
        m_sDomain = sDomain
        txtLocationUserName.Text = sUserName
        txtLocationPassword.Text = sPassword
        cboLocationType.Enabled = Not hostOnly
    End Sub

    ''' <summary>
    ''' The root of the chosen location: the share for CIFS and NFS, else the browsed root.
    ''' </summary>
    Public ReadOnly Property SelectedBasePath() As String
        Get
            ' For CIFS (1) and NFS (2), m_sPath holds the host's local mount point, so the typed
            ' share path is reported as the base instead.
            Return If(cboLocationType.SelectedIndex = 1 OrElse cboLocationType.SelectedIndex = 2, cboLocation.Text, m_sPath)
        End Get
    End Property

    ''' <summary>
    ''' The chosen folder below the browsed root.
    ''' </summary>
    Public ReadOnly Property SelectedSubPath() As String
        Get
            ' SelectedPath may be Nothing and is coalesced to "". Example: root "/mnt/x" and
            ' selection "/mnt/x/a/b" give "/a/b"; a selection outside the root, or an empty root,
            ' gives "".
            Dim sPath As String = If(SelectedPath, "")
            Return If(Not String.IsNullOrEmpty(m_sPath) AndAlso sPath.StartsWith(m_sPath), sPath.Substring(m_sPath.Length), "")
        End Get
    End Property

    Public ReadOnly Property SelectedDomain() As String
        Get
            Return m_sDomain
        End Get
    End Property

    Public ReadOnly Property SelectedUserName() As String
        Get
            Return txtLocationUserName.Text
        End Get
    End Property

    Public ReadOnly Property SelectedPassword() As String
        Get
            Return txtLocationPassword.Text
        End Get
    End Property

    Public ReadOnly Property SelectedPath() As String
        Get
            Return ucSSHBrowser.SelectedPath
        End Get
    End Property

    Public ReadOnly Property SelectedFile() As String
        Get
            Return ucSSHBrowser.SelectedFile
        End Get
    End Property

    ''' <summary>
    ''' Local only for the File System type. Every other type reports Remote.
    ''' </summary>
    Public ReadOnly Property LocationType() As AccessibilityTypeEnum
        Get
            Return m_eLocationType
        End Get
    End Property

    ''' <summary>
    ''' Wraps the value in single quotes for a POSIX shell, turning each embedded quote into '\''
    ''' (close, escaped quote, reopen). Example: O'Brien becomes 'O'\''Brien'; Nothing becomes ''.
    ''' </summary>
    Private Function QuoteShellArgument(ByVal sValue As String) As String
        Return "'" & If(sValue, "").Replace("'", "'\''") & "'"
    End Function

    ''' <summary>
    ''' CIFS example: share \\srv\share becomes //srv/share and user DOMAIN\bob becomes DOMAIN/bob,
    ''' with both credentials taken from the text boxes. NFS passes no credentials. The mount point
    ''' is not quoted, so callers must pass a path without shell metacharacters.
    ''' </summary>
    Private Function GetMountCommand(ByVal sMountPoint As String, ByVal sPath As String, ByVal bForCIFS As Boolean) As String
        Dim sRet As String = ""

        Select Case bForCIFS
            Case True
                sRet = String.Format("mount -t cifs {0} -o username={1},password={2} {3}", _
                                    QuoteShellArgument(sPath.Replace("\", "/")), _
                                    QuoteShellArgument(txtLocationUserName.Text.Replace("\", "/")), _
                                    QuoteShellArgument(txtLocationPassword.Text), _
                                    sMountPoint)
            Case Else
                sRet = String.Format("mount -t nfs {0} {1}", _
                                        QuoteShellArgument(sPath.Replace("\", "/")), _
                                        sMountPoint)
        End Select
        Return sRet
    End Function


    ''' <summary>
    ''' Connects over SSH with the saved server's effective credentials and mounts cboLocation.Text
    ''' at a fixed directory. It returns that directory on success, or "" after an error dialog when
    ''' connecting or mounting fails, and cmdGo_Click then clears the browser.
    ''' </summary>
    Private Function ConnectToRemotePath(ByVal bForCIFS As Boolean) As String
        Dim sMountPoint As String = "/mnt/obmeno-restore-mount"
        Using oSSHClient As New Renci.SshNet.SshClient(m_oXenDetails.Server, m_oXenDetails.SSHPort, m_oXenDetails.EffectiveSSHUsername, m_oXenDetails.EffectiveSSHPassword)
        Dim oResult As Renci.SshNet.SshCommand
        Dim sCommand As String

        Try
            oSSHClient.Connect()
        Catch ex As Exception
            DialogProxy.ShowDialogOK("Connection Error", _
                           "Error", _
                           "The settings you have configured have caused the following error :" & vbCrLf & ex.Message, _
                           WindowsFormsAero.TaskDialog.TaskDialogIcon.SecurityError)
            Return ""
        End Try

        ' The results of these three commands are ignored. They detach and recreate the directory
        ' so a mount from an earlier Go does not stay in place.
        oSSHClient.RunCommand("umount " & sMountPoint)
        oSSHClient.RunCommand("rmdir " & sMountPoint)
        oSSHClient.RunCommand("mkdir " & sMountPoint)

        sCommand = GetMountCommand(sMountPoint, cboLocation.Text, bForCIFS)
        ' Only the mount's exit status is checked, and its error text is what the user sees.
        oResult = oSSHClient.RunCommand(sCommand)
        If (oResult.ExitStatus <> 0) Then
            DialogProxy.ShowDialogOK("Connection Error", _
                           "Error", _
                           "The settings you have configured have caused the following error :" & vbCrLf & oResult.Error, _
                           WindowsFormsAero.TaskDialog.TaskDialogIcon.SecurityError)
            sMountPoint = ""
        End If
        End Using

        Return sMountPoint
    End Function

    ''' <summary>
    ''' Undoes PopulateItems' list mode so types 0-2 accept typed paths; RemoveHandler does nothing
    ''' if the handler is not attached.
    ''' </summary>
    Private Sub RevertComboToSimpleMode()
        RemoveHandler cboLocation.SelectedIndexChanged, AddressOf HandleLocationChange
        cboLocation.DataSource = Nothing
        cboLocation.DropDownStyle = ComboBoxStyle.DropDown
    End Sub

    ''' <summary>
    ''' Index meanings, as used throughout: 0 is the host's file system at "/", 1 is a CIFS share
    ''' with credentials, 2 is an NFS share without them, and 3 is a mount point listed by the
    ''' proxy. For 1 and 2 the text is cleared, so the immediate Go only clears the browser until a
    ''' share is entered.
    ''' </summary>
    Private Sub cboLocationType_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboLocationType.SelectedIndexChanged
        Select Case cboLocationType.SelectedIndex
            Case 0
                m_eLocationType = AccessibilityTypeEnum.Local
                txtLocationUserName.Enabled = False
                txtLocationPassword.Enabled = False
                cboLocation.Enabled = False
                RevertComboToSimpleMode()
                cboLocation.Text = "/"
                cmdGo.PerformClick()

            Case 1
                m_eLocationType = AccessibilityTypeEnum.Remote
                txtLocationUserName.Enabled = True
                txtLocationPassword.Enabled = True
                cboLocation.Enabled = True
                RevertComboToSimpleMode()
                cboLocation.DataSource = My.Settings.PreviousNFSPaths
                cboLocation.Text = ""
                cmdGo.PerformClick()
            Case 2
                m_eLocationType = AccessibilityTypeEnum.Remote
                txtLocationUserName.Enabled = False
                txtLocationPassword.Enabled = False
                cboLocation.Enabled = True
                RevertComboToSimpleMode()
                cboLocation.DataSource = My.Settings.PreviousNFSPaths
                cboLocation.Text = ""
                cmdGo.PerformClick()
            Case 3
                m_eLocationType = AccessibilityTypeEnum.Remote
                txtLocationUserName.Enabled = False
                txtLocationPassword.Enabled = False
                cboLocation.Enabled = True
                ' Uses the saved server's API and SSH credentials; PopulateItems then browses the
                ' item selected first.
                Dim lstLocations As List(Of MountPointInfo) = _
                    m_oXenAPIProxy.GetMountPointPaths(m_oXenDetails.Server, m_oXenDetails.Port, m_oXenDetails.Username, m_oXenDetails.Password, m_oXenDetails.SSHPort, m_oXenDetails.SSHUsername, m_oXenDetails.SSHPassword)
                PopulateItems(lstLocations)
        End Select
    End Sub

    ''' <summary>
    ''' The handler is removed and the binding cleared before rebinding, so binding raises no Go
    ''' clicks; the handler is reattached afterwards, and one explicit Go browses the initial item.
    ''' An empty list leaves empty text, so Go clears the browser.
    ''' </summary>
    Private Sub PopulateItems(ByVal lstLocations As List(Of MountPointInfo))
        RemoveHandler cboLocation.SelectedIndexChanged, AddressOf HandleLocationChange
        cboLocation.DataSource = Nothing
        cboLocation.DropDownStyle = ComboBoxStyle.DropDownList
        cboLocation.DataSource = lstLocations
        cboLocation.DisplayMember = "DisplayName"
        AddHandler cboLocation.SelectedIndexChanged, AddressOf HandleLocationChange
        cmdGo.PerformClick()
    End Sub

    ''' <summary>
    ''' Attached only in list mode, so picking another mount point browses it at once.
    ''' </summary>
    Private Sub HandleLocationChange(ByVal sender As Object, ByVal e As EventArgs)
        cmdGo.PerformClick()
    End Sub

    ''' <summary>
    ''' In free-text mode, Enter applies the typed path.
    ''' </summary>
    Private Sub cboLocation_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboLocation.KeyUp
        If e.KeyCode = Keys.Enter Then
            cmdGo.PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' Empty text always clears the browser. Otherwise each type turns the text or selected item
    ''' into a root, and any "" result, such as a failed mount or no selected item, also clears
    ''' instead of initializing.
    ''' </summary>
    Private Sub cmdGo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGo.Click
        If cboLocation.Text <> "" Then
            Select Case cboLocationType.SelectedIndex
                Case 0
                    m_sPath = cboLocation.Text
                Case 1
                    m_sPath = ConnectToRemotePath(True)
                Case 2
                    m_sPath = ConnectToRemotePath(False)
                Case 3
                    Dim oSelectedItem As MountPointInfo = CType(cboLocation.SelectedItem, MountPointInfo)
                    If Not IsNothing(oSelectedItem) Then
                        m_sPath = oSelectedItem.MountPoint
                    Else
                        m_sPath = ""
                    End If
            End Select

            If m_sPath <> "" Then
                ucSSHBrowser.Initialize(m_oObmenoServerConfig, m_oXenDetails, m_sPath, m_sPath, m_bPathIsFixed, m_bFoldersOnly)
            Else
                ucSSHBrowser.Clear()
            End If
        Else
            ucSSHBrowser.Clear()
        End If
    End Sub


    ''' <summary>
    ''' Undoes BeforePopulate's lock, but the location box stays disabled for type 0, which always
    ''' browses "/".
    ''' </summary>
    Private Sub ucSSHBrowser_AfterPopulate() Handles ucSSHBrowser.AfterPopulate
        Me.Cursor = Cursors.Default
        cboLocation.Enabled = (cboLocationType.SelectedIndex <> 0)
        cboLocationType.Enabled = True
        cmdGo.Enabled = True
    End Sub

    Private Sub ucSSHBrowser_BeforePopulate() Handles ucSSHBrowser.BeforePopulate
        Me.Cursor = Cursors.WaitCursor
        cboLocation.Enabled = False
        cboLocationType.Enabled = False
        cmdGo.Enabled = False
        ' Lets the wait cursor and disabled controls repaint before populating continues on the UI
        ' thread.
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' In folders-only mode any selection event enables OK, even with an empty file name; otherwise
    ''' a non-empty file name is needed.
    ''' </summary>
    Private Sub ucSSHBrowser_FileSelected(sFile As String) Handles ucSSHBrowser.FileSelected
        If m_bFoldersOnly Then
            OK_Button.Enabled = True
        Else
            OK_Button.Enabled = Not String.IsNullOrEmpty(sFile)
        End If
    End Sub
End Class
End Namespace
