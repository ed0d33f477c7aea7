Imports System.Threading
Imports Renci.SshNet
Imports XenAPI
Imports Obmeno.Core.Jobs

Namespace Obmeno.Core

    ''' <summary>
    ''' Base for processors that snapshot a VM or prepare it for export. It changes and restores the
    ''' power state, excludes flagged disks, and keeps the records needed to re-attach them.
    ''' </summary>
    Public MustInherit Class BaseVMExportProcessor
        Inherits BaseVMProcessor

#Region "Member Variables"

        ''' <summary>
        ''' This key goes into each disk VBD's other_config. MarkVDIs writes the excluded flag under
        ''' it and DetachVDIs reads it back with CBool.
        ''' </summary>
        Protected Const DETACH_CONFIG As String = "obmeno-disk-ignore"
        Protected m_oVMInfo As VMInfo

        Protected m_oVM As VM
        ''' <summary>
        ''' These are the disks detached from the live VM. They are re-attached either straight
        ''' after the snapshot or in FinalizeExportBasedJob. ProcessVM starts each VM with an empty
        ''' list.
        ''' </summary>
        Protected m_lstDetachedVDIs As List(Of VDIDetachmentRecord)

#End Region

#Region "Constructor"

        Public Sub New(ByVal oJob As ObmenoJob, _
                       ByVal oVMInfo As VMInfo, _
                       ByVal oSession As Session, _
                       ByVal oSSHClient As SshClient, _
                       ByVal cancellationToken As CancellationToken)

            MyBase.New(oJob, oSession, oSSHClient, cancellationToken)
            m_oVMInfo = oVMInfo
            m_oVMStatus.Clear(oVMInfo.UUID, m_oVMInfo.DisplayName)

        End Sub

#End Region

#Region "Abstract Methods"

        Protected MustOverride Sub PerformPostVMProcessingTasks(ByVal oObmenoFI As ObmenoFileInfo)
        Protected MustOverride Sub PerformPreVMProcessingTasks(ByVal oObmenoFI As ObmenoFileInfo)
        Protected MustOverride Sub InternalProcessVM()
        Protected MustOverride ReadOnly Property DestinationDisplayName() As String

#End Region

#Region "Helpers"

#Region "Pause and Resume the Source VM"

        ''' <summary>
        ''' Maps the job's pre-snapshot option onto a power-state change and returns that call's
        ''' result. A value not handled by the Select falls through and returns False.
        ''' </summary>
        Protected Function PerformPreAction(ByVal oVMRef As String, ByVal ePreAction As VMSettings.eVMActionBeforeSnapshotting) As Boolean

            Me.RaiseVMAction("Changing Power State...", True)

            Select Case ePreAction
                Case VMSettings.eVMActionBeforeSnapshotting.Pause
                    Return SafePause(m_oSession, oVMRef)

                Case VMSettings.eVMActionBeforeSnapshotting.ShutDown
                    Return SafeShutdown(m_oSession, oVMRef, False)

                Case VMSettings.eVMActionBeforeSnapshotting.ShutDownWithForce
                    Return SafeShutdown(m_oSession, oVMRef, True)

                Case VMSettings.eVMActionBeforeSnapshotting.Suspend
                    Return SafeSuspend(m_oSession, oVMRef)

                Case VMSettings.eVMActionBeforeSnapshotting.None
                    ' We have retrieved the current power state at this point
                    ' we do not want to adjust that for this option, but we 
                    ' have failed nothing, so we can return success immediately
                    Return True

            End Select

        End Function

        ''' <summary>
        ''' Reverses PerformPreAction. Both shutdown options are undone by a plain start.
        ''' </summary>
        Protected Function UnPerformPreAction(ByVal oVMRef As String, ByVal ePreAction As VMSettings.eVMActionBeforeSnapshotting) As Boolean

            Me.RaiseVMAction("Restoring Power State...", True)

            Select Case ePreAction
                Case VMSettings.eVMActionBeforeSnapshotting.Pause
                    Return SafeUnpause(m_oSession, oVMRef, False)

                Case VMSettings.eVMActionBeforeSnapshotting.ShutDown, VMSettings.eVMActionBeforeSnapshotting.ShutDownWithForce
                    Return SafeStart(m_oSession, oVMRef, False)

                Case VMSettings.eVMActionBeforeSnapshotting.Suspend
                    Return SafeResume(m_oSession, oVMRef, False)

                Case VMSettings.eVMActionBeforeSnapshotting.None
                    ' We have retrieved the current power state at this point
                    ' we do not want to adjust that for this option, but we 
                    ' have failed nothing, so we can return success immediately
                    Return True

            End Select

        End Function

