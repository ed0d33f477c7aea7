Imports System.IO
Imports System.Reflection
Imports Obmeno
Imports Obmeno.Core.Jobs
Imports Xunit

''' <summary>
''' D6: the restore wizard restores a backup of the sample VM to the pool through the engine, with its
''' progress, then maps the restored VM's networks and starts it.
''' </summary>
<Collection("PoolScreens")>
Public Class RestoreWizardTests
    ''' <summary>
    ''' Shared fixture of the "PoolScreens" collection; the test takes its backup folder, its saved
    ''' server and its pool logins from it.
    ''' </summary>
    Private ReadOnly m_oEnv As PoolScreens

    ''' <summary>
    ''' xUnit passes in the collection fixture, so every test class in "PoolScreens" works against
    ''' the same environment.
    ''' </summary>
    Public Sub New(oEnv As PoolScreens)
        m_oEnv = oEnv
    End Sub

    <Fact>
    Public Sub ABackupIsRestoredToTheChosenSRItsNetworksMappedAndTheVMStarted()
        ' Single() fails the test unless exactly one .xva lies under the backup folder. Its file
        ' name must also contain a '#', because the second restore below builds a new name from
        ' the text that follows it.
        Dim sBackup = Directory.GetFiles(m_oEnv.Backup(False), "*.xva", SearchOption.AllDirectories).Single()
        ' Set inside the UI-thread lambda and checked after it returns. iProgress keeps the
        ' highest progress-bar value seen while the restore ran.
        Dim sVMRef As String = Nothing
        Dim sSR As String = Nothing
        Dim iProgress As Integer

        PoolScreens.OnUIThread(
            Sub()
                Using oWizard As New RestoreWizard
                    oWizard.Show()
                    ' Waits for the first page to show before advancing; otherwise NextPage would
                    ' act on a wizard that has no selected page yet.
                    PoolScreens.WaitFor(Function() oWizard.wiz.SelectedPage IsNot Nothing)
                    oWizard.wiz.NextPage()
                    ' The saved server fills the login; the host's SSH shell takes the job's key (the
                    ' login panel offers a password only), so the server page's SSH test is passed by.
                    Assert.Equal(PoolScreens.Host, oWizard.ucServerDetails.Server)
                    ' Reflection puts a restore job with the fixture's source server into the
                    ' private m_oJob. This happens after the server page is shown and before it is
                    ' left, so the step past that page uses this job.
                    GetType(RestoreWizard).GetField("m_oJob", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(oWizard,
                        New ObmenoJob(ObmenoJob.JobTypeEnum.Restore) With {.SourceServer = m_oEnv.Server()})
                    oWizard.wiz.NextPage(Nothing, True)
                    oWizard.ktxtLocation.Text = sBackup
                    oWizard.wiz.NextPage()
                    ' Proves the location was accepted: the wizard moved on to the SR page instead
                    ' of staying on the location page.
                    Assert.Same(oWizard.wpSR, oWizard.wiz.SelectedPage)
                    oWizard.ucSRList.Items(0).Selected = True
                    ' The first SR row's Tag is compared at the end with the uuid of the SR that
                    ' holds the restored VM's disk.
                    sSR = CStr(oWizard.ucSRList.Items(0).Tag)
                    oWizard.chkStartAfter.Checked = True
                    oWizard.wiz.NextPage()
                    Assert.Same(oWizard.wpProcessing, oWizard.wiz.SelectedPage)
                    oWizard.cmdStart.PerformClick()
                    ' Each poll also samples the progress bar, so the check after the UI thread
                    ' sees any progress shown while the restore ran. If the wait fails, the status
                    ' label's text becomes the failure message.
                    Assert.True(PoolScreens.WaitFor(Function()
                                                        iProgress = Math.Max(iProgress, oWizard.pbOverall.Value)
                                                        Return oWizard.wiz.SelectedPage IsNot oWizard.wpProcessing
                                                    End Function), oWizard.lblStatus.Text)
                    Assert.True(oWizard.wpNetwork Is oWizard.wiz.SelectedPage, oWizard.txtResults.Text)
                    Assert.NotEqual("", oWizard.lblRate.Text)
                    ' Member reads the wizard's private field. The restored VM's ref is kept for
                    ' the pool-side checks that run after the UI thread.
                    sVMRef = CStr(PoolScreens.Member(oWizard, "m_sRestoredVMRef"))
                    ' Every network mapping must have a destination network chosen before the
                    ' wizard is advanced.
                    Assert.True(oWizard.ucNetworkMappingList.GetMappings().All(Function(m) m.DestNetworkUUID <> ""))
                    oWizard.wiz.NextPage()
                    Assert.Same(oWizard.wpResults, oWizard.wiz.SelectedPage)

                    ' Another machine's backup restored from the same wizard gets its own name and
                    ' leaves the first restored VM in place.
                    Dim sOther = Path.Combine(Path.GetDirectoryName(sBackup), "Other Machine" & Path.GetFileName(sBackup).Substring(Path.GetFileName(sBackup).IndexOf("#"c)))
                    File.Copy(sBackup, sOther)
                    oWizard.ktxtLocation.Text = sOther
                    ' Two steps back lead from the results page, through the network page, to the
                    ' processing page, so Start runs the restore again with the new location.
                    oWizard.wiz.PreviousPage()
                    oWizard.wiz.PreviousPage()
                    Assert.Same(oWizard.wpProcessing, oWizard.wiz.SelectedPage)
                    oWizard.cmdStart.PerformClick()
                    Assert.True(PoolScreens.WaitFor(Function() oWizard.wiz.SelectedPage Is oWizard.wpNetwork), oWizard.txtResults.Text)
                    ' The restored VM is named "ObmenoRestore-" followed by the part of the backup
                    ' name before '#'.
                    Assert.Equal("ObmenoRestore-Other Machine", XenAPI.VM.get_name_label(m_oEnv.Login(), CStr(PoolScreens.Member(oWizard, "m_sRestoredVMRef"))))
                    oWizard.Close()
                End Using
            End Sub)

        ' Runs once the UI thread has returned, using the values captured inside it.
        Assert.True(iProgress > 0)
        Dim oSession = m_oEnv.Login()
        Dim oVM = XenAPI.VM.get_record(oSession, sVMRef)
        Assert.Equal(XenAPI.vm_power_state.Running, oVM.power_state)
        ' Takes the first VBD of type Disk; the SR of its VDI must be the one chosen on the SR
        ' page.
        Dim oVDI = XenAPI.VDI.get_record(oSession, oVM.VBDs.Select(Function(r) XenAPI.VBD.get_record(oSession, r)).First(Function(b) b.type = XenAPI.vbd_type.Disk).VDI)
        Assert.Equal(sSR, XenAPI.SR.get_record(oSession, oVDI.SR).uuid)
        ' At least one VIF shows that the network mapping was applied to the restored VM.
        Assert.True(oVM.VIFs.Count > 0)
    End Sub
End Class
