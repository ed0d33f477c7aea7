/*
 * Keeps XenServer snapshots instead of exporting files. Each run takes a snapshot named from the
 * "Obmeno-" prefix, the job's unique ID and a generated name. It then deletes this job's oldest
 * snapshots of the VM, ordered by snapshot time, beyond the retention count. With
 * ApplyRetentionFirst, pruning also runs before the new snapshot and leaves room for it.
 * Exceptions are logged, and the result is true only when a snapshot was returned.
 */
using Renci.SshNet;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using Obmeno.Core.Artifacts;
using Obmeno.Core.Jobs;
using Obmeno.Core.JobProcessors;
using Obmeno.Core.VMProcessors.Base;
using XenAPI;

namespace Obmeno.Core.VMProcessors.Backup
{
    public class SnapshotVMProcessor : BaseVMExportProcessor
    {
        //Private members
        private const string SUFFIX = "Obmeno-";
        /// <summary>
        /// Format: prefix, job unique ID, a "|" separator, then the generated snapshot name.
        /// </summary>
        private const string SNAPSHOTNAMEMASK = "{0}{1}|{2}";
        //Properties
        protected override string ActionVerb => "Snapshot";

        protected override string DestinationDisplayName => "Snapshot";

        //Constructors
        public SnapshotVMProcessor(ObmenoJob oJob, VMInfo oVMInfo, SessionAndInfo oSession, SshClient oSSHClient, CancellationToken cancellationToken, IJobLogger jobLogger) : base(oJob, oVMInfo, oSession, oSSHClient, cancellationToken, jobLogger)
        {
        }

        #region Override

        protected override void PerformPreVMProcessingTasks(ObmenoFileInfo oObmenoFI)
        {
            //NoOp
        }

        protected override void PerformPostVMProcessingTasks(ObmenoFileInfo oObmenoFI)
        {
            //NoOp
        }

        protected override async Task<bool> InternalProcessVMAsync()
        {
            bool ret = false;
            string sSnapshotName;
            try
            {
                RaiseVMAction("Getting Information...", true);
                sSnapshotName = string.Format(SNAPSHOTNAMEMASK, SUFFIX, _job.UniqueID, ObmenoFileInfo.GenerateSnapshotName(_vmStatus.MachineName));
                // Pre-retention keeps one slot free, so the count stays within RetentionCount once
                // the new snapshot is added.
                if (_job.Backup.ApplyRetentionFirst) EnforceSnapshotRetentionPeriods(_vmStatus.MachineName, m_oVM.opaque_ref, sSnapshotName, true);
                VMOrSnapshotInfo oVMOrSnapshot = GenerateSnaphot(m_oVM, sSnapshotName);
                // Post-retention runs only when the snapshot was created, so a failed snapshot
                // never causes older ones to be deleted.
                if (oVMOrSnapshot != null) EnforceSnapshotRetentionPeriods(_vmStatus.MachineName, m_oVM.opaque_ref, sSnapshotName, false);
                ret = oVMOrSnapshot != null;
            }
            catch (Exception ex)
            {
                LogException(ex);
            }
            // The work here is synchronous; the result is only wrapped to satisfy the async
            // signature.
            return await System.Threading.Tasks.Task.FromResult(ret);
        }

        /// <summary>
        /// Counts this VM's snapshots whose label starts with the prefix and contains both the job
        /// ID and FILENAME_SPLITTER. Before the snapshot, with a retention count of 3 and 3 found,
        /// 3 - (3 - 1) = 1 is removed. Afterwards, with 4 found, 4 - 3 = 1 is removed.
        /// </summary>
        private int EnforceSnapshotRetentionPeriods(string sMachineName, string oVMRef, string sSnapShotName, bool bIsPreRetention)
        {
            List<XenRef<VM>> oSnaps;
            int iRemovedSets = 0;
            int iCntr = 0;
            Dictionary<VMOrSnapshotInfo, DateTime> lSnapShots = new Dictionary<VMOrSnapshotInfo, DateTime> { };
            int iNoOfSnapshotsToLeave = 0;

            LogInfo($"Enforcing Snapshot retention [Pre-Retention = {bIsPreRetention}]");
            LogInfo("Finding all Obmeno snapshots.");
            if (bIsPreRetention) iNoOfSnapshotsToLeave = 1;
            oSnaps = VM.get_snapshots(_session, oVMRef);
            foreach (XenRef<VM> oRef in oSnaps)
            {
                VM oVM = VM.get_record(_session, oRef);
                if (oVM.is_a_snapshot && oVM.name_label.ToLower().StartsWith(SUFFIX.ToLower())
                               && oVM.name_label.Contains(_job.UniqueID)
                               && oVM.name_label.Contains(BaseObmenoFile.FILENAME_SPLITTER))
                    lSnapShots.Add(new VMOrSnapshotInfo(oVM.name_label, oVM.name_label, oRef, oVM.uuid, true), oVM.snapshot_time);
            }
            int iFoundSnaps = lSnapShots.Count();
            iRemovedSets = Convert.ToInt32(iFoundSnaps - (_job.Backup.RetentionCount - iNoOfSnapshotsToLeave));
            // A retention count of 0 (or none) keeps every snapshot, as in the other retention checks.
            if (iRemovedSets > 0 && _job.Backup.RetentionCount > 0)
            {
                RaiseVMAction($"Removing {iRemovedSets} old Snapshots...", true);
                // Ascending snapshot_time puts the oldest snapshots first, so they are the ones
                // deleted.
                List<VMOrSnapshotInfo> oSortedSnaps = lSnapShots.OrderBy(oKVP => oKVP.Value).Select(oKVP => oKVP.Key).ToList();
                for (iCntr = 0; iCntr != iRemovedSets; iCntr++)
                {
                    XenAPITools.KillVMAndStorage(_session, oSortedSnaps[iCntr].Ref, false, true);
                }
            }
            else LogInfo($"Clean up not required. Only {lSnapShots.Count()} snapshots were found, {_job.Backup.RetentionCount} are allowed.");
            LogInfo($"Snapshot retention completed. Removed {iCntr} snapshots.");
            return iCntr;
        }

        #endregion Override
    }
}
