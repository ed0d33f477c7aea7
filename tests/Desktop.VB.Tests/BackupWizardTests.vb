Imports System.IO
Imports System.Windows.Forms
Imports Obmeno
Imports Obmeno.Core
Imports Obmeno.Core.Jobs
Imports Obmeno.Core.Models
Imports Obmeno.Core.Settings
Imports Xunit

''' <summary>
''' D3: a backup job made page by page in the backup wizard (unlicensed: the gated options stay
''' closed) is saved, runs on the engine into its location, and opens again with its values.
''' </summary>
<Collection("PoolScreens")>
Public Class BackupWizardTests
    ''' <summary>
    ''' Shared PoolScreens fixture: temp root, saved sample server, local sshd and key.
    ''' </summary>
    Private ReadOnly m_oEnv As PoolScreens

    Public Sub New(oEnv As PoolScreens)
        m_oEnv = oEnv
    End Sub

    <Fact>
    Public Sub ABackupJobFromTheWizardIsSavedRunsAndEditsWithItsValues()
        ' The folder lies under the fixture's temp root, so Dispose removes it together with
        ' everything the run writes.
        Dim sFolder = Path.Combine(m_oEnv.Root, "wizard-backups")
        Directory.CreateDirectory(sFolder)
        ' Assigned on the UI thread and read after OnUIThread returns; the thread's Join makes the
        ' value visible here.
        Dim oJob As ObmenoJob = Nothing

        ' The wizard runs on its own STA thread, where every modal dialog is accepted through its
        ' AcceptButton.
        PoolScreens.OnUIThread(
            Sub()
                ' AvailableGroups is set to an empty list before Initialize.
                Using oWizard As New JobWizard With {.AvailableGroups = New List(Of String)}
                    oWizard.Initialize(New ObmenoJob(ObmenoJob.JobTypeEnum.Backup), Nothing)
                    oWizard.Show()
                    ' WaitFor pumps the UI thread's queue and messages until the wizard has
                    ' selected its first page.
                    PoolScreens.WaitFor(Function() oWizard.wiz.SelectedPage IsNot Nothing)
                    oWizard.ucServerDetails.Server = PoolScreens.Host
                    oWizard.ucServerDetails.Port = PoolScreens.PoolPort
                    oWizard.ucServerDetails.Username = PoolScreens.User
                    oWizard.ucServerDetails.Password = PoolScreens.Password
                    ' The host's SSH shell takes a key, which the login panel does not offer: the
                    ' page's connection test is passed by.
                    oWizard.wiz.NextPage(Nothing, True)
                    Dim oVM = oWizard.ucVMList.tlvVMs.Objects.Cast(Of VMItem)().Single(Function(v) v.DisplayName = "Debian Small")
                    ' Assigning CheckedObjects replaces the whole checked set, leaving exactly
                    ' this one machine selected.
                    oWizard.ucVMList.tlvVMs.CheckedObjects = New ArrayList({oVM})
                    oWizard.wiz.NextPage()
                    Assert.Same(oWizard.wpControlType, oWizard.wiz.SelectedPage)
                    ' The exported-file location type is the one selected when the page opens.
                    Assert.True(oWizard.ucBackupLocationType.ObmenoExportedFile)
                    oWizard.wiz.NextPage()
                    ' Without a licence the differential option stays disabled.
                    Assert.False(oWizard.chkDifferentialBackup.Enabled)
                    oWizard.cboBackupLocation.Text = sFolder
                    oWizard.wiz.NextPage()
                    Assert.Same(oWizard.wpPreProcessingOptions, oWizard.wiz.SelectedPage)
                    ' The wizard still lands on the pre-processing page, but the page is disabled
                    ' while unlicensed.
                    Assert.False(oWizard.wpPreProcessingOptions.Enabled)
                    oWizard.wiz.NextPage()
                    ' The radio button is private, so it is reached through Member's reflection.
                    CType(PoolScreens.Member(oWizard, "optNoPreCompPostComp"), RadioButton).Checked = True
                    ' Each NextPage must land on exactly the next page listed, which checks the
                    ' page order after the options page.
                    For Each oPage In {oWizard.wpPreTasks, oWizard.wpPostTask, oWizard.wpSchedule, oWizard.wpEmail}
                        oWizard.wiz.NextPage()
                        Assert.Same(oPage, oWizard.wiz.SelectedPage)
                    Next
                    Assert.False(oWizard.wpEmail.Enabled)
                    Assert.False(oWizard.wpSchedule.Enabled)
                    oWizard.wiz.NextPage()
                    Assert.Same(oWizard.wpDone, oWizard.wiz.SelectedPage)
                    oWizard.txtJobName.Text = "Nightly"
                    ' This last NextPage finishes the wizard; Job is read before the Using block
                    ' disposes the form.
                    oWizard.wiz.NextPage()
                    oJob = oWizard.Job
                End Using
            End Sub)

        ' Saved as the main window saves it, and run with the key of the host's shell.
        JobManager.SaveJob(oJob)
        ' The wizard stored the typed folder as a saved location and put its id on the job; Single
        ' fails unless exactly one location has that id.
        Assert.Equal(sFolder, ObmenoCoreSettings.Instance.SavedLocations.Single(Function(l) l.Id = oJob.Backup.SavedLocationId).RootPath)
        Assert.True(oJob.Backup.ClientCompression)
        Assert.Equal(VMSettings.eSnapshotType.VSS, oJob.VMs.SnapshotType)
        ' The shell takes only a key, so the job's SSH login is switched to the current user and
        ' the fixture's private key.
        oJob.SourceServer.SSHUserName = Environment.UserName
        oJob.SourceServer.SSHKeyFile = m_oEnv.SSHKeyFile
        Dim oProcessor = JobProcessors.BaseJobProcessor.CreateProcessor(oJob)
        ' Wait blocks until the engine has finished the whole run.
        oProcessor.ProcessJobAsync(oJob).Wait()
        ' Searches all subfolders for the file named "Debian Small#<...>.obmeno"; exactly one must
        ' exist.
        Assert.Single(Directory.GetFiles(sFolder, "Debian Small#*.obmeno", SearchOption.AllDirectories))

        PoolScreens.OnUIThread(
            Sub()
                Using oWizard As New JobWizard With {.AvailableGroups = New List(Of String)}
                    ' The job is reloaded from storage, so the values checked below come from what
                    ' was saved, not from the object in memory.
                    oWizard.Initialize(JobManager.GetJob(oJob.UniqueID), Nothing)
                    oWizard.Show()
                    PoolScreens.WaitFor(Function() oWizard.wiz.SelectedPage IsNot Nothing)
                    Assert.Equal(sFolder, oWizard.cboBackupLocation.Text)
                    Assert.True(CType(PoolScreens.Member(oWizard, "optNoPreCompPostComp"), RadioButton).Checked)
                    ' The first page's check is passed by again, and the machine list is loaded
                    ' from the saved job.
                    oWizard.wiz.NextPage(Nothing, True)
                    Assert.Equal({"Debian Small"}, oWizard.ucVMList.CheckedVMs.Select(Function(v) v.DisplayName))
                    ' Jumps directly to the last page, passing by every page in between.
                    oWizard.wiz.NextPage(oWizard.wpDone, True)
                    Assert.Equal("Nightly", oWizard.txtJobName.Text)
                    oWizard.txtJobName.Text = "Nightly backup"
                    oWizard.wiz.NextPage()
                    JobManager.SaveJob(oWizard.Job)
                End Using
            End Sub)
        Dim oSaved = JobManager.GetJob(oJob.UniqueID)
        Assert.Equal("Nightly backup", oSaved.DisplayName)
        ' The same location id after re-saving shows that editing reused the saved location
        ' instead of adding a new one.
        Assert.Equal(oJob.Backup.SavedLocationId, oSaved.Backup.SavedLocationId)
    End Sub
End Class