#End Region

#Region "Snapshot Generation and Management"

        ''' <summary>
        ''' The order matters. MarkVDIs must run before any DetachVDIs because detachment reads only
        ''' the flag. The power state is read before and after the pre-action so it is restored only
        ''' if it actually changed. bForceSnapshot overrides DoNotSnapShotHalted, and a template is
        ''' never snapshotted.
        ''' </summary>
        Protected Function PrepareMachineForExport(ByVal oVM As VM, ByVal sVMOrSnapshotName As String, ByVal bForceSnapshot As Boolean) As VMOrSnapshotInfo

            Dim bDoNotSnapshot As Boolean

            '------------------------------------------------------------------------------------
            ' VDI Exclusion (e.g. CD and Floppy) Disks
            '------------------------------------------------------------------------------------
            ' (1) Mark all VDI's that need exclusion at export time
            ' (2) Keep a note of what was detached so we can re-attach it later
            ' (3) Make sure the disks in the snapshot are excluded also
            ' (4) After Snapshot is done, detach and destroy the excluded disks of the snapshot

            '------------------------------------------------------------------------------------
            ' Check to see if we need to mark any VDI's now
            MarkVDIs(oVM.opaque_ref)

            ' Captured before the pre-action. Comparing it with the state afterwards decides
            ' whether UnPerformPreAction runs.
            Dim ePreState As vm_power_state = VM.get_power_state(Me.m_oSession, oVM.opaque_ref)

            ' 1) Change the power state of the VM
            PerformPreAction(oVM.opaque_ref, Me.m_oJob.VMs.VMActionBeforeSnapshotting)

            ' The state is read back rather than taken from PerformPreAction's result. A VM that
            ' was already halted gives equal states, so nothing is restored later.
            Dim ePostState As vm_power_state = VM.get_power_state(Me.m_oSession, oVM.opaque_ref)

            ' 2) See if we can snapshot now - or if we are leaving it halted
            If ePostState = vm_power_state.Halted OrElse _
               ePostState = vm_power_state.Paused OrElse _
               ePostState = vm_power_state.Suspended Then
                ' VM is not running - the job settings decide whether to use the live VM
                bDoNotSnapshot = Me.m_oJob.VMs.DoNotSnapShotHalted
            End If

            '------------------------------------------------------------------------------------
            ' At this point, we (may) have put the VM into the correct state for this processing
            ' and we know whether we will do a snapshot or not

            Dim oVMOrSnapInfo As VMOrSnapshotInfo

            '------------------------------------------------------------------------------------
            ' Exclude Disks Before Snapshot
            '------------------------------------------------------------------------------------
            If (Me.m_oVMInfo.ExcludeBeforeSnapshot) Then
                ' Remove defined disks before Snapshotting
                m_lstDetachedVDIs = DetachVDIs(oVM.opaque_ref)
            End If

            '------------------------------------------------------------------------------------
            ' Generate Snapshot
            '------------------------------------------------------------------------------------
            ' No snapshots for templates - a template is always exported live
            If oVM.is_a_template = False AndAlso (bForceSnapshot OrElse bDoNotSnapshot = False) Then
                ' We have an actual snapshot to use
                oVMOrSnapInfo = Me.GenerateSnaphot(oVM, sVMOrSnapshotName)

                ' We exclude the disks from the snapshot that we are **going** to 
                ' exclude from the backup.
                If Me.m_oVMInfo.ExcludeBeforeSnapshot = False Then
                    ' DetachVDIs looks up exclusions by m_oVM.uuid, not by the ref passed in. This
                    ' lets it act on the snapshot's VBDs, using the flags they carry.
                    Dim lstDetachments As List(Of VDIDetachmentRecord) = Me.DetachVDIs(oVMOrSnapInfo.Ref)
                    ' Only the snapshot's copies of the excluded disks are destroyed. The live VM
                    ' keeps its disks.
                    Me.DestroySnapshotDetachedVDIs(lstDetachments)
                ElseIf Me.m_oVMInfo.ExcludeBeforeSnapshot = True Then
                    ' Reattach excluded disks before the end of this phase
                    AttachVDIs(m_lstDetachedVDIs)
                    ' Cleared after re-attaching so the same records are never attached twice.
                    Me.m_lstDetachedVDIs.Clear()
                End If

                '------------------------------------------------------------------------------------
                ' Restore Power State After Snapshotting
                '------------------------------------------------------------------------------------
                If ePreState <> ePostState Then
                    ' Only restore the power state if it was changed
                    UnPerformPreAction(oVM.opaque_ref, Me.m_oJob.VMs.VMActionBeforeSnapshotting)
                End If

            Else
                ' We will export the live VM
                oVMOrSnapInfo = New VMOrSnapshotInfo(sVMOrSnapshotName, oVM.name_label, oVM.opaque_ref, oVM.uuid, False)

                ' Live export path. Disks are detached now unless that already happened before the
                ' snapshot decision, and they stay detached until FinalizeExportBasedJob.
                If Me.m_oVMInfo.ExcludeBeforeSnapshot = False Then
                    m_lstDetachedVDIs = Me.DetachVDIs(oVMOrSnapInfo.Ref)
                End If

                ' Set the state in the info so that it can be restored at finalization
                oVMOrSnapInfo.PreProcessingState = ePreState
                ' In this path the power state is restored only after the export. Both states
                ' travel with the info so FinalizeExportBasedJob can compare them.
                oVMOrSnapInfo.PostProcessingState = ePostState

            End If

            Return oVMOrSnapInfo

        End Function

