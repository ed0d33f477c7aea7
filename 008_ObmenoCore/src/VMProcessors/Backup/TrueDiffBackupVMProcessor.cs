/*
 * Backs up a XenServer VM as sets, each made of one full master export and later differencing
 * files. Each run, InternalProcessVMAsync looks for the newest master snapshot whose name carries
 * this job and machine. If there is none, because it was dropped for age or cleared by
 * CheckForceNewMaster, ProcessMasterAsync snapshots the VM and exports it as a zipped XVA, with
 * retention run before or after. Otherwise ProcessDeltaAsync writes one zip holding, for each
 * disk, the VHD differences between a fresh VDI snapshot and the matching disk of the master
 * snapshot. Output is written under a processing name and renamed when the export completes.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Ionic.Zip;
using Newtonsoft.Json;
using Renci.SshNet;
using XenAPI;
using Obmeno.Core.Artifacts;
using Obmeno.Core.Exceptions;
using Obmeno.Core.VMProcessors.Base;
using Melvevan.Libraries.VelviTia.Extensions;
using Obmeno.Core.Jobs;
using Obmeno.Core.JobProcessors;
using System.Threading;
using System.Threading.Tasks;

namespace Obmeno.Core.VMProcessors.Backup
{
    /// <summary>
    ///    A Processor class that is used to perform 'True Differencing' backup tasks.
    /// </summary>
    public class TrueDiffBackupVMProcessor : BaseVMExportProcessor
    {
        /* Public Methods */

        /// <summary>
        ///    Instantiates an instance of <see cref="TrueDiffBackupVMProcessor" /> which can be used to perform a backup task.
        /// </summary>
        /// <param name="oJob">The current &lt;Job&gt; object.</param>
        /// <param name="oVMInfo">The &lt;VMInfo&gt; object for the VM this instance will process.</param>
        /// <param name="oSession">The current session and hosts information.</param>
        /// <param name="oSSHClient">The SSH Client connected to the host the VM is running on.</param>
        /// <param name="cancellationToken">The CancellationToken that may be used to cancel operations.</param>
        /// <param name="jobLogger">An object that implements IJobLogger that this VM Processor should use to log items to the job/vm log.</param>
        public TrueDiffBackupVMProcessor(ObmenoJob oJob, VMInfo oVMInfo, SessionAndInfo oSession, SshClient oSSHClient, CancellationToken cancellationToken, IJobLogger jobLogger) :
            base(oJob, oVMInfo, oSession, oSSHClient, cancellationToken, jobLogger)
        {
        }

        protected override string ActionVerb { get => "Differential Backup"; }

        /// <summary>
        /// Same root plus resolved sub-location that GetMasterFile, GetDeltaFile, FindNextDelta and
        /// EnforceRetention use, so the displayed destination matches where the set files are
        /// written.
        /// </summary>
        protected override string DestinationDisplayName { get => Path.Combine(_savedLocation.RootPath, ObmenoFileInfo.ResolvePathTokens(_job.Backup.BackupSubLocation, m_oVM, _job, _savedLocation)); }

        protected override void PerformPreVMProcessingTasks(ObmenoFileInfo oObmenoFI)
        {
        }
        protected override void PerformPostVMProcessingTasks(ObmenoFileInfo oObmenoFI)
        {
        }

        protected override async Task<bool> InternalProcessVMAsync()
        {
            bool ret = false;

            VMOrSnapshotInfo? oMasterSnapShot = null;

            try
            {
                // FindMasterSnapShot may already have deleted an over-age master and returned null
                // here, which leads to a new master below.
                oMasterSnapShot = FindMasterSnapShot();

                var force = _job.Backup.ForceMasterOnNextRun;

                // CheckForceNewMaster may clear the snapshot and change the flag; the flag is then
                // stored back on the job so the change carries to later runs.
                CheckForceNewMaster(ref force, ref oMasterSnapShot);
                
                _job.Backup.ForceMasterOnNextRun = force;

                // Check to see whether a master has been taken.
                if (oMasterSnapShot == null)
                {
                    // With ApplyRetentionFirst, old sets are removed before the new master exists,
                    // and EnforceRetention counts the pending set as one extra. Otherwise
                    // retention runs only after a successful master, which then sits on disk and
                    // is counted among the files.
                    if (_job.Backup.ApplyRetentionFirst) { EnforceRetention(true); }
                    bool bSuccess = await ProcessMasterAsync();
                    if (bSuccess && !_job.Backup.ApplyRetentionFirst) { EnforceRetention(false); }
                    // A failed master returns false at once, so no retention runs and the job is
                    // not marked successful.
                    if (!bSuccess) { return ret; }

                }
                else
                {
                    // A master snapshot exists, so this run adds a differencing file to that
                    // master's set.
                    await ProcessDeltaAsync(oMasterSnapShot);
                }


                ret = true;
            }
            catch (Exception ex)
            {
                // An aborted job logs only the message, while other failures log the full
                // exception and its inner exception.
                if (Aborted)
                    LogError(ex.Message);
                else
                {
                    LogException(ex);
                    if (ex.InnerException != null) { LogException(ex.InnerException); }
                }
            }

            return ret;
        }

        /// <summary>
        /// Builds the master file name from the current time rather than an existing set id; the
        /// directory is created so later writes into it do not fail.
        /// </summary>
        private TruDiffMasterFile GetMasterFile(string sNameLabel)
        {
            var sPath = ObmenoFileInfo.ResolvePathTokens(_job.Backup.BackupSubLocation, m_oVM, _job, _savedLocation);
            var sFullPath = Path.Combine(_savedLocation.RootPath, sPath);

            Directory.CreateDirectory(sFullPath);

            return new TruDiffMasterFile(sFullPath, sNameLabel, DateTime.Now);
        }

        private async Task<bool> ProcessMasterAsync()
        {
            bool ret = false;


            // The set id is the time to the minute as ten digits (two each for year, month, day,
            // hour and minute). The same id goes into the snapshot name and the file name, and it
            // is what ProcessDeltaAsync later recovers from the snapshot name to find the matching
            // master file.
            var t = DateTime.Now;
            // Process for Master.
            var sSetId = t.ToString("yyMMddHHmm");
            var sMasterSnapshotMask = String.Format(TruDiffMasterFile.MASTER_SNAP_MASK, _job.UniqueID, _vmStatus.MachineName, sSetId);
            var oMasterFile = GetMasterFile(_vmStatus.MachineName, sSetId);


            _vmStatus.ArtifactName = oMasterFile.FileName;

            RaiseVMAction("Generating Master Snapshot", true);

            // The snapshot is named with the mask so that FindMasterSnapShot can find it again on
            // later runs by job id and machine name.
            var oMasterSnap = PrepareMachineForExport(m_oVM, sMasterSnapshotMask, true);

            VM.add_tags(_session, oMasterSnap.Ref, "obmeno_master");

            // Passing true lets the export delete this new snapshot if it fails, so a broken
            // master is not picked up as the base for deltas next run.
            var bSuccess = await ExportMasterSnapShotAsync(oMasterFile, oMasterSnap, true);

            ret = bSuccess;

            return ret;
        }

        /// <summary>
        /// Streams the snapshot's XVA export into a single-entry zip at the processing path, then
        /// renames it to the final name on success. bIsInControlOfSnapshot says whether a failure
        /// may delete the snapshot: true for a new master, false when rebuilding a missing file
        /// from a snapshot still in use.
        /// </summary>
        private async Task<bool> ExportMasterSnapShotAsync(TruDiffMasterFile oMasterFile, VMOrSnapshotInfo oMasterSnap, bool bIsInControlOfSnapshot)
        {
            var bSuccess = false;
            XenAPI.Task oTask;

            try
            {
                RaiseVMAction("Generating Master File [" + oMasterFile.FullFileName + "]", true);

                // zstd is requested only when both the job allows it and the host reports support
                // for it.
                var useZStd = _job.VMs.AllowZStandard && _session.HostInfo.SupportsZSTDCompression;
                var sURL = ServerTools.GetVMExportURL(_job.SourceServer, _session.opaque_ref, oMasterSnap.UUID, _job.VMs.ServerCompression, useZStd);

                // Disposing the zip stream closes the archive, so the file is complete before the
                // status check renames it.
                using (Stream oStr = GetZIPStream(oMasterFile.ProcessingFile, "xva"))
                {
                    using (var sm = InitializeStreamManager(""))
                    {
                        oTask = await sm.ExportStreamFromURLAsync(sURL, oStr);
                    }
                }

                LogTaskResult(oTask);

                switch (oTask.status)
                {
                    case task_status_type.cancelled:
                        // Both throws are caught below, so the caller sees false rather than an
                        // exception.
                        throw new JobAbortedError();
                    case task_status_type.failure:
                        var sErr = String.Join(Environment.NewLine, oTask.error_info);
                        throw new NonRecoverableProcessingError(sErr);
                    case task_status_type.pending:
                    case task_status_type.success:
                        // The rename to the final name marks the master as complete.
                        // ProcessDeltaAsync checks for that final name to decide whether the
                        // master must be rebuilt.
                        if (File.Exists(oMasterFile.ProcessingFile))
                            File.Move(oMasterFile.ProcessingFile, oMasterFile.FullFileName);
                        RaiseVMAction("Download complete.", true);
                        bSuccess = true;
                        break;
                    default:
                        break;
                }
            }
            catch (Exception ex)
            {
                LogException(ex);
            }
            finally
            {
                // Delete the master completion file since it is incomplete.
                if (File.Exists(oMasterFile.ProcessingFile))
                    File.Delete(oMasterFile.ProcessingFile);

                // Kill off the snapshot - nothing will happen if there is no snapshot and it isnt us who created it.
                if (!bSuccess)
                {
                    // Only a snapshot this call created is destroyed; a live VM reference or a
                    // master kept for a rebuild is left alone.
                    if (bIsInControlOfSnapshot && oMasterSnap.IsSnapshot)
                        XenAPITools.KillVMAndStorage(_session, oMasterSnap.Ref, true, false, _jobLogger);

                }
            }
            return bSuccess;
        }


        private TruDiffMasterFile GetMasterFile(string sNameLabel, string sSetId)
        {
            var sPath = ObmenoFileInfo.ResolvePathTokens(_job.Backup.BackupSubLocation, m_oVM, _job, _savedLocation);
            var sFullPath = Path.Combine(_savedLocation.RootPath, sPath);

            Directory.CreateDirectory(sFullPath);

            return new TruDiffMasterFile(sFullPath, sNameLabel, sSetId);
        }

        /// <summary>
        /// Returns the delta file for a given set and number in the shared backup directory,
        /// creating the directory if needed.
        /// </summary>
        private TruDiffDeltaFile GetDeltaFile(string sNameLabel, string sSetId, int iDeltaCount)
        {
            var sPath = ObmenoFileInfo.ResolvePathTokens(_job.Backup.BackupSubLocation, m_oVM, _job, _savedLocation);
            var sFullPath = Path.Combine(_savedLocation.RootPath, sPath);

            Directory.CreateDirectory(sFullPath);

            return new TruDiffDeltaFile(sFullPath, sNameLabel, sSetId, iDeltaCount);
        }

        /// <summary>
        /// Writes the next differencing file for the set named by the master snapshot. It returns
        /// true only once the zip has been fully written, and it lets processing errors propagate
        /// to InternalProcessVMAsync.
        /// </summary>
        private async Task<bool> ProcessDeltaAsync(VMOrSnapshotInfo oMasterSnap)
        {
            bool ret = false;
            // The set id is parsed back out of the snapshot name, which ties this delta to the
            // master file written when that snapshot was made.
            string sSetId = TruDiffMasterFile.GetSetId(oMasterSnap.SnapshotName);
            TruDiffMasterFile oMasterFile = GetMasterFile(_vmStatus.MachineName, sSetId);
            TruDiffDeltaFile? oDeltaFile = null;

            LogInfo("Backup mode is Differential. Starting differential file creation process.");


            // Lets make sure we have a valid master first. If one has been deleted we will take a shaddow copy and continue to end up with a full delta.
            if (!File.Exists(oMasterFile.FullFileName))
            {
                LogWarning("Could not find Master file. This will be recreated from the existing Snapshot.");
                // False keeps the master snapshot on failure, since it is still the base for the
                // differences; the thrown error ends the run without a delta.
                if (!await ExportMasterSnapShotAsync(oMasterFile, oMasterSnap, false))
                    throw new NonRecoverableProcessingError("The Master file could not be recreated from the existing Snapshot.");
            }

            try
            {
                var iDeltaNo = FindNextDelta(sSetId);
                oDeltaFile = GetDeltaFile(_vmStatus.MachineName, sSetId, iDeltaNo);
                _vmStatus.ArtifactName = oDeltaFile.FileName;

                using (ZipOutputStream oZIP = new ZipOutputStream(oDeltaFile.ProcessingFile))
                {
                    if (_job.Backup.ClientCompression)
                        oZIP.CompressionLevel = Ionic.Zlib.CompressionLevel.BestSpeed;
                    else
                        oZIP.CompressionLevel = Ionic.Zlib.CompressionLevel.None;
                    // In DotNetZip, a threshold of zero means parallel deflate is always used.
                    oZIP.ParallelDeflateThreshold = 0;
                    oZIP.EnableZip64 = Zip64Option.Always;
                    // The zip comment records when the delta was taken, in the same minute format
                    // as the set id.
                    oZIP.Comment = DateTime.Now.ToString("yyMMddHHmm");



                    RaiseVMAction("Generating Difference File.", false);
                    LogInfo($"Generating Difference File [{oDeltaFile.FullFileName} ]");

                    // The disks of the running VM are walked, not those of the snapshot, so the
                    // delta reflects the current state.
                    List<XenRef<VBD>> oVBDs = VM.get_VBDs(_session, m_oVM.opaque_ref);
                    
                    foreach (XenRef<VBD> oVBDRef in oVBDs)
                    {
                        VBD oVBD = VBD.get_record(_session, oVBDRef);

                        if (oVBD.type == vbd_type.Disk)
                        {
                            if (!Helper.IsNullOrEmptyOpaqueRef(oVBD.VDI))
                            {
                                VDI oVDI = VDI.get_record(_session, oVBD.VDI);
                                // The record is returned without its own reference, so it is set
                                // here for ProcessVDIAsync to snapshot the disk.
                                oVDI.opaque_ref = oVBD.VDI;
                                await ProcessVDIAsync(oMasterSnap, oZIP, oVBD, oVDI);

                            }
                        }
                    }
                }
                ret = true;

                
                LogInfo("Differencing process complete.");
                
                if (File.Exists(oDeltaFile.ProcessingFile))
                    File.Move(oDeltaFile.ProcessingFile, oDeltaFile.FullFileName);

                // Deltas are numbered from zero, so iDeltaNo + 1 is how many exist. With a limit
                // of 5, writing delta 4 gives 5 >= 5, and the master snapshot is deleted; the next
                // run then finds no master and starts a new set. When UseMaximumAge is set,
                // FindMasterSnapShot handles rollover by age instead.
                if (!_job.Backup.UseMaximumAge && (iDeltaNo+1) >= _job.Backup.MaximumNoOfDifferentials)
                {
                    LogInfo($"Found {iDeltaNo+1} Differential File found, only {_job.Backup.MaximumNoOfDifferentials} are allowed. A new Master will be created on the next Run.");
                    XenAPITools.KillVMAndStorage(base._session, oMasterSnap.Ref, false, false);

                }
            }
            finally
            { // Delete the delta completion file since it is incomplete.
                // Runs whether or not the write succeeded; after a successful rename the
                // processing file is gone and nothing is deleted.
                if (oDeltaFile != null)
                    if (File.Exists(oDeltaFile.ProcessingFile))
                        File.Delete(oDeltaFile.ProcessingFile);
            }

            return ret;
        }

        /// <summary>
        /// Adds one zip entry per disk holding the VHD differences of a temporary snapshot of the
        /// live disk against the disk on the same device in the master snapshot. Excluded disks get
        /// no entry at all.
        /// </summary>
        private async System.Threading.Tasks.Task ProcessVDIAsync(VMOrSnapshotInfo oMasterSnap, ZipOutputStream oZIP, VBD oVBD, VDI oVDI)
        {
            if (m_oVMInfo.ExcludedVDIs.Contains(oVDI.uuid))
                LogInfo("Skipping Device [" + oVBD.userdevice + "]");

            else
            {
                LogInfo("Backup Differences for Device [" + oVBD.userdevice + "]");

                VDI oLiveVDISnap = GenerateVDISnaphot(oVDI);
                // Matched by device name, such as the same xvd letter; this can be null when the
                // disk was added after the master was taken, and the null is passed on to the
                // export URL.
                VDI? oBaseVDI = FindVDIByDevice(_session, oVBD.device, oMasterSnap.Ref);
                string sVHDExportURL = ServerTools.GetVHDExportURL(_job.SourceServer, _session.opaque_ref, oLiveVDISnap.opaque_ref, oBaseVDI);

                // The entry name joins name label, user device and device with '~', and the
                // comment stores the full VDI record as JSON, so each entry can be tied back to
                // its disk.
                var sEntryName = oVDI.name_label + "~" + oVBD.userdevice + "~" + oVBD.device;
                ZipEntry oXVAEntry = oZIP.PutNextEntry(sEntryName);
                oXVAEntry.Comment = JsonConvert.SerializeObject(oVDI, Formatting.Indented);

                RaiseVMAction("Generating Delta for Virtual Hard Disk : " + oVBD.device, true);

                XenAPI.Task oTask;
                using (var sm = InitializeStreamManager(""))
                {
                    oTask = await sm.ExportStreamFromURLAsync(sVHDExportURL, oZIP);
                }

                // The temporary disk snapshot is removed before the status is checked, so a failed
                // or cancelled status does not leave it behind.
                CleanUpVDI(oLiveVDISnap);

                LogTaskResult(oTask);

                switch (oTask.status)
                {
                    case task_status_type.cancelled:
                        throw new JobAbortedError();
                    case task_status_type.failure:
                        var sErr = String.Join(Environment.NewLine, oTask.error_info);
                        throw new NonRecoverableProcessingError(sErr);
                    case task_status_type.pending:
                    case task_status_type.success:
                        RaiseVMAction("Download complete.", true);
                        break;
                    default:
                        break;
                }
            }
        }

        /// <summary>
        /// Force-unplugs and destroys every VBD attached to the temporary VDI snapshot, then
        /// destroys the VDI. Errors are logged and not rethrown, so a failed cleanup does not fail
        /// the backup.
        /// </summary>
        private void CleanUpVDI(VDI oLiveVDISnap)
        {
            try
            {
                RaiseVMAction("Removing VDI Snapshot...", true);
                foreach (XenRef<VBD> oVBDRef in oLiveVDISnap.VBDs)
                {
                    VBD.unplug_force(_session, oVBDRef);
                    VBD.destroy(_session, oVBDRef);
                }
                VDI.destroy(_session, oLiveVDISnap.opaque_ref);
            }
            catch (Exception ex)
            {
                LogException(ex);
            }

        }

        /// <summary>
        ///   Determines the correct Delta file number for this backup.
        /// </summary>
        /// <returns>The required delta number.</returns>
        private int FindNextDelta(string sSetId)
        {
            // Returns 0 when the set has no deltas yet; otherwise it returns the highest existing
            // number plus one. For example, deltas 0, 1 and 3 give 4, so gaps are never refilled.
            var ret = 0;

            var sPath = ObmenoFileInfo.ResolvePathTokens(_job.Backup.BackupSubLocation, m_oVM, _job, _savedLocation);
            var sFullPath = Path.Combine(_savedLocation.RootPath, sPath);

            var sFiles = TruDiffDeltaFile.GetSiblingsInOrder(sFullPath, _vmStatus.MachineName, sSetId);
            if (sFiles.Count() > 0)
            {
                // We have some existing delta's. Extract the higest delta number and add 1
                foreach (var sFile in sFiles)
                {
                    var oDelta = TruDiffDeltaFile.GetDeltaNo(sFile);
                    ret = Math.Max(ret, oDelta);
                }
                ret += 1;
            }

            return ret;
        }

        /// <summary>
        /// Deletes whole sets, each a master file and all its deltas, taking them from the front of
        /// the list returned by GetSiblingsInOrder, until the count is within RetentionCount.
        /// </summary>
        private void EnforceRetention(bool bIsPre)
        {
            var iPreCount = 0;

            string sMaskToMatch = TruDiffMasterFile.SiblingMask(_vmStatus.MachineName);
            var iDeletedEntities = 0;

            LogInfo("Finding all Differential Obmeno sets matching [" + sMaskToMatch + "]");

            // Before a master is made, the new set is not on disk yet, so it is counted in
            // advance. With a limit of 3 and 3 existing sets, the count is 4, and one set is
            // removed to make room.
            if (bIsPre)
                iPreCount = 1;

            var sPath = ObmenoFileInfo.ResolvePathTokens(_job.Backup.BackupSubLocation, m_oVM, _job, _savedLocation);
            var sFullPath = Path.Combine(_savedLocation.RootPath, sPath);
            List<string> sSetFiles = TruDiffMasterFile.GetSiblingsInOrder(sFullPath, _vmStatus.MachineName).ToList();

            var iCount = sSetFiles.Count() + iPreCount;

            // The list check stops the loop when there are no files left to delete, even if
            // RetentionCount is zero or negative.
            while (iCount > _job.Backup.RetentionCount && sSetFiles.Count > 0)
            {
                var oMainFile = new TruDiffMasterFile(sSetFiles[0]);

                // Delete Delta's
                var sDelta = TruDiffDeltaFile.GetSiblingsInOrder(sFullPath, _vmStatus.MachineName, oMainFile.SetId);
                // Deltas are deleted before their master file, so a set is never left with deltas
                // but no master.
                foreach (var df in sDelta)
                    File.Delete(df);

                File.Delete(oMainFile.FullFileName);

                sSetFiles.RemoveAt(0);

                iDeletedEntities += 1;
                iCount -= 1;
            }
            if (iDeletedEntities > 0)
                LogInfo("Differential Retention completed. Removed " + iDeletedEntities + " Sets.");
            else
                LogInfo("Clean up not required. Only " + iCount + " Sets were found, " + _job.Backup.RetentionCount + " are allowed.");

        }

        private VMOrSnapshotInfo? FindMasterSnapShot()
        {
            VMOrSnapshotInfo? ret = null;
            // The '*' in place of the set id matches every master snapshot of this job and
            // machine.
            string sMasterSnapshotMask = String.Format(TruDiffMasterFile.MASTER_SNAP_MASK, _job.UniqueID, _vmStatus.MachineName, "*");

            var oMasterSnapshots = from kvp in XenAPI.VM.get_all_records(_session)
                                   where kvp.Value.is_a_snapshot && kvp.Value.name_label.Like(sMasterSnapshotMask)
                                   orderby TruDiffMasterFile.SetIdToDate(kvp.Value.name_label.Split('~').Last()) descending
                                   select kvp.Value;


            VM? oLatestMaster = oMasterSnapshots.FirstOrDefault();
            if (oLatestMaster != null)
            {
                ret = new VMOrSnapshotInfo(oLatestMaster.name_label, oLatestMaster.name_label, XenAPI.VM.get_by_uuid(_session, oLatestMaster.uuid), oLatestMaster.uuid, true);

                if (_job.Backup.UseMaximumAge)
                {
                    var dMasterDate = TruDiffMasterFile.GetBackupDate(oLatestMaster.name_label);
                    var tsMasterAge = DateTime.Now.Subtract(dMasterDate);

                    // For example, with a maximum age of 7 days, an 8-day-old master is deleted
                    // along with its storage, and null is returned so a new set starts this run.
                    if (tsMasterAge > _job.Backup.MaximumAgeOfMaster)
                    {
                        LogInfo("A Master snapshot was found however it is " + tsMasterAge.AsTimeString(true, true) + "old. The maximum allowed age is " + _job.Backup.MaximumAgeOfMaster.AsTimeString(true, true));
                        XenAPITools.KillVMAndStorage(_session, ret.Ref, false);
                        ret = null;
                    }
                }
            }
            return ret;
        }
        /// <summary>
        ///    Gets the <see cref="System.IO.Stream" />, in this instance a <see cref="Ionic.Zip" /> stream, to be used by the <see cref="StreamXferManager" />.
        /// </summary>
        /// <param name="sProcessingFileName">The processing filename of the .zip archive to generate.</param>
        /// <param name="sZIPEntryName">The name of the data entry within the .zip file.</param>
        /// <returns>A .zip <see cref="System.IO.Stream" /> to use.</returns>
        private Stream GetZIPStream(string sProcessingFileName, string sZIPEntryName)
        {
            // Returns the zip stream with its single entry already open, so data written to it
            // goes into that entry. The caller owns the stream, and disposing it completes the
            // archive.
            Stream ret = null;

            string sParentDir = Path.GetDirectoryName(sProcessingFileName);
            if (!Directory.Exists(sParentDir))
                Directory.CreateDirectory(sParentDir);

            ZipOutputStream oZIP = new ZipOutputStream(sProcessingFileName);
            if (_job.Backup.ClientCompression)
                oZIP.CompressionLevel = Ionic.Zlib.CompressionLevel.BestSpeed;
            else
                oZIP.CompressionLevel = Ionic.Zlib.CompressionLevel.None;
            oZIP.ParallelDeflateThreshold = 0;
            
            oZIP.EnableZip64 = Zip64Option.Always;
            oZIP.PutNextEntry(sZIPEntryName);

            ret = oZIP;

            return ret;
        }

        /// <summary>
        /// Returns the first disk of the given VM or snapshot attached at sSearchDevice, with its
        /// reference filled in, or null if no VBD uses that device.
        /// </summary>
        private VDI? FindVDIByDevice(XenAPI.Session oSession, string sSearchDevice, string sVMRef)
        {
            VDI? ret = null;
            var oVBD = VM.get_VBDs(oSession, sVMRef);
            foreach (var oVBDRef in oVBD)
            {
                VBD oVBDRec = VBD.get_record(oSession, oVBDRef);
                if (oVBDRec.device == sSearchDevice)
                {
                    ret = VDI.get_record(oSession, oVBDRec.VDI);
                    ret.opaque_ref = oVBDRec.VDI;
                    break;
                }
            }
            return ret;
        }
    }
}
