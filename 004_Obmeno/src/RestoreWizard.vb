Imports System.IO
Imports AeroWizard
Imports Melvevan.Libraries
Imports Melvevan.Libraries.VelviTia
Imports Melvevan.Libraries.VelviTia.ErrorHandling
Imports Obmeno.API.Proxy
Imports Obmeno.Core
Imports Obmeno.Core.Jobs
Imports Obmeno.Core.JobProcessors
Imports Obmeno.Core.VMProcessors
Imports Obmeno.Core.Models.MultiFSBrowser
Imports ComponentFactory.Krypton.Toolkit
Imports WindowsFormsAero.TaskDialog
Imports Microsoft.AspNet.SignalR.Client

Namespace Obmeno
Public Class RestoreWizard

    ''' <summary>
    ''' Created on the first start and reused on later starts, so each run overwrites the same job's
    ''' server, restore and transfer settings instead of building a fresh job.
    ''' </summary>
    Private m_oJob As ObmenoJob
    ''' <summary>
    ''' Set only for local runs and cleared in Complete; while it is not Nothing, the Abort button
    ''' can act and the wizard refuses to cancel.
    ''' </summary>
    Private m_oProcessor As BaseJobProcessor
    Private m_oProcessingHub As HubConnection

    Private m_eLocationType As AccessibilityTypeEnum
    ''' <summary>
    ''' Read once in the constructor; btnBrowseFile_Click compares it by enum order to decide
    ''' whether the location menu is offered.
    ''' </summary>
    Private m_eLicMode As LegacyLicensingHelper.LicenseMode = LegacyLicensingHelper.LicenseMode.None
    ''' <summary>
    ''' Nothing means the job runs in this process; otherwise it names the remote server that runs
    ''' the job, lists storage, browses folders and sets networks. It is set when the location page
    ''' is committed.
    ''' </summary>
    Private m_oObmenoServerConfig As ObmenoServerConfig

    ''' <summary>
    ''' Built on a background task from the constructor, so the first progress updates can arrive
    ''' before it exists.
    ''' </summary>
    Private m_pcCPU As PerformanceCounter
    ''' <summary>
    ''' Becomes True only after the counter is fully configured; VMProgress samples CPU only when it
    ''' is True, so a failed setup just leaves the CPU series empty.
    ''' </summary>
    Private m_bPerfCountersReady As Boolean
    ''' <summary>
    ''' Holds the restored machine's reference after a run that ended below CompleteWithErrors; the
    ''' network page uses it to build and apply interface mappings and to start the machine.
    ''' </summary>
    Private m_sRestoredVMRef As String

    ''' <summary>
    ''' True only while the Load handler runs.
    ''' </summary>
    Private m_bLoading As Boolean

    Public Sub New()

        ' The license mode is read before the designer controls exist, so nothing here depends on
        ' them.
        m_eLicMode = LegacyLicensingHelper.GetLicensedMode

        ' This call is required by the designer.
        InitializeComponent()

        ' The counter is created off the UI thread so the form can open without waiting for
        ' performance counter setup.
        System.Threading.Tasks.Task.Factory.StartNew(Sub()
                                                         Try
                                                             m_pcCPU = New PerformanceCounter()

                                                             m_pcCPU.CategoryName = "Processor"
                                                             m_pcCPU.CounterName = "% Processor Time"
                                                             m_pcCPU.InstanceName = "_Total"

                                                             m_bPerfCountersReady = True
                                                         Catch ex As Exception
                                                             DebugHelper.LogMessage("ERROR : Loading Performance Counters failed." & ex.Message)
                                                         End Try
                                                     End Sub)
    End Sub
