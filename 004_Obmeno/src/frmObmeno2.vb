' Main application window: a tabbed form whose tabs for backups, migrations, settings, licensing
' and a home summary all share one job manager created in the constructor. The Selecting handler
' fills each tab from the job manager, the saved settings and the current license mode every time
' the tab is chosen, and it can refuse the switch when the license tier is too low. On load a
' thread-pool worker looks for a newer release, stores what it finds in two fields and hands
' display back to the UI thread through ShowVersionInfo. Activation and deactivation call the
' licensing helper and then refresh the licensing tab through SetLicenseUI. Closing is refused
' while jobs run and otherwise needs confirmation.
Imports ObmenoCore
Imports System.IO
Imports System.Net
Imports System.Net.Cache
Imports System.Text
Imports System.Threading
Imports System.Xml
Imports Melvevan.Libraries.VelviTia
Imports Melvevan.Libraries.VelviTia.Licensing

Namespace Obmeno
Public Class frmObmeno2

    ''' <summary>
    ''' The one job manager behind the job lists, the home totals and the job path settings, so
    ''' every view works on the same set of jobs.
    ''' </summary>
    Private m_oJobMan As BackupJobManager
    ''' <summary>
    ''' Release notes written by the background version check, with semicolons and ". " already
    ''' turned into line breaks.
    ''' </summary>
    Private m_sLastestChanges As String = ""
    ''' <summary>
    ''' Latest version read by the background check; it stays Nothing when the check fails, and
    ''' ShowVersionInfo treats Nothing as "could not be determined".
    ''' </summary>
    Private m_sLatestAvailableVersion As Version