#End Region

#Region "VDI Handling - Detach, Delete and Re-Attach"

#Region "VDI Handling - Pre-Snapshot"

        ''' <summary>
        ''' Returns the VBD joining the given VM to the VDI, or Nothing if there is none. If several
        ''' match, the last one listed wins.
        ''' </summary>
        Private Function GetVBDFromVDI(ByVal oVMRef As XenRef(Of VM), ByVal sVDIUUID As String) As VBD

            Dim oThisVBD As VBD = Nothing

            Dim oVDIRef As XenRef(Of VDI) = XenAPI.VDI.get_by_uuid(Me.m_oSession, sVDIUUID)
            Dim oVBDRefs As List(Of XenRef(Of VBD)) = XenAPI.VDI.get_VBDs(Me.m_oSession, oVDIRef)

            For Each oVBDRef As XenRef(Of VBD) In oVBDRefs
                ' Each device that is attached
                Dim oVBD As VBD = XenAPI.VBD.get_record(Me.m_oSession, oVBDRef)

                If oVBD.VM.opaque_ref = oVMRef.opaque_ref Then
                    ' We found it!
                    oThisVBD = oVBD

                End If
            Next

            Return oThisVBD

        End Function

        ''' <summary>
        ''' Writes the flag onto every disk VBD with a VDI, True for excluded disks and False
        ''' otherwise. This overwrites a stale True left from an earlier run. CD, floppy and empty
        ''' drives are never flagged, so they are never detached. Needs m_oVM to be set.
        ''' </summary>
        Protected Sub MarkVDIs(ByVal oVMRef As String)

            ' Flag every disk of the VM with whether it is excluded from the backup

            Try
                ' Check the VMInfo to see if there are any Detachments for this VM
                Dim oVMInfo As VMInfo = (From v In Me.m_oJob.VMs.IncludedVMs
                                         Where v.UUID = Me.m_oVM.uuid).FirstOrDefault
                If oVMInfo IsNot Nothing Then
                    ' There is something to change - proceed

                    Dim lstVBDs As List(Of XenRef(Of VBD)) = XenAPI.VM.get_VBDs(Me.m_oSession, oVMRef)

                    For Each oVBDRef As XenRef(Of VBD) In lstVBDs

                        Dim oThisVBD As VBD = VBD.get_record(Me.m_oSession, oVBDRef)

                        ' Only make changes to actual disks that are attached here.
                        ' We do not want to mark ISO, cdrom or floppy here.
                        If oThisVBD.type = vbd_type.Disk AndAlso Not XenAPI.Helper.IsNullOrEmptyOpaqueRef(oThisVBD.VDI) Then

                            Dim oVDI As VDI = VDI.get_record(Me.m_oSession, oThisVBD.VDI)

                            ' Determine what to do with this VBD
                            Dim bExcluded As Boolean = oVMInfo.ExcludedVDIs.Contains(oVDI.uuid)

                            ' Mark the VDI with what we need it to have
                            If Not (oThisVBD.other_config.ContainsKey(DETACH_CONFIG)) Then
                                ' Always add the flag
                                oThisVBD.other_config.Add(BaseVMExportProcessor.DETACH_CONFIG, "")
                            End If

                            ' Set the value into the flag for ALL cases, so that only
                            ' the excluded disks are flagged as true.
                            oThisVBD.other_config(BaseVMExportProcessor.DETACH_CONFIG) = bExcluded

                            ' Pop all changes out at the end of this case
                            VBD.set_other_config(Me.m_oSession, oVBDRef, oThisVBD.other_config)

                        End If

                    Next

                End If

            Catch oEx As Exception
                Throw oEx

            End Try

        End Sub

        ''' <summary>
        ''' Detaches every VBD flagged True on the given VM or snapshot. It never throws: any error
        ''' is logged and ends the loop, and the records gathered so far are returned. A record is
        ''' added only when the VBD destroy succeeded.
        ''' </summary>
        Protected Function DetachVDIs(ByVal oVMRef As String) As List(Of VDIDetachmentRecord)

            Dim lstDetachments As New List(Of VDIDetachmentRecord)

            Try
                ' Check the VMInfo to see if there are any Detachments for this VM
                Dim oVMInfo As VMInfo = (From v In Me.m_oJob.VMs.IncludedVMs
                                         Where v.UUID = Me.m_oVM.uuid).FirstOrDefault
                If oVMInfo IsNot Nothing Then

                    Dim lstVBDs As List(Of XenRef(Of VBD)) = XenAPI.VM.get_VBDs(Me.m_oSession, oVMRef)

                    ' For each VBD linked to a VDI flagged for exclusion
                    ' log, detach and remove them
                    For Each oVBDRef As XenRef(Of VBD) In lstVBDs

                        Dim oThisVBD As VBD = VBD.get_record(Me.m_oSession, oVBDRef)
                        ' CBool reads the "True"/"False" text stored by MarkVDIs. Text it cannot
                        ' convert throws, which ends detachment for the remaining disks.
                        Dim sFlag As String = ""

                        ' Look for disks to control...
                        If oThisVBD.other_config.TryGetValue(BaseVMExportProcessor.DETACH_CONFIG, sFlag) AndAlso _
                            CBool(sFlag) = True Then

                            Dim oVDI As VDI = VDI.get_record(Me.m_oSession, oThisVBD.VDI)

                            ' Flagged for Detachment. Log, detach and destroy it
                            LogInfo("Detaching Disk : " & oVDI.name_label)
                            LogInfo("           VBD : " & oThisVBD.uuid)
                            LogInfo("           VDI : " & oVDI.uuid)
                            LogInfo("           Dev : " & oThisVBD.userdevice)

                            LogInfo("        Action : Freeing VBD Ownership")
                            ' Ownership is freed before the unplug and destroy steps.
                            RunSSHCommand(FailedCommandAction.Exception, "xe vbd-param-set uuid={0} other-config:owner=false", oThisVBD.uuid)

                            If (oThisVBD.currently_attached) Then
                                ' This VBD is plugged in - unplug it
                                LogInfo("        Action : Un-Plugging VBD")

                                ' Allow the detachment to proceed even if the unplug fails
                                Dim oResult As SshCommand = RunSSHCommand(FailedCommandAction.LogError,
                                                                          "xe vbd-unplug uuid={0} force:true",
                                                                          oThisVBD.uuid)
                                ' An unplug failure is only logged. The destroy below is still
                                ' attempted.
                                If (oResult.ExitStatus <> 0) Then
                                    LogError("        Error : The backup will continue with this Disk still Attached")
                                End If
                            End If

                            ' this VM isn't going to be exported with this Disk
                            LogInfo("        Action : Removing VBD")
                            Dim oResult2 As SshCommand = RunSSHCommand(FailedCommandAction.Exception,
                                                                       "xe vbd-destroy uuid={0}",
                                                                       oThisVBD.uuid)
                            If (oResult2.ExitStatus <> 0) Then
                                LogError("        Error : The backup will continue with this Disk still Attached")
                            Else
                                ' Add it to the list of VBD's which have been detached, for re-attachment if required
                                lstDetachments.Add(New VDIDetachmentRecord(oVMRef, oVMInfo.UUID, oVDI.uuid, oThisVBD))
                            End If
                        End If
                    Next
                End If

            Catch oEx As Exception
                LogError(oEx.Message)
                LogError("The backup will continue with some Disks still Attached")
            End Try

            Return lstDetachments

        End Function