#Region "Page Control"

    Private Sub wpServerType_Initialize(sender As Object, e As AeroWizard.WizardPageInitEventArgs)

        ' Moves straight on when this page is initialized, so the page acts only as a
        ' pass-through.
        wiz.NextPage()

    End Sub

    Private Sub clXenServer_Click(sender As Object, e As EventArgs)
        wiz.NextPage()

    End Sub


    Private Sub ucServerDetails_ServerDetailsChanged() Handles ucServerDetails.ServerDetailsChanged

    End Sub

    Private Sub ucServerDetails_ServerTested(bResult As Boolean) Handles ucServerDetails.ServerTested

    End Sub


    Private Sub wpServer_Commit(sender As Object, e As AeroWizard.WizardPageConfirmEventArgs) Handles wpServer.Commit

        ' The wait cursor and DoEvents let the cursor repaint before the connection test blocks
        ' the UI thread.
        Me.Cursor = Cursors.WaitCursor
        Application.DoEvents()

        ' A failed test cancels the commit and keeps the user on the server page.
        e.Cancel = Not ucServerDetails.TestServerConnection(True, False)

        Me.Cursor = Cursors.Default
    End Sub

    Private Sub wpRestoreOptions_Commit(sender As Object, e As AeroWizard.WizardPageConfirmEventArgs) Handles wpRestoreOptions.Commit

        ' An empty location blocks the commit, because cmdStart_Click splits this text into a
        ' folder and a file name.
        If ktxtLocation.Text = "" Then
            DialogProxy.ShowDialogOK("Nothing Selected", "Error", "You have not selected a file to Restore.", TaskDialogIcon.Stop)
            e.Cancel = True
            Return

        End If

    End Sub

    Private Sub RestoreWizard_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        m_bLoading = True

        chkStartAfter.Checked = False

        ucServerDetails.Initialize(m_oObmenoServerConfig, ObmenoCoreSettings.Instance.SavedServers)

        PerfChartHelper.ConfigureChart(spcChart)

        m_bLoading = False
    End Sub

    Private Sub btnBrowseFile_Click(sender As Object, e As EventArgs) Handles btnBrowseFile.Click
        ' Editions ranked at HomeEdition or above by enum value get a menu with both local and
        ' server browsing; lower editions go straight to the local browse.
        If CInt(m_eLicMode) >= LegacyLicensingHelper.LicenseMode.HomeEdition Then
            cmsLocations.Show(MousePosition)
        Else
            BrowseLocalFileSystemToolStripMenuItem.PerformClick()

        End If

    End Sub


    Private Sub cmdStart_Click(sender As Object, e As EventArgs) Handles cmdStart.Click

        If IsNothing(m_oJob) Then
            m_oJob = New ObmenoJob(ObmenoJob.JobTypeEnum.Restore)
        End If

        ' Connection details are copied from the server control on every run, so edits made after
        ' going back are picked up.
        m_oJob.SourceServer.ServerAddress = ucServerDetails.Server
        m_oJob.SourceServer.Port = ucServerDetails.Port
        m_oJob.SourceServer.SSHPort = ucServerDetails.SSHPort
        m_oJob.SourceServer.UserName = ucServerDetails.Username
        m_oJob.SourceServer.Password = ucServerDetails.Password
        m_oJob.SourceServer.SSHUserName = ucServerDetails.SSHUsername
        m_oJob.SourceServer.SSHPassword = ucServerDetails.SSHPassword

        m_oJob.Restore.StartMachine = chkStartAfter.Checked
        m_oJob.Restore.WithRestore = False
        ' Uses the Tag of the first selected storage entry; wpSR_Commit guarantees at least one is
        ' selected.
        m_oJob.Restore.StorageId = ucSRList.SelectedItems(0).Tag
        ' The location type follows from the folder (RestoreSettings.BasePath).
        m_oJob.Restore.BasePath = Path.GetDirectoryName(ktxtLocation.Text)
        m_oJob.Restore.ObmenoFileName = Path.GetFileName(ktxtLocation.Text)
        m_oJob.Restore.WithRestore = chkWithRestore.Checked
        m_oJob.Restore.TempFolder = ktxtWorkFolder.Text
        ' The engine names the restored machine after the chosen file when no name is set; a name it
        ' set for an earlier run of this wizard is cleared.
        m_oJob.Restore.RestoredVMName = Nothing
        ' Clears any transfer rate cap on the reused job.
        m_oJob.Transfer.MaximumBytesPerSecond = Nothing
        lblStatus.Text = "Ready."

        ExecuteJob()

    End Sub

    Private Function BaseURI(sHost As String, iPort As Integer) As String
        Return String.Format("http://{0}:{1}/", sHost, iPort.ToString())

    End Function

    Private Sub ExecuteJob()

        ' With no remote server chosen, the job runs in this process and its events are wired
        ' straight to the handlers below.
        If m_oObmenoServerConfig Is Nothing Then
            m_oProcessor = BaseJobProcessor.CreateProcessor(m_oJob)
            AddHandler m_oProcessor.Started, AddressOf Started
            AddHandler m_oProcessor.Complete, AddressOf Complete
            ' The Update event drives both the status text and the overall progress bar.
            AddHandler m_oProcessor.Update, AddressOf UpdateStatus
            AddHandler m_oProcessor.Update, AddressOf Progress
            AddHandler m_oProcessor.VMProgress, AddressOf VMProgress

            ' Returns without waiting; results arrive only through the Started, Update, VMProgress
            ' and Complete events.
            m_oProcessor.ProcessJobAsync(m_oJob)

        Else
            ' On the remote path m_oProcessor stays Nothing, so the checks in cmdAbort_Click and
            ' wiz_Cancelling have nothing to act on during the run.
            m_oProcessingHub = New HubConnection(BaseURI(m_oObmenoServerConfig.Host, m_oObmenoServerConfig.Port))
            Dim oProxy = m_oProcessingHub.CreateHubProxy("ProcessingHub")

            ' Hub callbacks are routed to the same handlers with a Nothing sender, and they are
            ' registered before the connection starts so that no early message is lost.
            oProxy.On(Of JobStatus)("Started", Sub(s) Started(Nothing, s))
            oProxy.On(Of JobStatus)("Complete", Sub(s) Complete(Nothing, s))
            oProxy.On(Of JobStatus)("UpdateStatus", Sub(s) UpdateStatus(Nothing, s))
            oProxy.On(Of JobStatus)("Progress", Sub(s) Progress(Nothing, s))
            oProxy.On(Of VMStatus)("VMProgress", Sub(s) VMProgress(Nothing, s))

            ' Blocks the UI thread until the connection opens; StartJob must not be invoked before
            ' the connection is up.
            m_oProcessingHub.Start().Wait()

            ' The call is not awaited; progress comes back only through the hub callbacks
            ' registered above.
            oProxy.Invoke("StartJob", m_oJob, False)

        End If
    End Sub

    Private Sub wpSR_Commit(sender As Object, e As AeroWizard.WizardPageConfirmEventArgs) Handles wpSR.Commit
        ' Without a selection the commit is cancelled, which keeps the SelectedItems(0) lookup in
        ' cmdStart_Click valid.
        If ucSRList.SelectedItems.Count = 0 Then
            DialogProxy.ShowDialogOK("Nothing Selected", "Error", "You have not selected a Storage Location to use.", TaskDialogIcon.Stop)
            e.Cancel = True
            Return
        End If

    End Sub

    Private Sub wpSR_Initialize(sender As Object, e As AeroWizard.WizardPageInitEventArgs) Handles wpSR.Initialize
        Me.Cursor = Cursors.WaitCursor
        Application.DoEvents()

        ' Storage is queried through the chosen remote server or, when the config is Nothing,
        ' directly, using the server details committed on the earlier page.
        ucSRList.ListSRs(m_oObmenoServerConfig, ucServerDetails.XenServerDetails, "", Nothing)

        Me.Cursor = Cursors.Default
    End Sub

    Private Sub wpNetworks_Commit(sender As Object, e As AeroWizard.WizardPageConfirmEventArgs) Handles wpNetwork.Commit

        ' Applies the user's network mappings to the restored machine, then starts it if the job
        ' asked for that.
        Dim oNewNets = ucNetworkMappingList.GetMappings
        Dim oXenAPIProxy = New XenAPIProxy(m_oObmenoServerConfig)
        Dim oServer = ucServerDetails.XenServerDetails

        If oXenAPIProxy.SetVIFs(oServer.Server, oServer.Port, oServer.Username, oServer.Password, m_sRestoredVMRef, oNewNets) = True Then

            ' A start failure is reported, but the page still commits; only a failed SetVIFs keeps
            ' the user on this page.
            If m_oJob.Restore.StartMachine = True Then
                Try
                    oXenAPIProxy.SafeStart(oServer.Server, oServer.Port, oServer.Username, oServer.Password, m_sRestoredVMRef, True)
                Catch ex As Exception
                    DialogProxy.ShowDialog("Error starting machine", "Error", _
                                           ex.StackTrace, TaskDialogButton.OK, TaskDialogIcon.Stop)
                End Try
            End If

        Else
            e.Cancel = True

        End If

    End Sub

    Private Sub wpNetworks_Initialize(sender As Object, e As AeroWizard.WizardPageInitEventArgs) Handles wpNetwork.Initialize
        Me.Cursor = Cursors.WaitCursor
        Application.DoEvents()

        ' Builds the default mapping for the machine reference that Complete stored.
        ucNetworkMappingList.BuildDefaultMapping(m_oObmenoServerConfig, ucServerDetails.XenServerDetails, m_sRestoredVMRef)

        Me.Cursor = Cursors.Default

    End Sub

    Private Sub wpProcessing_Initialize(sender As Object, e As AeroWizard.WizardPageInitEventArgs) Handles wpProcessing.Initialize

        ' The job starts only when this page is reached from the options page, not on every
        ' arrival at it.
        If e.PreviousPage Is wpRestoreOptions Then
            cmdStart_Click(sender, e)
        End If
    End Sub

    Private Sub wpRestoreLocation_Initialize(sender As Object, e As AeroWizard.WizardPageInitEventArgs) Handles wpRestoreLocation.Initialize
        ' The remote-server list is offered only under a debugger or with a Professional license;
        ' otherwise the remote option is disabled.
        If Debugger.IsAttached OrElse LegacyLicensingHelper.GetLicensedMode = LegacyLicensingHelper.LicenseMode.Professional Then
            ' The saved servers are stored in settings as a JSON list and deserialized each time
            ' this page opens.
            kcboObmeNoServers.DataSource = Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of ObmenoServerConfig))(My.Settings.SavedObmenoServerConfig)
            kcboObmeNoServers.DisplayMember = "DisplayName"

            If m_oObmenoServerConfig IsNot Nothing Then
                kcboObmeNoServers.SelectedItem = m_oObmenoServerConfig
            End If

        Else
            koptRemotely.Enabled = False
        End If

    End Sub

    Private Sub wpRestoreLocation_Commit(sender As Object, e As AeroWizard.WizardPageConfirmEventArgs) Handles wpRestoreLocation.Commit
        ' The remote config is kept only when the remote option is checked; otherwise it is
        ' cleared so that later steps run locally.
        If koptRemotely.Checked Then
            m_oObmenoServerConfig = kcboObmeNoServers.SelectedItem
        Else
            m_oObmenoServerConfig = Nothing
        End If

    End Sub

    Private Sub koptRemotely_CheckedChanged(sender As Object, e As EventArgs) Handles koptRemotely.CheckedChanged, koptRemotely.CheckedChanged
        kcboObmeNoServers.Enabled = koptRemotely.Checked

    End Sub
