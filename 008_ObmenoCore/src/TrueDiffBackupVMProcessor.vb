' Runs differential backups of a XenServer VM. The first run keeps a "master" snapshot on the host
' and writes its full XVA export to a master zip file. Later runs write the per-disk VHD
' differences against that snapshot into numbered delta zip files. InternalProcessVM looks for an
' existing master snapshot, whose name label encodes job ID, machine name and a timestamp, and
' chooses master or delta work from that. Master and delta files share a set ID, which links
' deltas to their master for numbering and retention. Output goes to a processing file that is
' moved to its final name only on success; Finally blocks delete any leftover processing file.
Imports System.IO
Imports System.Threading
Imports Ionic.Zip
Imports Renci.SshNet
Imports Obmeno.Core.Jobs
Imports Obmeno.Core.ObmenoFiles
Imports XenAPI
Imports Melvevan.Libraries.VelviTia.General
Imports Newtonsoft
Imports Newtonsoft.Json

Namespace Obmeno.Core
    ''' <summary>
    ''' Works with one VM per instance, using the session, SSH client and cancellation token passed
    ''' through to BaseVMExportProcessor; m_oJob.Backup supplies all paths, limits and compression
    ''' settings.
    ''' </summary>
    Public Class TrueDiffBackupVMProcessor
        Inherits BaseVMExportProcessor

        ''' <summary>
        ''' Label the base class uses when reporting what this processor is doing.
        ''' </summary>
        Protected Overrides ReadOnly Property ActionVerb As String
            Get
                Return "Differential Backup"
            End Get
        End Property

        Public Sub New(ByVal oJob As ObmenoJob, ByVal oVMInfo As VMInfo, ByVal oSession As Session, ByVal oSSHClient As SshClient, ByVal cancellationToken As CancellationToken)
            MyBase.New(oJob, oVMInfo, oSession, oSSHClient, cancellationToken)
        End Sub

        ''' <summary>
        ''' Same folder that GetMasterFile, GetDeltaFile, FindNextDelta and EnforceRetention build,
        ''' with path tokens in BackupSubLocation resolved for the current VM and job.
        ''' </summary>
        Protected Overrides ReadOnly Property DestinationDisplayName As String
            Get
                Return Path.Combine( _
                    m_oJob.Backup.BackupLocation, _
                    ObmenoFileInfo.ResolvePathTokens(m_oJob.Backup.BackupSubLocation, m_oVM, m_oJob))
            End Get
        End Property

        ''' <summary>
        ''' Both per-VM hooks are empty overrides; all the work happens in InternalProcessVM.
        ''' </summary>
        Protected Overrides Sub PerformPreVMProcessingTasks(oObmenoFI As ObmenoFileInfo)
            'Do Noting
        End Sub

        Protected Overrides Sub PerformPostVMProcessingTasks(oObmenoFI As ObmenoFileInfo)
            'Do Nothing
        End Sub


        ''' <summary>
        ''' With no usable master snapshot a new set is started, and retention runs either before it
        ''' (counting the set about to be made) or after it (only if the master export succeeded).
        ''' Delta runs never apply retention. Exceptions are logged here and not rethrown.
        ''' </summary>
        Protected Overrides Sub InternalProcessVM()
            Try
                'Differencing
                Dim oMasterSnap As VMOrSnapshotInfo = Me.FindMasterSnapShot
                If oMasterSnap Is Nothing Then
                    If m_oJob.Backup.ApplyRetentionFirst Then
                        EnforceRetention(True)
                    End If
                    If ProcessMaster() = True Then
                        If m_oJob.Backup.ApplyRetentionFirst = False Then
                            EnforceRetention(False)
                        End If
                    End If
                Else
                    ProcessDelta(oMasterSnap)
                End If
            Catch ex As Exception
                ' After a user abort only the message is logged, without exception details.
                If Me.Aborted Then
                    LogError(ex.Message)
                Else
                    LogException(ex)
                    If (ex.InnerException IsNot Nothing) Then LogException(ex.InnerException)
                End If
            End Try
        End Sub


