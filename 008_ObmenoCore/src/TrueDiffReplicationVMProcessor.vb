Imports XenAPI
Imports Obmeno.Core.Jobs
Imports Obmeno.Core.ObmenoFiles
Imports System.Runtime.CompilerServices
Imports System.Threading

Namespace Obmeno.Core

    ''' <summary>
    ''' Copies a VM to the destination host. A run sends either a full copy made from a new master
    ''' snapshot, or only the disk changes since that master, applied onto the copy already on the
    ''' destination.
    ''' </summary>
    Friend Class TrueDiffReplicationVMProcessor
        Inherits MigrationVMProcessor

#Region "Construction"

        Public Sub New(oJob As ObmenoJob, oVMInfo As VMInfo, oSession As Session, oDestinationSession As Session, oSSHClient As Renci.SshNet.SshClient, cancellationToken As CancellationToken)
            MyBase.New(oJob, oVMInfo, oSession, oDestinationSession, oSSHClient, cancellationToken)
        End Sub

#End Region

#Region "Private Properties"

        Protected Overrides ReadOnly Property ActionVerb As String
            Get
                Return "Replicating"
            End Get
        End Property

#End Region

#Region "Helper Methods"

        ''' <summary>
        ''' Errors are logged here and never rethrown. When the run was aborted, only the message is
        ''' logged.
        ''' </summary>
        Protected Overrides Sub InternalProcessVM()
            Dim oLastMasterSnapshot As VMOrSnapshotInfo = Nothing
            Try

                'Find a matching SnapShot
                oLastMasterSnapshot = FindMasterSnapShot()
                ' FindMasterSnapShot runs even when differential mode is off, so an over-age
                ' master is still destroyed as a side effect.
                If (m_oJob.Replication.UseDifferentialReplication = False) OrElse (oLastMasterSnapshot Is Nothing) Then
                    If m_oJob.Replication.ApplyRetentionFirst Then
                        ' Running retention before the copy reserves one slot for the copy about
                        ' to be made.
                        EnforceRetention(True)
                    End If

                    ProcessMaster()

                    If Not m_oJob.Replication.ApplyRetentionFirst Then
                        EnforceRetention(False)
                    End If
                Else
                    ProcessDelta(oLastMasterSnapshot)
                End If
            Catch ex As Exception
                If Aborted Then
                    LogError(ex.Message)
                Else
                    LogException(ex)
                    If ex.InnerException IsNot Nothing Then
                        LogException(ex.InnerException)
                    End If
                End If
            End Try
        End Sub

        Protected Overrides ReadOnly Property DestinationDisplayName As String
            Get
                Return m_oJob.Replication.DestinationServer.ServerAddress
            End Get
        End Property

#End Region

#Region "Action Methods"

        ''' <summary>
        ''' The stamp is ten digits: two each for year, month, day, hour and minute. Two runs in the
        ''' same minute produce the same name.
        ''' </summary>
        Private Function ProcessMaster() As Boolean
            'The Replicated name will be Replicated-Machine~Date in yyMMddHHmm format
            Dim sNextRepDate As String = DateTime.Now.ToString("yyMMddHHmm")
            ' Retention and ProcessDelta take the text after the last "~" as the set id, so this
            ' layout must stay in step with them.
            Dim sReplicatedVMName As String = String.Format("{0}-{1}~{2}", "Replicated", m_oVMStatus.MachineName, sNextRepDate)

            RaiseVMAction("Generating Master Snapshot", True)

            Dim oVMOrSnap As VMOrSnapshotInfo
            If m_oJob.Replication.UseDifferentialReplication Then
                'Take a snapshot of the machine so that we can backup without worrying about writes introduced by the backup process
                'Or small changes as the machine runs its normal coarse
                Dim sMasterSnapShotName As String = String.Format("OBMENO-MASTER~{0}~{1}~{2}", m_oJob.UniqueID, m_oVMStatus.MachineName, sNextRepDate)
                ' This name must match the pattern in FindMasterSnapShot. Its stamp becomes the
                ' set id that ProcessDelta uses to rebuild the replicated VM name.
                oVMOrSnap = PrepareMachineForExport(m_oVM, sMasterSnapShotName, True)
            Else
                'Take a snapshot of the machine so that we can backup without worrying about writes introduced by the backup process
                'Or small changes as the machine runs its normal coarse
                Dim sMasterSnapShotName As String = "Obmeno-" & m_oJob.UniqueID & "-" & m_oVMStatus.MachineName
                ' This name has no "~" stamp, so FindMasterSnapShot never picks it up as a master.
                oVMOrSnap = PrepareMachineForExport(m_oVM, sMasterSnapShotName, False)
            End If


            ' True means this call owns the snapshot, so it is destroyed if the copy fails.
            Return Replicate(sReplicatedVMName, oVMOrSnap, True)
        End Function

        ''' <summary>
        ''' Returns False on any failure. Errors are logged, not rethrown.
        ''' </summary>
        Private Function Replicate(sReplicatedVMName As String, oVMOrSnap As VMOrSnapshotInfo, bIsInControlOfSnapshot As Boolean) As Boolean
            Dim bResult As Boolean
            Dim oDestTask As Task = Nothing
            Try
                RaiseVMAction("Replicating Master Template [" & sReplicatedVMName & "]", True)

                'We try using the fast VHD streaming here. If it should fail,
                'we then use the fall back.
                oDestTask = SafelyStreamData(oVMOrSnap.UUID)
                ' SafelyStreamData returns Nothing when the transfer throws. Reading status then
                ' throws and lands in the Catch below.
                Select Case oDestTask.status
                    Case task_status_type.cancelled
                        Throw New ApplicationException("User Aborted the Replication at " & DateTime.Now.ToShortDateString & " " & DateTime.Now.ToShortTimeString())
                    Case task_status_type.failure
                        Throw New ApplicationException(String.Join(Environment.NewLine, oDestTask.error_info))
                    Case task_status_type.success
                        bResult = PerformMigrationFinalization(oDestTask, sReplicatedVMName, oVMOrSnap)
                        RaiseVMAction("Replication complete.", True)
                End Select
            Catch ex As Exception
                CleanUpFailedRestore(m_oDestSession, oDestTask)
                If Aborted Then
                    LogError(ex.Message)
                Else
                    LogException(ex.Message)
                End If
            Finally
                ' Only a snapshot made for this call is removed. When ProcessDelta rebuilds from
                ' an existing master, it passes False so the master survives.
                If Not bResult AndAlso bIsInControlOfSnapshot AndAlso oVMOrSnap.IsSnapshot Then
                    KillVMAndStorage(m_oSession, oVMOrSnap.Ref, False, False)
                End If
            End Try
            Return bResult
        End Function

        Private Function PerformMigrationFinalization(oDestTask As Task, sReplicatedVMName As String, oVMOrSnap As VMOrSnapshotInfo) As Boolean
            LogInfo("Looking for Replicated Machine...")
            'We Locate the New Machine
            Dim sDestVMRef As String = oDestTask.GetResultOpaqueRef
            If String.IsNullOrEmpty(sDestVMRef) Then
                Throw New ApplicationException("The migrated machine could not be located. The migration may have failed.")
            End If


            ' Removing the delta counter makes FindNextDelta return 0 for this fresh copy.
            Dim oOtherConfig = VM.get_other_config(m_oDestSession, sDestVMRef)

            oOtherConfig.Remove("Obmeno-Delta")
            VM.set_other_config(m_oDestSession, sDestVMRef, oOtherConfig)

            'We now map the Destination server to the Original Network Cards
            RaiseVMAction("Mapping Networks...", True)
            SetVIFs(m_oVM.opaque_ref, sDestVMRef, m_oJob.Replication.NetworkMap)

            ' In differential mode the snapshot is kept, because it is the master that later
            ' deltas are taken against.
            If Not m_oJob.Replication.UseDifferentialReplication Then
                'Now we need to Kill the snapshot
                'Now we need to remove all the VDI snapshots and the actual snapshot itself
                If oVMOrSnap.IsSnapshot Then
                    RaiseVMAction("Removing Snapshot of [" & oVMOrSnap.OriginalName & "]", True)
                    KillVMAndStorage(m_oSession, oVMOrSnap, False, False)
                End If
            End If

            'This task is now complete.
            'Update Replicated with the Next Rep Date
            VM.set_name_description(m_oDestSession, sDestVMRef, "Replicated by Obmeno on " & Date.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString)
            'Rename the new machine to the Next Backup Date.
            VM.set_name_label(m_oDestSession, sDestVMRef, sReplicatedVMName)
            ' Only in differential mode does the copy stay a template. EnforceRetention matches
            ' only templates.
            If Not m_oJob.Replication.UseDifferentialReplication Then
                VM.set_is_a_template(m_oDestSession, sDestVMRef, False)
            End If
            Return True
        End Function

        ''' <summary>
        ''' Returns the newest master snapshot on the source, or Nothing if none exists or the
        ''' newest is over the age limit. Like treats "[", "?" and "#" in the machine name as
        ''' pattern characters.
        ''' </summary>
        Private Function FindMasterSnapShot() As VMOrSnapshotInfo
            Dim sMatching As String = String.Format("OBMENO-MASTER~{0}~{1}~{2}", m_oJob.UniqueID, m_oVMStatus.MachineName, "*")
            Dim oInfo As VMOrSnapshotInfo = Nothing

            Dim oVMKVPs = From kvp In VM.get_all_records(m_oSession)
                            Where kvp.Value.name_label Like sMatching AndAlso kvp.Value.is_a_snapshot

            ' Sorted by the date taken from the set id, newest first.
            Dim oSnapShot = (From kvp In oVMKVPs
                            Order By TruDiffMasterFile.SetIdToDate(kvp.Value.name_label.Split("~"c).Last) Descending
                            Select kvp.Value).ToList.FirstOrDefault


            If oSnapShot IsNot Nothing Then
                oInfo = New VMOrSnapshotInfo(oSnapShot.name_label, oSnapShot.name_label, VM.get_by_uuid(m_oSession, oSnapShot.uuid), oSnapShot.uuid, True)

                If m_oJob.Replication.UseMaximumAge Then
                    'Check Its Age and decide wether or not to use it
                    Dim oMasterDate As DateTime = TruDiffMasterFile.GetBackupDate(oSnapShot.name_label)
                    Dim oMasterAge As TimeSpan = DateTime.Now.Subtract(oMasterDate)
                    ' For example, with a 7-day limit, an 8-day-old master is destroyed here and
                    ' the caller makes a new full master.
                    If oMasterAge > m_oJob.Replication.MaximumAgeOfMaster Then
                        LogInfo("A Master snapshot was found however it is " & Melvevan.Libraries.VelviTia.General.ReduceTime(oMasterAge) & "old. The maximum allowed age is " & Melvevan.Libraries.VelviTia.General.ReduceTime(m_oJob.Replication.MaximumAgeOfMaster))
                        KillVMAndStorage(m_oSession, oInfo, False, False)
                        oInfo = Nothing
                    End If
                End If
            End If

            Return oInfo
        End Function

        ''' <summary>
        ''' The set id is the master's stamp, so the name built here equals the one ProcessMaster
        ''' gave the copy of that master.
        ''' </summary>
        Private Function ProcessDelta(oMasterSnapshotInfo As VMOrSnapshotInfo) As Boolean
            Dim bResult As Boolean

            Dim sSetId As String = TruDiffMasterFile.GetSetId(oMasterSnapshotInfo.SnapshotName)
            Dim sReplicatedVMName As String = String.Format("{0}-{1}~{2}", "Replicated", m_oVMStatus.MachineName, sSetId)


            'Start Replication Differences
            LogInfo("Replication mode is Differential. Starting differential Replication.")
            'We need to see if we have a replicated Version
            'If not we just do a normal replication on the snapshot and quit.
            'If we do we now find our next file and replicate.
            Dim oRepMaster As XenRef(Of VM) = FindVMRef(m_oDestSession, sReplicatedVMName)
            ' If the copy is gone from the destination, a new one is made from the existing
            ' master. False keeps the master if that copy fails.
            If oRepMaster Is Nothing Then
                LogWarning("Could not find Destination VM Template. This will be recreated from the existing Snapshot.")
                Replicate(sReplicatedVMName, oMasterSnapshotInfo, False)
                oRepMaster = FindVMRef(m_oDestSession, sReplicatedVMName)
            End If

            ' Returns 0 for the first delta after a master; otherwise the stored number plus 1.
            Dim nDeltaNo As Integer = FindNextDelta(oRepMaster, sSetId)
            'move through all the VDIs on the machine.
            'perform a snapshot
            'Export the snapshot directly to the destination server.

            RaiseVMAction("Replicating Differences", False)
            ForEachVDI(m_oSession, m_oVM.opaque_ref,
            Sub(oVBD, oVDI)
                Dim oVBDType = oVBD.type
                Select Case oVBDType
                    Case vbd_type.CD
                        'Do nothing Skip
                    Case vbd_type.Disk
                        'i have now found the storage we want to process

                        'Check if we need to skip this vdi
                        If Me.m_oVMInfo.ExcludedVDIs.Contains(oVDI.uuid) Then
                            Me.LogInfo("Skipping device [" & oVBD.userdevice & "]")
                            Return
                        End If

                        Me.LogInfo("Repilcating Differences [" & oVBD.userdevice & "]")


                        'Take a snapshot of the disk we are processing so that if a write should occur
                        'the delta will not change.
                        Dim oSnapShot As XenRef(Of VDI) = VDI.snapshot(m_oSession, oVDI.opaque_ref, Nothing)

                        'Now go update it with our backup name but
                        'Get a fresh copy this time, otherwise we will be reusing the original
                        'But dont update it yet. We must first snap all.
                        Dim oSnapShotVDI As VDI = VDI.get_record(m_oSession, oSnapShot)
                        VDI.set_name_description(m_oSession, oSnapShot, "Obmeno delta snapshot @ " & DateTime.Now.ToString)

                        'Now take this snapshot and copy it directly to the dest server

                        'Get the vdi from the dest server
                        Dim oDestVDI As VDI = XenAPIExtensions.FindVDIByUserDevice(m_oSession, oVBD.userdevice, oMasterSnapshotInfo.Ref)

                        'Here we are exporting the new machine we just created and streaming it direct to the dest server.
                        Dim sExportURL As String = StreamXferManager.GetExportVHDURL(m_oJob.SourceServer.ServerAddress, m_oJob.SourceServer.Port, m_oSession.uuid, oSnapShot, oDestVDI)

                        ' The Finally removes the disk snapshot whatever the outcome. Errors from
                        ' that removal are ignored.
                        Try
                            'Now find this VDI on the Destination server, the VM will be oRepMaster
                            Dim oRepDestVDI As VDI = XenAPIExtensions.FindVDIByUserDevice(m_oDestSession, oVBD.userdevice, oRepMaster)
                            Dim sImportURL As String = ServerTools.GetVDIImportURL(m_oJob.Replication.DestinationServer, m_oDestSession.uuid, oRepDestVDI.uuid)

                            RaiseVMAction("Replicating [" & oVBD.userdevice & "]", True)

                            Dim oResultTask As Task = SafelyStreamData(sExportURL, sImportURL)
                            Select Case oResultTask.status
                                Case task_status_type.cancelled
                                    ' These throw out of the lambda, so the delta counter below is
                                    ' not updated.
                                    Throw New Exceptions.TaskCancelledException()
                                Case task_status_type.failure
                                    Throw New Exceptions.TaskFailurexception(oResultTask)
                                Case task_status_type.success
                                    'Name the VDI the differntial replication.
                                    VDI.set_name_description(m_oDestSession, oRepDestVDI.opaque_ref, "Replicated (Differential) by Obmeno on " & Date.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString)
                                    RaiseVMAction("Download complete.", True)
                            End Select
                        Finally
                            'Now kill the Snapshot VDI regardless of what happens
                            Try
                                RaiseVMAction("Removing VDI Snapshot...", True)
                                If (oSnapShot IsNot Nothing) AndAlso (oSnapShot.opaque_ref IsNot Nothing) Then
                                    VDI.destroy(m_oSession, oSnapShot)
                                End If
                            Catch ex As Exception


                            End Try
                        End Try
                End Select
            End Sub)

            'On the Replicated master, set the LastDifferentialApplied to the nummber of the delta we just applied
            'This will be used to find the next differential replication
            Dim oOtherConfig As Dictionary(Of String, String) = VM.get_other_config(m_oDestSession, CType(oRepMaster, String))
            ' The integer is stored as text, for example 2 becomes "2". The next run reads it and
            ' adds 1.
            oOtherConfig.Item("Obmeno-Delta") = nDeltaNo
            VM.set_other_config(m_oDestSession, CType(oRepMaster, String), oOtherConfig)


            Dim sNameDescription As String = "Replicated (Differential) by Obmeno on " & Date.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString
            VM.set_name_description(m_oDestSession, CType(oRepMaster, String), sNameDescription)

            bResult = True
            LogInfo("Replication process complete.")

            ' The count limit applies only when the age limit is off. For example, with a limit of
            ' 5, deltas 0 to 4 run; after delta 4, 4 + 1 >= 5 and the master is removed.
            If m_oJob.Replication.UseMaximumAge = False AndAlso
                (nDeltaNo + 1 >= m_oJob.Replication.MaximumNoOfDifferentials) Then

                LogInfo("Found " & (nDeltaNo + 1) & " Differential Replcations found, only " & m_oJob.Replication.MaximumNoOfDifferentials & " are allowed. A new Master will be created on the next Run.")

                ' Without a master, the next run's FindMasterSnapShot returns Nothing and a full
                ' master is made.
                KillVMAndStorage(m_oSession, oMasterSnapshotInfo, False, False)
            End If

            Return bResult
        End Function

        Private Function FindNextDelta(oDestinationVMRef As XenRef(Of VM), sSetId As String) As Integer
            'Whats in RepVM is the MasterDelta No. Lets grab it
            'Find the machine
            Dim sDeltaNo As String = Nothing
            Dim nDeltaNo As Integer = 0
            If VM.get_other_config(m_oDestSession, oDestinationVMRef).TryGetValue("Obmeno-Delta", sDeltaNo) Then
                ' CType throws if the stored value is not numeric.
                nDeltaNo = CType(sDeltaNo, Integer) + 1
            End If
            Return nDeltaNo
        End Function

#End Region

#Region "Data Migration"

        ''' <summary>
        ''' Full-VM transfer: exports from the source, optionally compressed, and imports into the
        ''' chosen destination storage.
        ''' </summary>
        Private Function SafelyStreamData(sUUIDOfMachine As String) As Task
            Dim sExportURL As String = ServerTools.GetVMExportURL(m_oJob.SourceServer, m_oSession.uuid, sUUIDOfMachine, m_oJob.VMs.CompressBeforeTransmit)
            Dim sImportURL As String = ServerTools.GetVMImportURL(m_oJob.Replication.DestinationServer, m_oDestSession.uuid, m_oJob.Replication.StorageId, m_oJob.Replication.Preserve)
            Return SafelyStreamData(sExportURL, sImportURL)
        End Function

        ''' <summary>
        ''' Returns Nothing when the transfer throws. The error is only logged here.
        ''' </summary>
        Private Function SafelyStreamData(sExportURL As String, sImportURL As String) As Task
            Dim oDestTask As Task = Nothing
            Try
                If m_oJob.Replication.UseDirectHTTPMethod Then
                    oDestTask = m_oStreamManager.CurlURLToURL(m_oSession, m_oDestSession, m_oSSHClient, sExportURL, sImportURL)
                Else
                    'We try using the fast VHD streaming here. If it should fail,
                    'we then use the fall back.
                    oDestTask = m_oStreamManager.ManagedTransferURLToURL(m_oSession, m_oDestSession, sExportURL, sImportURL)
                End If
            Catch ex As Exception
                If Aborted Then
                    LogError(ex.Message)
                Else
                    LogException(ex.Message)
                End If
            End Try

            Return oDestTask
        End Function