#End Region

#Region "Processing"
    Private Delegate Sub Started_Delegate(sender As Object,
                                          oStatus As JobStatus)


    Private Sub Started(sender As Object,
                        oStatus As JobStatus)

        ' Events can arrive on worker or hub threads, so the call is posted back to the UI thread
        ' with BeginInvoke, which does not wait; the same pattern repeats in each handler below.
        If Me.InvokeRequired = True Then
            Dim d As New Started_Delegate(AddressOf Started)

            Me.BeginInvoke(d, New Object() {sender, oStatus})
            Return

        End If

        ' Clears the reference from any earlier run and locks the wizard's navigation while the
        ' job runs.
        m_sRestoredVMRef = Nothing
        cmdStart.Enabled = False
        cmdAbort.Enabled = True

        wpProcessing.AllowBack = False
        wpProcessing.AllowNext = False
        wpProcessing.AllowCancel = False

        spcChart.Progress = 0
        pbOverall.Value = 0

    End Sub

    Private Delegate Sub Complete_Delegate(sender As Object,
                                              oStatus As JobStatus)


    Private Sub Complete(sender As Object,
                         oStatus As JobStatus)

        If Me.InvokeRequired = True Then
            Dim d As New Complete_Delegate(AddressOf Complete)

            Me.BeginInvoke(d, New Object() {sender, oStatus})
            Return

        End If

        spcChart.Progress = 0
        lblStatus.Text = "Complete."
        ' Shows the job's log file if it exists, and otherwise only the last status message.
        Dim sLog = If(File.Exists(oStatus.LogFile), File.ReadAllText(oStatus.LogFile), oStatus.LastMessage)
        ' Line feeds are turned into the platform newline so the text box shows separate lines.
        sLog = sLog.Replace(vbLf, Environment.NewLine)
        txtResults.Text = sLog
        cmdStart.Enabled = True
        wpProcessing.AllowBack = True
        wiz.CancelButtonText = "Close"

        ' Enum values below CompleteWithErrors count as success and lead to the network page; any
        ' other status skips to the results page.
        If oStatus.OverallStatus < LastRun.RunStatusEnum.CompleteWithErrors Then
            m_sRestoredVMRef = oStatus.RestoredVMRef

            wiz.NextPage(wpNetwork)

        Else
            m_sRestoredVMRef = Nothing

            wiz.NextPage(wpResults)

        End If

        ' Clearing the processor lets wiz_Cancelling close the wizard and stops Abort from acting
        ' on a finished job.
        m_oProcessor = Nothing

    End Sub

    Private Delegate Sub UpdateStatus_Delegate(sender As Object,
                                          oStatus As JobStatus)

    Private Sub UpdateStatus(sender As Object,
                       oStatus As JobStatus)

        If Me.InvokeRequired = True Then
            Dim d As New UpdateStatus_Delegate(AddressOf UpdateStatus)

            Me.BeginInvoke(d, New Object() {sender, oStatus})
            Return

        End If

        ' Shows the file name taken from the job on each status update.
        lblFileName.Text = m_oJob.Restore.ObmenoFileName

        lblStatus.Text = oStatus.LastMessage

    End Sub

    Private Delegate Sub Progress_Delegate(sender As Object,
                                              oStatus As JobStatus)


    Private Sub Progress(sender As Object,
                         oStatus As JobStatus)

        If Me.InvokeRequired = True Then
            Dim d As New Progress_Delegate(AddressOf Progress)

            Me.BeginInvoke(d, New Object() {sender, oStatus})
            Return

        End If

        ' Overall progress is optional in a status update; when it has no value, the bar keeps its
        ' last value.
        If oStatus.OverallProgress.HasValue Then pbOverall.Value = CInt(oStatus.OverallProgress)

    End Sub


    Private Delegate Sub VMProgress_Delegate(sender As Object,
                                              oStatus As VMStatus)

    Public Sub VMProgress(sender As Object,
                          oStatus As VMStatus)

        If Me.InvokeRequired = True Then
            Dim d As New VMProgress_Delegate(AddressOf VMProgress)

            Me.BeginInvoke(d, New Object() {sender, oStatus})
            Return

        End If


        ' A per-machine percentage drives both the chart and the overall bar.
        If Not oStatus.Percentage Is Nothing Then
            spcChart.Progress = oStatus.Percentage
            pbOverall.Value = oStatus.Percentage
        End If

        lblDuration.Text = General.ReduceTime(oStatus.Duration)
        lblETA.Text = General.ReduceTime(oStatus.EstimatedDuration)
        lblTransfered.Text = General.ReduceBytes(oStatus.BytesProcessed)

        lblRate.Text = General.ReduceBytes(oStatus.Rate) & "/s"
        lblAvgRate.Text = General.ReduceBytes(oStatus.AverageRate) & "/s"


        'Update Chart
        If oStatus.Rate.HasValue AndAlso Double.IsInfinity(oStatus.Rate.Value) = False Then
            spcChart.AddValue("Rate", oStatus.Rate)
        End If
        ' One CPU sample is taken for each machine progress update, so the CPU series follows the
        ' pace of progress events.
        If m_bPerfCountersReady = True Then spcChart.AddValue("CPU", m_pcCPU.NextValue)

    End Sub

    Private Sub cmdAbort_Click(sender As Object, e As EventArgs) Handles cmdAbort.Click
        If Not m_oProcessor Is Nothing Then
            If DialogProxy.ShowDialogYesNo("Are you sure you wish to abort the Restore Job?", "Abort Restore", "Choosing 'Yes' will abort the Restoration Job.  It may take a few moments to complete the Abort request.", TaskDialogIcon.Information) = Result.Yes Then

                ' Sets the processor's Aborted flag after confirmation; the Abort button is
                ' disabled so the request is not repeated while the job winds down.
                m_oProcessor.Aborted = True
                cmdAbort.Enabled = False

            End If
        End If

    End Sub


