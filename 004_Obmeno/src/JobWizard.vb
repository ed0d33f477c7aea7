' Runs a page-by-page editor for one ObmenoJob backup job. Initialize hands in the job and server
' config, JobWizard_Load copies the job into every page's controls, and wpDone_Commit copies them
' back into the same job object, which Job then exposes. Between those, each page's Initialize
' handler enables, disables or skips controls from the license mode read in the constructor and
' from the output type chosen in ucBackupLocationType. That choice also sets the page route in
' wpBackupLocation_Commit. Commit handlers check a page's input and set e.Cancel to keep the user
' on it.
Imports Obmeno.Core.Jobs.VMSettings
Imports Obmeno.Core.Jobs.BackupSettings
Imports System.ComponentModel
Namespace Obmeno
''' <summary>
''' Callers must call Initialize with a job before the form loads, and may set AvailableGroups to
''' fill the group box. The one exception to committing everything at the end is CompressionLevel,
''' which the advanced compression dialog writes into the job at once.
''' </summary>
Public Class JobWizard
    Private m_oJob As Core.Jobs.ObmenoJob
    Private m_oObmenoServerConfig As Core.ObmenoServerConfig
    Private Const SEC_SYSTEM As String = "SYSTEM"
    Private Const SEC_SERVICE As String = "LOCAL SERVICE"
    Private Const SEC_NETWORK_SERVICE As String = "NETWORK SERVICE"
    Private m_bLoading As Boolean
    ''' <summary>
    ''' Starts at None and is replaced in the constructor. Every license gate compares it by order
    ''' (&gt;= Elite, &gt;= Professional, &lt; Elite), so those checks rely on the enum's member
    ''' order.
    ''' </summary>
    Private m_eLicMode As LegacyLicensingHelper.LicenseMode = LegacyLicensingHelper.LicenseMode.None
    Private m_lstGroups As List(Of String) = New List(Of String)

    Public Sub New()
        ' Read before InitializeComponent, so handlers that fire while the designer sets control
        ' values already see the real mode.
        m_eLicMode = LegacyLicensingHelper.GetLicensedMode
        InitializeComponent()
    End Sub

    Public Property AvailableGroups As List(Of String)
        Set(value As List(Of String))
            ' Keeps the caller's list reference and sorts it in place, so the caller's list is
            ' reordered too. Get returns that same sorted list.
            m_lstGroups = value
            m_lstGroups.Sort()
            ' The combo is rebuilt from scratch, so assigning the property twice does not
            ' duplicate entries.
            kcboGroups.Items.Clear()
            For Each sGroup As String In m_lstGroups
                kcboGroups.Items.Add(sGroup)
            Next
        End Set
        Get
            Return m_lstGroups
        End Get
    End Property


    ''' <summary>
    ''' Only stores the references, with no copy. JobWizard_Load reads m_oJob without a null check,
    ''' so a job must be passed before the form is shown. wpDone_Commit then edits this same object.
    ''' </summary>
    Public Sub Initialize(ByVal oJob As Core.Jobs.ObmenoJob, ByVal oObmenoServerConfig As Core.ObmenoServerConfig)
        Me.m_oJob = oJob
        Me.m_oObmenoServerConfig = oObmenoServerConfig
    End Sub

    Public ReadOnly Property Job() As Core.Jobs.ObmenoJob
        Get
            Return m_oJob
        End Get
    End Property

    Private Sub clXenServer_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.wiz.NextPage(Nothing, False)
    End Sub

    Private Sub wpServer_Commit(ByVal sender As Object, ByVal e As AeroWizard.WizardPageConfirmEventArgs) Handles wpServer.Commit
        ' The wait cursor is set and DoEvents pumps messages so the cursor change paints before
        ' the blocking connection test runs.
        Me.Cursor = Cursors.WaitCursor
        Application.DoEvents()

        ' A failed test cancels the commit, so the wizard stays on the server page until a
        ' connection succeeds.
        If Not ucServerDetails.TestServerConnection(True, False) Then
            e.Cancel = True
        End If

        Me.Cursor = Cursors.Default
    End Sub

    Private Sub wpMachines_Commit(ByVal sender As Object, ByVal e As AeroWizard.WizardPageConfirmEventArgs) Handles wpMachines.Commit
        ' There are two rule sets. With a dynamic filter, the license must be Elite or above and
        ' the filter text must not be empty. Without one, at least one VM must be checked, and an
        ' unlicensed copy allows at most one. Example: unlicensed with two VMs checked is blocked;
        ' with one it passes.
        If ucVMList.UseDynamicFilter Then
            If m_eLicMode >= LegacyLicensingHelper.LicenseMode.Elite Then
                If ucVMList.DynamicFilter = "" Then
                    DialogProxy.ShowDialogOK("Nothing Selected", "Error", "When using a Dynamic Filter, you must enter some filter Text.", Global.WindowsFormsAero.TaskDialog.TaskDialogIcon.Stop)
                    e.Cancel = True
                    Exit Sub
                End If

            Else
                DialogProxy.ShowDialogOK("License restriction encountered.", "Not Licensed", $"Dynamic Filters are only available in the Elite versions of {My.Application.Info.ProductName}.", Global.WindowsFormsAero.TaskDialog.TaskDialogIcon.Stop)
                e.Cancel = True
                Exit Sub
            End If
        Else
            If ucVMList.CheckedVMs.Count = 0 Then
                DialogProxy.ShowDialogOK("Nothing Selected", "Error", "You have not selected anything to Backup.", Global.WindowsFormsAero.TaskDialog.TaskDialogIcon.Stop)
                e.Cancel = True
                Exit Sub
            ElseIf Not (LegacyLicensingHelper.IsLicensed) AndAlso (ucVMList.CheckedVMs.Count > 1) Then
                DialogProxy.ShowDialogOK("License restriction encountered.", "Not Licensed", $"Only one Machine can be selected in the free version of {My.Application.Info.ProductName}.", Global.WindowsFormsAero.TaskDialog.TaskDialogIcon.Stop)
                e.Cancel = True
            End If
        End If

    End Sub

    Private Sub wpObmenoBackupOptions_Commit(ByVal sender As Object, ByVal e As AeroWizard.WizardPageConfirmEventArgs) Handles wpObmenoBackupOptions.Commit
        ' A new proxy is built from the server config on every commit of this page.
        Dim oAppLicenseProxy As API.Proxy.ILocationsProxy = API.Proxy.ProxyFactory.CreateLocatonProxy(m_oObmenoServerConfig, Nothing)

        ' AndAlso shows the prompt only for the Obmeno file output when the path check fails.
        ' Answering No keeps the user on the page; Yes moves on with the path still missing. The
        ' check goes through the locations API proxy built from the server config.
        If Me.ucBackupLocationType.ObmenoExportedFile AndAlso Not Task.Run(Function() oAppLicenseProxy.PathExistsAsync(Me.cboBackupLocation.Text)).Result AndAlso DialogProxy.ShowDialogYesNo("Location Check", "Warning", "The Location you selected does not exist, it will attempt to be created when the backup runs. If it cannot be created the Backup will fail." & vbCrLf & vbCrLf & "Are you sure you wish to continue", Global.WindowsFormsAero.TaskDialog.TaskDialogIcon.Warning) = Global.WindowsFormsAero.TaskDialog.Result.No Then
            ' Task.Run moves the async path check to a pool thread, and .Result blocks the commit
            ' until it answers.
            e.Cancel = True
        End If
    End Sub

    Private Sub wpDone_Initialize(ByVal sender As Object, ByVal e As AeroWizard.WizardPageInitEventArgs) Handles wpDone.Initialize
        ' The summary list is rebuilt each time the page is entered, so it reflects the checks as
        ' they stand now.
        lstMachines.Items.Clear()

        For Each VMInfo As VMItem In ucVMList.CheckedVMs
            lstMachines.Items.Add(VMInfo.DisplayName)
        Next

    End Sub

    ''' <summary>
    ''' Appends the job's backup location to the My.Settings history list for its location type,
    ''' unless it is already listed. Any other location type leaves oCollection Nothing and stores
    ''' nothing. It must run after LocationType and BackupLocation are set on the job.
    ''' StringCollection.Contains compares case-sensitively, so paths that differ only in case are
    ''' both kept.
    ''' </summary>
    Private Sub ManageStoredPaths()
        Dim oCollection As Specialized.StringCollection = Nothing

        Select Case Me.m_oJob.Backup.LocationType
            Case eLocationType.ObmenoLocalOrUNC
                oCollection = My.Settings.StorageLocations
            Case eLocationType.XenServerCIFS
                oCollection = My.Settings.PreviousCIFSPaths
            Case eLocationType.Mounts
                oCollection = My.Settings.PreviousMountPaths
            Case eLocationType.XenServerNFS
                oCollection = My.Settings.PreviousNFSPaths
        End Select

        If Not IsNothing(oCollection) AndAlso Not oCollection.Contains(Me.m_oJob.Backup.BackupLocation) Then
            oCollection.Add(Me.m_oJob.Backup.BackupLocation)
        End If
    End Sub

    ''' <summary>
    ''' Writes every page's values into m_oJob in a fixed order. The schedule goes first, and if it
    ''' fails the page is cancelled and nothing else is copied. When the output type is an exported
    ''' file, ManageStoredPaths runs only after the location fields are set.
    ''' </summary>
    Private Sub wpDone_Commit(ByVal sender As Object, ByVal e As AeroWizard.WizardPageConfirmEventArgs) Handles wpDone.Commit
        If IsNothing(m_oJob) Then
            ' Gives the copy below a target when no job was supplied.
            m_oJob = New Core.Jobs.ObmenoJob(Core.Jobs.ObmenoJob.JobTypeEnum.Backup)
        End If

        ' The schedule is committed under the job's UniqueID with the description text. A False
        ' result cancels the page and leaves the job unchanged.
        If Me.ucSchedule.CommitSchedule(m_oJob.UniqueID, Me.txtDescription.Text) Then
            Me.m_oJob.SourceServer.ServerAddress = Me.ucServerDetails.Server
            Me.m_oJob.SourceServer.AlternateServers = Me.ucServerDetails.AlternateServers
            Me.m_oJob.SourceServer.Port = Me.ucServerDetails.Port
            Me.m_oJob.SourceServer.SSHPort = Me.ucServerDetails.SSHPort
            Me.m_oJob.SourceServer.UserName = Me.ucServerDetails.Username
            Me.m_oJob.SourceServer.Password = Me.ucServerDetails.Password
            Me.m_oJob.SourceServer.SSHUserName = Me.ucServerDetails.SSHUsername
            Me.m_oJob.SourceServer.SSHPassword = Me.ucServerDetails.SSHPassword
            Me.m_oJob.SetTasks(Me.ucPreTasks.Processes, True)
            Me.m_oJob.SetTasks(Me.ucPostTasks.Processes, False)

            ' The lists are cleared before refilling so that committing again does not duplicate
            ' VMs. With a dynamic filter, IncludedVMs stays empty and only the filter text is
            ' kept.
            Me.m_oJob.VMs.ClearVMLists()
            Me.m_oJob.VMs.UseDynamicFilter = Me.ucVMList.UseDynamicFilter
            Me.m_oJob.VMs.DynamicFilter = Me.ucVMList.DynamicFilter
            If Not Me.m_oJob.VMs.UseDynamicFilter Then
                For Each oVM As VMItem In ucVMList.CheckedVMs
                    ' Each checked VMItem becomes a new Core.Jobs.VMInfo carrying its name, UUID,
                    ' excluded disks and the ExcludeBeforeSnapshot flag.
                    Me.m_oJob.VMs.IncludedVMs.Add(New Core.Jobs.VMInfo() With {.DisplayName = oVM.DisplayName, .UUID = oVM.UUID, .ExcludedVDIs = oVM.ExcludedVDIs, .ExcludeBeforeSnapshot = oVM.ExcludeBeforeSnapshot})
                Next
            End If



            Me.m_oJob.VMs.DoNotSnapShotHalted = Me.ucPreBackupOptions.DoNotSnapshotHalted
            Me.m_oJob.VMs.SnapshotType = Me.ucPreBackupOptions.SnapshotType
            Me.m_oJob.VMs.VMActionBeforeSnapshotting = Me.ucPreBackupOptions.ActionBeforeSnapshot

            ' Only one of the three output types applies. Snapshot-only sets only the flag, so the
            ' job keeps whatever LocationType and BackupLocation it already had.
            If Me.ucBackupLocationType.ObmenoExportedFile Then
                Me.m_oJob.Backup.LocationType = eLocationType.ObmenoLocalOrUNC
                Me.m_oJob.Backup.BackupLocation = Me.cboBackupLocation.Text
                Me.m_oJob.Backup.BackupSubLocation = Me.txtBackupAppend.Text
                Me.m_oJob.Backup.SnapshotOnly = False
                Me.ManageStoredPaths()
            ElseIf Me.ucBackupLocationType.XenServerExportedFile Then
                ' The combo index maps 0 to CIFS, 1 to NFS and 2 to Mounts, the same mapping
                ' JobWizard_Load and cmdMountTest_Click use. Any other index leaves LocationType
                ' as it was.
                Select Case Me.cboLocationType.SelectedIndex
                    Case 0
                        Me.m_oJob.Backup.LocationType = eLocationType.XenServerCIFS
                    Case 1
                        Me.m_oJob.Backup.LocationType = eLocationType.XenServerNFS
                    Case 2
                        Me.m_oJob.Backup.LocationType = eLocationType.Mounts
                End Select
                Me.m_oJob.Backup.BackupLocation = Me.cboServerLocation.Text
                Me.m_oJob.Backup.BackupSubLocation = Me.txtServerSubDir.Text
                Me.m_oJob.Backup.SnapshotOnly = False
                Me.ManageStoredPaths()
            ElseIf Me.ucBackupLocationType.SnapshotOnly Then
                Me.m_oJob.Backup.SnapshotOnly = True
            End If

            ' Credentials are stored for every output type, including snapshot-only, although
            ' cboLocationType_SelectedIndexChanged enables these boxes only for CIFS.
            Me.m_oJob.Backup.UNCPassword = Me.txtLocationPassword.Text
            Me.m_oJob.Backup.UNCUserName = Me.txtLocationUserName.Text
            ' The engine takes the location from the saved location the job names: the one with
            ' this path (made from it when there is none).
            If Not Me.m_oJob.Backup.SnapshotOnly Then
                Me.m_oJob.Backup.SavedLocationId = Nothing
                Core.JobManager.ConvertJobLocationsToSaved(Me.m_oJob)
            End If
            ' SeparateFilesByMachine is always set True, whatever the UI shows.
            Me.m_oJob.Backup.RetentionCount = Convert.ToInt32(Me.nudRetentionCount.Value)
            Me.m_oJob.Backup.ApplyRetentionFirst = Me.chkPreRetention.Checked
            Me.m_oJob.Backup.SeparateFilesByMachine = True
            Me.m_oJob.Backup.MaximumNoOfDifferentials = Convert.ToInt32(Me.nudMaxDiffFiles.Value)
            Me.m_oJob.Backup.PerformDifferentialBackup = Me.chkDifferentialBackup.Checked

            ' Sets the two compression flags from the four radio buttons.
            Me.GetCompressionScenario()

            If Me.chkLimitBandwidth.Checked Then
                ' The control's value is multiplied by 1024 twice. Example: 10 becomes 10 × 1024 ×
                ' 1024 = 10,485,760 bytes per second. JobWizard_Load divides by 1024 twice to
                ' restore 10.
                Me.m_oJob.Transfer.MaximumBytesPerSecond = Convert.ToInt64(1024 * 1024 * Me.nudMaxKilobytesPerSecond.Value)
            Else
                ' Assigning Nothing leaves the nullable with no value, which JobWizard_Load reads
                ' through HasValue to untick the limit box.
                Me.m_oJob.Transfer.MaximumBytesPerSecond = Nothing
            End If
            ' An empty group name is stored as "Default".
            m_oJob.Group = IIf(String.IsNullOrEmpty(kcboGroups.Text), "Default", kcboGroups.Text)
            m_oJob.DisplayName = Me.txtJobName.Text
            m_oJob.Description = Me.txtDescription.Text

            ' The email password is copied as the encrypted value the settings control holds, not
            ' as plain text.
            Me.m_oJob.Email.SendEmail = Me.ucJobEmailSettings.SendEmails
            Me.m_oJob.Email.EmailOnlyOnErrors = Me.ucJobEmailSettings.EmailOnlyOnError
            Me.m_oJob.Email.PrimaryEmailAddress = Me.ucJobEmailSettings.PrimaryEmailAddress
            Me.m_oJob.Email.SecondaryEmailAddress = Me.ucJobEmailSettings.SecondaryEmailAddress
            Me.m_oJob.Email.SMTPServer = Me.ucJobEmailSettings.EmailSettings.SMTPServer
            Me.m_oJob.Email.EmailFromAddress = Me.ucJobEmailSettings.EmailSettings.FromAddress
            Me.m_oJob.Email.EmailPort = Me.ucJobEmailSettings.EmailSettings.Port
            Me.m_oJob.Email.EmailUserName = Me.ucJobEmailSettings.EmailSettings.UserName
            Me.m_oJob.Email.EmailPassword = Me.ucJobEmailSettings.EmailSettings.EncryptedPassword
            Me.m_oJob.Email.UseSSL = Me.ucJobEmailSettings.EmailSettings.UseSSL

        Else
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' The VM list is loaded from the server each time the page is entered. It uses the connection
    ''' details from the server page and is given the job's saved IncludedVMs.
    ''' </summary>
    Private Sub wpMachines_Initialize(ByVal sender As Object, ByVal e As AeroWizard.WizardPageInitEventArgs) Handles wpMachines.Initialize
        Me.Cursor = Cursors.WaitCursor
        Application.DoEvents()
        Me.ucVMList.ListVMs(Me.m_oObmenoServerConfig, Me.ucServerDetails.XenServerDetails, Me.m_oJob.VMs.IncludedVMs)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Mirrors the commit rules for Next: a dynamic filter needs non-empty text, otherwise at least
    ''' one VM must be checked.
    ''' </summary>
    Private Sub ucVMList_DynamicFilterChanged() Handles ucVMList.DynamicFilterChanged
        If ucVMList.UseDynamicFilter Then
            Me.wpMachines.AllowNext = Not (ucVMList.DynamicFilter = "")
        Else
            Me.wpMachines.AllowNext = ucVMList.CheckedVMs.Count > 0
        End If
    End Sub

    Private Sub ucVMList_ItemCheck(sender As Object, e As ItemCheckedEventArgs) Handles ucVMList.ItemCheck
        ' Next is re-evaluated from the checked count on every check change in the list.
        Me.wpMachines.AllowNext = ucVMList.CheckedVMs.Count > 0
    End Sub

    ''' <summary>
    ''' Copies the job into the controls; m_bLoading is True for the duration. m_oJob must already
    ''' be set by Initialize.
    ''' </summary>
    Private Sub JobWizard_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.m_bLoading = True
        ' The history list is bound before any text is set, so the job's own path assigned later
        ' replaces the first bound entry.
        Me.cboBackupLocation.DataSource = My.Settings.StorageLocations

        Me.ucServerDetails.Server = Me.m_oJob.SourceServer.ServerAddress
        Me.ucServerDetails.Port = Me.m_oJob.SourceServer.Port
        Me.ucServerDetails.SSHPort = Me.m_oJob.SourceServer.SSHPort
        Me.ucServerDetails.Username = Me.m_oJob.SourceServer.UserName
        Me.ucServerDetails.Password = Me.m_oJob.SourceServer.Password
        Me.ucServerDetails.SSHUsername = Me.m_oJob.SourceServer.SSHUserName
        Me.ucServerDetails.SSHPassword = Me.m_oJob.SourceServer.SSHPassword

        ' The server details control is initialized after its fields are filled from the job.
        Me.ucServerDetails.Initialize(Me.m_oObmenoServerConfig, ObmenoCoreSettings.Instance.SavedServers)
        Me.ucVMList.DynamicFilter = Me.m_oJob.VMs.DynamicFilter

        If Me.m_oJob.Backup.SnapshotOnly Then
            Me.ucBackupLocationType.SnapshotOnly = True
        Else
            Select Case Me.m_oJob.Backup.LocationType
                Case eLocationType.ObmenoLocalOrUNC
                    Me.ucBackupLocationType.ObmenoExportedFile = True
                    Me.cboBackupLocation.Text = Me.m_oJob.Backup.BackupLocation
                    Me.txtBackupAppend.Text = Me.m_oJob.Backup.BackupSubLocation
                    ' Puts the server options page on its first type, so its history list is bound
                    ' even when the Obmeno output is used.
                    Me.cboLocationType.SelectedIndex = 0


                Case eLocationType.XenServerCIFS
                    Me.ucBackupLocationType.XenServerExportedFile = True
                    ' SelectedIndex is set before cboServerLocation.Text because
                    ' cboLocationType_SelectedIndexChanged clears that text. For a non-Elite
                    ' license, choosing index 2 there shows the license dialog and falls back to
                    ' index 0, after which the mount path is still written into the box.
                    Me.cboLocationType.SelectedIndex = 0
                    Me.cboServerLocation.Text = Me.m_oJob.Backup.BackupLocation

                Case eLocationType.XenServerNFS
                    Me.ucBackupLocationType.XenServerExportedFile = True
                    Me.cboLocationType.SelectedIndex = 1
                    Me.cboServerLocation.Text = Me.m_oJob.Backup.BackupLocation

                Case eLocationType.Mounts
                    Me.ucBackupLocationType.XenServerExportedFile = True
                    Me.cboLocationType.SelectedIndex = 2
                    Me.cboServerLocation.Text = Me.m_oJob.Backup.BackupLocation
            End Select
        End If
        ' The sub-location goes into txtServerSubDir for every type; the Obmeno case has also put
        ' it into txtBackupAppend.
        Me.txtServerSubDir.Text = Me.m_oJob.Backup.BackupSubLocation
        Me.txtLocationPassword.Text = Me.m_oJob.Backup.UNCPassword
        Me.txtLocationUserName.Text = Me.m_oJob.Backup.UNCUserName

