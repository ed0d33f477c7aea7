Imports Obmeno
Imports Obmeno.Core
Imports Obmeno.Core.Jobs
Imports Obmeno.Core.Models
Imports Xunit

''' <summary>
''' D4: a migration job made in the migration wizard (source, machine, destination, its storage and
''' network mapping) is saved and migrates the machine to the replica pool on the engine.
''' </summary>
<Collection("PoolScreens")>
Public Class MigrationWizardTests
    ''' <summary>
    ''' Shared PoolScreens fixture.
    ''' </summary>
    Private ReadOnly m_oEnv As PoolScreens

    Public Sub New(oEnv As PoolScreens)
        m_oEnv = oEnv
    End Sub

    <Fact>
    Public Sub AMigrationJobFromTheWizardMovesTheMachineWithItsStorageAndNetworks()
        Dim oJob As ObmenoJob = Nothing
        ' The destination network UUID is captured on the UI thread and checked against the
        ' migrated VM afterwards.
        Dim sDestNetwork As String = Nothing

        PoolScreens.OnUIThread(
            Sub()
                Using oWizard As New MigrationWizard With {.AvailableGroups = New List(Of String)}
                    ' The job's source SSH login is loaded into the wizard.
                    Dim oNewJob As New ObmenoJob(ObmenoJob.JobTypeEnum.Migration)
                    oNewJob.SourceServer.ServerAddress = PoolScreens.Host
                    oNewJob.SourceServer.SSHPort = m_oEnv.SSHPort
                    oNewJob.SourceServer.SSHUserName = "src-ssh"
                    oWizard.Initialize(oNewJob, Nothing)
                    oWizard.Show()
                    PoolScreens.WaitFor(Function() oWizard.wiz.SelectedPage IsNot Nothing)
                    Assert.Equal("src-ssh", oWizard.ucSrcServerDetails.SSHUsername)
                    ' Both panels get the same host and credentials; only the port tells the pools
                    ' apart, 8580 for the source and 8581 for the replica.
                    For Each oDetails In {oWizard.ucSrcServerDetails, oWizard.ucDestServerDetails}
                        oDetails.Server = PoolScreens.Host
                        oDetails.Username = PoolScreens.User
                        oDetails.Password = PoolScreens.Password
                    Next
                    oWizard.ucSrcServerDetails.Port = PoolScreens.PoolPort
                    oWizard.ucDestServerDetails.Port = 8581
                    oWizard.ucDestServerDetails.SSHUsername = "dest-ssh"
                    ' The pages' connection tests (SSH by password) are passed by: the host's shell
                    ' takes a key.
                    oWizard.wiz.NextPage(Nothing, True)
                    Dim oVM = oWizard.ucVMList.tlvVMs.Objects.Cast(Of VMItem)().Single(Function(v) v.DisplayName = "Web Server")
                    ' Only "Web Server" is checked for migration.
                    oWizard.ucVMList.tlvVMs.CheckedObjects = New ArrayList({oVM})
                    oWizard.wiz.NextPage()
                    Assert.Same(oWizard.wpDestinationServer, oWizard.wiz.SelectedPage)
                    ' The destination page's connection test is passed by in the same way.
                    oWizard.wiz.NextPage(Nothing, True)
                    Assert.Same(oWizard.wpSR, oWizard.wiz.SelectedPage)
                    ' The first storage repository listed becomes the job's target storage.
                    oWizard.ucSRList.Items(0).Selected = True
                    oWizard.wiz.NextPage()
                    Assert.Same(oWizard.wpNetworkMapping, oWizard.wiz.SelectedPage)
                    Dim lstMappings = oWizard.ucNetworkMappingList.GetMappings()
                    ' The machine's two networks must each be mapped to a non-empty destination
                    ' network UUID.
                    Assert.Equal(2, lstMappings.Count)
                    Assert.All(lstMappings, Sub(m) Assert.False(String.IsNullOrEmpty(m.DestNetworkUUID)))
                    sDestNetwork = lstMappings(0).DestNetworkUUID
                    ' Each NextPage must land on exactly the next page in this list, ending on the
                    ' Done page.
                    For Each oPage In {oWizard.wpPreMigrationOptions, oWizard.wpMigrationOptions2, oWizard.wpMigrationOptions3, oWizard.wpSchedule, oWizard.wpEmail, oWizard.wpDone}
                        oWizard.wiz.NextPage()
                        Assert.Same(oPage, oWizard.wiz.SelectedPage)
                    Next
                    Assert.False(oWizard.wpSchedule.Enabled)
                    oWizard.txtJobName.Text = "Move web"
                    ' This last NextPage finishes the wizard; Job is taken before the form is
                    ' disposed.
                    oWizard.wiz.NextPage()
                    oJob = oWizard.Job
                End Using
            End Sub)

        JobManager.SaveJob(oJob)
        ' Re-reading from storage makes the checks below apply to what was persisted.
        oJob = JobManager.GetJob(oJob.UniqueID)
        Assert.Equal(8581, oJob.Migrate.DestinationServer.Port)
        Assert.Equal("dest-ssh", oJob.Migrate.DestinationServer.SSHUserName)
        ' The source shell takes only a key, so the engine runs with the current user and the
        ' fixture's key.
        oJob.SourceServer.SSHUserName = Environment.UserName
        oJob.SourceServer.SSHKeyFile = m_oEnv.SSHKeyFile
        Dim oProcessor = JobProcessors.BaseJobProcessor.CreateProcessor(oJob)
        oProcessor.ProcessJobAsync(oJob).Wait()
        ' The run must end with overall status Info; otherwise the log file's text becomes the
        ' failure message.
        Assert.True(oProcessor.Status.OverallStatus = LastRun.RunStatusEnum.Info, IO.File.ReadAllText(oProcessor.Status.LogFile))

        ' A separate session on the replica pool (port 8581) inspects the result.
        Dim oSession As New XenAPI.Session(PoolScreens.Host, 8581)
        oSession.login_with_password(PoolScreens.User, PoolScreens.Password)
        ' The migrated machine is named "Migrated#" followed by the source name; Single requires
        ' exactly one such VM.
        Dim oMigrated = XenAPI.VM.get_all_records(oSession).Values.Single(Function(v) v.name_label = "Migrated#Web Server")
        Dim oVDI = XenAPI.VDI.get_record(oSession, XenAPI.VBD.get_record(oSession, oMigrated.VBDs(0)).VDI)
        ' The first disk's VDI must lie on the SR whose UUID the job stored as StorageId.
        Assert.Equal(oJob.Migrate.StorageId, XenAPI.SR.get_record(oSession, oVDI.SR).uuid)
        ' One of the migrated VM's interfaces must be on the destination network captured from the
        ' mapping page.
        Assert.Contains(sDestNetwork, oMigrated.VIFs.Select(Function(r) XenAPI.Network.get_record(oSession, XenAPI.VIF.get_record(oSession, r).network).uuid))
    End Sub
End Class