#End Region


    Private Sub wiz_Cancelling(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles wiz.Cancelling

        ' While a local job is running, cancelling is refused outright, without asking.
        If Not m_oProcessor Is Nothing Then
            e.Cancel = True
            Return

        End If


        ' Leaving during processing or network mapping needs confirmation, because the restore is
        ' finished only when the Results page appears.
        If wiz.SelectedPage Is wpProcessing OrElse _
                    wiz.SelectedPage Is wpNetwork Then
            If DialogProxy.ShowDialogYesNo("Closing Restore Wizard", "Confirm", "Are you sure you wish to exit the Restore Wizard?" & vbCrLf & vbCrLf & _
                    "The process is not complete until the Results page is shown.", TaskDialogIcon.Information) = Result.Yes Then

                Me.Close()
            Else
                e.Cancel = True
            End If

        Else
            Me.Close()

        End If

    End Sub

    Private Sub BrowseLocalFileSystemToolStripMenuItem_Click(sender As Object, e As EventArgs) _
                                       Handles BrowseLocalFileSystemToolStripMenuItem.Click

        Dim sLoc = ""

        ' The browser starts in the folder of the current selection, or with no folder if nothing
        ' is selected yet.
        If ktxtLocation.Text <> "" Then
            sLoc = Path.GetDirectoryName(ktxtLocation.Text)
        End If

        ' A local run browses this machine's files; a remote run browses the files of the chosen
        ' server.
        If m_oObmenoServerConfig Is Nothing Then

            Dim frmBrowseWindow = New OpenFileDialog
            With frmBrowseWindow
                .Title = "Select Obmeno Files to Restore"
                .InitialDirectory = sLoc
                .Multiselect = False
                ' Only these file extensions are offered for restore.
                .Filter = "Obmeno files|*.obmeno;*.xmaster;*.xdiff;*.xva"

                If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                    ktxtLocation.Text = .FileName
                End If

            End With
            frmBrowseWindow = Nothing

        Else
            Dim frm = New frmRemoteFolderBrowser
            frm.Initialize(m_oObmenoServerConfig, sLoc, False, False)

            If frm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ktxtLocation.Text = frm.SelectedFile
            End If
            frm.Dispose()
            frm = Nothing

        End If

    End Sub

    Private Sub BrowseServerLocationToolStripMenuItem_Click _
                                                (sender As Object, e As EventArgs) _
                                                    Handles BrowseServerLocationToolStripMenuItem.Click


        Dim frmBrowseServer = New frmSFTPBrowser
        ' Browses the XenServer's own file system over SFTP, starting at the root, and records the
        ' kind of location that was picked.
        frmBrowseServer.Initialize(Nothing, ucServerDetails.XenServerDetails, "/", False, False)


        If frmBrowseServer.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ktxtLocation.Text = frmBrowseServer.SelectedFile
            m_eLocationType = frmBrowseServer.LocationType
        End If

    End Sub

    Private Sub btnREset_Click(sender As Object, e As EventArgs) Handles btnResetWorkFolder.Click
        ' Clears the work folder, so an empty TempFolder is passed to the job on the next start.
        ktxtWorkFolder.Text = ""

    End Sub
    Private Sub btnBrowserWorkFolder_Click(sender As Object, e As EventArgs) Handles btnBrowserWorkFolder.Click
        Dim frm = New frmRemoteFolderBrowser
        ' The folder browser uses the current server config, which is Nothing on a local run.
        frm.Initialize(m_oObmenoServerConfig, ktxtWorkFolder.Text, False, True)
        If frm.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ktxtWorkFolder.Text = frm.SelectedPath
        End If
        frm.Dispose()
        frm = Nothing

    End Sub

End Class
End Namespace
