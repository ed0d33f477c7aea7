' Drives a multi-page wizard that edits a migration job. On load it copies the job's source and
' destination servers, VM selection, snapshot, network, bandwidth, retention, schedule, email and
' naming values into the page controls, and it writes them back only when the final page is
' committed. Initialize must supply the job and server config before the form loads, because the
' load handler and several page handlers read both. A page's Commit handler can set e.Cancel to
' keep the user on that page, which is how connection tests, selections, schedule checks and
' licence limits are enforced.
Imports Obmeno.Core
Imports Obmeno.Core.Jobs
Imports VelviTia.XenServerHelper
Imports VelviTia
Imports VelviTia.FileHandling
Imports VelviTia.ArrayHandling
Imports WindowsFormsAero

Namespace Obmeno
Public Class MigrationWizard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The job being edited. It is filled into the controls on load and overwritten field by field
    ''' in wpDone_Commit.
    ''' </summary>
    Private m_oJob As Core.Jobs.ObmenoJob
    ''' <summary>
    ''' Passed on to every child control that queries a server (server details, VM list, storage
    ''' list, network mapping, schedule).
    ''' </summary>
    Private m_oObmenoServerConfig As Core.ObmenoServerConfig
    Private m_bLoading As Boolean
    ''' <summary>
    ''' Read once in the constructor. The email, schedule and dynamic-filter pages compare it with
    ''' &gt;= against a tier, so any higher mode also passes those checks.
    ''' </summary>
    Private m_eLicMode As LegacyLicensingHelper.LicenseMode = LegacyLicensingHelper.LicenseMode.None
    Private m_lstGroups As New List(Of String)

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        m_eLicMode = LegacyLicensingHelper.GetLicensedMode
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Must run before the form is shown, because MigrationWizard_Load dereferences both values
    ''' without a null check.
    ''' </summary>
    Public Sub Initialize(ByVal oJob As Core.Jobs.ObmenoJob, ByVal oObmenoServerConfig As Core.ObmenoServerConfig)
        m_oJob = oJob
        m_oObmenoServerConfig = oObmenoServerConfig
    End Sub


    Public ReadOnly Property Job As ObmenoJob
        Get
            Return m_oJob
        End Get

    End Property

    ''' <summary>
    ''' The setter sorts the assigned list in place, so the caller's list is reordered too because
    ''' the field keeps that same reference. It then rebuilds the group combo from scratch, so the
    ''' combo always mirrors the sorted list.
    ''' </summary>
    Public Property AvailableGroups As List(Of String)
        Get
            Return m_lstGroups
        End Get
        Set(value As List(Of String))
            m_lstGroups = value
            m_lstGroups.Sort()
            kcboGroups.Items.Clear()
            For Each sGroup As String In m_lstGroups
                kcboGroups.Items.Add(sGroup)
            Next
        End Set
    End Property

    ''' <summary>
    ''' Moves on as soon as this page is entered, so the user never stops on the server-type choice.
    ''' </summary>
    Private Sub wpServerType_Initialize(ByVal sender As Object, ByVal e As AeroWizard.WizardPageInitEventArgs)
        wiz.NextPage()
    End Sub

    Private Sub clXenServer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        wiz.NextPage()
    End Sub

    ''' <summary>
    ''' A failed connection test cancels the commit, so the wizard only moves past this page with a
    ''' source server that answered. The wait cursor is set and DoEvents lets it repaint before the
    ''' blocking test.
    ''' </summary>
    Private Sub wpServer_Commit(ByVal sender As Object, ByVal e As AeroWizard.WizardPageConfirmEventArgs) Handles wpServer.Commit
        Me.Cursor = Cursors.WaitCursor
        Application.DoEvents()
        e.Cancel = Not ucSrcServerDetails.TestServerConnection(True)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Same gate as the source page, applied to the destination server details.
    ''' </summary>
    Private Sub wpDestinationServer_Commit(ByVal sender As Object, ByVal e As AeroWizard.WizardPageConfirmEventArgs) Handles wpDestinationServer.Commit
        Me.Cursor = Cursors.WaitCursor
        Application.DoEvents()
        e.Cancel = Not ucDestServerDetails.TestServerConnection(True)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Copies the job into the controls. Source and destination details are loaded the same way,
    ''' but the destination control gets its own list built by ToList, while the source control gets
    ''' the settings' list object itself.
    ''' </summary>
    Private Sub MigrationWizard_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        m_bLoading = True
        ucSrcServerDetails.Server = m_oJob.SourceServer.ServerAddress
        ucSrcServerDetails.Port = m_oJob.SourceServer.Port
        ucSrcServerDetails.SSHPort = m_oJob.SourceServer.SSHPort
        ucSrcServerDetails.Username = m_oJob.SourceServer.UserName
        ucSrcServerDetails.Password = m_oJob.SourceServer.Password
        ucSrcServerDetails.SSHUsername = m_oJob.SourceServer.SSHUserName
        ucSrcServerDetails.SSHPassword = m_oJob.SourceServer.SSHPassword
        ucSrcServerDetails.Initialize(m_oObmenoServerConfig, ObmenoCoreSettings.Instance.SavedServers)

        ucDestServerDetails.Server = m_oJob.Migrate.DestinationServer.ServerAddress
        ucDestServerDetails.Port = m_oJob.Migrate.DestinationServer.Port
        ucDestServerDetails.SSHPort = m_oJob.Migrate.DestinationServer.SSHPort
        ucDestServerDetails.Username = m_oJob.Migrate.DestinationServer.UserName
        ucDestServerDetails.Password = m_oJob.Migrate.DestinationServer.Password
        ucDestServerDetails.SSHUsername = m_oJob.Migrate.DestinationServer.SSHUserName
        ucDestServerDetails.SSHPassword = m_oJob.Migrate.DestinationServer.SSHPassword
        ucDestServerDetails.Initialize(m_oObmenoServerConfig, (From o As SavedServer In ObmenoCoreSettings.Instance.SavedServers Select o).ToList())

        ucVMList.DynamicFilter = m_oJob.VMs.DynamicFilter

        ucPreBackupOptions.SnapshotType = m_oJob.VMs.SnapshotType
        ucPreBackupOptions.DoNotSnapshotHalted = m_oJob.VMs.DoNotSnapShotHalted
        ucPreBackupOptions.ActionBeforeSnapshot = m_oJob.VMs.VMActionBeforeSnapshotting

        chkStartAfter.Checked = m_oJob.Migrate.StartDestinationMachine
        chkShutdown.Checked = m_oJob.Migrate.ShutdownSourceMachine
        chkDeleteMachine.Checked = m_oJob.Migrate.DeleteSourceMachine

        chkPreserveMAC.Checked = m_oJob.Migrate.Preserve
        ' The stored limit is in bytes per second, and the control shows it in units of 1024*1024
        ' bytes. For example, 2097152 bytes per second is shown as 2. The commit multiplies by the
        ' same factor, so the value round-trips.
        If m_oJob.Transfer.MaximumBytesPerSecond.HasValue Then
            chkLimitBandwidth.Checked = True
            nudMaxKilobytesPerSecond.Value = m_oJob.Transfer.MaximumBytesPerSecond.Value / 1024 / 1024 '1mbyte = 1024Kbytes
        Else
            chkLimitBandwidth.Checked = False
        End If
        ' A job with no retention count leaves the box unchecked, and the numeric control keeps
        ' whatever default it had.
        If (m_oJob.Migrate.RetentionCount.HasValue) Then
            chkUseRetention.Checked = True
            nudRetentionCount.Value = m_oJob.Migrate.RetentionCount.Value
        Else
            chkUseRetention.Checked = False
        End If
        ' The schedule control loads its own state from the job and config. It is written back
        ' separately through CommitSchedule when the wizard finishes.
        ucSchedule.LoadUI(m_oJob, m_oObmenoServerConfig)
        Me.ucJobEmailSettings.SendEmails = m_oJob.Email.SendEmail
        Me.ucJobEmailSettings.EmailOnlyOnError = m_oJob.Email.EmailOnlyOnErrors
        Me.ucJobEmailSettings.EmailSettings.SMTPServer = m_oJob.Email.SMTPServer
        Me.ucJobEmailSettings.EmailSettings.FromAddress = m_oJob.Email.EmailFromAddress
        Me.ucJobEmailSettings.EmailSettings.Port = m_oJob.Email.EmailPort
        Me.ucJobEmailSettings.EmailSettings.UserName = m_oJob.Email.EmailUserName
        Me.ucJobEmailSettings.EmailSettings.EncryptedPassword = m_oJob.Email.EmailPassword
        Me.ucJobEmailSettings.EmailSettings.UseSSL = m_oJob.Email.UseSSL

        Me.ucJobEmailSettings.PrimaryEmailAddress = m_oJob.Email.PrimaryEmailAddress
        Me.ucJobEmailSettings.SecondaryEmailAddress = m_oJob.Email.SecondaryEmailAddress

        kcboGroups.Text = m_oJob.Group
        txtJobName.Text = m_oJob.DisplayName
        txtDescription.Text = m_oJob.Description
        m_bLoading = False
    End Sub

    Private Sub chkUseRetention_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkUseRetention.CheckedChanged
        nudRetentionCount.Enabled = chkUseRetention.Checked
    End Sub

    Private Sub chkLimitBandwidth_CheckedChanged(sender As System.Object, e As System.EventArgs)
        nudMaxKilobytesPerSecond.Enabled = chkLimitBandwidth.Checked
    End Sub

    ''' <summary>
    ''' Rebuilt each time the summary page is entered, so it lists only the VMs checked at that
    ''' moment. In dynamic-filter mode this shows checked items, not what the filter would match.
    ''' </summary>
    Private Sub wpDone_Initialize(sender As System.Object, e As AeroWizard.WizardPageInitEventArgs) Handles wpDone.Initialize
        lstMachines.Items.Clear()

        For Each Item As VMItem In ucVMList.CheckedVMs
            lstMachines.Items.Add(Item.DisplayName)
        Next
    End Sub

    Private Sub wpDone_Commit(sender As System.Object, e As AeroWizard.WizardPageConfirmEventArgs) Handles wpDone.Commit

        ' Only creates a fresh migrate job when none was supplied. Otherwise the existing job
        ' object is edited in place, so the caller sees the changes through Job.
        If IsNothing(m_oJob) Then
            m_oJob = New Core.Jobs.ObmenoJob(Core.Jobs.ObmenoJob.JobTypeEnum.Migrate)
        End If

        ' The schedule is committed first. If it fails, nothing below runs and the job stays as it
        ' was, and e.Cancel keeps the user on the final page.
        If ucSchedule.CommitSchedule(m_oJob.UniqueID, txtDescription.Text) Then
            m_oJob.SourceServer.ServerAddress = ucSrcServerDetails.Server
            m_oJob.SourceServer.Port = ucSrcServerDetails.Port
            m_oJob.SourceServer.SSHPort = ucSrcServerDetails.SSHPort
            m_oJob.SourceServer.UserName = ucSrcServerDetails.Username
            m_oJob.SourceServer.Password = ucSrcServerDetails.Password
            m_oJob.SourceServer.SSHUserName = ucSrcServerDetails.SSHUsername
            m_oJob.SourceServer.SSHPassword = ucSrcServerDetails.SSHPassword
            m_oJob.Migrate.ShutdownSourceMachine = chkShutdown.Checked
            m_oJob.Migrate.DeleteSourceMachine = chkDeleteMachine.Checked
            m_oJob.Migrate.Preserve = chkPreserveMAC.Checked

            ''Snapshot options
            m_oJob.VMs.ServerCompression = False
            m_oJob.VMs.SnapshotType = ucPreBackupOptions.SnapshotType
            m_oJob.VMs.DoNotSnapShotHalted = ucPreBackupOptions.DoNotSnapshotHalted
            m_oJob.VMs.VMActionBeforeSnapshotting = ucPreBackupOptions.ActionBeforeSnapshot
            ' Included VMs are cleared before rebuilding, so earlier selections never carry over.
            ' In dynamic-filter mode the list stays empty and only the filter text is saved.
            m_oJob.VMs.ClearVMLists()

            m_oJob.VMs.UseDynamicFilter = ucVMList.UseDynamicFilter

            m_oJob.VMs.DynamicFilter = ucVMList.DynamicFilter

            'Dynamic filter
            If Not m_oJob.VMs.UseDynamicFilter Then
                For Each Item As VMItem In ucVMList.CheckedVMs
                    m_oJob.VMs.IncludedVMs.Add(New VMInfo With {
                                               .DisplayName = Item.DisplayName,
                                               .UUID = Item.UUID,
                                               .ExcludedVDIs = Item.ExcludedVDIs,
                                               .ExcludeBeforeSnapshot = Item.ExcludeBeforeSnapshot})
                Next
            End If

            m_oJob.Migrate.DestinationServer.ServerAddress = ucDestServerDetails.Server
            m_oJob.Migrate.DestinationServer.Port = ucDestServerDetails.Port
            m_oJob.Migrate.DestinationServer.SSHPort = ucDestServerDetails.SSHPort
            m_oJob.Migrate.DestinationServer.UserName = ucDestServerDetails.Username
            m_oJob.Migrate.DestinationServer.Password = ucDestServerDetails.Password
            m_oJob.Migrate.DestinationServer.SSHUserName = ucDestServerDetails.SSHUsername
            m_oJob.Migrate.DestinationServer.SSHPassword = ucDestServerDetails.SSHPassword
            m_oJob.Migrate.StartDestinationMachine = chkStartAfter.Checked
            ' Relies on wpSR_Commit having refused to move on with no storage selected. Only the
            ' first selected item's Tag is stored.
            m_oJob.Migrate.StorageId = CStr(ucSRList.SelectedItems(0).Tag)


            ' Replaces rather than merges, so the job ends up with exactly the mappings the
            ' mapping control returns.
            m_oJob.Migrate.NetworkMap.Clear()
            m_oJob.Migrate.NetworkMap.AddRange(ucNetworkMappingList.GetMappings())

            ' Converts back from the displayed unit to bytes. For example, 5 becomes 5 * 1024 *
            ' 1024 = 5242880 bytes per second. Unchecking stores Nothing, meaning no limit.
            If chkLimitBandwidth.Checked Then
                m_oJob.Transfer.MaximumBytesPerSecond = nudMaxKilobytesPerSecond.Value * 1024 * 1024
            Else
                m_oJob.Transfer.MaximumBytesPerSecond = Nothing
            End If
            If chkUseRetention.Checked Then
                m_oJob.Migrate.RetentionCount = nudRetentionCount.Value
            Else
                m_oJob.Migrate.RetentionCount = Nothing
            End If

            m_oJob.Email.SendEmail = ucJobEmailSettings.SendEmails
            m_oJob.Email.EmailOnlyOnErrors = ucJobEmailSettings.EmailOnlyOnError
            m_oJob.Email.PrimaryEmailAddress = ucJobEmailSettings.PrimaryEmailAddress
            m_oJob.Email.SecondaryEmailAddress = ucJobEmailSettings.SecondaryEmailAddress
            m_oJob.Email.SMTPServer = ucJobEmailSettings.EmailSettings.SMTPServer
            m_oJob.Email.EmailFromAddress = ucJobEmailSettings.EmailSettings.FromAddress
            m_oJob.Email.EmailPort = ucJobEmailSettings.EmailSettings.Port
            m_oJob.Email.EmailUserName = ucJobEmailSettings.EmailSettings.UserName
            m_oJob.Email.EmailPassword = ucJobEmailSettings.EmailSettings.EncryptedPassword
            m_oJob.Email.UseSSL = ucJobEmailSettings.EmailSettings.UseSSL

            ' An empty group box saves the job under "Default".
            m_oJob.Group = CStr(IIf(String.IsNullOrEmpty(kcboGroups.Text), "Default", kcboGroups.Text))

            m_oJob.DisplayName = txtJobName.Text
            m_oJob.Description = txtDescription.Text

        Else
            'the schedule was bad, so cancel
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Blocks leaving the storage page with nothing selected, which the final commit depends on
    ''' when it reads SelectedItems(0).
    ''' </summary>
    Private Sub wpSR_Commit(ByVal sender As Object, ByVal e As AeroWizard.WizardPageConfirmEventArgs) Handles wpSR.Commit
        If ucSRList.SelectedItems.Count = 0 Then
            DialogProxy.ShowDialogOK("Nothing Selected", "Error", "You have not selected a Storage Location to use.", TaskDialog.TaskDialogIcon.Stop)
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Compares the two server addresses as plain strings. When they match, MAC preservation is
    ''' switched off and unchecked, so it is saved as False. Two different spellings of one host do
    ''' not match.
    ''' </summary>
    Private Sub wpMigrationOptions2_Initialize(ByVal sender As Object, ByVal e As AeroWizard.WizardPageInitEventArgs) Handles wpMigrationOptions2.Initialize
        If ucSrcServerDetails.Server = ucDestServerDetails.Server Then
            chkPreserveMAC.Enabled = False
            chkPreserveMAC.Checked = False ' When same servers we don't want to preserve MacId
        Else
            chkPreserveMAC.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Lists the destination's storage, passing the job's saved StorageId so the control can use it
    ''' for the current selection. This runs again on every entry to the page, using whatever
    ''' destination details are entered by then.
    ''' </summary>
    Private Sub wpSR_Initialize(ByVal sender As Object, ByVal e As AeroWizard.WizardPageInitEventArgs) Handles wpSR.Initialize
        Me.Cursor = Cursors.WaitCursor
        Application.DoEvents()
        ucSRList.ListSRs(m_oObmenoServerConfig, ucDestServerDetails.XenServerDetails, "", m_oJob.Migrate.StorageId)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Validation depends on the mode. A dynamic filter needs Elite or higher and non-empty text. A
    ''' checked-list selection needs at least one VM, and an unlicensed copy allows at most one. Any
    ''' failure shows a dialog and cancels.
    ''' </summary>
    Private Sub wpMachines_Commit(ByVal sender As Object, ByVal e As AeroWizard.WizardPageConfirmEventArgs) Handles wpMachines.Commit

        If ucVMList.UseDynamicFilter Then
            If m_eLicMode >= LegacyLicensingHelper.LicenseMode.Elite Then ' DynamicFilter is available in Elite SKU only.
                If ucVMList.DynamicFilter = "" Then
                    DialogProxy.ShowDialogOK("Nothing Selected", "Error", "When using a Dynamic Filter, you must enter some filter Text.", TaskDialog.TaskDialogIcon.Stop)
                    e.Cancel = True
                End If
            Else
                DialogProxy.ShowDialogOK("License restriction encountered.", "Not Licensed", "Dynamic Filters are only available in the Elite versions of " & My.Application.Info.ProductName & ".", TaskDialog.TaskDialogIcon.Stop)
                e.Cancel = True
            End If
        Else
            If ucVMList.CheckedVMs.Count = 0 Then
                DialogProxy.ShowDialogOK("Nothing Selected", "Error", "You have not selected anything to process.", TaskDialog.TaskDialogIcon.Stop)
                e.Cancel = True

            ElseIf Not LegacyLicensingHelper.IsLicensed AndAlso ucVMList.CheckedVMs.Count > 1 Then
                DialogProxy.ShowDialogOK("License restriction encountered.", "Not Licensed", "Only one Machine can be selected in the free version of " & My.Application.Info.ProductName & ".", TaskDialog.TaskDialogIcon.Stop)
                e.Cancel = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Fills the VM list from the source server, passing the job's saved included VMs so the
    ''' control can take them into account when it builds the list.
    ''' </summary>
    Private Sub wpMachines_Initialize(ByVal sender As Object, ByVal e As AeroWizard.WizardPageInitEventArgs) Handles wpMachines.Initialize
        Me.Cursor = Cursors.WaitCursor
        Application.DoEvents()
        'list the VMs
        ucVMList.ListVMs(m_oObmenoServerConfig, ucSrcServerDetails.XenServerDetails, m_oJob.VMs.IncludedVMs)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Keeps the Next button in step with the current mode: filter text is required when filtering,
    ''' otherwise at least one checked VM.
    ''' </summary>
    Private Sub ucVMList_DynamicFilterChanged() Handles ucVMList.DynamicFilterChanged
        If ucVMList.UseDynamicFilter Then
            wpMachines.AllowNext = ucVMList.DynamicFilter <> ""
        Else
            wpMachines.AllowNext = (ucVMList.CheckedVMs.Count > 0)
        End If
    End Sub

    ''' <summary>
    ''' Only counts checked VMs and ignores filter mode. The Commit check on this page still runs
    ''' before the user can move on.
    ''' </summary>
    Private Sub ucVMList_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles ucVMList.ItemCheck
        wpMachines.AllowNext = (ucVMList.CheckedVMs.Count > 0)
    End Sub

    ''' <summary>
    ''' Any edit to a server address disables Next on that page.
    ''' </summary>
    Private Sub txtServer_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        wpServer.AllowNext = False
    End Sub

    Private Sub txtDestServer_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        wpDestinationServer.AllowNext = False
    End Sub

    ''' <summary>
    ''' Deleting the source machine is only offered while shutdown is checked.
    ''' </summary>
    Private Sub chkShutdown_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShutdown.CheckedChanged
        lblDelete.Enabled = chkShutdown.Checked
        chkDeleteMachine.Enabled = chkShutdown.Checked
    End Sub

    ''' <summary>
    ''' Passes the job's current map so the default mapping built from the two servers can take
    ''' saved choices into account. With no job, an empty list is passed instead.
    ''' </summary>
    Private Sub wpNetworkMapping_Initialize(ByVal sender As System.Object, ByVal e As AeroWizard.WizardPageInitEventArgs) Handles wpNetworkMapping.Initialize
        Dim lstMapping As New List(Of NetworkMapping)
        If Not IsNothing(m_oJob) Then
            lstMapping = m_oJob.Migrate.NetworkMap
        End If

        ucNetworkMappingList.BuildDefaultMapping(m_oObmenoServerConfig, ucSrcServerDetails.XenServerDetails, ucDestServerDetails.XenServerDetails, False, lstMapping)
    End Sub

    ''' <summary>
    ''' The email control checks its own fields. Invalid settings keep the user on this page.
    ''' </summary>
    Private Sub wpEmail_Commit(sender As System.Object, e As AeroWizard.WizardPageConfirmEventArgs) Handles wpEmail.Commit
        If Not ucJobEmailSettings.ValidateSettings() Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Below Professional, the page is disabled and sending is switched off, so the final commit
    ''' saves SendEmail as False whatever the job held before.
    ''' </summary>
    Private Sub wpEmail_Initialize(sender As System.Object, e As AeroWizard.WizardPageInitEventArgs) Handles wpEmail.Initialize
        ucJobEmailSettings.EmailSettings.ShowDefaultsButton = True
        If m_eLicMode >= LegacyLicensingHelper.LicenseMode.Professional Then
            Me.wpEmail.Enabled = True
        Else
            Me.wpEmail.Enabled = False
            Me.ucJobEmailSettings.SendEmails = False
            DialogProxy.ShowDialogOK("License restriction encountered.", "Not Licensed", "Emailing is only available in the Professional or above versions of " & My.Application.Info.ProductName & ".", TaskDialog.TaskDialogIcon.Stop)
        End If
    End Sub

    ''' <summary>
    ''' Invalid schedule settings keep the user on this page. The same control's CommitSchedule is
    ''' called again when the wizard finishes.
    ''' </summary>
    Private Sub wpSchedule_Commit(sender As System.Object, e As AeroWizard.WizardPageConfirmEventArgs) Handles wpSchedule.Commit
        If Not ucSchedule.IsSetupValid() Then
            DialogProxy.ShowDialogOK("Invalid Schedule", "Error", "The Schedule settings do not appear to be correct. If you have selected 'Weekly' Backups, make sure at least one day is selected.", TaskDialog.TaskDialogIcon.Stop)
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Below Elite, the page is disabled and a notice is shown on each entry, but the schedule
    ''' control is still committed at the end with whatever state it holds.
    ''' </summary>
    Private Sub wpSchedule_Initialize(sender As System.Object, e As AeroWizard.WizardPageInitEventArgs) Handles wpSchedule.Initialize
        If m_eLicMode >= LegacyLicensingHelper.LicenseMode.Elite Then
            wpSchedule.Enabled = True
        Else
            wpSchedule.Enabled = False
            DialogProxy.ShowDialogOK("License restriction encountered.", "Not Licensed", "Migration/Replication Scheduling is only available in the Elite or above versions of " & My.Application.Info.ProductName & ".", TaskDialog.TaskDialogIcon.Stop)
        End If
    End Sub

End Class
End Namespace
