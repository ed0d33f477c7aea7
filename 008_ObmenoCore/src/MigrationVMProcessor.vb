' Migrates or replicates one VM from a source pool to a destination pool by snapshotting it,
' streaming its export straight into an import on the destination, and then renaming,
' re-networking and optionally starting the copy. InternalProcessVM drives the flow:
' PrepareMachineForExport, ManagePreExistingMachine, SafelyStreamData, then
' PerformMigrationFinalization on success. m_oSession is the source and m_oDestSession the
' destination, and each XenAPI call must use the session that owns the reference it passes. When
' the job has a RetentionCount, every copy gets a timestamp suffix, and EnforceRetentionPeriods
' later sorts on that suffix to delete the oldest copies.
Imports Obmeno.Core.VMExportProcessors
Imports Obmeno.Core.Streaming
Imports XenAPI
Imports Obmeno.Core.Jobs
Imports System.Threading
Imports Renci.SshNet
Imports Melvevan.Libraries.VelviTia.Files

Namespace Obmeno.Core
Public Class MigrationVMProcessor
    Inherits BaseVMExportProcessor

    ''' <summary>
    ''' Session on the destination pool; source-side calls go through the inherited m_oSession
    ''' instead.
    ''' </summary>
    Protected m_oDestSession As Session

    Public Sub New(oJob As ObmenoJob, oVMInfo As VMInfo, oSession As Session, oDestinationSession As Session, oSSHClient As SshClient, _
                   cancellationToken As CancellationToken)

        MyBase.New(oJob, oVMInfo, oSession, oSSHClient, cancellationToken)
        m_oDestSession = oDestinationSession

    End Sub

    ''' <summary>
    ''' Prefix for the snapshot taken on the source. GetSnapshotName adds it only once.
    ''' </summary>
    Public Const MIGRATION_PREFIX As String = "Migrating#"
    ''' <summary>
    ''' Prefix for the copy on the destination. The retention LIKE pattern and VMDateComparer both
    ''' rely on the layout Migrated#name#timestamp.
    ''' </summary>
    Public Const MIGRATED_PREFIX As String = "Migrated#"

    Protected Overrides ReadOnly Property ActionVerb As String
        Get
            Return "Migrating/Replicating"
        End Get
    End Property

    Protected Overrides ReadOnly Property DestinationDisplayName As String
        Get
            Return m_oJob.Migrate.DestinationServer.ServerAddress
        End Get
    End Property

    Protected Overrides Sub PerformPostVMProcessingTasks(oObmenoFI As ObmenoFileInfo)
    End Sub

    Protected Overrides Sub PerformPreVMProcessingTasks(oObmenoFI As ObmenoFileInfo)
    End Sub


    ''' <summary>
    ''' The flag bOKToFinalize is set only after PerformMigrationFinalization returns, so a failure
    ''' during finalization still triggers the partial-copy cleanup in Finally and leaves any
    ''' pre-existing copy in place.
    ''' </summary>
    Protected Overrides Sub InternalProcessVM()

        Dim oExistingNewVMRef As XenRef(Of VM) = Nothing, sNewVMName As String
        Dim oVMExportSnap As VMOrSnapshotInfo = Nothing
        Dim oDestinationTask As Task = Nothing, bOKToFinalize As Boolean

        Try
            RaiseVMAction("Getting Information...", True)

            ' Without RetentionCount the name is fixed, for example Migrated#web, so each run
            ' replaces the single earlier copy. With it, names such as Migrated#web# plus the
            ' minute stamp accumulate until retention trims them.
            sNewVMName = MIGRATED_PREFIX & m_oVMStatus.MachineName

            If m_oJob.Migrate.RetentionCount.HasValue Then
                sNewVMName &= "#" & Date.Now.ToString("yyyy-MMM-dd-HH-mm")
            End If

            oVMExportSnap = PrepareMachineForExport(m_oVM, GetSnapshotName(m_oVMStatus.MachineName), False)

            '----------------------------------------
            'Check for Pre-existing machine
            oExistingNewVMRef = ManagePreExistingMachine(m_oDestSession, sNewVMName, False)

            '-----------------------------------------
            'Stream the new machine bits over
            oDestinationTask = SafelyStreamData(oVMExportSnap.UUID)

            ' A status other than the three listed throws nothing but leaves bOKToFinalize False,
            ' so Finally treats the run as unsuccessful.
            Select Case oDestinationTask.status
                Case task_status_type.cancelled
                    Throw New ApplicationException("User Aborted the Migration at " & Date.Now.ToShortDateString & " " & Date.Now.ToShortTimeString)
                Case task_status_type.failure
                    Throw New ApplicationException(String.Join(Environment.NewLine, oDestinationTask.error_info))
                Case task_status_type.success
                    PerformMigrationFinalization(oDestinationTask, oVMExportSnap, sNewVMName)
                    bOKToFinalize = True
            End Select


        Catch ex As Exception

            ' Runs before Finally, so the failed destination task is handled before the snapshot
            ' is finalized and any partial VM is searched for.
            CleanUpFailedRestore(m_oDestSession, oDestinationTask)

            If Me.Aborted Then
                LogError(ex.Message)
            Else
                LogException(ex)
            End If
        Finally
            ' Runs on every path, including failures, because the export snapshot on the source
            ' must be dealt with either way.
            FinalizeExportBasedJob(oVMExportSnap)

            ' Runs only when the new copy succeeded.
            If oExistingNewVMRef IsNot Nothing AndAlso bOKToFinalize Then CleanUpPreexitingMachine(m_oDestSession, oExistingNewVMRef)

            If oVMExportSnap IsNot Nothing AndAlso bOKToFinalize = False Then

                LogInfo("Looking for partially migrated Machine [" & oVMExportSnap.SnapshotName)

                ' The partial copy is looked up by the snapshot's name, not by sNewVMName, because
                ' an interrupted import has not been renamed yet.
                Dim oPartialNewVMRef As XenRef(Of VM) = FindVMRef(m_oDestSession, oVMExportSnap.SnapshotName)

                If oPartialNewVMRef IsNot Nothing Then
                    LogInfo("Removing partially migrated Machine [" & oVMExportSnap.SnapshotName)

                    KillVMAndStorage(m_oDestSession, oPartialNewVMRef, True, False)

                End If

            End If

        End Try

    End Sub

    ''' <summary>
    ''' If the label already starts with Migrating#, it is returned unchanged, with no second prefix
    ''' and no new timestamp. Otherwise, for example, db becomes Migrating#db, plus
    ''' #yyyy-MMM-dd-HH-mm when retention is on.
    ''' </summary>
    Private Function GetSnapshotName(sMachineLabel As String) As String

        Dim sSnapshotMachineName As String = sMachineLabel

        If sSnapshotMachineName.StartsWith(MIGRATION_PREFIX) = False Then
            sSnapshotMachineName = MIGRATION_PREFIX & sMachineLabel
            If m_oJob.Migrate.RetentionCount.HasValue Then
                sSnapshotMachineName &= "#" & Date.Now.ToString("yyyy-MMM-dd-HH-mm")
            End If

        End If

        Return sSnapshotMachineName

    End Function

    ''' <summary>
    ''' Exceptions are only logged here and Nothing is returned, so the caller sees a failed
    ''' transfer as a missing task rather than as an exception from this method.
    ''' </summary>
    Private Function SafelyStreamData(sUUIDOfMachine As String) As Task

        Dim oDestinationTask As Task = Nothing

        Try
            Dim sSourceURL As String = ServerTools.GetVMExportURL(m_oJob.SourceServer, m_oSession.uuid, sUUIDOfMachine, m_oJob.VMs.CompressBeforeTransmit)
            Dim sDestinationURL As String = ServerTools.GetVMImportURL(m_oJob.Migrate.DestinationServer, m_oDestSession.uuid, m_oJob.Migrate.StorageId, m_oJob.Migrate.Preserve)

            ' The direct method hands both URLs to curl run over the SSH client, while the managed
            ' method relays the stream through this process.
            If m_oJob.Migrate.UseDirectHTTPMethod = True Then
                oDestinationTask = m_oStreamManager.CurlURLToURL(m_oSession, m_oDestSession, m_oSSHClient, sSourceURL, sDestinationURL)
            Else
                oDestinationTask = m_oStreamManager.ManagedTransferURLToURL(m_oSession, m_oDestSession, sSourceURL, sDestinationURL)
            End If

        Catch ex As Exception
            If Me.Aborted Then
                LogError(ex.Message)
            Else
                LogException(ex.Message)
            End If

        End Try

        Return oDestinationTask
    End Function

    Private Function PerformMigrationFinalization(oDestTask As Task, oVMOrSnapInfo As VMOrSnapshotInfo, sNewVMName As String) As Boolean

        LogInfo("Looking for migrated Machine...")
        ' The task result holds the opaque ref of the VM that the import created. It is empty when
        ' the import produced nothing usable.
        Dim sResultOpaqueRef As String = oDestTask.GetResultOpaqueRef

        If String.IsNullOrEmpty(sResultOpaqueRef) Then
            Throw New ApplicationException("The migrated machine could not be located. The migration may have failed.")
        End If

        '-----------------------------------------
        'Update the name label of the newly copied machine
        VM.set_name_description(m_oDestSession, sResultOpaqueRef, "Migrated/Replicated by Obmeno on " & Date.Now.ToLongDateString)
        VM.set_name_label(m_oDestSession, sResultOpaqueRef, sNewVMName)
        ' The imported object is forced to a normal VM so that it can be started and so that the
        ' retention query, which excludes templates, counts it.
        VM.set_is_a_template(m_oDestSession, sResultOpaqueRef, False)

        RaiseVMAction("Mapping Networks...", True)
        SetVIFs(m_oVM.opaque_ref, sResultOpaqueRef, m_oJob.Migrate.NetworkMap)


        '------------------------------------------
        'Shutdown source machine
        If m_oJob.Migrate.ShutdownSourceMachine = True Then
            RaiseVMAction("Shutting down machine [" & m_oVMStatus.MachineName & "]", True)

            ' The source is deleted only when SafeShutdown returns True and the job asks for
            ' deletion. A failed shutdown keeps the source and still finishes the destination
            ' side.
            Select Case SafeShutdown(m_oSession, m_oVM.opaque_ref, False)
                Case True
                    If m_oJob.Migrate.DeleteSourceMachine = True Then
                        RaiseVMAction("Removing virtual machine [" & m_oVMStatus.MachineName & "]", True)

                        KillVMAndStorage(m_oSSHClient, m_oSession, m_oVM.opaque_ref, False, False)
                    End If
                Case Else
                    'Nothing to do here
            End Select
        End If

        ' Runs after the rename, so the new copy is already counted. With the newest timestamp it
        ' sorts last and survives, since RetentionCount is greater than zero.
        EnforceRetentionPeriods(sNewVMName)
        '------------------------------------------
        'Start Destination Machine

        If m_oJob.Migrate.StartDestinationMachine = True Then
            RaiseVMAction("Starting machine [" & sNewVMName & "]", True)
            SafeStart(m_oDestSession, sResultOpaqueRef, False)
        End If


        Return True

    End Function

    ''' <summary>
    ''' Orders VMs by the timestamp in the third #-separated part of name_label, oldest first. Names
    ''' that do not split into exactly three parts, or whose date does not parse, keep Date.MinValue
    ''' and sort before every dated copy.
    ''' </summary>
    Private Class VMDateComparer
        Implements IComparer(Of VM)

        Public Function Compare(x As VM, y As VM) As Integer Implements IComparer(Of VM).Compare

            Dim xDate As Date = Nothing, yDate As Date = Nothing
            Dim xParts As String() = x.name_label.Split("#"c)
            Dim yParts As String() = y.name_label.Split("#"c)

            If xParts.Length = 3 Then
                Date.TryParseExact(xParts(2), "yyyy-MMM-dd-HH-mm", Nothing, Globalization.DateTimeStyles.AssumeLocal, xDate)
            End If

            If yParts.Length = 3 Then
                Date.TryParseExact(yParts(2), "yyyy-MMM-dd-HH-mm", Nothing, Globalization.DateTimeStyles.AssumeLocal, yDate)
            End If

            Return xDate.CompareTo(yDate)
        End Function
    End Class
    ''' <summary>
    ''' Returns the number of VMs removed. After a completed For loop, iVMIndex equals iAllowed, and
    ''' it stays 0 when nothing is deleted.
    ''' </summary>
    Private Function EnforceRetentionPeriods(sNewVMName As String) As Integer


        Dim iAllowed As Integer
        Dim iVMIndex As Integer

        If m_oJob.Migrate.RetentionCount.HasValue Then
            If m_oJob.Migrate.RetentionCount > 0 Then

                Dim sBaseMachineName As String = MIGRATED_PREFIX & m_oVMStatus.MachineName & "#*"

                ' In a VB Like pattern, # matches any digit, so it is bracketed to match a literal
                ' #. For example, web becomes Migrated[#]web[#]*.
                sBaseMachineName = sBaseMachineName.Replace("#", "[#]")

                LogInfo("Enforcing VM retention...")
                LogInfo("Finding all VMs matching [" & sBaseMachineName & "]")

                Dim oVMList = XenAPI.VM.get_all_records(m_oDestSession).Where(Function(kvp) kvp.Value.name_label Like sBaseMachineName AndAlso kvp.Value.is_a_snapshot = False AndAlso kvp.Value.is_a_template = False).Select(Function(kvp) kvp.Value).ToList()

                oVMList.Sort(New VMDateComparer)

                ' For example, 5 matching copies with RetentionCount 3 gives 2, so the two oldest
                ' entries, indexes 0 and 1 after sorting, are destroyed.
                iAllowed = oVMList.Count - m_oJob.Migrate.RetentionCount

                '---- migrate in retetion strategy
                If iAllowed > 0 Then

                    LogInfo(oVMList.Count & " matching VMs were found, " & m_oJob.Migrate.RetentionCount & " are allowed. Retention Clean Up starting.")

                    For iVMIndex = 0 To iAllowed - 1
                        KillVMAndStorage(m_oDestSession, oVMList(iVMIndex), True, False)
                    Next
                Else
                    LogInfo("Clean up not required. Only " & oVMList.Count & " matching VMs were found, " & m_oJob.Migrate.RetentionCount & " are allowed.")
                End If

                LogInfo("Retention completed. Removed " & iVMIndex & " VMs.")
            End If
        End If

        Return iVMIndex
    End Function

    ''' <summary>
    ''' Remaps destination NICs using the source VIFs as templates. Errors are logged and not
    ''' rethrown, so a mapping failure never fails the migration.
    ''' </summary>
    Protected Sub SetVIFs(oSrcVMRef As String, sDestVMRef As String, lstSelection As List(Of NetworkMapping))

        Dim oDestVIFRef As XenRef(Of VIF) = Nothing

        Try


            'Format the current dest networks as d(device)=>vif
            Dim dicDestNetworks As New Dictionary(Of String, XenRef(Of VIF))

            If lstSelection.Count > 0 Then

                'Get the known devices and build a dictionary for the destination VMREF
                For Each moVIFRef In VM.get_VIFs(m_oDestSession, sDestVMRef)
                    ' Keyed by device number. A duplicate device would make Add throw and end the
                    ' mapping through the Catch.
                    dicDestNetworks.Add(VIF.get_device(m_oDestSession, moVIFRef), moVIFRef)
                Next


                'Get the network(s) of the source
                For Each moVIFRefSrc In VM.get_VIFs(m_oSession, oSrcVMRef)
                    Dim oSrcVIF = VIF.get_record(m_oSession, moVIFRefSrc)
                    Dim oSrcNet = Network.get_record(m_oSession, oSrcVIF.network)


                    ' Only mappings with a destination network count. An entry with an empty
                    ' DestNetworkUUID falls into the warning branch.
                    Dim oNetSelect As NetworkMapping = lstSelection.FirstOrDefault(Function(n) n.SrcNetworkUUID = oSrcNet.uuid AndAlso String.IsNullOrEmpty(n.DestNetworkUUID) = False)

                    If oNetSelect IsNot Nothing Then

                        ' The source VIF record is reused as the create template, retargeted to
                        ' the destination VM and to the mapped network there.
                        oSrcVIF.VM = New XenRef(Of VM)(sDestVMRef)
                        oSrcVIF.network = Network.get_by_uuid(m_oDestSession, oNetSelect.DestNetworkUUID)

                        ' A VIF is replaced only where the destination already has one on the same
                        ' device. A source device with no counterpart gets no new VIF.
                        If dicDestNetworks.TryGetValue(oSrcVIF.device, oDestVIFRef) Then
                            LogInfo("Reconfiguring Network Interface [" & oSrcVIF.device & "] on destination.")
                            VIF.destroy(m_oDestSession, oDestVIFRef)
                            VIF.create(m_oDestSession, oSrcVIF)
                        End If


                    Else
                        LogWarning("The Job did not specify a network migration for  " & oSrcNet.name_label)

                    End If

                Next

            End If

        Catch ex As Exception
            LogError("An error occurred while mapping Networks. Details : " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Fetches the full record so that KillVMAndStorage receives a VM object. The deletion itself
    ''' always uses m_oDestSession.
    ''' </summary>
    Protected Sub CleanUpPreexitingMachine(oSession As Session, oExistingNewVMRef As XenRef(Of VM))

        If oExistingNewVMRef IsNot Nothing Then
            RaiseVMAction("Removing Pre-existing Machine...", True)

            Dim oExistingVM As VM = VM.get_record(oSession, oExistingNewVMRef)

            KillVMAndStorage(m_oDestSession, oExistingVM, True, False)

        End If
    End Sub

End Class
End Namespace