#Region "Master Processing"
        ''' <summary>
        ''' Set identity comes from the current time, so this overload is only for a brand-new
        ''' master; the target folder is created if missing.
        ''' </summary>
        Private Function GetMasterFile(ByVal sNameLabel As String) As TruDiffMasterFile
            Dim sPath As String = ObmenoFileInfo.ResolvePathTokens(m_oJob.Backup.BackupSubLocation, m_oVM, m_oJob)
            Dim sFullPath As String = Path.Combine(m_oJob.Backup.BackupLocation, sPath)
            Directory.CreateDirectory(sFullPath)
            Return New TruDiffMasterFile(sFullPath, sNameLabel, DateTime.Now)
        End Function

        Private Function ProcessMaster() As Boolean
            ' The ten-digit yyMMddHHmm timestamp becomes the last "~" segment of the snapshot
            ' label, which FindMasterSnapShot later sorts on and GetBackupDate reads back.
            Dim sTS As String = DateTime.Now.ToString("yyMMddHHmm")
            Dim sMasterLabel As String = String.Format("OBMENO-MASTER~{0}~{1}~{2}", m_oJob.UniqueID, m_oVMStatus.MachineName, sTS)
            Dim oMasterFile As TruDiffMasterFile = Me.GetMasterFile(m_oVMStatus.MachineName)
            RaiseVMAction("Generating Master Snapshot", True)
            ' True here and in the export call below mark this run as owner of the new snapshot,
            ' so a failed export destroys it and the next run tries a fresh master again.
            Dim oMasterSnap As VMOrSnapshotInfo = PrepareMachineForExport(m_oVM, sMasterLabel, True)
            Return ExportMasterSnapShot(oMasterFile, oMasterSnap, True)
        End Function

        ''' <summary>
        ''' Streams the VM export from the host into a single "xva" entry of a zip at the processing
        ''' path and moves it to the final name on success. Cancelled or failed tasks throw; any
        ''' other status just leaves the result False.
        ''' </summary>
        Private Function ExportMasterSnapShot(ByVal oMasterFile As TruDiffMasterFile, ByVal oMasterSnap As VMOrSnapshotInfo, bIsInControlOfSnapshot As Boolean) As Boolean
            Dim bOK As Boolean
            Try
                RaiseVMAction("Generating Master File [" + oMasterFile.FullFileName + "]", True)
                Dim oExportRes As XenAPI.Task
                Dim sExportURL As String = ServerTools.GetVMExportURL(m_oJob.SourceServer, m_oSession.uuid, oMasterSnap.UUID, m_oJob.VMs.CompressBeforeTransmit)
                ' Disposing the zip stream here finishes the archive before the status check and
                ' the move below.
                Using xDest As Stream = GetZIPStream(oMasterFile.ProcessingFile, "xva")
                    oExportRes = m_oStreamManager.ExportStreamFromURL(m_oSession, sExportURL, xDest)
                End Using
                Select Case oExportRes.status
                    Case task_status_type.cancelled
                        Throw New ApplicationException("User Aborted the Migration at " + DateTime.Now.ToShortDateString + " " + DateTime.Now.ToShortTimeString)
                    Case task_status_type.failure
                        Throw New ApplicationException(String.Join(Environment.NewLine, oExportRes.error_info))
                    Case task_status_type.success
                        If File.Exists(oMasterFile.ProcessingFile) Then
                            File.Move(oMasterFile.ProcessingFile, oMasterFile.FullFileName)
                        End If
                        RaiseVMAction("Download complete.", True)
                        bOK = True
                End Select
            Finally
                ' After a successful move the processing file no longer exists, so only partial
                ' output from a failed export is deleted.
                If File.Exists(oMasterFile.ProcessingFile) Then
                    File.Delete(oMasterFile.ProcessingFile)
                End If
                If Not bOK Then
                    ' A snapshot is destroyed only when this caller created it; ProcessDelta
                    ' passes False so the existing master snapshot survives a failed re-export.
                    If bIsInControlOfSnapshot AndAlso oMasterSnap.IsSnapshot Then
                        KillVMAndStorage(m_oSession, oMasterSnap.Ref, False, False)
                    End If
                End If
            End Try
            Return bOK
        End Function


#End Region

#Region "Delta Processing"
        ''' <summary>
        ''' Keyed by an existing set ID instead of the current time, so the name matches the master
        ''' file written when the set began.
        ''' </summary>
        Private Function GetMasterFile(ByVal sNameLabel As String, ByVal sSetId As String) As TruDiffMasterFile
            Dim sPath As String = ObmenoFileInfo.ResolvePathTokens(m_oJob.Backup.BackupSubLocation, m_oVM, m_oJob)
            Dim sFullPath As String = Path.Combine(m_oJob.Backup.BackupLocation, sPath)
            Directory.CreateDirectory(sFullPath)
            Return New TruDiffMasterFile(sFullPath, sNameLabel, sSetId)
        End Function

        Private Function GetDeltaFile(ByVal sNameLabel As String, ByVal sSetId As String, ByVal iDeltaCount As Integer) As TruDiffDeltaFile
            Dim sPath As String = ObmenoFileInfo.ResolvePathTokens(m_oJob.Backup.BackupSubLocation, m_oVM, m_oJob)
            Dim sFullPath As String = Path.Combine(m_oJob.Backup.BackupLocation, sPath)
            Directory.CreateDirectory(sFullPath)
            Return New TruDiffDeltaFile(sFullPath, sNameLabel, sSetId, iDeltaCount)
        End Function

        ''' <summary>
        ''' Writes one zip per run in which every included disk gets an entry holding its VHD
        ''' difference against the same device in the master snapshot.
        ''' </summary>
        Private Function ProcessDelta(ByVal oMasterSnap As VMOrSnapshotInfo) As Boolean
            Dim bOK As Boolean
            Dim sSetId As String = TruDiffMasterFile.GetSetId(oMasterSnap.SnapshotName)
            Dim oMasterFile As TruDiffMasterFile = Me.GetMasterFile(m_oVMStatus.MachineName, sSetId)
            Dim oDeltaFile As TruDiffDeltaFile = Nothing
            LogInfo("Backup mode is Differential. Starting differential file creation process.")
            ' If the master file has gone from disk, it is rebuilt from the master snapshot that
            ' still exists on the host before the delta is made.
            If Not File.Exists(oMasterFile.FullFileName) Then
                LogWarning("Could not find Master file. This will be recreated from the existing Snapshot.")
                ExportMasterSnapShot(oMasterFile, oMasterSnap, False)
            End If
            Try

                ' Zero-based number within the set, worked out from the delta files already on
                ' disk.
                Dim iDelta As Integer = FindNextDelta(sSetId)
                oDeltaFile = Me.GetDeltaFile(m_oVMStatus.MachineName, sSetId, iDelta)
                Using xDest As New ZipOutputStream(oDeltaFile.ProcessingFile)
                    ' A CompressionLevel of -1 or lower, or CompressAtClient off, stores entries
                    ' uncompressed; GetZIPStream uses the same rule.
                    If m_oJob.Backup.CompressAtClient AndAlso m_oJob.Backup.CompressionLevel > -1 Then
                        xDest.CompressionLevel = m_oJob.Backup.CompressionLevel
                    Else
                        xDest.CompressionLevel = Ionic.Zlib.CompressionLevel.None
                    End If
                    xDest.ParallelDeflateThreshold = 0 'ZIP_MINSIZE
                    xDest.EnableZip64 = Zip64Option.AsNecessary
                    ' Archive comment records the run time in the same yyMMddHHmm form used in
                    ' snapshot labels.
                    xDest.Comment = DateTime.Now.ToString("yyMMddHHmm")
                    RaiseVMAction("Generating Difference File.", False)
                    LogInfo("Generating Difference File [" + oDeltaFile.FullFileName + " ]")
                    ' Only Disk-type VBDs of the live VM are processed; other types fall through
                    ' the Select, and VDIs listed in ExcludedVDIs are skipped.
                    ForEachVDI(m_oSession, m_oVM.opaque_ref, Sub(oVBD, oVDI)
                                                                 Select Case oVBD.type
                                                                     Case vbd_type.Disk
                                                                         If m_oVMInfo.ExcludedVDIs.Contains(oVDI.uuid) Then
                                                                             LogInfo("Skipping Device [" & oVBD.userdevice & "]")
                                                                             Return
                                                                         End If
                                                                         LogInfo("Backup Differences for Device[" & oVBD.userdevice & "]")
                                                                         Dim oSourceVDI As VDI = oVDI
                                                                         ' A temporary snapshot of the live disk is taken,
                                                                         ' and the export URL asks for its difference from
                                                                         ' the matching master disk, found by device name
                                                                         ' such as the one the VBD reports.
                                                                         Dim oSnapRef As XenRef(Of VDI) = VDI.snapshot(m_oSession, oSourceVDI.opaque_ref, Nothing)
                                                                         VDI.get_record(m_oSession, oSnapRef)
                                                                         VDI.set_name_description(m_oSession, oSnapRef, "Obmeno delta snapshot @ " & DateTime.Now.ToString())
                                                                         Dim oMasterVDI As VDI = FindVDIByDevice(m_oSession, oVBD.device, oMasterSnap.Ref)
                                                                         Dim sDeltaURL As String = StreamXferManager.GetExportVHDURL(m_oJob.SourceServer.ServerAddress, m_oJob.SourceServer.Port, m_oSession.uuid, oSnapRef, oMasterVDI)
                                                                         ' Entry name is name_label~userdevice~device, and
                                                                         ' the entry comment holds the VDI record as indented
                                                                         ' JSON, so each entry can be tied back to its disk.
                                                                         Dim sEntryName As String = oVDI.name_label & "~" & oVBD.userdevice.ToString() & "~" & oVBD.device
                                                                         xDest.PutNextEntry(sEntryName).Comment = JsonConvert.SerializeObject(oVDI, Formatting.Indented)
                                                                         RaiseVMAction("Generating Delta for Virtual Hard Disk : " & oVBD.device, True)
                                                                         Try
                                                                         ' Writes into the entry just opened. A cancelled or
                                                                         ' failed task throws out of ForEachVDI to
                                                                         ' InternalProcessVM, and the outer Finally then
                                                                         ' deletes the partial delta file.
                                                                         Dim oDeltaRes As XenAPI.Task = m_oStreamManager.ExportStreamFromURL(m_oSession, sDeltaURL, xDest)
                                                                         Select Case oDeltaRes.status
                                                                             Case task_status_type.cancelled
                                                                                 Throw New ApplicationException("User Aborted the Backup at " & DateTime.Now.ToShortDateString & " " & DateTime.Now.ToShortTimeString)
                                                                             Case task_status_type.failure
                                                                                 Throw New ApplicationException(String.Join(Environment.NewLine, oDeltaRes.error_info))
                                                                             Case task_status_type.success
                                                                                 RaiseVMAction("Download complete.", True)
                                                                         End Select
                                                                         Finally
                                                                         ' The temporary delta snapshot is destroyed whatever
                                                                         ' the export result, and errors from that destroy
                                                                         ' are swallowed so they cannot replace the export
                                                                         ' outcome.
                                                                         Try
                                                                             VDI.destroy(m_oSession, oSnapRef)
                                                                         Catch exDestroy As Exception
                                                                         End Try
                                                                         End Try
                                                                 End Select
                                                             End Sub)

                End Using
                ' Reached only after every disk has exported and the zip has been closed by the
                ' Using block.
                bOK = True
                LogInfo("Differencing process complete.")
                If File.Exists(oDeltaFile.ProcessingFile) Then
                    File.Move(oDeltaFile.ProcessingFile, oDeltaFile.FullFileName)
                End If

                ' iDelta is zero-based, so iDelta + 1 is the count of deltas in this set. For
                ' example, with MaximumNoOfDifferentials = 5 the fifth delta has iDelta 4, and 4 +
                ' 1 = 5 destroys the master snapshot, so the next run starts a new set. With
                ' UseMaximumAge the age check in FindMasterSnapShot applies instead.
                If Not m_oJob.Backup.UseMaximumAge AndAlso ((iDelta + 1) = m_oJob.Backup.MaximumNoOfDifferentials) Then
                    LogInfo("Found " & (iDelta + 1) & " Differential File found, only " & m_oJob.Backup.MaximumNoOfDifferentials & " are allowed. A new Master will be created on the next Run.")
                    KillVMAndStorage(m_oSSHClient, oMasterSnap, False, False)
                End If
            Finally
                ' oDeltaFile is still Nothing if FindNextDelta or GetDeltaFile threw, hence the
                ' null check.
                If (oDeltaFile IsNot Nothing) AndAlso File.Exists(oDeltaFile.ProcessingFile) Then
                    File.Delete(oDeltaFile.ProcessingFile)
                End If
            End Try
            Return bOK
        End Function

        ''' <summary>
        ''' Returns 0 when the set has no delta files, otherwise the highest existing number plus
        ''' one. For example, files numbered 0, 1 and 3 give 4, so gaps are never refilled.
        ''' </summary>
        Private Function FindNextDelta(ByVal sSetId As String) As Integer
            Dim iNext As Integer
            Dim sBackupPath As String = ObmenoFileInfo.ResolvePathTokens(m_oJob.Backup.BackupSubLocation, m_oVM, m_oJob)
            Dim sFiles() As String = TruDiffDeltaFile.GetSiblingsInOrder(Path.Combine(m_oJob.Backup.BackupLocation, sBackupPath), m_oVMStatus.MachineName, sSetId)
            If sFiles.Count > 0 Then
                For Each sFile In sFiles
                    Dim iDelta As Integer = TruDiffDeltaFile.GetDeltaNo(sFile)
                    iNext = Math.Max(iNext, iDelta)
                Next
                iNext += 1
            End If
            Return iNext
        End Function

#End Region

#Region "Retention Manager"
        ''' <summary>
        ''' Counts master files for this machine and deletes whole sets, each a master plus all of
        ''' its deltas, taken from the front of the GetSiblingsInOrder list until the count fits
        ''' RetentionCount.
        ''' </summary>
        Private Sub EnforceRetention(ByVal bIsPre As Boolean)
            Dim iExtra As Integer
            Dim sPattern As String = TruDiffMasterFile.SiblingMask(m_oVMStatus.MachineName)
            Dim iDeleted As Integer

            LogInfo(String.Format("Finding all Differential Obmeno files matching [{0}]", sPattern))
            ' Before a new master is written, that master is counted in advance. For example, with
            ' RetentionCount 3 and 3 masters on disk, 3 + 1 = 4 > 3 removes one set, leaving room
            ' for the new one.
            If bIsPre Then iExtra = 1
            Dim sBackupPath As String = ObmenoFileInfo.ResolvePathTokens(m_oJob.Backup.BackupSubLocation, m_oVM, m_oJob)
            Dim sFullPath As String = Path.Combine(m_oJob.Backup.BackupLocation, sBackupPath)
            Dim xFiles As List(Of String) = TruDiffMasterFile.GetSiblingsInOrder(sFullPath, m_oVMStatus.MachineName).ToList
            Dim iRemainingCount As Integer = xFiles.Count + iExtra
            Dim iIdx As Integer = iRemainingCount
            If iIdx > m_oJob.Backup.RetentionCount Then
                Do While iRemainingCount > m_oJob.Backup.RetentionCount
                    ' xFiles(0) is rebuilt as a master file to recover its set ID, which finds
                    ' that set's deltas; the list entry is then removed so the next pass takes the
                    ' following set.
                    Dim oMasterFileToDelete As New TruDiffMasterFile(xFiles(0))
                    Dim sFilesToDelete() As String = TruDiffDeltaFile.GetSiblingsInOrder(sFullPath, m_oVMStatus.MachineName, oMasterFileToDelete.SetID)
                    For iIdx = 0 To sFilesToDelete.Length - 1
                        IO.File.Delete(sFilesToDelete(iIdx))
                    Next
                    File.Delete(oMasterFileToDelete.FullFileName)
                    xFiles.RemoveAt(0)
                    iDeleted += 1
                    iRemainingCount -= 1
                Loop
                LogInfo("Differential Retention completed. Removed " & iDeleted & " Sets.")
            Else
                LogInfo("Clean up not required. Only " & iRemainingCount & " Sets were found, " & m_oJob.Backup.RetentionCount & " are allowed.")
            End If
        End Sub

        ''' <summary>
        ''' Finds this job's master snapshots for the machine by a VB Like match on the name label,
        ''' using "*" for the timestamp, and keeps the one whose timestamp segment sorts latest.
        ''' </summary>
        Private Function FindMasterSnapShot() As VMOrSnapshotInfo
            Dim oMasterSnap As VMOrSnapshotInfo = Nothing
            Dim sPattern As String = String.Format("OBMENO-MASTER~{0}~{1}~{2}", m_oJob.UniqueID, m_oVMStatus.MachineName, "*")
            Dim xSnapshots = From kvp As KeyValuePair(Of XenRef(Of VM), VM) In VM.get_all_records(m_oSession) _
                             Where kvp.Value.name_label Like sPattern AndAlso _
                             kvp.Value.is_a_snapshot _
                             Order By TruDiffMasterFile.SetIdToDate(kvp.Value.name_label.Split("~".ToCharArray).Last) Descending Select kvp.Value
            Dim oMaster As VM = xSnapshots.ToList.FirstOrDefault
            If oMaster IsNot Nothing Then 'How likely is that?
                ' The record is wrapped with its reference looked up by UUID and flagged as a
                ' snapshot, which later decides whether the export path may destroy it.
                oMasterSnap = New VMOrSnapshotInfo(oMaster.name_label, oMaster.name_label, VM.get_by_uuid(m_oSession, oMaster.uuid), oMaster.uuid, True)
                If m_oJob.Backup.UseMaximumAge Then
                    ' Age is measured from the date encoded in the snapshot's name label. A master
                    ' older than MaximumAgeOfMaster is destroyed and Nothing is returned, so
                    ' InternalProcessVM starts a new set.
                    Dim dLastRun As DateTime = TruDiffMasterFile.GetBackupDate(oMaster.name_label)
                    Dim tsLapsed As TimeSpan = DateTime.Now.Subtract(dLastRun)
                    If tsLapsed > m_oJob.Backup.MaximumAgeOfMaster Then
                        LogInfo(String.Format("A Master snapshot was found however it is {0}old. The maximum allowed age is {1}", ReduceTime(tsLapsed), ReduceTime(m_oJob.Backup.MaximumAgeOfMaster)))
                        KillVMAndStorage(m_oSession, oMasterSnap, False, False)
                        oMasterSnap = Nothing
                    End If
                End If
            End If
            Return oMasterSnap
        End Function