#Disable Warning BC42016
        ' The value is held at a minimum of 1. Example: a stored 0 shows as 1.
        Me.nudRetentionCount.Value = Math.Max(1, CInt(Me.m_oJob.Backup.RetentionCount))
#Enable Warning BC42016
        Me.chkPreRetention.Checked = Me.m_oJob.Backup.ApplyRetentionFirst

        ' The reverse of GetCompressionScenario: the two flags pick one of four radio buttons, and
        ' each combination matches exactly one branch.
        If Not Me.m_oJob.VMs.ServerCompression AndAlso Not Me.m_oJob.Backup.ClientCompression Then
            Me.optNoPreCompNoPostComp.Checked = True
        ElseIf Not Me.m_oJob.VMs.ServerCompression AndAlso Me.m_oJob.Backup.ClientCompression Then
            Me.optNoPreCompPostComp.Checked = True
        ElseIf Me.m_oJob.VMs.ServerCompression AndAlso Not Me.m_oJob.Backup.ClientCompression Then
            Me.optPreCompNoPostComp.Checked = True
        ElseIf Me.m_oJob.VMs.ServerCompression AndAlso Me.m_oJob.Backup.ClientCompression Then
            Me.optPreCompPostComp.Checked = True
        End If

#Disable Warning BC42016
        ' The value is clamped to at least 1, in the same way as the retention count.
        Me.nudMaxDiffFiles.Value = Math.Max(1, CInt(Me.m_oJob.Backup.MaximumNoOfDifferentials))