#End Region

#Region "VDI Handling - Pre-Delete"

        ''' <summary>
        ''' Destroys the VDIs behind detached snapshot VBDs. Returns True if at least one was
        ''' destroyed, and False for an empty list. The first exception stops the remaining records
        ''' and leaves them on storage.
        ''' </summary>
        Protected Function DestroySnapshotDetachedVDIs(ByVal lstDetachments As List(Of VDIDetachmentRecord)) As Boolean

            Dim bResult As Boolean

            Try
                ' remove the VDI Entirely.
                If lstDetachments.Count > 0 Then

                    Me.RaiseVMAction("Removing Detached Disks...", True)

                    For Each oRecord As VDIDetachmentRecord In lstDetachments
                        ' This flag comes from the record captured at detach time, not from a
                        ' fresh read.
                        If oRecord.VBD.currently_attached Then
                            ' This should not be true - can't continue with it
                            LogError("A currently attached VBD was found in the Detachment List. This is an error and it will be skipped.")

                        Else
                            VDI.destroy(Me.m_oSession, oRecord.VBD.VDI)
                            bResult = True
                        End If
                    Next

                End If
            Catch oEx As Exception
                LogError(oEx.Message)
                LogError("This VDI will left on your Storage Device. You may need to manually remove it.")
            End Try

            Return bResult

        End Function

        ''' <summary>
        ''' Recreates each VBD with its original device, type and mode, then plugs it only if the VM
        ''' is running. Returns True for an empty list; otherwise the result reflects the last
        ''' record processed. Exceptions propagate to the caller.
        ''' </summary>
        Private Function AttachVDIs(ByVal lstDetachments As List(Of VDIDetachmentRecord)) As Boolean

            Dim bResult As Boolean

            Try
                If lstDetachments.Count > 0 Then

                    Me.RaiseVMAction("Attaching Disks...", True)

                    For Each oRecord As VDIDetachmentRecord In lstDetachments

                        Dim ePowerState As vm_power_state = VM.get_power_state(Me.m_oSession, oRecord.VM_Ref)

                        LogInfo("Attaching Disk")
                        LogInfo("           VDI : " & oRecord.VDI_UUID)
                        LogInfo("           Dev : " & oRecord.VBD.userdevice)

                        LogInfo("        Action : Creating VBD")
                        Dim oResult As SshCommand = RunSSHCommand(FailedCommandAction.Exception,
                                                                  "xe vbd-create vm-uuid={0} device={1} vdi-uuid={2} type={3} mode={4}",
                                                                  oRecord.VM_UUID, oRecord.VBD.userdevice, oRecord.VDI_UUID, oRecord.VBD.type.ToString, oRecord.VBD.mode.ToString)
                        If oResult.ExitStatus = 0 Then

                            If ePowerState = vm_power_state.Running Then
                                ' The output of vbd-create is used as the new VBD's uuid.
                                LogInfo("           VBD : " & oResult.Result)
                                LogInfo("        Action : Plugging VBD")

                                ' Plug the device in IF AND ONLY IF the source VM is
                                ' running. For halted or suspended VM Exports, leave
                                ' the devices unplugged.
                                bResult = (RunSSHCommand(FailedCommandAction.Exception,
                                                         "xe vbd-plug uuid={0}",
                                                         oResult.Result).ExitStatus = 0)
                            Else
                                bResult = True

                            End If
                        End If
                    Next
                Else
                    ' Nothing to do, return success
                    bResult = True

                End If
            Catch oEx As Exception
                Throw oEx
            End Try

            Return bResult

        End Function


