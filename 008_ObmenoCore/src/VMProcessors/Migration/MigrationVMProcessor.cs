/*
 * Copies one virtual machine from a source XenServer pool to a destination pool by streaming an
 * export URL straight into an import URL, then turns the import into a usable machine.
 * InternalProcessVMAsync drives the run: it names the snapshot and destination machine, prepares
 * the source, looks up an earlier destination machine with that name, transfers, and on a pending
 * or successful task hands off to PerformMigrationFinalization. Finalization renames and resets
 * the import, remaps its network interfaces, optionally shuts down and deletes the source, trims
 * older dated copies, and optionally starts the copy. The inherited _session serves every source
 * call and _destSession every destination call.
 */
using Melvevan.Libraries.VelviTia.Extensions;
using Renci.SshNet;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using Obmeno.Core.Artifacts;
using Obmeno.Core.Exceptions;
using Obmeno.Core.Jobs;
using Obmeno.Core.JobProcessors;
using Obmeno.Core.StreamProcessing;
using Obmeno.Core.VMProcessors.Base;
using XenAPI;

namespace Obmeno.Core.VMProcessors.Migration
{
    public class MigrationVMProcessor : BaseVMExportProcessor
    {
        /// <summary>
        /// Session on the destination host, used for the import URL, finalization, network lookups,
        /// retention and cleanup, while the inherited _session stays on the source.
        /// </summary>
        protected SessionAndInfo _destSession;

        /// <summary>
        /// Marks the source snapshot label; MIGRATED_PREFIX marks destination machines, and
        /// retention searches only for the latter.
        /// </summary>
        public static string MIGRATION_PREFIX => "Migrating" + BaseObmenoFile.FILENAME_SPLITTER;
        public static string MIGRATED_PREFIX => "Migrated" + BaseObmenoFile.FILENAME_SPLITTER;

        public MigrationVMProcessor(ObmenoJob oJob, VMInfo oVMInfo, SessionAndInfo oSession, SessionAndInfo oDestinationSession, SshClient oSSHClient, CancellationToken cancellationToken, IJobLogger jobLogger) : base(oJob, oVMInfo, oSession, oSSHClient, cancellationToken, jobLogger)
        {
            _destSession = oDestinationSession;
        }

        /// <summary>
        /// Each stream manager gets both sessions so one transfer reads from the source and writes
        /// to the destination.
        /// </summary>
        protected override StreamXferManager InternalInitializeStreamManager(string purpose, CancellationToken cancellationToken)
        {
            return new StreamXferManager(purpose, _session, _destSession, cancellationToken);
        }

        protected override string ActionVerb => "Migrating/Replicating";

        protected override string DestinationDisplayName => _job.Migrate.DestinationServer.ServerAddress;

        protected override void PerformPostVMProcessingTasks(ObmenoFileInfo oObmenoFI)
        {

        }

        protected override void PerformPreVMProcessingTasks(ObmenoFileInfo oObmenoFI)
        {

        }

