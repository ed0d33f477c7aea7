Imports Obmeno.Core.Jobs
Imports XenAPI
Imports Renci.SshNet
Imports System.Threading

Namespace Obmeno.Core

    ''' <summary>
    ''' Takes a snapshot of the VM in place, with no export and no power-state change, then trims
    ''' this job's snapshots down to the retention count.
    ''' </summary>
    Public Class SnapshotVMProcessor
        Inherits BaseVMExportProcessor

#Region "Member Variables"

        ''' <summary>
        ''' Retention only considers snapshot names that start with this text, compared
        ''' case-insensitively.
        ''' </summary>
        Private Const SUFFIX As String = "Obmeno-"
        ''' <summary>
        ''' Format is the prefix, the job's UniqueID, then "|" and the generated name. Retention
        ''' also requires a "#" in the name, so snapshots whose names lack one are never purged.
        ''' </summary>
        Private Const SNAPSHOTNAMEMASK As String = "{0}{1}|{2}"

#End Region

#Region "Constructor"

        Public Sub New(ByVal oJob As ObmenoJob, _
                       ByVal oVMInfo As VMInfo, _
                       ByVal oSession As Session, _
                       ByVal oSSHClient As SshClient, _
                       ByVal cancellationToken As CancellationToken)

            MyBase.New(oJob, oVMInfo, oSession, oSSHClient, cancellationToken)

        End Sub

#End Region

#Region "BaseVMProcessor"

        Protected Overrides ReadOnly Property ActionVerb() As String
            Get
                Return "Snapshot"
            End Get
        End Property

        Protected Overrides ReadOnly Property DestinationDisplayName() As String
            Get
                Return "Snapshot"
            End Get
        End Property

        Protected Overrides Sub PerformPreVMProcessingTasks(ByVal oObmenoFI As ObmenoFileInfo)
            ' No Op

        End Sub

        Protected Overrides Sub PerformPostVMProcessingTasks(ByVal oObmenoFI As ObmenoFileInfo)
            ' No Op

        End Sub

        ''' <summary>
        ''' Create a Snapshot of the VM and apply the snapshot retention count
        ''' </summary>
        ''' <remarks></remarks>
        Protected Overrides Sub InternalProcessVM()

            ' Exceptions are logged and not rethrown, so a failed snapshot does not stop the
            ' caller.
            Try
                '------------------------------------------------------------------------
                RaiseVMAction("Getting Information...", True)

                ' Build the Snapshot name from the Job and the Machine
                Dim sSnapShotName As String = String.Format(SNAPSHOTNAMEMASK, SUFFIX, Me.m_oJob.UniqueID,
                                                            ObmenoFileInfo.GenerateSnapshotName(Me.m_oVMStatus.MachineName))

                ' Pre Retention - purge most to correct count before Snapshot
                If Me.m_oJob.Backup.ApplyRetentionFirst Then
                    ' Purges with a tolerance of 1. With a retention of 5 and 7 existing
                    ' snapshots, 3 are removed, leaving 4, and the new snapshot brings the total
                    ' back to 5.
                    Me.EnforceSnapshotRetentionPeriods(Me.m_oVMStatus.MachineName, Me.m_oVM.opaque_ref, sSnapShotName, True)
                End If

                ' Create the Actual Snapshot
                Dim oVMOrSnapInfo As VMOrSnapshotInfo = Me.GenerateSnaphot(Me.m_oVM, sSnapShotName)

                ' Purge the Snapshots that we retain down to the number specified
                If oVMOrSnapInfo IsNot Nothing Then
                    ' Runs only when a snapshot was created. If pre-retention already ran, this
                    ' pass normally removes nothing.
                    EnforceSnapshotRetentionPeriods(Me.m_oVMStatus.MachineName, Me.m_oVM.opaque_ref, sSnapShotName, False)
                End If

            Catch ex As Exception
                LogException(ex)

            End Try

        End Sub

#End Region