#Enable Warning BC42016
        ' The box is ticked only if the job asked for differentials and they are allowed now.
        ' Setting it raises chkDifferentialBackup_CheckedChanged, which sets the related controls.
        Me.chkDifferentialBackup.Checked = (Me.m_oJob.Backup.PerformDifferentialBackup AndAlso Me.IsDifferentialAllowed)


        Me.ucPreBackupOptions.DoNotSnapshotHalted = Me.m_oJob.VMs.DoNotSnapShotHalted
        Me.ucPreBackupOptions.SnapshotType = Me.m_oJob.VMs.SnapshotType
        Me.ucPreBackupOptions.ActionBeforeSnapshot = Me.m_oJob.VMs.VMActionBeforeSnapshotting

        If Me.m_oJob.Transfer.MaximumBytesPerSecond.HasValue Then
            Me.chkLimitBandwidth.Checked = True
            ' Bytes per second are converted back by dividing by 1024 twice. Example: 5,242,880
            ' becomes 5.
            Me.nudMaxKilobytesPerSecond.Value = Me.m_oJob.Transfer.MaximumBytesPerSecond / 1024 / 1024
        Else
            Me.chkLimitBandwidth.Checked = False
        End If

        ' True selects pre-backup tasks and False selects post-backup tasks, the same flag
        ' SetTasks takes in wpDone_Commit.
        Me.ucPreTasks.Processes = Me.m_oJob.GetTasks(True)
        Me.ucPostTasks.Processes = Me.m_oJob.GetTasks(False)


        ' The schedule control reads the job here; its changes are written back only through
        ' CommitSchedule in wpDone_Commit.
        Me.ucSchedule.LoadUI(Me.m_oJob, Me.m_oObmenoServerConfig)

        Me.ucJobEmailSettings.SendEmails = Me.m_oJob.Email.SendEmail
        Me.ucJobEmailSettings.EmailOnlyOnError = Me.m_oJob.Email.EmailOnlyOnErrors
        Me.ucJobEmailSettings.EmailSettings.SMTPServer = Me.m_oJob.Email.SMTPServer
        Me.ucJobEmailSettings.EmailSettings.FromAddress = Me.m_oJob.Email.EmailFromAddress
        Me.ucJobEmailSettings.EmailSettings.Port = Me.m_oJob.Email.EmailPort
        Me.ucJobEmailSettings.EmailSettings.UserName = Me.m_oJob.Email.EmailUserName
        Me.ucJobEmailSettings.EmailSettings.EncryptedPassword = Me.m_oJob.Email.EmailPassword
        Me.ucJobEmailSettings.EmailSettings.UseSSL = Me.m_oJob.Email.UseSSL
        Me.ucJobEmailSettings.PrimaryEmailAddress = Me.m_oJob.Email.PrimaryEmailAddress
        Me.ucJobEmailSettings.SecondaryEmailAddress = Me.m_oJob.Email.SecondaryEmailAddress

        kcboGroups.Text = m_oJob.Group
        Me.txtJobName.Text = Me.m_oJob.DisplayName
        Me.txtDescription.Text = Me.m_oJob.Description
        Me.m_bLoading = False
    End Sub

    ''' <summary>
    ''' Maps the four radio buttons onto two flags. "Pre" is VMs.ServerCompression (server
    ''' side) and "Post" is Backup.ClientCompression. JobWizard_Load applies the reverse mapping, so
    ''' both must change together.
    ''' </summary>
    Private Sub GetCompressionScenario()
        If Me.optNoPreCompNoPostComp.Checked Then
            Me.m_oJob.VMs.ServerCompression = False
            Me.m_oJob.Backup.ClientCompression = False
        ElseIf Me.optNoPreCompPostComp.Checked Then
            Me.m_oJob.VMs.ServerCompression = False
            Me.m_oJob.Backup.ClientCompression = True
        ElseIf Me.optPreCompNoPostComp.Checked Then
            Me.m_oJob.VMs.ServerCompression = True
            Me.m_oJob.Backup.ClientCompression = False
        ElseIf Me.optPreCompPostComp.Checked Then
            Me.m_oJob.VMs.ServerCompression = True
            Me.m_oJob.Backup.ClientCompression = True
        End If
    End Sub
    Private Sub cmdLocationBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLocationBrowse.Click
        ' Opens a browse dialog driven by the server config, starting from the current text. OK
        ' replaces the text. A form shown with ShowDialog is not disposed when it closes, hence
        ' the explicit Dispose.
        Dim oFolderBrowser As frmRemoteFolderBrowser = New frmRemoteFolderBrowser

        oFolderBrowser.Initialize(Me.m_oObmenoServerConfig, Me.cboBackupLocation.Text, False, True)

        If oFolderBrowser.ShowDialog = Windows.Forms.DialogResult.OK Then
            Me.cboBackupLocation.Text = oFolderBrowser.SelectedPath
        End If

        oFolderBrowser.Dispose()
        oFolderBrowser = Nothing
    End Sub

    Private Function IsDifferentialAllowed() As Boolean
        ' Differentials are allowed with an Elite or higher license, or whenever a debugger is
        ' attached.
        Return System.Diagnostics.Debugger.IsAttached OrElse Me.m_eLicMode >= LegacyLicensingHelper.LicenseMode.Elite
    End Function

    Private Sub chkLimitBandwidth_CheckedChanged(sender As Object, e As EventArgs) Handles chkLimitBandwidth.CheckedChanged
        ' When unticked, the rate control keeps its value, but wpDone_Commit ignores it and stores
        ' no limit.
        Me.nudMaxKilobytesPerSecond.Enabled = Me.chkLimitBandwidth.Checked
    End Sub

    Private Sub LocationTypeChanged() Handles ucBackupLocationType.LocationTypedChanged
        ' Passes the snapshot-only state to the pre-backup options each time the output type
        ' changes.
        Me.ucPreBackupOptions.FixSnapshotType(Me.ucBackupLocationType.SnapshotOnly)
    End Sub

    ''' <summary>
    ''' Differential controls are enabled only for Elite (or a debugger) with the Obmeno file
    ''' output. A tick that is no longer allowed is cleared, and
    ''' chkDifferentialBackup_CheckedChanged then disables the file count.
    ''' </summary>
    Private Sub wpObmenoBackupOptions_Initialize(sender As Object, e As AeroWizard.WizardPageInitEventArgs) Handles wpObmenoBackupOptions.Initialize
        'Set the differential controls to appropriate state
        Me.lblMaxDiff.Enabled = Me.IsDifferentialAllowed AndAlso Me.ucBackupLocationType.ObmenoExportedFile
        Me.nudMaxDiffFiles.Enabled = Me.lblMaxDiff.Enabled
        Me.chkDifferentialBackup.Enabled = Me.lblMaxDiff.Enabled
        ' The tick is cleared only when it is set but not allowed, so a valid choice survives
        ' revisiting the page.
        If Me.chkDifferentialBackup.Checked AndAlso Not Me.chkDifferentialBackup.Enabled Then
            Me.chkDifferentialBackup.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Enables compression choices for the chosen output. The Obmeno file allows all four unless
    ''' differentials are on. The server-side file disables compressing at both stages.
    ''' Snapshot-only disables all choices and skips the page. Any checked option that ended up
    ''' disabled falls back to no compression. Example: differentials on with optPreCompPostComp
    ''' checked ends with optNoPreCompNoPostComp checked.
    ''' </summary>
    Private Sub wpCompression_Initialize(ByVal sender As Object, ByVal e As AeroWizard.WizardPageInitEventArgs) Handles wpCompression.Initialize
        If Me.ucBackupLocationType.ObmenoExportedFile Then
            If Me.chkDifferentialBackup.Checked Then
                'Differential backups only support no compression
                Me.optNoPreCompPostComp.Enabled = False
                Me.optPreCompNoPostComp.Enabled = False
                Me.optPreCompPostComp.Enabled = False
            Else
                Me.optNoPreCompPostComp.Enabled = True
                Me.optPreCompNoPostComp.Enabled = True
                Me.optPreCompPostComp.Enabled = True
            End If
            ' Suppress False keeps the page in the route; only snapshot-only sets it True.
            Me.wpCompression.Suppress = False
        ElseIf Me.ucBackupLocationType.XenServerExportedFile Then
            Me.optNoPreCompPostComp.Enabled = True
            Me.optPreCompNoPostComp.Enabled = True
            Me.optPreCompPostComp.Enabled = False
            Me.wpCompression.Suppress = False
        ElseIf Me.ucBackupLocationType.SnapshotOnly Then
            Me.optNoPreCompPostComp.Enabled = False
            Me.optPreCompNoPostComp.Enabled = False
            Me.optPreCompPostComp.Enabled = False
            Me.wpCompression.Suppress = True
        End If

        ' The three fallbacks run after the enable states are settled, so each test sees the final
        ' state.
        If Me.optNoPreCompPostComp.Checked AndAlso Not Me.optNoPreCompPostComp.Enabled Then
            Me.optNoPreCompNoPostComp.Checked = True
        End If

        If Me.optPreCompNoPostComp.Checked AndAlso Not Me.optPreCompNoPostComp.Enabled Then
            Me.optNoPreCompNoPostComp.Checked = True
        End If

        If Me.optPreCompPostComp.Checked AndAlso Not Me.optPreCompPostComp.Enabled Then
            Me.optNoPreCompNoPostComp.Checked = True
        End If

        ' Only the two choices that compress after transfer offer the advanced level link, and
        ' only while checked and enabled.
        Me.lnkAdvCompr1.Enabled = Me.optNoPreCompPostComp.Enabled AndAlso Me.optNoPreCompPostComp.Checked
        Me.lnkAdvCompr2.Enabled = Me.optPreCompPostComp.Enabled AndAlso Me.optPreCompPostComp.Checked
    End Sub

    Private Sub lnkAdvCompr_LinkClicked(sender As Object, e As EventArgs) Handles lnkAdvCompr2.LinkClicked, lnkAdvCompr1.LinkClicked
        ' Using disposes the dialog. The level is written into the job straight away rather than
        ' in wpDone_Commit.
        Using oFrm As frmCompressionLevel = New frmCompressionLevel
            oFrm.CompressionLevel = Me.m_oJob.Backup.CompressionLevel
            If oFrm.ShowDialog = Windows.Forms.DialogResult.OK Then
                Me.m_oJob.Backup.CompressionLevel = oFrm.CompressionLevel
            End If
        End Using
    End Sub


    Private Sub chkDifferentialBackup_CheckedChanged(sender As Object, e As EventArgs) Handles chkDifferentialBackup.CheckedChanged
        ' Ticking differentials disables the "#VM#" menu item and enables the differential count
        ' controls.
        Me.AddVMMachineToolStripMenuItem.Enabled = Not Me.chkDifferentialBackup.Checked

        Me.lblMaxDiff.Enabled = Me.chkDifferentialBackup.Checked
        Me.nudMaxDiffFiles.Enabled = Me.chkDifferentialBackup.Checked
    End Sub

    ''' <summary>
    ''' Picks the page that follows this one. wpObmenoBackupOptions has NextPage set to
    ''' wpPreProcessingOptions in the designer, so that route skips the server options page, and
    ''' snapshot-only skips both.
    ''' </summary>
    Private Sub wpBackupLocation_Commit(ByVal sender As Object, ByVal e As AeroWizard.WizardPageConfirmEventArgs) Handles wpControlType.Commit
        ' Sets the page that follows the output type page. Disabling the unused options page keeps
        ' it out of the route.
        If Me.ucBackupLocationType.ObmenoExportedFile Then
            Me.wpObmenoBackupOptions.Enabled = True
            Me.wpControlType.NextPage = Me.wpObmenoBackupOptions
            Me.wpServerBackupOptions.Enabled = False

        ElseIf Me.ucBackupLocationType.XenServerExportedFile Then
            Me.wpServerBackupOptions.Enabled = True
            Me.wpControlType.NextPage = Me.wpServerBackupOptions
            Me.wpObmenoBackupOptions.Enabled = False
        ElseIf Me.ucBackupLocationType.SnapshotOnly Then
            ' Snapshot-only goes straight to the pre-processing page, bypassing both location
            ' option pages.
            Me.wpControlType.NextPage = Me.wpPreProcessingOptions
            Me.wpServerBackupOptions.Enabled = False
            Me.wpObmenoBackupOptions.Enabled = False
        End If
    End Sub

    Private Sub wpPreProcessingOptions_Initialize(ByVal sender As Object, ByVal e As AeroWizard.WizardPageInitEventArgs) Handles wpPreProcessingOptions.Initialize
        ' The snapshot-only state is applied each time the page opens, since the output type may
        ' have changed since the last visit.
        Me.ucPreBackupOptions.SnapshotOnly = Me.ucBackupLocationType.SnapshotOnly
        Me.ucPreBackupOptions.FixSnapshotType(Me.ucBackupLocationType.SnapshotOnly)

        ' Below Elite the page is disabled, the snapshot type is forced to VSS, and the license
        ' dialog appears on every visit.
        If Me.m_eLicMode >= LegacyLicensingHelper.LicenseMode.Elite Then
            Me.wpPreProcessingOptions.Enabled = True
        Else
            Me.wpPreProcessingOptions.Enabled = False
            Me.ucPreBackupOptions.SnapshotType = eSnapshotType.VSS
            DialogProxy.ShowDialogOK("License restriction encountered.", "Not Licensed", $"Snapshot options are only available in the Elite versions of {My.Application.Info.ProductName}.", Global.WindowsFormsAero.TaskDialog.TaskDialogIcon.Stop)
        End If

    End Sub

    Private Sub wpServerBackupOptions_Commit(ByVal sender As Object, ByVal e As AeroWizard.WizardPageConfirmEventArgs) Handles wpServerBackupOptions.Commit
        If Me.ucBackupLocationType.XenServerExportedFile Then
            ' Only the server-side file output needs a location here; an empty box keeps the user
            ' on the page.
            If Me.cboServerLocation.Text = "" Then
                DialogProxy.ShowDialogOK("Location Check", "Warning", "The location has not been defined, you must set a Server visible location before continuing.", Global.WindowsFormsAero.TaskDialog.TaskDialogIcon.Warning)
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub cmdServerBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdServerBrowse.Click
        Dim oMount As MountPointInfo

        ' The mount menu is rebuilt from GetMounts on every click. Each item's Tag carries its
        ' MountPointInfo for the click handler.
        Me.cmsLocations.Items.Clear()
        If Me.cmsLocations.Items.Count = 0 Then
            For Each oMount In Me.GetMounts
                Dim oItem As ToolStripMenuItem = New ToolStripMenuItem(oMount.DisplayName)

                ' Clicking an item puts its remote path in the box and enables the mount test only
                ' when that path is not empty.
                AddHandler oItem.Click, Sub(s As Object, args As EventArgs)
                                            Dim item As MountPointInfo = DirectCast(DirectCast(s, ToolStripMenuItem).Tag, MountPointInfo)
                                            Me.cboServerLocation.Text = item.RemotePath
                                            Me.cmdMountTest.Enabled = Me.cboServerLocation.Text <> ""
                                        End Sub
                oItem.Tag = oMount
                Me.cmsLocations.Items.Add(oItem)
            Next
        End If

        ' The menu opens at the top-left corner of the browse button.
        Me.cmsLocations.Show(Me.cmdServerBrowse, 0, 0)
    End Sub

    Private Sub cboLocationType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboLocationType.SelectedIndexChanged
        ' Below Elite, a pick whose index plus one equals eLocationType.Mounts shows the license
        ' dialog and resets the index to 0. That reset raises this handler again, so the index 0
        ' setup below runs twice.
        If Me.m_eLicMode < LegacyLicensingHelper.LicenseMode.Elite Then
            Dim eLocType As Core.Jobs.BackupSettings.eLocationType = Me.cboLocationType.SelectedIndex + 1
            Select Case eLocType
                Case Core.Jobs.BackupSettings.eLocationType.Mounts
                    DialogProxy.ShowDialogOK("License restriction encountered.", "Not Licensed", $"Storage Repositories and Mount Points are only available in the Elite versions of {My.Application.Info.ProductName}.", Global.WindowsFormsAero.TaskDialog.TaskDialogIcon.Stop)
                    Me.cboLocationType.SelectedIndex = 0
            End Select
        End If

        ' Each type binds its own history list. Only the mount type enables browsing, and only
        ' CIFS enables the credential boxes.
        Select Case Me.cboLocationType.SelectedIndex
            Case 0
                Me.cboServerLocation.DataSource = My.Settings.PreviousCIFSPaths
                Me.cmdServerBrowse.Enabled = False
                Me.cboServerLocation.Enabled = True
                Me.txtLocationUserName.Enabled = True
                Me.txtLocationPassword.Enabled = True
            Case 1
                Me.cboServerLocation.DataSource = My.Settings.PreviousNFSPaths
                Me.cmdServerBrowse.Enabled = False
                Me.cboServerLocation.Enabled = True
                Me.txtLocationUserName.Enabled = False
                Me.txtLocationPassword.Enabled = False
            Case 2, 3
                Me.cboServerLocation.DataSource = My.Settings.PreviousMountPaths
                Me.cmdServerBrowse.Enabled = True
                Me.cboServerLocation.Enabled = True
                Me.txtLocationUserName.Enabled = False
                Me.txtLocationPassword.Enabled = False
        End Select
        ' The text is cleared after each type change, which is why JobWizard_Load sets the index
        ' before the text.
        Me.cboServerLocation.Text = ""
    End Sub

    Private Sub CompressionScenario_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles optNoPreCompPostComp.CheckedChanged, optPreCompNoPostComp.CheckedChanged, optPreCompPostComp.CheckedChanged, optNoPreCompNoPostComp.CheckedChanged
        ' Applies the same link rule as wpCompression_Initialize whenever any option changes.
        Me.lnkAdvCompr1.Enabled = Me.optNoPreCompPostComp.Enabled AndAlso Me.optNoPreCompPostComp.Checked
        Me.lnkAdvCompr2.Enabled = Me.optPreCompPostComp.Enabled AndAlso Me.optPreCompPostComp.Checked
    End Sub

    ''' <summary>
    ''' Only index 2 asks the server for mount points, using the API and SSH credentials from the
    ''' server page. Every other index returns an empty list, so the menu opens with no items.
    ''' </summary>
    Private Function GetMounts() As List(Of MountPointInfo)
        Dim lstMounts As List(Of MountPointInfo) = New List(Of MountPointInfo)
        Dim oProxy As API.Proxy.XenAPIProxy = New API.Proxy.XenAPIProxy(m_oObmenoServerConfig)


        Select Case Me.cboLocationType.SelectedIndex
            Case 2
                lstMounts = oProxy.GetMountPointPaths(Me.ucServerDetails.Server, Me.ucServerDetails.Port, Me.ucServerDetails.Username, Me.ucServerDetails.Password, Me.ucServerDetails.SSHPort, Me.ucServerDetails.SSHUsername, Me.ucServerDetails.SSHPassword)

        End Select


        Return lstMounts
    End Function



    Private Sub wpSchedule_Commit(ByVal sender As Object, ByVal e As AeroWizard.WizardPageConfirmEventArgs) Handles wpSchedule.Commit
        ' The schedule control decides validity; the message describes the weekly case with no day
        ' selected.
        If Not Me.ucSchedule.IsSetupValid Then
            DialogProxy.ShowDialogOK("Invalid Schedule", "Error", "The Schedule settings do not appear to be correct. If you have selected 'Weekly' Backups, make sure at least one day is selected.", Global.WindowsFormsAero.TaskDialog.TaskDialogIcon.Stop)
            e.Cancel = True
        End If
    End Sub

    Private Sub wpSchedule_Initialize(ByVal sender As Object, ByVal e As AeroWizard.WizardPageInitEventArgs) Handles wpSchedule.Initialize
        ' Scheduling needs Professional or above; otherwise the page is disabled and the dialog is
        ' shown on each visit.
        If m_eLicMode >= LegacyLicensingHelper.LicenseMode.Professional Then
            Me.wpSchedule.Enabled = True
        Else
            Me.wpSchedule.Enabled = False
            DialogProxy.ShowDialogOK("License restriction encountered.", "Not Licensed", $"Scheduling is only available in the Professional or above versions of {My.Application.Info.ProductName}.", Global.WindowsFormsAero.TaskDialog.TaskDialogIcon.Stop)
        End If
    End Sub

    Private Sub wpEmail_Commit(ByVal sender As Object, ByVal e As AeroWizard.WizardPageConfirmEventArgs) Handles wpEmail.Commit
        ' The email control validates and reports its own errors; this handler only keeps the user
        ' on the page.
        If Not Me.ucJobEmailSettings.ValidateSettings Then
            e.Cancel = True
        End If
    End Sub

    Private Sub wpEmail_Initialize(ByVal sender As Object, ByVal e As AeroWizard.WizardPageInitEventArgs) Handles wpEmail.Initialize
        ' Enables the control's defaults button every time the page opens.
        Me.ucJobEmailSettings.EmailSettings.ShowDefaultsButton = True
        If m_eLicMode >= LegacyLicensingHelper.LicenseMode.Professional Then
            Me.wpEmail.Enabled = True
        Else
            Me.wpEmail.Enabled = False
            ' Turning off SendEmails for lower licenses means wpDone_Commit stores emails as
            ' disabled.
            Me.ucJobEmailSettings.SendEmails = False
            DialogProxy.ShowDialogOK("License restriction encountered.", "Not Licensed", $"Emailing is only available in the Professional or above versions of {My.Application.Info.ProductName}.", Global.WindowsFormsAero.TaskDialog.TaskDialogIcon.Stop)
        End If
    End Sub

    Private Sub cmdMountTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMountTest.Click
        ' Tests the current location with the same index mapping as wpDone_Commit. It uses the
        ' server's SSH credentials plus the location credentials. An index outside 0 to 2 leaves
        ' the type at its default.
        Dim oProxy As API.Proxy.XenAPIProxy = New API.Proxy.XenAPIProxy(m_oObmenoServerConfig)
        Dim oMountResult As XenServerTestResult
        Dim eLocationType As eLocationType

        Try
            Select Case Me.cboLocationType.SelectedIndex
                Case 0
                    eLocationType = eLocationType.XenServerCIFS
                Case 1
                    eLocationType = eLocationType.XenServerNFS
                Case 2
                    eLocationType = eLocationType.Mounts
            End Select

            oMountResult = oProxy.MountTest(ucServerDetails.Server, ucServerDetails.SSHPort, ucServerDetails.SSHUsername, ucServerDetails.SSHPassword, eLocationType, Me.txtLocationUserName.Text, Me.txtLocationPassword.Text, Me.cboServerLocation.Text)
            If oMountResult.Status Then
                Global.Obmeno.DialogProxy.ShowDialogOK("Connection Successful", "Success", oMountResult.Message, Global.WindowsFormsAero.TaskDialog.TaskDialogIcon.SecuritySuccess)
            Else
                Global.Obmeno.DialogProxy.ShowDialogOK("Connection Error", "Error", oMountResult.Message, Global.WindowsFormsAero.TaskDialog.TaskDialogIcon.SecurityError)
            End If

        Catch ex As Exception
            ' Exceptions from the proxy are shown as a dialog rather than thrown out of the click
            ' handler.
            Global.Obmeno.DialogProxy.ShowDialogOK("Server Error", "Error", ex.Message, Global.WindowsFormsAero.TaskDialog.TaskDialogIcon.SecurityError)
        End Try
    End Sub

    Private Sub cmsPath_Opening(sender As Object, e As CancelEventArgs) Handles cmsPath.Opening
        ' Records which text box opened the menu, so the item handlers below append to that box
        ' through AsTextBox.
        Me.cmsPath.Tag = Me.cmsPath.SourceControl
    End Sub

    Private Function AsTextBox() As WindowsFormsAero.TextBox
        ' Returns the control saved in Tag, converting it to the text box type.
        Return Me.cmsPath.Tag
    End Function

    Private Sub AddMachineToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AddVMMachineToolStripMenuItem.Click
        ' Each item handler appends one fixed token to the end of the text box that opened the
        ' menu.
        Me.AsTextBox.AppendText("#VM#")
    End Sub

    Private Sub AddPathSeparatorToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AddPathSeparatorToolStripMenuItem.Click
        Me.AsTextBox.AppendText("\")
    End Sub

    Private Sub AddJobNameToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AddJobNameToolStripMenuItem.Click
        Me.AsTextBox.AppendText("#J#")
    End Sub

    Private Sub AddGroupNameToolStripMenuItemToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AddGroupNameToolStripMenuItem.Click
        Me.AsTextBox.AppendText("#G#")
    End Sub

    Private Sub YearToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles YearToolStripMenuItem.Click
        ' The date items wrap a date pattern in percent signs, while the other items use #...#
        ' markers.
        Me.AsTextBox.AppendText("%yyyy%")
    End Sub

    Private Sub MonthToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles MonthToolStripMenuItem.Click
        Me.AsTextBox.AppendText($"%MMM%")
    End Sub

    Private Sub DayToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DayToolStripMenuItem.Click
        Me.AsTextBox.AppendText($"%ddd%")
    End Sub

    Private Sub CustomDateMenuItem_Click(sender As Object, e As EventArgs) Handles CustomDateMenuItem.Click
        Me.AsTextBox.AppendText($"%dd-MMM-yyyy hh:mm:ss%")
    End Sub

    Private Sub AddMachineNameToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AddMachineNameToolStripMenuItem.Click
        Me.AsTextBox.AppendText("#M#")
    End Sub

    Private Sub DayOfYearToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DayOfYearToolStripMenuItem.Click
        Me.AsTextBox.AppendText("#dy#")
    End Sub

    Private Sub DayOfWeekToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles DayOfWeekToolStripMenuItem1.Click
        Me.AsTextBox.AppendText("#dw#")
    End Sub
End Class
End Namespace