#End Region

#End Region

#Region "Create the Snapshot"

        ''' <summary>
        ''' Ejects CDs first; a failed eject is only logged. If the configured snapshot type fails
        ''' with a Failure, or gives no ref, it falls back to a plain disk snapshot. Returns Nothing
        ''' only if that fallback also returns no ref. An exception from the fallback propagates.
        ''' </summary>
        Protected Function GenerateSnaphot(ByVal oVM As VM, ByVal sSnapshotName As String) As VMOrSnapshotInfo

            Dim sRef As String = Nothing
            Dim oRetVal As VMOrSnapshotInfo = Nothing

            RaiseVMAction("Creating Snapshot...", True)

            ' ------------------------------------------------------------------------------
            ' Create and label the snapshot
            LogInfo("Creating Snapshot with name [" & sSnapshotName & "]")
            ' Eject all CD/DVD Disks before snapshot so we don't get stuck on it
            Try
                Dim soResult As SshCommand = Me.m_oSSHClient.RunCommand(String.Format("xe vm-cd-eject uuid={0}", XenAPI.VM.get_uuid(Me.m_oSession, oVM.opaque_ref)))
                ' Any text on standard error counts as a failed eject, but snapshotting still goes
                ' ahead.
                If soResult.Error <> "" Then
                    LogInfo("Failed to Eject CD/DVD attachments")
                End If
            Catch oEx As Exception
                LogInfo("Eject Failed : " & oEx.Message)
            End Try

            Try

                Select Case Me.m_oJob.VMs.SnapshotType

                    Case VMSettings.eSnapshotType.Disks
                        sRef = XenAPI.VM.snapshot(Me.m_oSession, oVM.opaque_ref, sSnapshotName)

                    Case VMSettings.eSnapshotType.DisksWithQuiesce
                        ' VSS Quiesced Snapshot

                        Dim iTries As Integer = 1
                        ' With a retry count of 3, attempts 1 to 3 are made and the third failure
                        ' is rethrown, which leads to the fallback below. With a count of 0 no
                        ' attempt is made and the fallback is used directly.
                        While String.IsNullOrEmpty(sRef) AndAlso iTries <= Me.m_oJob.VMs.QuiesceSnapshotRetryCount
                            ' Loop and retry for the retry count
                            Try
                                sRef = XenAPI.VM.snapshot_with_quiesce(Me.m_oSession, oVM.opaque_ref, sSnapshotName)
                            Catch oEx As Exception
                                ' Log the error and retry, or move on
                                LogWarning(String.Format("Failed to create the Quiesced snapshot on attempt {0} of {1}. Details : {2}", _
                                                         iTries.ToString, Me.m_oJob.VMs.QuiesceSnapshotRetryCount.ToString, oEx.Message))
                                iTries += 1

                                If iTries > Me.m_oJob.VMs.QuiesceSnapshotRetryCount Then
                                    Throw oEx
                                End If
                            End Try
                        End While

                    Case VMSettings.eSnapshotType.DiskAndMemory
                        ' Capture the current state of the machine including memory
                        sRef = XenAPI.VM.checkpoint(Me.m_oSession, oVM.opaque_ref, sSnapshotName)

                End Select

            Catch ex As Failure
                LogWarning(String.Format("Failed to create the required snapshot. Details : {0}", ex.Message))
            End Try

            ' Reached when the chosen snapshot type threw a Failure or produced an empty ref. The
            ' warning is logged before the fallback ref is checked.
            If String.IsNullOrEmpty(sRef) Then
                Dim sDefaultRef As String = XenAPI.VM.snapshot(Me.m_oSession, oVM.opaque_ref, sSnapshotName)
                LogWarning("Snapshot creation was successful with a standard 'Disk Only' Snapshot")

                If Not (String.IsNullOrEmpty(sDefaultRef)) Then
                    Dim sUUID As String = XenAPI.VM.get_uuid(Me.m_oSession, sDefaultRef)
                    oRetVal = New VMOrSnapshotInfo(sSnapshotName, oVM.name_label, sDefaultRef, sUUID, True)
                End If

            Else
                ' We captured the initial ref as non-null and non-empty
                ' Build the result and let it fall through
                Dim sUUID As String = XenAPI.VM.get_uuid(Me.m_oSession, sRef)
                oRetVal = New VMOrSnapshotInfo(sSnapshotName, oVM.name_label, sRef, sUUID, True)

            End If

            Return oRetVal

        End Function

#End Region

#Region "Finalization"

        ''' <summary>
        ''' A snapshot is deleted along with its storage. A live export instead gets its detached
        ''' disks back and its power state restored. The snapshot path already restored the power
        ''' state in PrepareMachineForExport.
        ''' </summary>
        Protected Sub FinalizeExportBasedJob(ByVal oVMOrSnapInfo As VMOrSnapshotInfo)

            If (oVMOrSnapInfo IsNot Nothing) AndAlso (oVMOrSnapInfo.Ref IsNot Nothing) Then
                ' Something succeeded and we are going to clean up now

                If oVMOrSnapInfo.IsSnapshot Then
                    ' Cleanup the Snapshot that we created as we have completed
                    ' all processing with it for this job
                    ' Kill the VM and Storage that we allocated
                    RaiseVMAction("Removing Snapshot of [" & oVMOrSnapInfo.OriginalName & "]", True)
                    KillVMAndStorage(Me.m_oSSHClient, oVMOrSnapInfo, False, False)

                Else
                    ' Re-attach the excluded VDIs to the live machine here
                    AttachVDIs(Me.m_lstDetachedVDIs)

                    ' Attempt to return the Source VM back to its original power state now
                    If (oVMOrSnapInfo.PreProcessingState <> oVMOrSnapInfo.PostProcessingState) Then
                        ' Not a snapshot, so Ref here is the live VM's own ref.
                        Me.UnPerformPreAction(oVMOrSnapInfo.Ref, Me.m_oJob.VMs.VMActionBeforeSnapshotting)
                    End If

                End If
            End If

        End Sub