        protected override async Task<bool> InternalProcessVMAsync()
        {
            var ret = false;
            XenRef<VM> oExistingNewVMRef = null;
            string migratedVMName = null;
            VMOrSnapshotInfo oVMOrSnapInfo = null;
            XenAPI.Task oTask = null;
            var bSuccess = false;

            try
            {
                RaiseVMAction("Getting Information...", true);
                migratedVMName = MIGRATED_PREFIX + _vmStatus.MachineName;
                // With a retention count set, the name becomes three parts joined by
                // FILENAME_SPLITTER: the prefix word, the machine name and a minute-resolution
                // timestamp. VMDateComparer and HasMigrationDateSuffix both rely on that shape.
                if (_job.Migrate.RetentionCount != null) migratedVMName += BaseObmenoFile.FILENAME_SPLITTER + DateTime.Now.ToString("yyyy-MMM-dd-HH-mm");

                // The returned info supplies the UUID exported below and is passed to
                // FinalizeExportBasedJob whether or not the run succeeds.
                oVMOrSnapInfo = PrepareMachineForExport(m_oVM, GetSnapshotName(_vmStatus.MachineName), false);

                // The reference is held until the finally block, which deletes that machine only
                // when bSuccess is set.
                oExistingNewVMRef = ManagePreExistingMachine(_destSession, migratedVMName, false);

                RaiseVMAction("Migrating " + oVMOrSnapInfo.OriginalName, true);
                // Export reads the prepared VM or snapshot by UUID from the source pool; import
                // writes into the chosen storage on the destination, each authenticated by its own
                // session reference.
                var sExportURL = ServerTools.GetVMExportURL(_job.SourceServer, _session.opaque_ref, oVMOrSnapInfo.UUID, _job.VMs.ServerCompression, false);
                var sImportURL = ServerTools.GetVMImportURL(_job.Migrate.DestinationServer, _destSession.opaque_ref, _job.Migrate.StorageId, _job.Migrate.Preserve);
                oTask = await TransferURLToURLAsync(sExportURL, sImportURL, _job.Migrate.UseTempFiles);
                LogTaskResult(oTask);
                // Cancelled and failure both end in the catch below, failure carrying the task's
                // error lines. A pending task is finalized like a success but leaves ret false, so
                // the caller gets false although the copy was finalized and the earlier machine
                // removed. Any other status skips finalization and leaves bSuccess false.
                switch (oTask.status)
                {
                    case task_status_type.cancelled:
                        throw new JobAbortedError();
                    case task_status_type.failure:
                        var sErr = string.Join(Environment.NewLine, oTask.error_info);
                        throw new NonRecoverableProcessingError(sErr);
                    case task_status_type.pending:
                    case task_status_type.success:
                        PerformMigrationFinalization(oTask, oVMOrSnapInfo, migratedVMName);
                        bSuccess = true;
                        break;
                }
                    
                ret = oTask.status == task_status_type.success;
            }
            catch (Exception ex)
            {
                // oTask is still null here when the failure came before the transfer returned.
                CleanUpFailedImport(_destSession, oTask);
                // An abort is expected, so only its message is logged; other failures log the
                // whole exception.
                if (Aborted)
                    LogError(ex.Message);
                else
                    LogException(ex);
            }
            finally
            {
                // Runs on every path; oVMOrSnapInfo is null when the failure came before the
                // machine was prepared.
                FinalizeExportBasedJob(oVMOrSnapInfo);
                // The earlier machine with the same name is removed only after the migration has
                // succeeded, so the destination never lacks a copy.
                if (bSuccess && oExistingNewVMRef != null) CleanUpPreexitingMachine(_destSession, oExistingNewVMRef);
                
                // Without success, any machine already carrying the new name on the destination is
                // treated as a partial import and deleted with its storage. The search runs only
                // once the transfer has given a task; an earlier machine with the name was renamed
                // before that, so only a machine from this run can match.
                if (!bSuccess && oTask != null && !string.IsNullOrEmpty(migratedVMName))
                {
                    LogInfo("Looking for partially migrated Machine [" + migratedVMName);
                    var oRef = XenAPITools.FindVMRef(null, _destSession, migratedVMName);
                    if (oRef != null)
                    {
                        LogInfo("Removing partially migrated Machine [" + migratedVMName);
                        XenAPITools.KillVMAndStorage(_destSession, oRef, true, false, _jobLogger);
                    }
                }
            }

            return ret;
        }

