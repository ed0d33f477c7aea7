' Runs an export job over virtual machines on a XenAPI host, and leaves the actual transfer to
' derived classes through ProcessVM. InternalProcessJob builds the machine list, either from a
' dynamic filter on name, description and tags or from the job's included machines. It hands each
' machine to InternalProcessVM, which loads it into m_oVM and m_oVMInfo and calls ProcessVM, with
' a second run when a fallback is allowed. The protected helpers rely on that state:
' PrepareMachineForExport marks and detaches excluded disks, changes the power state and snapshots
' the machine (or renames an off machine), and CleanUpExportBasedJob later reattaches the disks in
' m_lstDetachedVDIs and removes the snapshot or restores the name and power state. Disk exclusion
' uses a marker key in each disk VBD's other_config, and disk changes run as xe commands over SSH
' while everything else uses the XenAPI session.
Imports XenAPI
Imports Renci.SshNet
Imports Obmeno.Core.Jobs
Imports Melvevan.Libraries.VelviTia

Namespace Obmeno.Core
    ''' <summary>
    ''' Derived classes supply the per-machine work (ProcessVM), the job-level setup and teardown
    ''' hooks, and the destination name for the logs. The base class owns the iteration, the success
    ''' flag, power handling and disk detachment.
    ''' </summary>
    Public MustInherit Class BaseExportProcessor
        Inherits BaseProcessor

        ' *********************************************************************************************************
        ' Constants
        ' *********************************************************************************************************
        Protected Const DETACH_CONFIG As String = "obmeno-disk-ignore"

        ' *********************************************************************************************************
        ' Module Level Properties
        ' *********************************************************************************************************
        Protected m_oVMInfo As VMInfo

        ''' <summary>
        ''' Record of the machine now being processed. InternalProcessVM fills it and sets its
        ''' opaque_ref by hand after get_record. MarkVDIs, DetachVDIs and RaiseVMProgress read its
        ''' uuid or name_label, so it must be set before PrepareMachineForExport runs.
        ''' </summary>
        Protected m_oVM As VM

        ''' <summary>
        ''' Filled only when disks are removed from the real machine. It holds the real machine's removed VBDs
        ''' for re-attachment during cleanup.
        ''' </summary>
        Protected m_lstDetachedVDIs As List(Of VDIDetachmentRecord)

        ' *********************************************************************************************************
        ' Abstract Functions
        ' *********************************************************************************************************
        Protected MustOverride Function ProcessVM(oSW As Stopwatch, _
                                                  bPreferredRun As Boolean) As Boolean

        ''' <summary>
        ''' Called first in InternalProcessJob, before the machine list is built or any machine is
        ''' touched.
        ''' </summary>
        Protected MustOverride Sub PreInternalProcessJob()


        ''' <summary>
        ''' Called from the Finally block of InternalProcessJob, so it runs after an exception or an
        ''' abort as well as after a normal finish.
        ''' </summary>
        Protected MustOverride Sub PostInternalProcessJob()

        ''' <summary>
        ''' Used only to name the target in the job's starting log line.
        ''' </summary>
        Protected MustOverride ReadOnly Property DestinationDisplayName As String


        ' *********************************************************************************************************
        ' Functions
        ' *********************************************************************************************************

        Protected Sub New()
            MyBase.New
        End Sub

        ' *********************************************************************************************************
        ' Functions
        ' *********************************************************************************************************
        Protected Function PerformPreAction(ByVal oVMRef As String, _
                                            ByVal ePreAction As VMSettings.eVMActionBeforeSnapshotting) As Boolean
            ' Maps the configured action to the matching Safe* call and returns that call's
            ' result; None changes nothing and returns True. PrepareMachineForExport ignores this
            ' value and re-reads the power state instead, so its later branching follows the real
            ' state.
            RaiseUpdate("Changing Power State...", True)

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
                    Return True
            End Select

            ' Reached only for an enum value not listed above.
            Return False
        End Function

        Protected Function UnPerformPreAction(ByVal oVMRef As String, _
                                              ByVal ePreAction As VMSettings.eVMActionBeforeSnapshotting) As Boolean
            ' Undoes PerformPreAction for the same setting: pause is undone by unpause, either
            ' kind of shutdown by a start, and suspend by resume. Callers must pass the action
            ' that was actually applied, or the machine is given the wrong transition.
            RaiseUpdate("Restoring Power State...", True)

            Select Case ePreAction
                Case VMSettings.eVMActionBeforeSnapshotting.Pause
                    Return SafeUnpause(m_oSession, oVMRef, False)
                Case VMSettings.eVMActionBeforeSnapshotting.ShutDown, VMSettings.eVMActionBeforeSnapshotting.ShutDownWithForce
                    Return SafeStart(m_oSession, oVMRef, False)
                Case VMSettings.eVMActionBeforeSnapshotting.Suspend
                    Return SafeResume(m_oSession, oVMRef, False)
                Case VMSettings.eVMActionBeforeSnapshotting.None
                    Return True
            End Select

            Return False
        End Function

        ''' <summary>
        ''' Needs m_oVM and m_oVMInfo already set for oVM. Disks are marked first so that either
        ''' detachment pass can find them. The pre-action runs before the snapshot, so the snapshot
        ''' is taken in the changed power state, and power is restored only after the snapshot
        ''' exists. Returns either a real snapshot (IsSnapshot True) or the machine itself under a
        ''' temporary name.
        ''' </summary>
        Protected Function PrepareMachineForExport(ByVal oVM As VM, ByVal sVMOrSnapshotName As String) As VMOrSnapshotInfo
            ' *****************************************************************************************************************************************************
            ' Mark the Ignored VDIs
            ' *****************************************************************************************************************************************************
            MarkVDIs(oVM.opaque_ref)

            ' *****************************************************************************************************************************************************
            ' Process [oVM] by executing the configured VMActionBeforeSnapshotting
            ' *****************************************************************************************************************************************************
            Dim ePrePowerState As vm_power_state = VM.get_power_state(m_oSession, oVM.opaque_ref)
            ' Reading the state before and after the action gives the pair that later decides
            ' whether anything must be undone. If the action left the state unchanged, both reads
            ' match and no restore is attempted.
            PerformPreAction(oVM.opaque_ref, m_oJob.VMs.VMActionBeforeSnapshotting)
            Dim ePostPowerState As vm_power_state = VM.get_power_state(m_oSession, oVM.opaque_ref)

            '********************************************************************************************
            ' Examine the protected/halted-VM Pre-Snapshot Processing options
            '********************************************************************************************
            Dim oVMOrSnapshotInfo As VMOrSnapshotInfo
            Dim bBypass As Boolean = False

            ' Bypass is chosen from the state after the pre-action, so it covers machines that
            ' were already off and machines the pre-action stopped. Example: the ShutDown setting
            ' on a running machine yields Halted here, so with DoNotSnapShotHalted the machine
            ' itself is exported instead of a snapshot.
            Select Case ePostPowerState
                Case vm_power_state.Halted, vm_power_state.Paused, vm_power_state.Suspended
                    bBypass = True
            End Select

            ' In this mode the disks are removed from the real machine, so the snapshot never
            ' contains them. The records are kept in m_lstDetachedVDIs for AttachVDIs during
            ' CleanUpExportBasedJob.
            If m_oVMInfo.ExcludeBeforeSnapshot Then
                ' *****************************************************************************************************************************************************
                ' Act on the Detachment List if required. Detachment happens BEFORE the Snapshot
                ' *****************************************************************************************************************************************************
                m_lstDetachedVDIs = DetachVDIs(oVM.opaque_ref)
            End If

            ' *****************************************************************************************************************************************************
            ' If the machine was originally OFF, and the configuration states that we should not generated a Snapshot of OFF machines 
            ' then create a fake snapshot info and then temporarily change the Name of the VM
            ' *****************************************************************************************************************************************************
            If bBypass AndAlso m_oJob.VMs.DoNotSnapShotHalted Then
                ' Create a fake VMOrSnapShotInfo
                oVMOrSnapshotInfo = New VMOrSnapshotInfo(sVMOrSnapshotName, oVM.name_label, oVM.opaque_ref, oVM.uuid, False)

                ' Rename the VM with the formatted Snapshot Name
                VM.set_name_label(m_oSession, oVM.opaque_ref, sVMOrSnapshotName)
            Else
                ' Generate a Snapshot which will be transfered to the Destination
                oVMOrSnapshotInfo = GenerateSnaphot(oVM, sVMOrSnapshotName)
            End If

            If Not m_oVMInfo.ExcludeBeforeSnapshot Then
                ' *****************************************************************************************************************************************************
                ' Act on the Detachment List if required. For exports, detachment happens AFTER the snapshot.
                ' This is more complicated than simply looking for the VBD or the VDI, in essence we have to identify
                ' the VBD and VDI in the Snapshot which shadow the VBD and VDI we have just marked in the real VM
                ' *****************************************************************************************************************************************************
                Dim lstDetachments As List(Of VDIDetachmentRecord) = DetachVDIs(oVMOrSnapshotInfo.Ref)
                ' For a snapshot these records come from the snapshot's VBDs, so the VDIs destroyed
                ' belong to the snapshot. Otherwise they are kept for re-attachment during cleanup.
                If oVMOrSnapshotInfo.IsSnapshot Then
                    ' Deletes the snapshot's copies of the excluded disks so they are neither
                    ' exported nor left behind; failures are logged and do not stop the export.
                    DestroySnapshotDetachedVDIs(lstDetachments)
                Else
                    ' With no snapshot the ref is the real machine, so these are real disks that
                    ' must be reattached later. This branch runs only when ExcludeBeforeSnapshot
                    ' is off, so the list assigned here replaces the empty one set in
                    ' InternalProcessVM.
                    m_lstDetachedVDIs = lstDetachments
                End If
            End If

            ' *****************************************************************************************************************************************************
            ' Change the "Is A Template" to false on the Snapshot to allow it to be processed
            ' *****************************************************************************************************************************************************
            VM.set_is_a_template(m_oSession, oVMOrSnapshotInfo.Ref, False)

            ' The machine is restored only when the pre-action really changed its power state. A
            ' machine that was already halted stays halted, because a ShutDown setting would
            ' otherwise start it through SafeStart. Without a snapshot the machine itself is
            ' exported, so CleanUpExportBasedJob restores it after the export.
            oVMOrSnapshotInfo.PreProcessingState = ePrePowerState
            oVMOrSnapshotInfo.PostProcessingState = ePostPowerState
            If oVMOrSnapshotInfo.IsSnapshot AndAlso ePrePowerState <> ePostPowerState Then
                ' *****************************************************************************************************************************************************
                ' Restores the Power State of the machine
                ' *****************************************************************************************************************************************************
                UnPerformPreAction(oVM.opaque_ref, m_oJob.VMs.VMActionBeforeSnapshotting)
            End If

            ' CleanUpExportBasedJob reads Ref, IsSnapshot, OriginalName and both stored power
            ' states from this object, so it should be passed back unchanged.
            Return oVMOrSnapshotInfo
        End Function

        ''' <summary>
        ''' Finds the VBD that links the VDI with the given UUID to the given machine by scanning
        ''' every VBD of that VDI. If several match, the last one wins; Nothing is returned when
        ''' none does.
        ''' </summary>
        Private Function GetVBDFromVDI(ByVal oVMRef As XenRef(Of VM), _
                                       ByVal sVDIUUID As String) As VBD
            Dim oVBDToReturn As VBD = Nothing
            Dim oVDIRef As XenRef(Of VDI) = VDI.get_by_uuid(m_oSession, sVDIUUID)
            Dim lstVBDRefs As List(Of XenRef(Of VBD)) = VDI.get_VBDs(m_oSession, oVDIRef)

            For Each oVBDRef As XenRef(Of VBD) In lstVBDRefs
                Dim oVBD As VBD = VBD.get_record(m_oSession, oVBDRef)
                If (oVBD.VM.opaque_ref = oVMRef.opaque_ref) Then
                    oVBDToReturn = oVBD
                End If
            Next

            Return oVBDToReturn
        End Function

        ''' <summary>
        ''' Marks a VM-based VDI for detachment after snapshot creation
        ''' </summary>
        ''' <param name="oVMRef"></param>
        ''' <remarks></remarks>
        Private Sub MarkVDIs(ByVal oVMRef As String)
            Try
                ' The job settings are looked up by m_oVM.uuid rather than by oVMRef, so a machine
                ' not listed in IncludedVMs gets no marks at all. Every disk VBD that has a VDI
                ' gets the key, set to True or False, so an earlier True mark is cleared once the
                ' disk is no longer excluded. Example: with disk A in ExcludedVDIs, A's VBD is
                ' marked True and every other disk VBD False.
                Dim oVMInfo As VMInfo = m_oJob.VMs.IncludedVMs.FirstOrDefault(Function(v) v.UUID = m_oVM.uuid)
                ' ****************************************************************
                ' Iterate through VMs in this Job
                ' ****************************************************************
                If Not oVMInfo Is Nothing Then
                    Dim lstVMVBDs As List(Of XenRef(Of VBD)) = VM.get_VBDs(m_oSession, oVMRef)

                    For Each oVBDRef As XenRef(Of VBD) In lstVMVBDs
                        Dim oVBD As VBD = VBD.get_record(m_oSession, oVBDRef)
                        ' CD drives and empty drive slots are skipped, since only a disk VBD with
                        ' a VDI can be excluded.
                        If (oVBD.type = vbd_type.Disk AndAlso Not Helper.IsNullOrEmptyOpaqueRef(oVBD.VDI)) Then
                            ' Get the VDI
                            Dim oVDI As VDI = VDI.get_record(m_oSession, oVBD.VDI)
                            ' Check whether the VDI is included in the Excluded list
                            Dim bIsVDIExcluded As Boolean = oVMInfo.ExcludedVDIs.Contains(oVDI.uuid)
                            If Not oVBD.other_config.ContainsKey(DETACH_CONFIG) Then
                                oVBD.other_config.Add(DETACH_CONFIG, "")
                            End If
                            oVBD.other_config(DETACH_CONFIG) = CStr(bIsVDIExcluded)
                            ' The whole other_config dictionary read above is written back, so the
                            ' VBD's existing keys are kept alongside the marker.
                            VBD.set_other_config(m_oSession, oVBDRef, oVBD.other_config)
                        End If
                    Next
                End If

            Catch ex As Exception
                ' Marking errors reach the caller, unlike detachment errors, which are only
                ' logged.
                Throw ex
            End Try
        End Sub

        ''' <summary>
        ''' Detaches the VDIs that are marked for detachment
        ''' </summary>
        ''' <param name="oVMRef"></param>
        ''' <remarks></remarks>
        Private Function DetachVDIs(ByVal oVMRef As String) As List(Of VDIDetachmentRecord)
            ' Removes from the given machine or snapshot each VBD whose marker reads as True, and
            ' leaves the VDI itself on storage. Each such disk has its owner flag cleared, is
            ' unplugged if attached, and has its VBD destroyed; only a successful destroy produces
            ' a record. Records for the real machine drive reattachment, and records for a
            ' snapshot drive VDI deletion.
            Dim oVDIDetachmentRecords As New List(Of VDIDetachmentRecord)

            Try
                RaiseUpdate("Detaching Disks...", True)

                ' As in MarkVDIs, the lookup uses m_oVM.uuid, so the machine's settings apply even
                ' when oVMRef points at its snapshot.
                Dim oVMInfo As VMInfo = m_oJob.VMs.IncludedVMs.FirstOrDefault(Function(v) v.UUID = m_oVM.uuid)
                ' ****************************************************************
                ' Iterate through VMs in this Job
                ' ****************************************************************
                If Not oVMInfo Is Nothing Then
                    Dim lstVMVBDs As List(Of XenRef(Of VBD)) = VM.get_VBDs(m_oSession, oVMRef)

                    For Each oVBDRef As XenRef(Of VBD) In lstVMVBDs
                        Dim oVBD As VBD = VBD.get_record(m_oSession, oVBDRef)
                        Dim sIgnoreVBD As String = ""
                        If (oVBD.other_config.TryGetValue(DETACH_CONFIG, sIgnoreVBD)) Then
                            ' The marker holds the text that CStr wrote in MarkVDIs. A value CBool
                            ' cannot read throws into the outer Catch, which ends the loop for the
                            ' remaining disks.
                            If (CBool(sIgnoreVBD)) Then
                                ' Get the VDI
                                Dim oVDI As VDI = VDI.get_record(m_oSession, oVBD.VDI)

                                AddInfo("Detaching Disk : " & oVDI.name_label)
                                AddInfo("           VBD : " & oVBD.uuid)
                                AddInfo("           VDI : " & oVDI.uuid)
                                AddInfo("           Dev : " & oVBD.userdevice)

                                AddInfo("        Action : Freeing VBD Ownership")
                                RunSSHCommand(FailedCommandAction.Exception,
                                              "xe vbd-param-set uuid={0} other-config:owner=false",
                                               New String() {oVBD.uuid})

                                ' An unplug failure is only logged, and the VBD destroy below is
                                ' still attempted.
                                If (oVBD.currently_attached) Then
                                    AddInfo("        Action : Un-Plugging VBD")
                                    Dim oResult As SshCommand = RunSSHCommand(FailedCommandAction.LogError,
                                                                              "xe vbd-unplug uuid={0} force:true",
                                                                              {oVBD.uuid})
                                    If (oResult.ExitStatus <> 0) Then
                                        AddError("        Error : The backup will continue with this Disk still Attached")
                                    End If
                                End If

                                AddInfo("        Action : Removing VBD")
                                Dim oDestroyResult As SshCommand = RunSSHCommand(FailedCommandAction.Exception,
                                                                                 "xe vbd-destroy uuid={0}",
                                                                                 New String() {oVBD.uuid})
                                If (oDestroyResult.ExitStatus = 0) Then
                                    ' The record keeps the original VBD record so AttachVDIs can
                                    ' recreate the VBD with the same userdevice, type and mode.
                                    ' VM_UUID is always the real machine's UUID from the job
                                    ' settings, while the ref is whatever was passed in.
                                    oVDIDetachmentRecords.Add(New VDIDetachmentRecord(oVMRef, oVMInfo.UUID, oVDI.uuid, oVBD))
                                Else
                                    AddError("        Error : The backup will continue with this Disk still Attached")
                                End If
                            End If
                        End If
                    Next
                End If

            Catch ex As Exception
                ' The Try wraps the whole loop, so one failure stops the remaining disks. The
                ' records gathered so far are still returned and the export goes on.
                AddError(ex.Message)
                AddError("The backup will continue with this Disk still Attached")
                ' We do not throw here. Allow the backup to continue with a failed Detachment
            End Try

            Return oVDIDetachmentRecords
        End Function

        ''' <summary>
        ''' Each record's VBD has already been destroyed, but the kept VBD record still holds its
        ''' VDI ref, and that VDI is what gets deleted here. Returns True when at least one VDI was
        ''' destroyed and False for an empty list.
        ''' </summary>
        Private Function DestroySnapshotDetachedVDIs(ByVal lstDetachments As List(Of VDIDetachmentRecord)) As Boolean
            Dim bResult As Boolean

            Try
                If (lstDetachments.Count > 0) Then
                    RaiseUpdate("Removing Detached Disks...", True)

                    For Each oDetachedVDI As VDIDetachmentRecord In lstDetachments
                        ' currently_attached comes from the VBD record read in DetachVDIs before
                        ' any unplug. Any disk attached at that moment is therefore skipped here,
                        ' even if the unplug then succeeded.
                        If (oDetachedVDI.VBD.currently_attached) Then
                            AddError("A currently attached VBD was found in the Detachment List. This is an error and it will be skipped.")
                        Else
                            VDI.destroy(m_oSession, oDetachedVDI.VBD.VDI)
                            bResult = True
                        End If
                    Next
                End If

            Catch ex As Exception
                ' A failure stops the loop for the remaining records. The export continues, and
                ' the log points to leftover storage.
                AddError(ex.Message)
                AddError("This VDI will left on your Storage Device. You may need to manually remove it.")
                ' We do not throw here. Allow the backup to continue with a failed Detachment
            End Try

            Return bResult
        End Function

        ''' <summary>
        ''' Recreates a VBD for each record on the machine named by VM_UUID, and plugs it only if
        ''' that machine is running at that moment. The return value follows the last record: a
        ''' failed create leaves it unchanged and each plug result overwrites it. So with two
        ''' records, where the first plug fails and the second succeeds, True is returned. An empty
        ''' list returns True.
        ''' </summary>
        Private Function AttachVDIs(ByVal lstDetachments As List(Of VDIDetachmentRecord)) As Boolean
            Dim bResult As Boolean

            Try
                If (lstDetachments.Count > 0) Then
                    RaiseUpdate("Attaching Disks...", True)

                    For Each oDetachedVDI As VDIDetachmentRecord In lstDetachments
                        Dim eVMPowerState As vm_power_state = VM.get_power_state(m_oSession, oDetachedVDI.VM_Ref)

                        AddInfo("Attaching Disk")
                        AddInfo("           VDI : " & oDetachedVDI.VDI_UUID)
                        AddInfo("           Dev : " & oDetachedVDI.VBD.userdevice)

                        AddInfo("        Action : Creating VBD")
                        ' xe vbd-create prints the new VBD's UUID, which is read from Result and
                        ' passed to vbd-plug below.
                        Dim oCreateResult As SshCommand = RunSSHCommand(FailedCommandAction.Exception,
                                                                        "xe vbd-create vm-uuid={0} device={1} vdi-uuid={2} type={3} mode={4}",
                                                                        {oDetachedVDI.VM_UUID, oDetachedVDI.VBD.userdevice, oDetachedVDI.VDI_UUID,
                                                                         oDetachedVDI.VBD.type.ToString, oDetachedVDI.VBD.mode.ToString})
                        If (oCreateResult.ExitStatus = 0) Then
                            If (eVMPowerState = vm_power_state.Running) Then
                                AddInfo("           VBD : " & oCreateResult.Result)
                                AddInfo("        Action : Plugging VBD")
                                Dim oPlugResult As SshCommand = RunSSHCommand(FailedCommandAction.Exception,
                                                                              "xe vbd-plug uuid={0}",
                                                                               New String() {oCreateResult.Result})
                                bResult = (oPlugResult.ExitStatus = 0)
                            Else
                                bResult = True
                            End If
                        End If
                    Next

                    Return bResult
                End If

                Return True
            Catch ex As Exception
                ' We throw here. If we cannot Re-Attach the original VMs disks then the backup is a fail
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Ejects any disc first, then takes the kind of snapshot set on the job. A XenAPI failure
        ''' or an unlisted type leaves the reference empty and falls back to a plain disk snapshot.
        ''' The fallback call is outside the Try, so if it also fails the exception reaches the
        ''' caller. Returns an info object marked as a snapshot, or Nothing if no reference came
        ''' back.
        ''' </summary>
        Protected Function GenerateSnaphot(ByVal oVM As VM, _
                                           ByVal sSnapshotName As String) As VMOrSnapshotInfo
            Dim sSnapshotReference As String = Nothing
            Dim oVMOrSnapshotInfo As VMOrSnapshotInfo = Nothing

            RaiseUpdate("Creating Snapshot...", True)
            AddInfo("Creating Snapshot with name [" & sSnapshotName & "]")

            ' Eject any CD/DVD attachments before the Snapshot is taken
            Dim sResults As String = m_oSSHClient.RunCommand(String.Format(" xe vm-cd-eject uuid={0}", VM.get_uuid(m_oSession, oVM.opaque_ref))).Error
            ' Only a non-empty error stream from the eject counts as a failure, and it only raises
            ' a warning, so the snapshot still goes ahead.
            If sResults <> "" Then
                AddWarning("Failed to Eject CD/DVD attachments")
            End If

            Try
                Select Case m_oJob.VMs.SnapshotType
                    Case VMSettings.eSnapshotType.Disks
                        sSnapshotReference = VM.snapshot(m_oSession, oVM.opaque_ref, sSnapshotName)
                    Case VMSettings.eSnapshotType.DisksWithQuiesce
                        sSnapshotReference = VM.snapshot_with_quiesce(m_oSession, oVM.opaque_ref, sSnapshotName)
                    Case VMSettings.eSnapshotType.DiskAndMemory
                        ' A checkpoint also captures memory; a failure here is caught like the
                        ' other kinds.
                        sSnapshotReference = VM.checkpoint(m_oSession, oVM.opaque_ref, sSnapshotName)
                End Select
            Catch ex As XenAPI.Failure
                AddWarning("Failed to create the required snapshot. Details : " & ex.Message)
                ' do nothing, just leave Reference as nothing
            End Try

            ' ****************************************************************************
            ' If the Snapshot Reference is Null, then we simply try again with a normal
            ' ****************************************************************************
            If (String.IsNullOrEmpty(sSnapshotReference)) Then
                ' Reached after a caught failure, and also for a snapshot type not handled above.
                sSnapshotReference = VM.snapshot(m_oSession, oVM.opaque_ref, sSnapshotName)
                AddWarning("Snapshot creation was successful with a standard 'Disk Only' Snapshot")
            End If

            ' ****************************************************************************
            ' Grab the UUID of the Snapshot at this point and return the whole deal back
            ' ****************************************************************************
            If (Not String.IsNullOrEmpty(sSnapshotReference)) Then
                ' The snapshot's own UUID is read back from the new reference, and the info is
                ' built with IsSnapshot True.
                Dim sSnapshotUUID As String = VM.get_uuid(m_oSession, sSnapshotReference)
                oVMOrSnapshotInfo = New VMOrSnapshotInfo(sSnapshotName, oVM.name_label, sSnapshotReference, sSnapshotUUID, True)
            End If

            Return oVMOrSnapshotInfo
        End Function

        Protected Sub RaiseVMProgress(ByVal e As ProgressStatistic)
            ' Reports progress under the current machine's name, so m_oVM must be set.
            RaiseVMProgress(m_oVM.name_label, e)
        End Sub

        ''' <summary>
        ''' Builds a transfer statistic that estimates from the current byte rate. Its handlers log
        ''' the start and finish and forward each progress change to RaiseVMProgress. With
        ''' bStartStats True, a zero-byte progress call is made before the object is returned.
        ''' </summary>
        Protected Function CreateProgressStats(ByVal fLengthGetter As ProgressStatistic.StreamLengthGetter_Delegate,
                                               ByVal bStartStats As Boolean) As ProgressStatistic
            Dim oStatistic As New ProgressStatistic(fLengthGetter) With {
                .UsedEstimatingMethod = ProgressStatistic.EstimatingMethod.CurrentBytesPerSecond}

            AddHandler oStatistic.Started, Sub(sender, e)
                                               ' Statistics Generation
                                               AddInfo("Starting transfer of [" & m_sMachine & "]")
                                               RaiseUpdate("Transferring...", False)
                                               RaiseVMProgress(e.ProgressStatistic)
                                           End Sub

            AddHandler oStatistic.Finished, Sub(sender, e)
                                                AddInfo(String.Format("Transfer complete. Rate {0:N0} Bytes/Second", General.ReduceBytes(oStatistic.AverageBytesPerSecond)))
                                                RaiseUpdate("Transfer complete", False)
                                            End Sub

            AddHandler oStatistic.ProgressChanged, Sub(sender, e)
                                                       RaiseVMProgress(e.ProgressStatistic)
                                                   End Sub

            If (bStartStats) Then
                oStatistic.ProgressChange(0, 0, Nothing)
            End If

            Return oStatistic
        End Function

        ''' <summary>
        ''' Undoes PrepareMachineForExport for the info it returned; nothing happens when Ref is
        ''' Nothing. For a snapshot, power was already restored during preparation, so only disks
        ''' removed from the real machine are reattached before the snapshot and its storage are
        ''' removed. For the machine itself, the name is restored and disks are reattached before
        ''' any power change, so a restart sees them. The pre-action is undone only if it changed
        ''' the state.
        ''' </summary>
        Protected Sub CleanUpExportBasedJob(oSourceVM As VM,
                                            oVMOrSnapInfo As VMOrSnapshotInfo)
            If (Not oVMOrSnapInfo.Ref Is Nothing) Then
                If (oVMOrSnapInfo.IsSnapshot) Then
                    ' When detachment ran on the snapshot, the real machine was never changed, so
                    ' reattaching is needed only in the before-snapshot mode.
                    If (m_oVMInfo.ExcludeBeforeSnapshot) Then
                        AttachVDIs(m_lstDetachedVDIs)
                    End If

                    RaiseUpdate("Removing Snapshot of [" & oVMOrSnapInfo.OriginalName & "]", True)
                    KillVMAndStorage(m_oSSHClient, oVMOrSnapInfo, False, False)
                Else
                    VM.set_name_label(m_oSession, oVMOrSnapInfo.Ref, oVMOrSnapInfo.OriginalName)
                    ' The list may come from either detachment branch in PrepareMachineForExport,
                    ' since both keep real-machine records when no snapshot was made.
                    AttachVDIs(m_lstDetachedVDIs)
                    If oVMOrSnapInfo.PreProcessingState <> oVMOrSnapInfo.PostProcessingState Then
                        UnPerformPreAction(oVMOrSnapInfo.Ref, m_oJob.VMs.VMActionBeforeSnapshotting)
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Sets the shared per-machine state and runs ProcessVM as a preferred run. It runs
        ''' ProcessVM again as an alternate run when the first run fails, there is no abort and a
        ''' fallback exists. The success flag is sticky: a failure returns False, while a success
        ''' returns the incoming state. Example: machine 1 fails, giving False; machine 2 succeeds
        ''' but returns the False it was given.
        ''' </summary>
        Private Function InternalProcessVM(ByVal oVMInfo As VMInfo,
                                           ByVal oSW As Stopwatch,
                                           ByVal bCurrentSuccessState As Boolean) As Boolean
            Dim bSuccess As Boolean

            Try
                m_oVMInfo = oVMInfo

                ' *****************************************************************************************************************************************************
                ' Get Record for the current VM
                ' *****************************************************************************************************************************************************
                Dim oVMRef As XenRef(Of VM) = VM.get_by_uuid(m_oSession, oVMInfo.UUID)
                m_oVM = VM.get_record(m_oSession, oVMRef)
                ' The record from get_record is given its ref here, so code that receives m_oVM
                ' can make XenAPI calls with it, as PrepareMachineForExport does with
                ' oVM.opaque_ref.
                m_oVM.opaque_ref = oVMRef
                m_sMachine = m_oVM.name_label
                ' A fresh list for each machine keeps one machine's detached disks from being
                ' reattached to the next.
                m_lstDetachedVDIs = New List(Of VDIDetachmentRecord)

                ' *****************************************************************************************************************************************************
                ' Mark the Start of the VM Processing AFTER we have Recorded the VM data from the API 
                ' (understand that the API might return a null reference if the VM has Cloned or deleted since
                ' our list was generated
                ' *****************************************************************************************************************************************************
                RaiseVMStarted(oVMInfo.UUID, m_sMachine)

                AddInfo("= Attempting preferred processing Run")
                AddInfo("= ----------------------------------------------------------")
                Dim bResult As Boolean = ProcessVM(oSW, True)
                If (Not Abort) Then
                    ' **********************************************************************************************************
                    ' If the Preferred Run was not successful, and there is a "secondary" processing method, 
                    ' then attempt the secondary
                    ' **********************************************************************************************************
                    If (Not bResult AndAlso HasFallbackProcessing) Then
                        AddInfo("= Attempting alternate processing Run")
                        AddInfo("= ----------------------------------------------------------")
                        bResult = ProcessVM(oSW, False)
                    End If
                End If

                If (Not bResult) Then
                    bSuccess = False
                Else
                    bSuccess = bCurrentSuccessState     ' Set the state of the current job to whatever the Source indicates thus far
                End If

            Catch ex As Exception
                AddException(ex)
                AddError("This VM Job could not be executed. Check previous Error messages.")
                bSuccess = False
            Finally
                ' Runs even when the lookup above threw, so a complete event can be raised for a
                ' machine whose start event never was.
                RaiseVMComplete(oVMInfo.UUID, oSW.Elapsed, bSuccess)
                ' Resets the name used by the log and progress handlers once the machine is done.
                m_sMachine = "N/A"
            End Try

            Return bSuccess
        End Function

        Public Shared Function GetFilterText(ByVal sFilter As String) As String
            ' A filter with its own wildcard is used as written; otherwise it is wrapped so it
            ' matches anywhere, e.g. web becomes *web*. The result is a Like pattern, so
            ' characters such as #, [ and ] keep their Like meaning.
            If (sFilter.Contains("*") OrElse sFilter.Contains("?")) Then
                Return sFilter
            End If

            Return "*" + sFilter + "*"
        End Function

        Public Shared Function IsFilterMatch(ByVal sFilter As String,
                                              ByVal sDisplayName As String,
                                              ByVal sDecsription As String,
                                              ByVal asTags As String()) As Boolean
            Dim sCheckFilter As String = GetFilterText(sFilter)

            ' Both sides are lowered, so matching ignores case. A machine matches if its name, its
            ' description or any of its tags fits. Example: the filter Web matches the name
            ' prod-web-01 through the pattern *web*.
            Return (sDisplayName.ToLower Like sCheckFilter.ToLower OrElse
                   sDecsription.ToLower Like sCheckFilter.ToLower OrElse
                   asTags.Any(Function(tag) tag.ToLower Like sCheckFilter.ToLower))
        End Function

        Private Function IsFilterMatch(ByVal sFilter As String, _
                                       ByVal oVM As VM) As Boolean
            ' Feeds the VM record's name, description and tags to the shared overload.
            Return IsFilterMatch(sFilter, oVM.name_label, oVM.name_description, oVM.tags)
        End Function

        ''' <summary>
        ''' Builds the machine list, processes the machines one at a time with a fresh stopwatch
        ''' each, and returns the sticky success flag threaded through InternalProcessVM. An abort
        ''' is checked after each machine, so the one in progress always finishes first. Exceptions
        ''' are rethrown, but PostInternalProcessJob still runs in Finally.
        ''' </summary>
        Protected Overrides Function InternalProcessJob() As Boolean
            Dim bResult As Boolean = True
            Dim iCount As Integer
            Dim oSW As New Stopwatch
            Dim oVMList As New List(Of VMInfo)

            Try
                AddInfo("")
                AddInfo("************************************************************************************************************************")
                PreInternalProcessJob()

                If (m_oJob.VMs.UseDynamicFilter) Then
                    AddInfo("Finding VMs based on Dynamic Filter : " & m_oJob.VMs.DynamicFilter)

                    ' *****************************************************************************************
                    ' Build the local list from all VMs matching the filter
                    ' *****************************************************************************************
                    For Each oVM As KeyValuePair(Of XenRef(Of VM), VM) In VM.get_all_records(m_oSession)
                        ' Snapshots, templates and the control domain are left out, so only
                        ' ordinary machines can match.
                        If (Not oVM.Value.is_a_snapshot AndAlso
                            Not oVM.Value.is_a_template AndAlso
                            Not oVM.Value.is_control_domain) Then
                            If (IsFilterMatch(m_oJob.VMs.DynamicFilter, oVM.Value)) Then
                                ' These entries carry only a name and a UUID. MarkVDIs and
                                ' DetachVDIs look their settings up in IncludedVMs, so a filtered
                                ' machine not also listed there has no disks excluded.
                                oVMList.Add(New VMInfo() With {
                                            .DisplayName = oVM.Value.name_label,
                                            .UUID = oVM.Value.uuid})
                            End If
                        End If
                    Next
                Else
                    ' *****************************************************************************************
                    ' Build the local list from the included VMs
                    ' *****************************************************************************************
                    oVMList.AddRange(m_oJob.VMs.IncludedVMs)
                End If

                AddInfo("* Starting " & ActionVerb & " of " & oVMList.Count & " machine(s) from [" & m_oJob.SourceServer.ServerAddress & ":" & m_oJob.SourceServer.Port & "] to " & DestinationDisplayName & ".")

                ' *****************************************************************************************
                ' Iterate through the VM List
                ' *****************************************************************************************
                For Each oVMInfo As VMInfo In oVMList
                    AddInfo("")
                    AddInfo("===================================================================================")
                    AddInfo(String.Format("= Starting {0} {1} of {2} [{3}]", ActionVerb, iCount + 1, oVMList.Count, oVMInfo.DisplayName))

                    oSW = Stopwatch.StartNew
                    ' bResult is passed in and taken back, so one failure stays in effect for the
                    ' rest of the job.
                    bResult = InternalProcessVM(oVMInfo, oSW, bResult)

                    iCount += 1
                    ' Integer divided by Integer with / gives a Double in Visual Basic, so after 1
                    ' of 4 machines this reports 0.25. Inside the loop the count is at least 1, so
                    ' there is no division by zero.
                    RaiseProgress(iCount / oVMList.Count)

                    oSW.Stop()
                    AddInfo(String.Format("= Completed {0} {1} of {2} [{3}].  Duration {4}", ActionVerb, iCount, oVMList.Count, oVMInfo.DisplayName, General.ReduceTime(oSW.Elapsed)))
                    AddInfo("===================================================================================")

                    If (Abort) Then
                        Exit For
                    End If
                Next

                RaiseUpdate("Complete", False)

            Catch ex As Exception
                Throw ex
            Finally
                PostInternalProcessJob()
                AddInfo("* Complete " & ActionVerb & " process. Duration : " & General.ReduceTime(m_swJob.Elapsed))
                AddInfo("************************************************************************************************************************")
            End Try

            Return bResult
        End Function
    End Class
End Namespace
