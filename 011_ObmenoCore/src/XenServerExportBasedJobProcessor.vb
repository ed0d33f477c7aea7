' Runs an export-style job over a list of XenServer VMs. InternalProcessJob picks the VM UUIDs,
' either by matching names against a wildcard filter or from a fixed list, and passes each one to
' InternalProcessVM. That method loads the VM into the shared fields m_oVMRef and m_oVM and then
' calls the subclass's ProcessVM. PrepareMachineForExport changes the power state and either
' snapshots the VM or uses it directly. CleanUpExportBasedJob takes the returned info and deletes
' the snapshot, or restores the VM's name and power state. PreInternalProcessJob runs before the
' loop, and PostInternalProcessJob runs in a Finally after it.
Imports System
Imports System.Collections.Generic
Imports System.Diagnostics
Imports Renci.SshNet
Imports System.Timers
Imports Melvevan.Libraries.VelviTia
Imports XenAPI

Public MustInherit Class XenServerExportBasedJobProcessor
    Inherits XenServerJobProcessor

#Region "Variables"
    Protected m_oTmrProgress as Timer

#End Region


    ''' <summary>
    ''' Maps the chosen action to the matching Safe* call on the current session and returns that
    ''' call's result. None counts as success, and any value outside these cases returns False.
    ''' </summary>
    Protected Function PerformPreAction (ByVal oVMRef As XenRef(Of VM), ByVal ePreAction As BaseExportBasedJob.eVMActionBeforeSnapshotting) As Boolean
        Dim bValue As Boolean

        RaiseUpdate("Changing Power State...", True)

        Select Case ePreAction
            Case BaseExportBasedJob.eVMActionBeforeSnapshotting.Pause
                bValue = SafePause(m_oSession, oVMRef)
            Case BaseExportBasedJob.eVMActionBeforeSnapshotting.ShutDown
                bValue = SafeShutdown(m_oSession, oVMRef, False)
            Case BaseExportBasedJob.eVMActionBeforeSnapshotting.ShutDownWithForce
                bValue = SafeShutdown(m_oSession, oVMRef, True)
            Case BaseExportBasedJob.eVMActionBeforeSnapshotting.Suspend
                bValue = SafeSuspend(m_oSession, oVMRef)
            Case BaseExportBasedJob.eVMActionBeforeSnapshotting.None
                bValue = True
        End Select

        Return bValue
    End Function

    ''' <summary>
    ''' Reverses PerformPreAction for the same action value. Both shutdown variants are undone by
    ''' starting the VM, Suspend by resuming it and Pause by unpausing it.
    ''' </summary>
    Protected Function UnPerformPreAction(ByVal oVMRef As XenRef(Of VM), ByVal ePreAction As BaseExportBasedJob.eVMActionBeforeSnapshotting) As Boolean
        Dim bValue As Boolean

        RaiseUpdate("Restoring Power State...", True)

        Select Case ePreAction
            Case BaseExportBasedJob.eVMActionBeforeSnapshotting.Pause
                bValue = SafeUnpause(m_oSession, oVMRef, False)
            Case BaseExportBasedJob.eVMActionBeforeSnapshotting.ShutDown, _
                BaseExportBasedJob.eVMActionBeforeSnapshotting.ShutDownWithForce
                bValue = SafeStart(m_oSession, oVMRef, False)
            Case BaseExportBasedJob.eVMActionBeforeSnapshotting.Suspend
                bValue = SafeResume(m_oSession, oVMRef, False)
            Case BaseExportBasedJob.eVMActionBeforeSnapshotting.None
                bValue = True
        End Select

        Return bValue
    End Function

    ''' <summary>
    ''' DirectCast throws InvalidCastException if m_oJob is not a BaseExportBasedJob.
    ''' </summary>
    Private Function ExportBasedJob() As BaseExportBasedJob
        Return DirectCast(m_oJob, BaseExportBasedJob)
    End Function

    ''' <summary>
    ''' Applies up to two power actions. VMActionBeforeProcessing always runs first.
    ''' VMActionBeforeSnapshotting runs only when the VM still needs a snapshot. The states recorded
    ''' before and after the first action let CleanUpExportBasedJob decide whether to undo it.
    ''' </summary>
    Protected Function PrepareMachineForExport(ByVal oVMRef As XenRef(Of VM), ByVal sMachine As String, ByVal sVMOrSnapshotName As String) As VMOrSnapshotInfo
        Dim bCantSnap As Boolean
        Dim oCurrState As vm_power_state
        Dim oRetVal As New VMOrSnapshotInfo

        oRetVal.OriginalName = VM.get_name_label(m_oSession, oVMRef)
        oRetVal.PreProcessingState = VM.get_power_state(m_oSession, oVMRef)

        PerformPreAction(oVMRef, ExportBasedJob.VMActionBeforeProcessing)
        oRetVal.PostProcessingState = VM.get_power_state(m_oSession, oVMRef)

        ' A halted, suspended or paused VM is exported as it stands. Any other state, such as
        ' Running, goes through a snapshot.
        Select Case oRetVal.PostProcessingState
            Case vm_power_state.Halted, vm_power_state.Suspended, vm_power_state.Paused
                bCantSnap = True
        End Select

        'no snapshot required.
        If bCantSnap Then
            oRetVal.Ref = oVMRef
            oRetVal.UUID = VM.get_uuid(m_oSession, oVMRef)
            oRetVal.IsSnapshot = False
            ' The live VM takes the export name for now. CleanUpExportBasedJob renames it back to
            ' OriginalName.
            VM.set_name_label(m_oSession, oVMRef, sVMOrSnapshotName)

            AddInfo("The machine was in a state that did not require a snapshot.")
        Else
            ' The state is read before and after the snapshotting action, so the Finally block
            ' undoes that action only if it changed something. For example, Pause on a running VM
            ' moves it from Running to Paused, and it is unpaused even if the snapshot throws.
            ' With None the two states match and nothing is undone.
            oCurrState = VM.get_power_state(m_oSession, oVMRef)
            PerformPreAction(oVMRef, ExportBasedJob.VMActionBeforeSnapshotting)
            Dim oNewStat As vm_power_state = VM.get_power_state(m_oSession, oVMRef)
            Try
                oRetVal = GenerateSnaphot(oVMRef, sMachine, sVMOrSnapshotName)

                VM.set_is_a_template(m_oSession, oRetVal.Ref, False)
            Finally
                If oCurrState <> oNewStat Then
                    UnPerformPreAction(oVMRef, ExportBasedJob.VMActionBeforeSnapshotting)
                End If
            End Try
        End If

        Return oRetVal
    End Function

    ''' <summary>
    ''' Ejects CD/DVD media over SSH, then takes the snapshot kind set by the job's SnapshotType.
    ''' Disks-with-quiesce and disk-and-memory fall back to a plain disk snapshot when they fail.
    ''' The fallback call is not guarded, so its own failure reaches the caller.
    ''' </summary>
    Protected Function GenerateSnaphot(ByVal oVMRef As XenRef(Of VM), ByVal sMachine As String, ByVal sSnapshotName As String) As VMOrSnapshotInfo
        Dim oRetVal As New VMOrSnapshotInfo

        RaiseUpdate("Creating Snapshot...", True)
        AddInfo("Creating Snapshot with name [" & sSnapshotName & "]")

        ' /* This call will eject all CD/DVD attachments */
        Dim oResult = m_oSSHClient.RunCommand(String.Format(" xe vm-cd-eject uuid={0}", VM.get_uuid(m_oSession, oVMRef)))
        ' Any text on the command's error output counts as failure, but it only logs a warning and
        ' the snapshot still goes ahead.
        If Not oResult.Error = "" Then
            AddWarning("Failed to Eject CD/DVD attachments")
        End If

        Try
            Select Case m_oJob.SnapshotType
                Case BaseJob.eSnapshotType.Disks
                    oRetVal.Ref = VM.snapshot(m_oSession, oVMRef, sSnapshotName)
                Case BaseJob.eSnapshotType.DisksWithQuiesce
                    oRetVal.Ref = VM.snapshot_with_quiesce(m_oSession, oVMRef, sSnapshotName)
                Case BaseJob.eSnapshotType.DiskAndMemory
                    oRetVal.Ref = VM.checkpoint(m_oSession, oVMRef, sSnapshotName)
            End Select
        Catch ex As Failure
            AddWarning("Failed to create the required snapshot. Details : " & ex.Message)
        End Try

        ' Covers both a caught Failure and a SnapshotType value that matched no case, since either
        ' one leaves Ref as Nothing.
        If IsNothing(oRetVal.Ref) Then
            oRetVal.Ref = VM.snapshot(m_oSession, oVMRef, sSnapshotName)
            AddWarning("Snapshot creation was successful with a standard 'Disk Only' Snapshot")
        End If

        ' The UUID is read from the new snapshot's record, not the source VM's. OriginalName is
        ' set to the source machine's name, which the cleanup messages show.
        Dim oSnap As VM = VM.get_record(m_oSession, oRetVal.Ref)

        oRetVal.UUID = oSnap.uuid
        oRetVal.IsSnapshot = True
        oRetVal.OriginalName = sMachine

        Return oRetVal
    End Function

    ''' <summary>
    ''' Set per VM by InternalProcessVM before ProcessVM runs. The RaiseVMProgress overloads below
    ''' read m_oVM, so they are valid only while a VM is being processed.
    ''' </summary>
    Protected m_oVMRef As XenRef(Of VM)
    Protected m_oVM As VM

    Protected MustOverride Function ProcessVM(ByVal oSW As Stopwatch) As Boolean
    Protected MustOverride Sub PreInternalProcessJob()
    Protected MustOverride Sub PostInternalProcessJob()

    Protected MustOverride ReadOnly Property DestinationDisplayName As String
    Protected MustOverride ReadOnly Property ActionVerb As String

    Protected Overloads Sub RaiseVMProgress(ByVal e As ProgressStatistic, ByVal ndXenServerPercentage As Nullable(Of Double))
        RaiseVMProgress(m_oVM.uuid, m_oVM.name_label, e, ndXenServerPercentage)
    End Sub

    Protected Overloads Sub RaiseVMProgressBasic(ByVal e As BaseJobProgressEventArgs)
        RaiseVMProgressBasic(m_oVM.uuid, m_oVM.name_label, e)
    End Sub
    ''' <summary>
    ''' Does nothing if Ref is Nothing. A snapshot is deleted along with its storage, and
    ''' reclamation then runs against the source VM if the job asks for it. A VM used directly gets
    ''' its name back, and its processing action is undone only if it changed the state. For
    ''' example, a VM that was Running and then Halted by ShutDown is started again, while one that
    ''' was already Halted is left alone.
    ''' </summary>
    Protected Sub CleanUpExportBasedJob(ByVal oSourceVM As VM, ByVal oVMOrSnapInfo As VMOrSnapshotInfo)
        If Not IsNothing(oVMOrSnapInfo.Ref) Then
            If oVMOrSnapInfo.IsSnapshot Then
                RaiseUpdate("Removing Snapshot of [" & oVMOrSnapInfo.OriginalName & "]", True)
                KillVMAndStorage(oVMOrSnapInfo, False, False)

                If ExportBasedJob.StorageReclaimation Then
                    RunStorageReclaimation(oSourceVM)
                End If
            Else
                VM.set_name_label(m_oSession, oVMOrSnapInfo.Ref, oVMOrSnapInfo.OriginalName)
                If oVMOrSnapInfo.PreProcessingState <> oVMOrSnapInfo.PostProcessingState Then
                    UnPerformPreAction(oVMOrSnapInfo.Ref, ExportBasedJob.VMActionBeforeProcessing)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' ProcessVM is always called, and its result is ANDed with the earlier success flag, so one
    ''' failed VM makes the job's result False. Exceptions are logged and absorbed so the loop moves
    ''' on to the next VM. The Finally block always raises the completion event and resets
    ''' m_sMachine.
    ''' </summary>
    Private Function InternalProcessVM(ByVal sUUID As String, ByVal oSW As Stopwatch, ByVal bCurrentSuccessState As Boolean) As Boolean
        Dim bRetVal As Boolean

        Try
            m_oVMRef = VM.get_by_uuid(m_oSession, sUUID)

            m_oVM = VM.get_record(m_oSession, m_oVMRef)
            m_oVM.opaque_ref = m_oVMRef
            m_sMachine = m_oVM.name_label
            RaiseVMStarted(Me, sUUID, m_sMachine)

            bRetVal = ProcessVM(oSW) AndAlso bCurrentSuccessState

        Catch ex As System.Exception
            AddException(ex)
            AddError("This VM Job could not be executed. Check previous Error messages.")
            bRetVal = False
        Finally

            RaiseVMComplete(Me, sUUID, m_sMachine, oSW.Elapsed, bRetVal)
            m_sMachine = "N/A"
        End Try

        Return bRetVal
    End Function

    ''' <summary>
    ''' A filter that already holds * or ? is passed to Like unchanged. Otherwise it is wrapped so
    ''' it matches anywhere in the name; for example, "web" becomes "*web*" and matches
    ''' "prod-web-01".
    ''' </summary>
    Public Shared function GetFilterText(sFilter as string) as string
        if sFilter.Contains("*") orelse sFilter.Contains("?") then
            return sFilter
        else
            return "*" & sFilter & "*"
        end if
    end function
    Protected Overrides Function InternalProcessJob() As Boolean
        Dim nIdx As Integer
        Dim bRetVal As Boolean = True

        Try

            Dim aryMachines As List(Of String)
            Dim sUUID As String
            Dim swVM As New Stopwatch


            AddInfo("")
            AddInfo("************************************************************************************************************************")


            PreInternalProcessJob()

            '---------------------------------------------------------------------------------------------------------------------------
            if ExportBasedJob.UseDynamicFilter then
                AddInfo("Finding VMs based on Dynamic Filter : " & ExportBasedJob.DynamicFilter)

                Dim vmRecords As Dictionary(Of XenRef(Of VM), VM) = VM.get_all_records(m_oSession)
                ' Only real guest VMs can match: snapshots, templates and the control domain are
                ' excluded before the name is tested. The list holds UUIDs, which
                ' InternalProcessVM resolves again.
                aryMachines = vmRecords.Where(Function(kvp) kvp.Value.is_a_snapshot = False AndAlso kvp.Value.is_a_template = False AndAlso kvp.Value.is_control_domain = False AndAlso kvp.Value.name_label Like GetFilterText(ExportBasedJob.DynamicFilter)).[Select](Function(kvp) kvp.Value.uuid).ToList
            else
                aryMachines = ExportBasedJob.IncludedMachineUUIDs
            end if

            AddInfo("* Starting " & ActionVerb & " of " & aryMachines.Count & " machine(s) from [" & m_oJob.ServerAddress & ":" & m_oJob.Port & "] to " & DestinationDisplayName & ".")

            For Each sUUID In aryMachines
                AddInfo("")
                AddInfo("===================================================================================")
                AddInfo("= Starting " & ActionVerb & " " & nIdx + 1 & " of " & aryMachines.Count)
                swVM = Stopwatch.StartNew()
                ' The running success flag is passed in and returned, so it builds up across all
                ' VMs.
                bRetVal = InternalProcessVM(sUUID, swVM, bRetVal)
                nIdx += 1
                ' Progress is the fraction of VMs done; for example, the second of four reports
                ' 0.5.
                RaiseProgress(CDbl(nIdx) / aryMachines.Count)
                swVM.Stop()
                AddInfo("= Completed " & ActionVerb & " " & nIdx & " of " & aryMachines.Count & ". Duration : " & General.ReduceTime(swVM.Elapsed))
                AddInfo("===================================================================================")
                ' Abort is checked only between VMs, so the VM in progress always finishes first.
                If Abort Then
                    Exit For
                End If
            Next
            RaiseUpdate("Complete", False)
        Catch ex As Exception
            Throw ex
        Finally
            ' Runs even when the loop throws, so the subclass's post-job work always runs.
            PostInternalProcessJob()

            AddInfo("* Complete " + ActionVerb + " process. Duration : " & General.ReduceTime(m_swJob.Elapsed))
            AddInfo("************************************************************************************************************************")
        End Try

        Return bRetVal
    End Function

End Class