#Region "Snapshot Retention Period Management"

        ''' <summary>
        ''' Counts snapshots of this VM that carry the prefix, this job's UniqueID and a "#". It
        ''' deletes the oldest by snapshot_time until the count is at most the retention count minus
        ''' the tolerance, and returns the number deleted.
        ''' </summary>
        Private Function EnforceSnapshotRetentionPeriods(ByVal sMachineName As String, ByVal oVMRef As String, ByVal sSnapShotName As String, ByVal bIsPreRetention As Boolean) As Integer

            Dim iSnapshotsPurged As Integer = 0

            Dim oSnapshotDict As New Dictionary(Of VMOrSnapshotInfo, DateTime)

            ' Before a new snapshot is taken, keep one less than the retention
            ' count so that the new snapshot brings it back to the retention count.
            Dim iTolerance As Integer = 0

            LogInfo(String.Format("Enforcing Snapshot retention [Pre-Retention = {0}]", bIsPreRetention))

            LogInfo("Finding all Obmeno snapshots.")

            If bIsPreRetention = True Then
                iTolerance = 1
            End If

            ' Find the snapshots of this VM that were created by this Job
            Dim lstOurSnapshotRefs As List(Of XenRef(Of VM)) = VM.get_snapshots(Me.m_oSession, oVMRef)

            For Each oSnapshot As XenRef(Of VM) In lstOurSnapshotRefs

                Dim oVM As VM = XenAPI.VM.get_record(Me.m_oSession, oSnapshot)
                If oVM.is_a_snapshot AndAlso _
                   oVM.name_label.ToLower.StartsWith(SUFFIX.ToLower) AndAlso _
                   oVM.name_label.Contains(Me.m_oJob.UniqueID) AndAlso _
                   oVM.name_label.Contains("#") Then

                    ' Snapshot from Obmeno - conforms to mask
                    Dim oVMOrSnapInfo As New VMOrSnapshotInfo(sSnapShotName, sMachineName, oVMRef, oVM.uuid, True)
                    ' Name and ref are the same for every entry, so only the uuid and
                    ' snapshot_time differ. Each key is a new instance, so Add never meets a
                    ' duplicate.
                    oSnapshotDict.Add(oVMOrSnapInfo, oVM.snapshot_time)

                End If
            Next

            Dim iCurrentSnapshotCount As Integer = oSnapshotDict.Count
            ' With a retention of 3 after the snapshot (tolerance 0) and 5 snapshots found, 2 are
            ' purged.
            Dim iMaxAcceptableCount As Integer? = Me.m_oJob.Backup.RetentionCount - iTolerance
            Dim iSnapshotsToPurge As Integer = iCurrentSnapshotCount - iMaxAcceptableCount

            ' Delete the oldest to reach the acceptable snapshot count; a retention count of 0 (or
            ' none) keeps every snapshot.
            If iSnapshotsToPurge > 0 AndAlso Me.m_oJob.Backup.RetentionCount > 0 Then
                RaiseVMAction("Removing " & iSnapshotsToPurge & " old Snapshots...", True)

                ' Sorted ascending, so index 0 is the oldest snapshot.
                Dim oOrderedSnapshots As IEnumerable(Of VMOrSnapshotInfo) = From oKVP In oSnapshotDict
                                                                            Order By oKVP.Value Ascending
                                                                            Select oKVP.Key

                ' Runs exactly iSnapshotsToPurge times, taking the next oldest by index on each
                ' pass.
                Do While iSnapshotsToPurge <> iSnapshotsPurged

                    ' Kill the VM
                    KillVMAndStorage(Me.m_oSSHClient, oOrderedSnapshots.ElementAtOrDefault(iSnapshotsPurged), False, True)
                    iSnapshotsPurged += 1

                Loop

            Else
                LogInfo("Clean up not required. Only " & oSnapshotDict.Count & " snapshots were found, " & Me.m_oJob.Backup.RetentionCount & " are allowed.")
            End If

            LogInfo("Snapshot retention completed. Removed " & iSnapshotsPurged & " snapshots.")

            Return iSnapshotsPurged

        End Function

#End Region

    End Class

End Namespace