#End Region

#Region "Retention"

        ''' <summary>
        ''' A RetentionCount of Nothing or 0 or less keeps every copy.
        ''' </summary>
        Private Sub EnforceRetention(bIsPre As Boolean)

            If (m_oJob.Replication.RetentionCount Is Nothing) OrElse
                (m_oJob.Replication.RetentionCount <= 0) Then
                Return '(i.e. forever.)
            End If

            'groom out the older ones.
            Dim nClean As Integer = 0

            Dim nRetentionOffset As Integer = 0
            ' For example, with RetentionCount 3 and 3 copies, the pre-run check gives 3 + 1 - 3 =
            ' 1, so one is removed and 3 remain after the new copy. The post-run check sees 4 and
            ' also removes 1.
            If bIsPre Then
                nRetentionOffset = 1   'Its Pre Backup so down the count by 1 to make space for this one.
            End If

            Dim sMatching As String = String.Format("{0}-{1}~{2}", "Replicated", m_oVMStatus.MachineName, "*")

            LogInfo("Enforcing Replication retention...")
            LogInfo("Finding all VMs matching [" & sMatching & "]")

            ' Oldest first, so the lowest indexes are the ones removed.
            Dim oAllVMsAndSnaphots = From kvp In VM.get_all_records(m_oDestSession)
                        Where kvp.Value.name_label Like sMatching AndAlso kvp.Value.is_a_template
                        Order By TruDiffMasterFile.SetIdToDate(kvp.Value.name_label.Split("~"c).Last) Ascending
                        Select kvp.Value


            Dim oBackups As List(Of XenAPI.VM) = oAllVMsAndSnaphots.ToList

            Dim nNowCount As Integer = oBackups.Count + nRetentionOffset

            Dim nNoToClean As Integer = nNowCount - m_oJob.Replication.RetentionCount
            If nNoToClean > 0 Then
                LogInfo(oBackups.Count & " matching VMs were found, " & m_oJob.Replication.RetentionCount & " are allowed. Retention Clean Up starting.")
                For nClean = 0 To nNoToClean - 1
                    Dim oVMOrSnap As XenAPI.VM = oBackups(nClean)
                    KillVMAndStorage(m_oDestSession, oVMOrSnap, False, False)
                Next
            Else
                LogInfo("Clean up not required. Only " & oBackups.Count & " matching VMs were found, " & m_oJob.Replication.RetentionCount & " are allowed.")
            End If
            ' After the For loop, nClean equals nNoToClean. It stays 0 when nothing was removed.
            LogInfo("Retention completed. Removed " & nClean & " VMs.")

        End Sub

#End Region

    End Class

End Namespace