#End Region

#Region "IVMProcessor"

        ''' <summary>
        ''' m_oVM must be loaded before InternalProcessVM because MarkVDIs and DetachVDIs filter on
        ''' m_oVM.uuid. Errors are only logged, and RaiseVMComplete is always raised.
        ''' </summary>
        Public Sub ProcessVM()

            Try
                Me.RaiseVMStarted(DestinationDisplayName)

                ' Get the VM Ref and Record for the sub-classes
                Dim oVMRef As XenRef(Of VM) = VM.get_by_uuid(Me.m_oSession, Me.m_oVMInfo.UUID)
                Me.m_oVM = VM.get_record(Me.m_oSession, oVMRef)
                ' Set explicitly so later calls can use m_oVM.opaque_ref.
                Me.m_oVM.opaque_ref = oVMRef

                ' Start with an empty list of detached disks
                Me.m_lstDetachedVDIs = New List(Of VDIDetachmentRecord)

                If Not (Me.Aborted) Then
                    Me.InternalProcessVM()

                Else
                    LogError("The Job was aborted before this VM got a chance to Start.")

                End If

            Catch ex As Exception
                LogException(ex)
                LogError("This VM Job could not be executed. Check previous Error messages.")

            Finally

                Me.RaiseVMComplete()

            End Try

        End Sub

#End Region

#End Region

    End Class

End Namespace