        /// <summary>
        /// Prefixes the label once: a label already starting with MIGRATION_PREFIX is returned
        /// unchanged, with no second prefix or timestamp.
        /// </summary>
        private string GetSnapshotName(string sMachineLabel)
        {
            var sNewSnapLabel = sMachineLabel;

            if (!sNewSnapLabel.StartsWith(MIGRATION_PREFIX))
            {
                sNewSnapLabel = MIGRATION_PREFIX + sMachineLabel;
                if (_job.Migrate.RetentionCount != null)
                    sNewSnapLabel += BaseObmenoFile.FILENAME_SPLITTER + DateTime.Now.ToString("yyyy-MMM-dd-HH-mm");
            }
            return sNewSnapLabel;
        }
        /// <summary>
        /// Tries the transfer with the caller's temp-file setting first; if that task fails and the
        /// job was not aborted, it warns and repeats once through temporary files, each attempt
        /// using a new stream manager disposed afterwards. Exceptions are logged, not thrown, so
        /// the result is null when the first attempt throws, or the first failed task when the
        /// retry throws.
        /// </summary>
        protected async Task<XenAPI.Task> TransferURLToURLAsync(string sExportURL, string sImportURL, bool useTempFiles)
        {
            XenAPI.Task xenTask = null;

            try
            {
                using (var sm = InitializeStreamManager(""))
                {
                    xenTask =
                        await sm.ManagedTransferURLToURLAsync(sExportURL, sImportURL, useTempFiles);
                }


                // After an abort the failed task is returned as is, with no retry.
                if (!Aborted)
                {
                    if (xenTask.status == task_status_type.failure)
                    {
                        LogWarning("Unable to transfer Data Stream directly, will try using a Temporary file. The error was " + xenTask.error_info[0] + " : " + xenTask.error_info[1] + ".");
                        LogWarning("This Warning MIGHT be avoided in future, by enabling 'Use Temporary Files' in the Settings");
                        using (var sm = InitializeStreamManager(""))
                        {
                            xenTask = await sm.ManagedTransferURLToURLAsync(sExportURL, sImportURL, true);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                if (Aborted)
                    LogError(ex.Message);
                else
                    LogException(ex);
            }
            return xenTask;
        }
        /// <summary>
        /// Any exception here reaches InternalProcessVMAsync's catch with bSuccess still false, so
        /// its finally block deletes the machine by then labelled sNewVMName. When the method
        /// returns, the result is true.
        /// </summary>
        private bool PerformMigrationFinalization(XenAPI.Task oDestTask, VMOrSnapshotInfo oVMOrSnapInfo, string sNewVMName)
        {
            var bSuccess = false;

            LogInfo("Looking for migrated Machine...");
            // The import task's result holds the new machine's reference; an empty result means
            // nothing usable was imported.
            var oDestVmRef = XenAPITools.GetResultOpaqueRef(oDestTask);
            if (string.IsNullOrEmpty(oDestVmRef))
                throw new NonRecoverableProcessingError($"The migrated machine could not be located. The migration may have failed.");


            VM.set_name_description(_destSession, oDestVmRef, "Migrated/Replicated by Obmeno on " + DateTime.Now.ToLongDateString());
            VM.set_name_label(_destSession, oDestVmRef, sNewVMName);
            // Clears the template flag and resets the recorded power state to halted so the import
            // behaves as an ordinary stopped machine.
            VM.set_is_a_template(_destSession, oDestVmRef, false);
            VM.power_state_reset(_destSession, oDestVmRef);

            RaiseVMAction("Mapping Networks...", true);
            // The source side of the mapping is the live machine m_oVM.
            SetVIFs(m_oVM.opaque_ref, oDestVmRef, _job.Migrate.NetworkMap);

            if (_job.Migrate.ShutdownSourceMachine)
            {
                RaiseVMAction($"Shutting down machine [{_vmStatus.MachineName}]", true);
                // The source is deleted only when SafeShutdown reports success, so a machine that
                // would not stop is kept.
                if (XenAPITools.SafeShutdown(_session, m_oVM.opaque_ref, false, _jobLogger))
                {
                    if (_job.Migrate.DeleteSourceMachine)
                    {
                        RaiseVMAction($"Removing virtual machine [{_vmStatus.MachineName}]", true);
                        XenAPITools.KillVMAndStorage(_session, m_oVM.opaque_ref, true, false, _jobLogger);
                    }
                }
            }
            // Runs after the rename so the new copy is counted among the dated machines.
            EnforceRetentionPeriods(sNewVMName);

            if (_job.Migrate.StartDestinationMachine)
            {
                RaiseVMAction($"Starting machine [{sNewVMName}]", true);
                XenAPITools.SafeStart(_destSession, oDestVmRef, false, _jobLogger);
            }
            bSuccess = true;
            return bSuccess;
        }

        /// <summary>
        /// Does nothing and returns 0 unless RetentionCount is above zero; otherwise returns how
        /// many old copies were removed.
        /// </summary>
        private int EnforceRetentionPeriods(string sNewVMName)
        {
            string sMask;
            var iDiff = 0;
            var iRemoved = 0;

            if (_job.Migrate.RetentionCount > 0)
            {
                sMask = MIGRATED_PREFIX + _vmStatus.MachineName + BaseObmenoFile.FILENAME_SPLITTER + "*";
                LogInfo("Enforcing VM retention");
                LogInfo("   Finding all VMs matching [" + sMask + "]");
                // Keeps only real machines, not snapshots or templates, whose label matches the
                // mask and whose remainder after the prefix parses exactly as a timestamp, so
                // another machine whose name merely begins with this name plus the splitter is
                // excluded.
                var lstOldVMsRef = VM.get_all_records(_destSession).Where(kvp => kvp.Value.is_a_snapshot == false && kvp.Value.is_a_template == false && kvp.Value.name_label.Like(sMask) && HasMigrationDateSuffix(kvp.Value.name_label, sMask.Substring(0, sMask.Length - 1))).Select(kvp => kvp.Value).ToList();
                // Ascending by timestamp, so the oldest copies come first.
                lstOldVMsRef.Sort(new VMDateComparer());
                LogInfo($"   {lstOldVMsRef.Count()} matching VMs were found, {_job.Migrate.RetentionCount} are allowed.");
                // Example: RetentionCount 2 with three matching copies gives iDiff 1, and the loop
                // removes index 0, the oldest. With a positive count the last, newest entry is
                // never reached.
                iDiff = Convert.ToInt32(lstOldVMsRef.Count() - _job.Migrate.RetentionCount);

                if (iDiff > 0)
                {
                    LogInfo("   Retention Clean Up starting...");
                    for (iRemoved = 0; iRemoved <= iDiff - 1; iRemoved++)
                    {
                        XenAPITools.KillVMAndStorage(_destSession, lstOldVMsRef[iRemoved], true, false);
                    }
                    LogInfo($"Retention completed. Removed {iRemoved} VMs.");
                }
                else
                    LogInfo($"Retention Clean up not required.");
            }

            return iRemoved;
        }

        /// <summary>
        /// A null format provider means the current culture, so the month abbreviation must match
        /// the culture the timestamp was written in.
        /// </summary>
        private static bool HasMigrationDateSuffix(string sName, string sPrefix)
        {
            DateTime dt;
            return sName.StartsWith(sPrefix) && DateTime.TryParseExact(sName.Substring(sPrefix.Length), "yyyy-MMM-dd-HH-mm", null, System.Globalization.DateTimeStyles.AssumeLocal, out dt);
        }

        /// <summary>
        /// Labels that do not split into exactly three parts, such as one whose machine name
        /// contains the splitter, or whose third part fails to parse, compare as DateTime.MinValue
        /// and sort ahead of every dated copy, first in line for removal. Convert.ToChar requires
        /// FILENAME_SPLITTER to be a single character.
        /// </summary>
        private class VMDateComparer : IComparer<VM>
        {
            public int Compare(VM x, VM y)
            {
                DateTime dtX = DateTime.MinValue;
                DateTime dtY = DateTime.MinValue;

                var asX = x.name_label.Split(Convert.ToChar(BaseObmenoFile.FILENAME_SPLITTER));
                var asY = y.name_label.Split(Convert.ToChar(BaseObmenoFile.FILENAME_SPLITTER));

                if (asX.Length == 3) DateTime.TryParseExact(asX[2], "yyyy-MMM-dd-HH-mm", null, System.Globalization.DateTimeStyles.AssumeLocal, out dtX);

                if (asY.Length == 3) DateTime.TryParseExact(asY[2], "yyyy-MMM-dd-HH-mm", null, System.Globalization.DateTimeStyles.AssumeLocal, out dtY);

                return dtX.CompareTo(dtY);
            }
        }
        /// <summary>
        /// For each source VIF whose network has a mapping with a destination UUID, the source
        /// record is copied, pointed at the destination machine and network, and recreated in place
        /// of the destination VIF with the same device name. A device with no destination
        /// counterpart gets nothing created. Errors, including a duplicate device key, are logged
        /// and not thrown, so mapping never fails the migration.
        /// </summary>
        protected void SetVIFs(string oSrcVMRef, string sDestVMRef, List<NetworkMapping> lstSelection)
        {
            try
            {
                if (lstSelection.Count > 0)
                {
                    var oDestVMRefs = VM.get_VIFs(_destSession, sDestVMRef);
                    var lstDestVIFs = new Dictionary<string, XenRef<VIF>>();
                    foreach (var oSrcVifRef in oDestVMRefs)
                        lstDestVIFs.Add(VIF.get_device(_destSession, oSrcVifRef), oSrcVifRef);

                    XenRef<VIF> oDestVIFRef = null;

                    foreach (var oRef in VM.get_VIFs(_session, oSrcVMRef))
                    {
                        var oVif = VIF.get_record(_session, oRef);
                        var oSrcNetwork = Network.get_record(_session, oVif.network);
                        // If several mappings share a source UUID, the first with a destination
                        // wins.
                        var oMap = lstSelection.FirstOrDefault(n => n.SrcNetworkUUID == oSrcNetwork.uuid && !string.IsNullOrEmpty(n.DestNetworkUUID));
                        if (oMap != null)
                        {
                            oVif.VM = new XenRef<VM>(sDestVMRef);
                            oVif.network = Network.get_by_uuid(_destSession, oMap.DestNetworkUUID);
                            if (lstDestVIFs.TryGetValue(oVif.device, out oDestVIFRef))
                            {
                                LogInfo($"Reconfiguring Network Interface [{oVif.device}] on destination.");
                                // The old interface is destroyed before the copy is created, since
                                // both carry the same device name.
                                VIF.destroy(_destSession, oDestVIFRef);
                                VIF.create(_destSession, oVif);
                            }
                        }
                        else
                            LogInfo($"The Job did not specify a network migration for  {oSrcNetwork.name_label}");
                    }
                }
            }
            catch (Exception ex)
            {
                LogError($"An error occurred while mapping Networks. Details : {ex.Message}");
            }
        }

        /// <summary>
        /// Does nothing for a null reference; otherwise deletes the machine and its storage on the
        /// destination.
        /// </summary>
        protected void CleanUpPreexitingMachine(XenAPI.Session oSession, XenRef<VM> oExistingNewVMRef)
        {
            if (oExistingNewVMRef != null)
            {
                RaiseVMAction("Removing Pre-existing Machine...", true);
                var oVmPre = VM.get_record(oSession, oExistingNewVMRef);
                XenAPITools.KillVMAndStorage(_destSession, oVmPre, true, false);
            }
        }

    }
}