#End Region

#Region "Common Routines."
        ''' <summary>
        ''' Opens a zip at the processing path with one entry already started, so the caller can
        ''' write straight into the returned stream; the caller must dispose it to finish the
        ''' archive.
        ''' </summary>
        Private Function GetZIPStream(ByVal sProcessingFileName As String, ByVal sZIPEntryName As String) As Stream
            Dim xStream As ZipOutputStream
            Directory.CreateDirectory(Path.GetDirectoryName(sProcessingFileName))
            xStream = New ZipOutputStream(sProcessingFileName)
            If m_oJob.Backup.CompressAtClient AndAlso m_oJob.Backup.CompressionLevel > -1 Then
                xStream.CompressionLevel = m_oJob.Backup.CompressionLevel
            Else
                xStream.CompressionLevel = Ionic.Zlib.CompressionLevel.None
            End If
            xStream.ParallelDeflateThreshold = 0 'ZIP_MINSIZE
            xStream.EnableZip64 = Zip64Option.AsNecessary
            xStream.PutNextEntry(sZIPEntryName)
            Return xStream
        End Function

        ''' <summary>
        ''' Walks the VBDs of the given VM or snapshot reference and returns the VDI of the first
        ''' one whose device name matches, or Nothing if none does.
        ''' </summary>
        Private Function FindVDIByDevice(ByVal oSession As Session, ByVal sSearchDevice As String, ByVal sVMRef As String) As VDI
            Dim xVBDs As List(Of XenRef(Of VBD)) = VM.get_VBDs(oSession, sVMRef)
            Dim oVDI As VDI = Nothing
            Dim oVBD As VBD
            For Each oVBDRef As XenRef(Of VBD) In xVBDs
                oVBD = VBD.get_record(oSession, oVBDRef)
                If oVBD.device = sSearchDevice Then
                    oVDI = VDI.get_record(oSession, oVBD.VDI)
                    ' The reference from the VBD is copied onto the fetched record, so the
                    ' returned VDI carries both its record and its reference.
                    oVDI.opaque_ref = oVBD.VDI
                    Exit For
                End If
            Next
            Return oVDI
        End Function

#End Region
    End Class
End Namespace