#Region "UI Events and Methods"

    ''' <summary>
    ''' InitializeComponent must run before any control is touched; the job manager is created
    ''' afterwards, before any event handler can read it.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' Set up the global JobManager
        m_oJobMan = New ObmenoCore.BackupJobManager()
    End Sub

    ''' <summary>
    ''' Runs before the tab actually changes, so setting e.Cancel keeps the current tab. Each visit
    ''' re-initializes the target tab, so it shows the state at the moment of selection.
    ''' </summary>
    Private Sub tbMain_Selecting(ByVal sender As Object, ByVal e As System.Windows.Forms.TabControlCancelEventArgs) Handles tbMain.Selecting

        If e.TabPage Is tpBackup Then
            'show Backup jobs

            ucJobList.Initialize(m_oJobMan, JobList.JobListMode.Backups)

        ElseIf e.TabPage Is tpRestore Then


        ElseIf e.TabPage Is tpMigrate Then
            'show migration jobs and also check licensing

            If LicensingHelper.GetLicensedMode >= LicensingHelper.LicenseMode.Professional Then
                ' The comparison relies on the license mode values rising with the tier, so
                ' Professional and every higher mode get migration access.
                ucMigJobs.Initialize(m_oJobMan, JobList.JobListMode.Migrations)
            Else
                DialogProxy.ShowDialogOK("License restriction encountered.", "Not Licensed", "Migration & Replication is only supported in the Professional and above version of " & My.Application.Info.ProductName & ".", WindowsFormsAero.TaskDialog.TaskDialogIcon.Stop)
                ' Cancelling here keeps the previous tab, so the migration list is never shown to
                ' a lower tier.
                e.Cancel = True
            End If

        ElseIf e.TabPage Is tpSettings Then

            With Me
                ' Rebinding on every visit picks up servers added or removed since the last visit;
                ' with an empty list SelectedIndex is -1 and Delete stays disabled.
                .cboSavedServers.DataSource = My.Application.SavedServers
                .cmdDeleteServer.Enabled = Not (.cboSavedServers.SelectedIndex = -1)
                .txtJobPath.Text = m_oJobMan.JobPath

                ' Only Elite and higher may change the job storage path; other tiers can read the
                ' path but both path buttons are off.
                If LicensingHelper.GetLicensedMode >= LicensingHelper.LicenseMode.Elite Then
                    .btnResetPath.Enabled = True
                    .btnBrowsePath.Enabled = True
                Else
                    .btnResetPath.Enabled = False
                    .btnBrowsePath.Enabled = False
                End If

                .ucEmailDefaults.SMTPServer = My.Settings.DefaultSMTPServer
                .ucEmailDefaults.FromAddress = My.Settings.DefaultFromAddress
                .ucEmailDefaults.Port = Convert.ToInt32(My.Settings.DefaultEmailPort)
                .ucEmailDefaults.UserName = My.Settings.DefaultEmailUserName
                ' The password goes into the control in the same form the Validated handler later
                ' writes back to the settings.
                .ucEmailDefaults.EncryptedPassword = My.Settings.DefaultEmailPassword

            End With


        ElseIf e.TabPage Is tpLicensing Then
            SetLicenseUI()

        ElseIf e.TabPage Is tpHome Then
            InitHome()

        End If
    End Sub

    ''' <summary>
    ''' Builds the three home figures from the run history of every job. Each total sums per job and
    ''' then across jobs, so a job with no runs adds 0. Example: runs of 100 and 200 bytes in one
    ''' job and 50 in another give 350; durations of 90 s and 30.5 s give 120.5 s.
    ''' </summary>
    Private Sub InitHome()

        Dim nJobsExecuted As Integer
        Dim nTotalSize As Long
        Dim nTotalDuration As Double

        ' GetJobs is called once per figure, so the job list is enumerated three times.
        nTotalSize = (From j In m_oJobMan.GetJobs(Of BaseJob)() Select (From r In j.RunHistory Select r.Size).Sum()).Sum()
        Me.MetroLabel2.Text = General.ReduceBytes(nTotalSize)

        nTotalDuration = (From j In m_oJobMan.GetJobs(Of BaseJob)() Select (From r In j.RunHistory Select r.Duration.TotalSeconds).Sum()).Sum()
        ' Durations are summed as Double seconds because LINQ Sum has no TimeSpan overload; 120.5
        ' s becomes 2 minutes 0.5 seconds before formatting.
        Dim tsPerformance As TimeSpan = TimeSpan.FromSeconds(nTotalDuration)
        Me.MetroLabel3.Text = General.ReduceTime(tsPerformance)

        nJobsExecuted = (From j In m_oJobMan.GetJobs(Of BaseJob)() Select j.RunHistory.Count).Sum()
        Me.MetroLabel6.Text = nJobsExecuted.ToString()
    End Sub

    ''' <summary>
    ''' A close from a Windows shutdown or Task Manager goes ahead with no check or prompt. Any
    ''' other close is refused while jobs are running, and otherwise needs a Yes or OK.
    ''' </summary>
    Private Sub frmObmeno2_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Select Case e.CloseReason
            Case CloseReason.WindowsShutDown, CloseReason.TaskManagerClosing

            Case Else
                ' The running count is read from the backup job list control.
                If ucJobList.JobsRunning > 0 Then
                    DialogProxy.ShowDialogOK("There are " & ucJobList.JobsRunning & " Job(s) still running", "Obmeno is busy", "Running jobs must be completed or Aborted before the application can be Closed", WindowsFormsAero.TaskDialog.TaskDialogIcon.Information)
                    e.Cancel = True
                    Return
                Else
                    Select Case DialogProxy.ShowDialogYesNo("Closing Obmeno", "Confirm", "Are you sure you wish to exit the application?", WindowsFormsAero.TaskDialog.TaskDialogIcon.Information)
                        ' OK and Yes both confirm; any other result, including dismissing the
                        ' dialog, cancels the close.
                        Case WindowsFormsAero.TaskDialog.Result.OK, WindowsFormsAero.TaskDialog.Result.Yes
                            'yes, close
                        Case Else
                            e.Cancel = True
                            Return
                    End Select
                End If
        End Select

    End Sub

    Private Sub frmObmeno2_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Started first so the download runs in the background while loading and the Shown handler
        ' carry on.
        GetVersionInfo()

        ' Usage is reported only when the user setting allows outside contact.
        If My.Settings.ContactMelvevan Then LicensingHelper.UpdateProductUsage(My.Application.Info.Version.ToString)
        If Not LicensingHelper.IsLicensed Then
            Me.Text = "Welcome to " & My.Application.Info.ProductName & " [Not Licensed]"
        End If
        ' The version suffix is added to whichever title was set above, licensed or not.
        Me.Text &= "   v" & My.Application.Info.Version.ToString()

        ' Makes sure later code can add storage locations without checking for Nothing.
        If IsNothing(My.Settings.StorageLocations) Then
            My.Settings.StorageLocations = New Specialized.StringCollection
        End If


    End Sub

    ''' <summary>
    ''' Shown fires after Load, once the window is visible, so the expiry prompt appears over the
    ''' main window. With 13 days left the prompt appears; with 14 it does not.
    ''' </summary>
    Private Sub frmObmeno2_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        If LicensingHelper.IsLicensed Then
            Dim nDaysToExpiry As Integer = LicensingHelper.LicenseInfo.DaysToExpiry

            If nDaysToExpiry < 14 Then
                Dim oDR As WindowsFormsAero.TaskDialog.Result
                oDR = Melvevan.Libraries.VelviTia.DialogProxy.ShowDialogYesNo("Your License will expire in " & nDaysToExpiry & " day(s).", "License Warning", "Would you like to be taken directly to the 'Program authorization and Licensing' settings page to resolve this matter?", WindowsFormsAero.TaskDialog.TaskDialogIcon.Warning)
                If oDR = WindowsFormsAero.TaskDialog.Result.Yes Then
                    ' Changing SelectedTab raises Selecting, which calls SetLicenseUI for the
                    ' licensing tab.
                    Me.tbMain.SelectedTab = tpLicensing
                End If
            End If
        End If

        ' Fills the home figures once at startup, apart from any later tab selection.
        InitHome()


    End Sub

    ''' <summary>
    ''' The checked radio button picks the tier to activate, and the helper returns its failure text
    ''' through sError. SetLicenseUI runs after success or failure so the tab shows the helper's
    ''' current state.
    ''' </summary>
    Private Sub lnkAuth_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkAuth.LinkClicked

        Dim sError As String = ""
        Dim oMode As LicensingHelper.LicenseMode

        Try
            ' The cursor is reset in Finally, so it is restored even if activation throws.
            Cursor.Current = Cursors.WaitCursor

            ' With an empty serial number the helper is never called; the user only gets the error
            ' dialog.
            If Not txtSerNo.Text = "" Then
                'validate serial number and Activate

                If optBasic.Checked Then
                    oMode = LicensingHelper.LicenseMode.Basic
                ElseIf optPro.Checked Then
                    oMode = LicensingHelper.LicenseMode.Professional
                ElseIf optElite.Checked Then
                    oMode = LicensingHelper.LicenseMode.Elite
                End If

                If Not LicensingHelper.ActivateLicense(txtSerNo.Text, oMode, chkUseProxy.Checked, sError) Then
                    DialogProxy.ShowDialogOK("Activation Error", "Error", "The following error occured while Activating :" & vbNewLine & vbNewLine & sError, WindowsFormsAero.TaskDialog.TaskDialogIcon.Stop)
                Else
                    Dim sbMessage As New StringBuilder
                    sbMessage.AppendLine("All features of " & My.Application.Info.ProductName & " are now available.")
                    sbMessage.AppendLine()
                    sbMessage.AppendLine("If you wish to reuse this Serial Number on a different machine, be sure to 'Deactivate' it here first.")

                    DialogProxy.ShowDialogOK("Activation Successful", "Success", sbMessage.ToString, WindowsFormsAero.TaskDialog.TaskDialogIcon.Information)
                End If

                SetLicenseUI()
            Else
                DialogProxy.ShowDialogOK("Serial Number Missing", "Error", "You must enter a Serial Number to Activate this Product", WindowsFormsAero.TaskDialog.TaskDialogIcon.SecurityError)
            End If
        Finally
            Cursor.Current = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Same pattern as activation: the error text comes back through sError, and the tab is
    ''' refreshed whatever the outcome.
    ''' </summary>
    Private Sub lnklblDeactivate_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnklblDeactivate.LinkClicked
        Dim sError As String = ""

        Try
            Cursor.Current = Cursors.WaitCursor
            If Not LicensingHelper.DectivateLicense(Me.chkUseProxy.Checked, sError) Then
                DialogProxy.ShowDialogOK("Deactivation Error", "Error", "The following error occured while Deactivating :" & vbNewLine & vbNewLine & sError, WindowsFormsAero.TaskDialog.TaskDialogIcon.Stop)
            Else
                DialogProxy.ShowDialogOK("Deactivation Successful", "Success", "All paid for features of " & My.Application.Info.ProductName & " are now disabled.", WindowsFormsAero.TaskDialog.TaskDialogIcon.Information)
            End If

            SetLicenseUI()

        Finally
            Cursor.Current = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Process.Start with a web address opens it through the shell's default handler. If that
    ''' fails, the address is shown in the dialog so the user can open it by hand.
    ''' </summary>
    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Dim sUrl As String = "www.melvevan.example/products/obmeno/"

        Try
            Cursor.Current = Cursors.AppStarting
            Process.Start(sUrl)
        Catch ex As Exception
            'we have a problem
            DialogProxy.ShowDialog("Cannot launch the Melvevan website. Please visit " & sUrl & " for more information.", "Website Error", "The actual error was : " & vbNewLine & vbTab & ex.Message, WindowsFormsAero.TaskDialog.TaskDialogButton.OK, WindowsFormsAero.TaskDialog.TaskDialogIcon.Warning)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Brings the licensing tab in line with the helper: checks the radio button for the current
    ''' tier, warns about an expired license, then locks the fields when licensed or clears and
    ''' unlocks them when not.
    ''' </summary>
    Private Sub SetLicenseUI()

        'first get the licensing stuff figured out
        Dim oMode As LicensingHelper.LicenseMode = LicensingHelper.GetLicensedMode

        Select Case oMode
            Case LicensingHelper.LicenseMode.Basic
                optBasic.Checked = True

            ' None shares this branch, so an unlicensed install shows Professional preselected.
            Case LicensingHelper.LicenseMode.None, LicensingHelper.LicenseMode.Professional
                optPro.Checked = True

            Case LicensingHelper.LicenseMode.Elite
                optElite.Checked = True
        End Select

        Dim oLI As cLicenseInformation = LicensingHelper.LicenseInfo

        ' The expiry warning needs a stored serial number, so a license that has lapsed still
        ' triggers it while a never-activated install does not.
        If Not IsNothing(oLI.SerialNumber) Then
            If oLI.ExpiryDate < Now() Then
                MessageBox.Show("Your license Expired on " & oLI.ExpiryDate.ToLongDateString & ". If you have renewed your serial number or aquired a new one you can simply reactivate it now, otherwise contact Melvevan support for help.", "Expired", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End If

        If LicensingHelper.IsLicensed Then

            txtSerNo.Text = oLI.SerialNumber
            txtREgistrantName.Text = oLI.FullName
            txtCompany.Text = oLI.Company
            txtExpiry.Text = oLI.ExpiryDate.ToLongDateString

            optBasic.Enabled = False
            optPro.Enabled = False
            optElite.Enabled = False

            txtSerNo.ReadOnly = True

            lnklblDeactivate.Enabled = True
            lnkAuth.Enabled = False

            Me.Text = "Welcome to " & My.Application.Info.ProductName

            Dim iDays As Integer = oLI.DaysToExpiry

            ' 15 is the label threshold: with 14 days left it shows "Only 14 Days remaining !".
            If iDays < 15 Then
                lblExpiring.Visible = True
                lblExpiring.Text = String.Format("Only {0} Days remaining !", iDays)
            End If

        Else
            'unlicensed
            txtSerNo.Text = ""
            ' Unlicensed: fields are cleared and the tier buttons and serial box unlocked so a new
            ' activation can be entered; Deactivate is disabled.
            txtREgistrantName.Text = ""
            txtCompany.Text = ""
            txtExpiry.Text = ""

            optBasic.Enabled = True
            optPro.Enabled = True
            optElite.Enabled = True

            txtSerNo.ReadOnly = False

            lnklblDeactivate.Enabled = False
            lnkAuth.Enabled = True

            Me.Text = "Welcome to " & My.Application.Info.ProductName & " [Not Licensed]"
            lblExpiring.Visible = False

        End If

    End Sub

    Private Sub clDownloadLatest_Click(sender As Object, e As System.EventArgs) Handles clDownloadLatest.Click
        ' Opens the product page under the configured web address.
        System.Diagnostics.Process.Start(My.Settings.Web_URL & "/products/obmeno/")
    End Sub

    ''' <summary>
    ''' Shows the version link at once, then checks for a newer release on a thread-pool thread so
    ''' the UI does not wait for the download.
    ''' </summary>
    Private Sub GetVersionInfo()

        clDownloadLatest.Visible = True
        ThreadPool.QueueUserWorkItem(Sub(state As Object)
                                         Dim wClient As New WebClient
                                         Dim wDS As New DataSet

                                         Try
                                             ' NoCacheNoStore forces a fresh download, so a cached
                                             ' copy cannot hide a newer release.
                                             wClient.CachePolicy = New RequestCachePolicy(RequestCacheLevel.NoCacheNoStore)
                                             Dim sPadFile As String = wClient.DownloadString(New Uri(My.Settings.Web_URL & "/obmeno/pad_file.xml"))
                                             Dim xrSettings As New XmlReaderSettings()
                                             ' Ignoring DTDs and setting a Nothing resolver stop
                                             ' the parser from loading anything outside the
                                             ' downloaded text.
                                             xrSettings.DtdProcessing = DtdProcessing.Ignore
                                             xrSettings.XmlResolver = Nothing
                                             Using xrPadFile As XmlReader = XmlReader.Create(New StringReader(sPadFile), xrSettings)
                                                 ' ReadXml infers tables and columns from the element
                                                 ' layout, so the table and column positions read
                                                 ' below depend on that layout.
                                                 wDS.ReadXml(xrPadFile)
                                             End Using

                                             ' A missing table, row or column or a malformed
                                             ' version string throws before either field is set,
                                             ' so the version stays Nothing.
                                             Me.m_sLatestAvailableVersion = New Version(CStr(wDS.Tables(4).Rows(0).Item(1)))
                                             Dim sLatestChanges As String = CStr(wDS.Tables(4).Rows(0).Item(13))
                                             If sLatestChanges = "" Then sLatestChanges = "No Changes Recorded"
                                             ' Example: "Fixed A; Added B. Faster" becomes three
                                             ' lines: "Fixed A", " Added B" and "Faster".
                                             sLatestChanges = sLatestChanges.Replace(";", vbNewLine)
                                             sLatestChanges = sLatestChanges.Replace(". ", vbNewLine)
                                             Me.m_sLastestChanges = sLatestChanges

                                         Catch ex As Exception
                                             'eat it
                                             Return
                                         Finally
                                             ' Finally also runs after the Return in the Catch, so
                                             ' while the form is open the version link always leaves
                                             ' its "Checking" state, whether the download succeeded
                                             ' or not.
                                             Try
                                                 ' IsDisposed is checked first, yet the catches are
                                                 ' still needed because the form can close between
                                                 ' the check and the cross-thread call.
                                                 If Not Me.IsDisposed Then Me.ShowVersionInfo()
                                             Catch exDisposed As ObjectDisposedException
                                                 'form closed, nothing to update
                                             Catch exNoHandle As InvalidOperationException
                                                 'form closed, nothing to update
                                             End Try
                                         End Try
                                     End Sub)

    End Sub

    Private Delegate Sub ShowVersionInfo_Delegate()

    ''' <summary>
    ''' Called from the worker thread, it re-enters itself on the UI thread through Invoke, which
    ''' waits for that call; the second pass takes the Else branch and updates the link.
    ''' </summary>
    Private Sub ShowVersionInfo()
        If clDownloadLatest.InvokeRequired Then
            Dim x As New ShowVersionInfo_Delegate(AddressOf Me.ShowVersionInfo)
            clDownloadLatest.Invoke(x)
        Else
            clDownloadLatest.Enabled = True
            clDownloadLatest.Visible = True

            If IsNothing(m_sLatestAvailableVersion) Then
                clDownloadLatest.Image = My.Resources.broken_link_icon
                clDownloadLatest.Text = "The latest version could not be determined."
            ElseIf My.Application.Info.Version < m_sLatestAvailableVersion Then
                clDownloadLatest.Image = My.Resources.updates_icon
                clDownloadLatest.Text = "Version " & m_sLatestAvailableVersion.ToString & " is available. Click to Download."
            Else
                clDownloadLatest.Image = My.Resources.flat_ok_icon
                clDownloadLatest.Text = "Congratulations. You are running the latest version (" & My.Application.Info.Version.ToString & ")."
            End If
        End If
    End Sub

    ''' <summary>
    ''' The connection test runs on the UI thread, so the form does not respond until TestServer
    ''' returns; con_Error receives the failure details.
    ''' </summary>
    Private Sub btnTest_Click(sender As Object, e As EventArgs) Handles btnTest.Click
        Cursor.Current = Cursors.WaitCursor
        Dim con_Error As String

        If ObmenoCore.ServerTools.TestServer(txtServer.Text, nudPort.Value, txtUserName.Text, txtPassword.Text, nudSSHPort.Value, txtSSHUserName.Text, txtSSHPassword.Text, con_Error) Then
            DialogProxy.ShowDialogOK("Connection Successful", "Success", "You have successfully connected to : " & txtServer.Text, WindowsFormsAero.TaskDialog.TaskDialogIcon.SecuritySuccess)
        Else
            DialogProxy.ShowDialogOK("Connection Error", "Error", "There was error connecting to " & txtServer.Text & vbNewLine & vbNewLine & "Details :" & vbNewLine & con_Error, WindowsFormsAero.TaskDialog.TaskDialogIcon.SecurityError)
        End If

        Cursor.Current = Cursors.Default
    End Sub

    Private Sub cmdAddServer_Click(sender As Object, e As EventArgs) Handles cmdAddServer.Click
        ' Duplicates are detected by server, port and user name only and are silently skipped.
        ' InputBox returns an empty string on Cancel, so the server is still saved, just with no
        ' description.
        If Not My.Application.SavedServerExists(txtServer.Text, nudPort.Value, txtUserName.Text) Then
            Dim sDescription As String = InputBox("Enter a name to describe this server configuration", "Configuration Description")

            With My.Application.SavedServers
                Dim wServ As New SavedServer
                wServ.Server = txtServer.Text
                wServ.Port = nudPort.Value
                wServ.SSHPort = nudSSHPort.Value
                wServ.SecurePort = nudSecurePort.Value
                wServ.UseSecureConnection = chkSecureConnection.Checked
                wServ.Username = txtUserName.Text
                wServ.Password = txtPassword.Text
                wServ.SSHUsername = txtSSHUserName.Text
                wServ.SSHPassword = txtSSHPassword.Text
                wServ.Description = sDescription

                .Add(wServ)
            End With

            ' Clearing DataSource first makes the combo rebind; assigning the same list object
            ' again would not show the new item. The last entry, the one just added, is then
            ' selected.
            cboSavedServers.DataSource = Nothing
            cboSavedServers.DataSource = My.Application.SavedServers
            cboSavedServers.SelectedIndex = cboSavedServers.Items.Count - 1

        End If
    End Sub

    Private Sub cboSavedServers_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSavedServers.SelectedIndexChanged
        cmdDeleteServer.Enabled = Not (cboSavedServers.SelectedIndex = -1)
    End Sub

    Private Sub cmdDeleteServer_Click(sender As Object, e As EventArgs) Handles cmdDeleteServer.Click
        ' Removes by position, which works because the combo is bound straight to this list and
        ' keeps its order.
        My.Application.SavedServers.RemoveAt(cboSavedServers.SelectedIndex)
        cboSavedServers.DataSource = Nothing
        cboSavedServers.DataSource = My.Application.SavedServers
    End Sub

    ''' <summary>
    ''' Validated fires after the control passes validation when focus leaves it; all five email
    ''' defaults are then written back to the settings.
    ''' </summary>
    Private Sub ucEmailDefaults_Validated(sender As Object, e As System.EventArgs) Handles ucEmailDefaults.Validated
        My.Settings.DefaultSMTPServer = ucEmailDefaults.SMTPServer
        My.Settings.DefaultFromAddress = Me.ucEmailDefaults.FromAddress
        My.Settings.DefaultEmailPort = Me.ucEmailDefaults.Port
        My.Settings.DefaultEmailUserName = Me.ucEmailDefaults.UserName
        My.Settings.DefaultEmailPassword = Me.ucEmailDefaults.EncryptedPassword
    End Sub

#End Region

#Region "Path Selection"

    Private Sub btnResetPath_Click(sender As Object, e As EventArgs) Handles btnResetPath.Click
        ' Passes an empty path; how an empty path is handled is up to ChangeBackupPath.
        ChangeJobPath("")
    End Sub

    Private Sub btBrowsePath_Click(sender As Object, e As EventArgs) Handles btnBrowsePath.Click
        Dim wFBD As New FolderBrowserDialog()
        wFBD.Description = "Select new Path"
        ' The folder dialog opens at the current job path.
        wFBD.SelectedPath = m_oJobMan.JobPath

        If wFBD.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            ChangeJobPath(wFBD.SelectedPath)
        End If
    End Sub

    ''' <summary>
    ''' Asks whether to copy existing jobs, with -1 standing for Cancel. No and Yes both switch the
    ''' path through ChangeBackupPath, with copying off or on, and its return value is shown as the
    ''' number of jobs copied.
    ''' </summary>
    Private Sub ChangeJobPath(ByVal sPath As String)
        Dim dr As WindowsFormsAero.TaskDialog.Result
        ' Button values are flags, so Or combines them into one Yes/No/Cancel set.
        Dim tdbYesNoCancel As WindowsFormsAero.TaskDialog.TaskDialogButton = WindowsFormsAero.TaskDialog.TaskDialogButton.Cancel Or WindowsFormsAero.TaskDialog.TaskDialogButton.No Or WindowsFormsAero.TaskDialog.TaskDialogButton.Yes
        Dim x As Integer = -1

        dr = DialogProxy.ShowDialog("Copy existing Jobs", "Job Path", "Would you like to copy the existing Jobs to this new location?", tdbYesNoCancel, WindowsFormsAero.TaskDialog.TaskDialogIcon.Warning)
        Select Case dr
            Case WindowsFormsAero.TaskDialog.Result.Cancel
                x = -1
            Case WindowsFormsAero.TaskDialog.Result.No
                ' The text box shows the new path before the manager call runs.
                Me.txtJobPath.Text = sPath
                x = m_oJobMan.ChangeBackupPath(sPath, False)
            Case WindowsFormsAero.TaskDialog.Result.Yes
                Me.txtJobPath.Text = sPath
                x = m_oJobMan.ChangeBackupPath(sPath, True)
        End Select

        Select Case x
            Case -1
                DialogProxy.ShowDialogOK("Job path change cancelled", "Cancelled", "No changes have been made to the Job Storage Location", WindowsFormsAero.TaskDialog.TaskDialogIcon.Information)
            Case Else
                DialogProxy.ShowDialogOK("Job path has been changed", "Success", "The Job Storage Location was changed and " & x & " Jobs were copied to the new Location", WindowsFormsAero.TaskDialog.TaskDialogIcon.Information)
        End Select

    End Sub

#End Region

End Class
End Namespace
