/*
 * Runs the export-side handling of one virtual machine against a XenAPI host, using API calls for
 * most steps and xe commands over SSH for disk plugging. ProcessVMAsync resolves the backup's
 * saved location, loads the VM record into m_oVM, resets m_lstDetachedVDIs and then calls the
 * subclass's InternalProcessVMAsync. PrepareMachineForExport and FinalizeExportBasedJob work as a
 * pair. The first marks each disk as excluded or kept, may change the power state, detaches
 * excluded disks and usually takes a snapshot. The second removes that snapshot, or reattaches
 * disks and restores the power state when the VM itself was exported. MarkVDIs and DetachVDIs find
 * the job's VM settings through m_oVM.uuid, so m_oVM must be loaded before either runs.
 */
using Melvevan.Libraries.VelviTia.Extensions;
using Obmeno.Core.Artifacts;
using Obmeno.Core.JobProcessors;
using Obmeno.Core.Jobs;
using Renci.SshNet;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using XenAPI;
using Obmeno.Core.Settings;
using System.Diagnostics;
using System.Threading;

namespace Obmeno.Core.VMProcessors.Base
{
    public abstract class BaseVMExportProcessor : BaseVMProcessor
    {
        #region Protected Constants

        /// <summary>
        /// Key written into each disk VBD's other_config by MarkVDIs as "True" or "False";
        /// DetachVDIs reads it back to decide which disks to remove.
        /// </summary>
        protected const string DETACH_CONFIG = "obmeno-disk-ignore";
        /// <summary>
        /// Tag put on every VM snapshot and VDI snapshot created here.
        /// </summary>
        public const string OBMENO_OWNERSHIP_TAG = "owned_by_obmeno";
        public const string OBMENO_MASTER_TAG = "obmeno_master";

        #endregion Protected Constants

        #region Protected Fields

        /// <summary>
        /// Settings for the VM being processed, supplied at construction; ExcludeBeforeSnapshot
        /// decides whether excluded disks leave the live VM or only its snapshot.
        /// </summary>
        protected VMInfo m_oVMInfo;
        /// <summary>
        /// Full record of the VM, filled by ProcessVMAsync with opaque_ref set by hand so later
        /// calls can pass it as a reference.
        /// </summary>
        protected XenAPI.VM m_oVM;
        /// <summary>
        /// Disks currently removed from a VM and still owed a reattach; each record keeps the old
        /// VBD so device, type and mode can be recreated.
        /// </summary>
        protected List<VDIDetachmentRecord> m_lstDetachedVDIs;
        /// <summary>
        /// Backup destination looked up in ProcessVMAsync; it stays null for snapshot-only jobs.
        /// </summary>
        protected SavedLocation _savedLocation;

        #endregion Protected Fields

        #region Constructor

        public BaseVMExportProcessor(ObmenoJob oJob, VMInfo oVMInfo, SessionAndInfo oSession, SshClient oSSHClient, CancellationToken cancellationToken, IJobLogger jobLogger)
            : base(oJob, oSession, oSSHClient, cancellationToken, jobLogger)
        {
            m_oVMInfo = oVMInfo;

            // Registers this VM's UUID and display name with the status tracker before any
            // processing starts.
            _vmStatus.Prepare(oVMInfo.UUID, m_oVMInfo.DisplayName);
        }

        #endregion Constructor

        #region Protected Methods

        protected abstract void PerformPostVMProcessingTasks(ObmenoFileInfo oObmenoFI);

        protected abstract void PerformPreVMProcessingTasks(ObmenoFileInfo oObmenoFI);

        /// <summary>
        /// Moves the VM into the power state the job asks for before snapshotting and returns
        /// whether that step succeeded. Any enum value without a case leaves the result false.
        /// </summary>
        protected bool PerformPreAction(string vmRef, VMSettings.eVMActionBeforeSnapshotting ePreAction)
        {
            bool bRes = false;

            RaiseVMAction("Changing Power State to " + ePreAction.GetDescription(), true);

            switch (ePreAction)
            {
                case Obmeno.Core.Jobs.VMSettings.eVMActionBeforeSnapshotting.Shutdown:
                    {
                        bRes = XenAPITools.SafeShutdown(_session, vmRef, false, _jobLogger);
                        break;
                    }
                case Obmeno.Core.Jobs.VMSettings.eVMActionBeforeSnapshotting.Shutdown_With_One_Attempt_Of_Force:
                    {
                        bRes = XenAPITools.SafeShutdown(_session, vmRef, true, _jobLogger);
                        break;
                    }
                case Obmeno.Core.Jobs.VMSettings.eVMActionBeforeSnapshotting.Suspend:
                    {
                        bRes = XenAPITools.SafeSuspend(_session, vmRef, _jobLogger);
                        break;
                    }
                case Obmeno.Core.Jobs.VMSettings.eVMActionBeforeSnapshotting.DoNothing:
                    {
                        bRes = true;
                        break;
                    }
            }

            return bRes;
        }

        /// <summary>
        /// Reverses PerformPreAction by unpausing, starting or resuming the VM. Callers only invoke
        /// it when the power state before and after the pre-action differ.
        /// </summary>
        protected bool UnPerformPreAction(string vmRef, VMSettings.eVMActionBeforeSnapshotting ePreAction)
        {
            bool bRes = false;

            RaiseVMAction("Restoring Power State...", true);

            switch (ePreAction)
            {
                case Obmeno.Core.Jobs.VMSettings.eVMActionBeforeSnapshotting.Pause:
                    {
                        bRes = XenAPITools.SafeUnpause(_session, vmRef, false, _jobLogger);
                        break;
                    }
                case Obmeno.Core.Jobs.VMSettings.eVMActionBeforeSnapshotting.Shutdown:
                case Obmeno.Core.Jobs.VMSettings.eVMActionBeforeSnapshotting.Shutdown_With_One_Attempt_Of_Force:
                    {
                        bRes = XenAPITools.SafeStart(_session, vmRef, false, null);
                        break;
                    }
                case Obmeno.Core.Jobs.VMSettings.eVMActionBeforeSnapshotting.Suspend:
                    {
                        bRes = XenAPITools.SafeResume(_session, vmRef, false, _jobLogger);
                        break;
                    }
                case Obmeno.Core.Jobs.VMSettings.eVMActionBeforeSnapshotting.DoNothing:
                    {
                        bRes = true;
                        break;
                    }
            }

            return bRes;
        }

        /// <summary>
        /// Readies one VM for export and returns what should be exported: a fresh snapshot
        /// (IsSnapshot true) or the VM or template itself (IsSnapshot false, with both power states
        /// recorded). Excluded disks are always cut out. Either they leave the live VM before the
        /// snapshot and come back right after it, or they are detached from the snapshot and
        /// destroyed there.
        /// </summary>
        protected VMOrSnapshotInfo PrepareMachineForExport(XenAPI.VM oVM, string sVMOrSnapshotName, bool bForceSnapshot)
        {
            VMOrSnapshotInfo result;
            bool bShouldCreateCopy = false;

            //Debug entry point to test failing a job
            if (System.Diagnostics.Debugger.IsAttached)
            {
                var rnd = new Random();
                // Next(0, 5) returns 0 to 4, so about one call in five fails while a debugger is
                // attached.
                var x = rnd.Next(0, 5);

                if (x == 1)
                    throw new ApplicationException("Random chance of failure was triggered.");
            }

            //Update VDI Exclusions for this VM
            MarkVDIs(oVM.opaque_ref);

            //Pre-process and get the VMs pre-processing state
            vm_power_state ePreProcessingState = VM.get_power_state(_session, oVM.opaque_ref);
            // Both power states are read around the pre-action. Comparing them later shows whether
            // this method changed the VM and so must undo the change.
            PerformPreAction(oVM.opaque_ref, _job.VMs.VMActionBeforeSnapshotting);
            vm_power_state ePostProcessingState = VM.get_power_state(_session, oVM.opaque_ref);

            switch (ePostProcessingState)
            {
                // A VM still running, or in an unknown state, is always snapshotted.
                case vm_power_state.Running:
                case vm_power_state.unknown:
                    {
                        break;
                    }
                default:
                    {
                        // Halted, paused or suspended VMs skip the snapshot when
                        // DoNotSnapShotHalted is set. For example, the Shutdown pre-action leaves
                        // a running VM Halted, and with that setting and no forced snapshot the
                        // halted VM is exported directly.
                        bShouldCreateCopy = _job.VMs.DoNotSnapShotHalted;
                        break;
                    }
            }

            //Detach VDIs where the pre-exclude is enabled
            if (m_oVMInfo.ExcludeBeforeSnapshot)
            {
                // Excluded disks leave the live VM now so the snapshot never contains them; the
                // records are kept for reattachment.
                m_lstDetachedVDIs = DetachVDIs(oVM.opaque_ref);
            }

            if (!oVM.is_a_template)
            {
                // A forced snapshot overrides the halted-VM shortcut.
                if (bForceSnapshot || !bShouldCreateCopy)
                {
                    try
                    {
                        // This step relies on the marks MarkVDIs wrote being present on the
                        // snapshot's VBDs.
                        result = GenerateSnaphot(oVM, sVMOrSnapshotName);

                        if (!m_oVMInfo.ExcludeBeforeSnapshot)
                        {
                            //Detach VDIs and then Remove Them
                            List<VDIDetachmentRecord> lstDetachments = DetachVDIs(result.Ref);
                            // These VDIs belong to the snapshot, so destroying them drops the
                            // excluded disks from the export and leaves the live VM's disks alone.
                            DestroySnapshotDetachedVDIs(lstDetachments);
                        }
                        else if (m_oVMInfo.ExcludeBeforeSnapshot)
                        {
                            //Re-attach the VDIs detached before the snapshot
                            AttachVDIs(m_lstDetachedVDIs);
                            // The disks are back on the VM, so clearing the list stops
                            // FinalizeExportBasedJob from attaching them a second time.
                            m_lstDetachedVDIs.Clear();
                        }
                    }
                    finally
                    {
                        //Check state and done if needed
                        if (ePreProcessingState != ePostProcessingState)
                            UnPerformPreAction(oVM.opaque_ref, _job.VMs.VMActionBeforeSnapshotting);
                    }
                }
                else //Lets not create a snapshot
                {
                    // No snapshot path: the VM itself is the export source, so any disks detached
                    // here stay off until FinalizeExportBasedJob reattaches them and restores the
                    // power state.
                    result = new VMOrSnapshotInfo(sVMOrSnapshotName, oVM.name_label, oVM.opaque_ref, oVM.uuid, false);

                    //Detach VDIs where the pre-exclude is not enabled
                    if (!m_oVMInfo.ExcludeBeforeSnapshot)
                        m_lstDetachedVDIs = DetachVDIs(result.Ref);

                    //Check state and tag it for done work
                    result.PreProcessingState = ePreProcessingState;
                    // Recorded here because the power state is restored in FinalizeExportBasedJob,
                    // not in this method.
                    result.PostProcessingState = ePostProcessingState;
                }
            }
            else
            {
                // Templates are never snapshotted; they follow the same direct-export path as a
                // halted VM.
                result = new VMOrSnapshotInfo(sVMOrSnapshotName, oVM.name_label, oVM.opaque_ref, oVM.uuid, false);

                //Detach VDIs where the pre-exclude is not enabled
                if (!m_oVMInfo.ExcludeBeforeSnapshot)
                    m_lstDetachedVDIs = DetachVDIs(result.Ref);

                //Check state and tag it for done work
                result.PreProcessingState = ePreProcessingState;
                result.PostProcessingState = ePostProcessingState;
            }

            return result;
        }

        /// <summary>
        /// Marks every disk VBD that has a VDI with "True" when its VDI UUID is in the VM's
        /// ExcludedVDIs, otherwise "False". CD and empty drives are skipped. The VM settings are
        /// found through m_oVM.uuid, not oVMRef, so a VM missing from IncludedVMs gets no marks.
        /// Errors are rethrown.
        /// </summary>
        protected void MarkVDIs(string oVMRef)
        {
            try
            {
                VMInfo oVMInfo = _job.VMs.IncludedVMs.FirstOrDefault(v => v.UUID == m_oVM.uuid);
                if (oVMInfo != null)
                {
                    List<XenRef<VBD>> vbds = XenAPI.VM.get_VBDs(_session, oVMRef);

                    //Loop through all the VBDs and mark them as excluded or included
                    foreach (XenRef<VBD> vbd in vbds)
                    {
                        VBD oVBD = VBD.get_record(_session, vbd);

                        //We only care about Disk VBDs
                        if (oVBD.type == vbd_type.Disk)
                        {
                            //Don't try and do Empty VDIs
                            if (!Helper.IsNullOrEmptyOpaqueRef((string)oVBD.VDI))
                            {
                                VDI oVDI = VDI.get_record(_session, oVBD.VDI);
                                bool bExclude = oVMInfo.ExcludedVDIs.Contains(oVDI.uuid);

                                if (!oVBD.other_config.ContainsKey(DETACH_CONFIG))
                                    oVBD.other_config.Add(DETACH_CONFIG, "");

                                // Convert.ToString(bool) yields "True" or "False", the exact form
                                // Convert.ToBoolean parses back in DetachVDIs.
                                oVBD.other_config[DETACH_CONFIG] = Convert.ToString(bExclude);
                                // The whole other_config map is written back, not just the one
                                // key.
                                VBD.set_other_config(_session, vbd, oVBD.other_config);
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Removes every VBD of the given VM or snapshot whose mark is "True" and returns one
        /// record per VBD actually destroyed. Any error stops the loop and is only logged, so the
        /// list may be partial but still matches what was removed.
        /// </summary>
        protected List<VDIDetachmentRecord> DetachVDIs(string oVMRef)
        {
            List<VDIDetachmentRecord> lstVDIDetachments = new List<VDIDetachmentRecord>();

            try
            {
                VMInfo oVMInfo = _job.VMs.IncludedVMs.FirstOrDefault(v => v.UUID == m_oVM.uuid);
                if (oVMInfo != null)
                {
                    List<XenRef<VBD>> vbds = XenAPI.VM.get_VBDs(_session, oVMRef);

                    //Loop through all the VBDs and Detach the VBDs as requested
                    foreach (XenRef<VBD> vbd in vbds)
                    {
                        VBD oVBD = VBD.get_record(_session, vbd);

                        string sDetachThis = "";

                        // VBDs without the key, such as those MarkVDIs skipped, are never
                        // detached.
                        if (oVBD.other_config.TryGetValue(DETACH_CONFIG, out sDetachThis))
                        {
                            if (Convert.ToBoolean(sDetachThis))
                            {
                                VDI oVDI = VDI.get_record(_session, oVBD.VDI);

                                LogInfo("Detaching Disk : " + oVDI.name_label);
                                LogInfo("           VBD : " + oVBD.uuid);
                                LogInfo("           VDI : " + oVDI.uuid);
                                LogInfo("           Dev : " + oVBD.userdevice);

                                LogInfo("        Action : Freeing VBD Ownership");
                                // Clears the VBD's owner flag before removal; a failure here
                                // throws and ends the loop through the catch below.
                                RunSSHCommand(FailedCommandAction.Exception, "xe vbd-param-set uuid={0} other-config:owner=false", oVBD.uuid);

                                //Only do this part should the VBD be attached i.e. VM is running.
                                if (oVBD.currently_attached)
                                {
                                    LogInfo("        Action : Un-Plugging VBD");
                                    // An unplug failure is only logged. The destroy below is still
                                    // attempted, and a failed destroy throws into the catch below.
                                    if (RunSSHCommand(FailedCommandAction.LogError, "xe vbd-unplug uuid={0} force:true", oVBD.uuid).ExitStatus != 0)
                                        LogError("        Error : The backup will continue with this Disk still Attached");
                                }

                                LogInfo("        Action : Removing VBD");
                                if (RunSSHCommand(FailedCommandAction.Exception, "xe vbd-destroy uuid={0}", oVBD.uuid).ExitStatus != 0)
                                    LogError("        Error : The backup will continue with this Disk still Attached");
                                else
                                    lstVDIDetachments.Add(new VDIDetachmentRecord(oVMRef, oVMInfo.UUID, oVDI.uuid, oVBD));
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                LogError(ex.Message);
                LogError("The backup will continue with some Disks still Attached");
            }

            return lstVDIDetachments;
        }

        /// <summary>
        /// Destroys the VDI behind each detachment record and returns true once at least one is
        /// destroyed; an empty list gives false. Records whose VBD was attached when captured are
        /// skipped. An exception ends the loop and leaves the remaining VDIs on storage.
        /// </summary>
        protected bool DestroySnapshotDetachedVDIs(List<VDIDetachmentRecord> lstDetachments)
        {
            bool bRes = false;

            try
            {
                if (lstDetachments.Count > 0)
                {
                    RaiseVMAction("Removing Detached Disks...", true);

                    foreach (VDIDetachmentRecord oVDIDR in lstDetachments)
                    {
                        if (oVDIDR.VBD.currently_attached)
                            LogError("A currently attached VBD was found in the Detachment List. This is an error and it will be skipped.");
                        else
                        {
                            VDI.destroy(_session, oVDIDR.VBD.VDI);
                            bRes = true;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                LogError(ex.Message);
                LogError("This VDI will left on your Storage Device. You may need to manually remove it.");
            }

            return bRes;
        }

        /// <summary>
        /// Rebuilds each VBD from its record with the original device, type and mode, and plugs it
        /// only if the VM is running at that moment. An empty list returns true. Otherwise the
        /// result reflects the last record handled, and a record whose create fails does not set
        /// it.
        /// </summary>
        private bool AttachVDIs(List<VDIDetachmentRecord> lstDetachments)
        {
            bool bRes = false;

            try
            {
                if (lstDetachments.Count > 0)
                {
                    RaiseVMAction("Attaching Disks...", true);

                    foreach (VDIDetachmentRecord oVDIDR in lstDetachments)
                    {
                        vm_power_state PreAttachState = VM.get_power_state(_session, oVDIDR.VM_Ref);

                        LogInfo("Attaching Disk");
                        LogInfo("           VDI : " + oVDIDR.VDI_UUID);
                        LogInfo("           Dev : " + oVDIDR.VBD.userdevice);

                        LogInfo("        Action : Creating VBD");
                        // The VM is addressed by the UUID stored in the record, so disks return to
                        // the VM they came from.
                        var cmdResult = RunSSHCommand(FailedCommandAction.Exception, "xe vbd-create vm-uuid={0} device={1} vdi-uuid={2} type={3} mode={4}", oVDIDR.VM_UUID, oVDIDR.VBD.userdevice, oVDIDR.VDI_UUID, oVDIDR.VBD.type.ToString(), oVDIDR.VBD.mode.ToString());
                        if (cmdResult.ExitStatus == 0)
                        {
                            if (PreAttachState == vm_power_state.Running)
                            {
                                LogInfo("           VBD : " + cmdResult.Result);
                                LogInfo("        Action : Plugging VBD");
                                // The xe vbd-create output (cmdResult.Result) is the new VBD's
                                // UUID, which the plug command needs.
                                bRes = RunSSHCommand(FailedCommandAction.Exception, "xe vbd-plug uuid={0}", cmdResult.Result).ExitStatus == 0;
                            }
                            else
                                bRes = true;
                        }
                    }
                }
                else
                    bRes = true;
            }
            catch (Exception ex)
            {
                throw ex;
            }

            return bRes;
        }

        /// <summary>
        /// Snapshots one disk, renames it with a prefix, stamps the time into its description and
        /// tags it as owned. The record is returned with its reference filled so callers can use it
        /// in later API calls.
        /// </summary>
        protected VDI GenerateVDISnaphot(VDI vdi)
        {
            VDI oVDIRecord;
            XenRef<VDI> vdiRef = VDI.snapshot(_session, vdi.opaque_ref, null);

            VDI.set_name_label(_session, vdiRef, "xackupdelta-" + vdi.name_label);
            VDI.set_name_description(_session, vdiRef, "Obmeno [Backup] delta snapshot @ " + DateTime.Now.ToString());
            VDI.add_tags(_session, vdiRef, OBMENO_OWNERSHIP_TAG);
            oVDIRecord = VDI.get_record(_session, vdiRef);
            oVDIRecord.opaque_ref = vdiRef;

            return oVDIRecord;
        }

        /// <summary>
        /// Creates a VM snapshot of the job's chosen type, tags it with the ownership tag and the
        /// job's UniqueID, and returns its info marked as a snapshot. A XenAPI Failure while
        /// creating the requested type is only logged, and a plain disk snapshot is then tried; an
        /// error in that fallback propagates.
        /// </summary>
        protected VMOrSnapshotInfo GenerateSnaphot(XenAPI.VM oVM, string sSnapshotName)
        {
            SshCommand cmdRes;
            string sSnapshotRef = null;
            VMOrSnapshotInfo oResult = null;

            RaiseVMAction("Creating Snapshot...", true);
            LogInfo("Creating Snapshot with name [" + sSnapshotName + "]");

            //Attempt to EJECT CD if any
            try
            {
                // Any CD is ejected first. Failure here is logged but never stops the snapshot.
                cmdRes = _sshClient.RunCommand(string.Format("xe vm-cd-eject uuid={0}", VM.get_uuid(_session, oVM.opaque_ref)));
                if (cmdRes.Error != "")
                    LogInfo("Failed to Eject CD/DVD attachments");
            }
            catch (Exception ex)
            {
                LogInfo("Eject Failed : " + ex.Message);
            }

            try
            {
                switch (_job.VMs.SnapshotType)
                {
                    case VMSettings.eSnapshotType.Snapshot:
                        {
                            sSnapshotRef = VM.snapshot(_session, oVM.opaque_ref, sSnapshotName);
                            break;
                        }
                    case VMSettings.eSnapshotType.Quiesced_Snapshot:
                        {
                            // Tries up to QuiesceSnapshotRetryCount times. With a count of 3,
                            // attempts 1 to 3 run, and after the third failure nRetries is 4, so
                            // the exception is rethrown. A count of 0 or less runs no attempt and
                            // goes straight to the fallback below.
                            int nRetries = 1;

                            while (string.IsNullOrEmpty(sSnapshotRef) && nRetries <= _job.VMs.QuiesceSnapshotRetryCount)
                            {
                                try
                                {
                                    sSnapshotRef = VM.snapshot_with_quiesce(_session, oVM.opaque_ref, sSnapshotName);
                                }
                                catch (Exception ex)
                                {
                                    LogWarning("Failed to create the Quiesced snapshot on attempt " + nRetries + " of " + _job.VMs.QuiesceSnapshotRetryCount
                                        + ". Details : " + ex.Message);
                                    nRetries += 1;

                                    if (nRetries > _job.VMs.QuiesceSnapshotRetryCount)
                                        throw ex;
                                }
                            }
                            break;
                        }
                    case VMSettings.eSnapshotType.Checkpoint:
                        {
                            //Check Point snapshots full memory while snapshots only store L1 info of memory
                            sSnapshotRef = VM.checkpoint(_session, oVM.opaque_ref, sSnapshotName);
                            break;
                        }
                }
            }
            catch (Failure fEx)
            {
                LogWarning("Failed to create the required snapshot. Details : " + fEx.Message);
            }

            // Reached when the requested snapshot failed with a Failure or never ran.
            if (string.IsNullOrEmpty(sSnapshotRef))
            {
                sSnapshotRef = VM.snapshot(_session, oVM.opaque_ref, sSnapshotName);

                LogWarning("Snapshot creation was successful with a standard 'Disk Only' Snapshot");
            }

            if (!string.IsNullOrEmpty(sSnapshotRef))
            {
                string sSnapshotUUID = XenAPI.VM.get_uuid(_session, sSnapshotRef);
                oResult = new VMOrSnapshotInfo(sSnapshotName, oVM.name_label, sSnapshotRef, sSnapshotUUID, true);
                VM.add_tags(_session, sSnapshotRef, OBMENO_OWNERSHIP_TAG);
                // The job's UniqueID tag ties the snapshot to the job that made it.
                VM.add_tags(_session, sSnapshotRef, _job.UniqueID);
            }

            return oResult;
        }

        /// <summary>
        /// Undoes PrepareMachineForExport. A snapshot is destroyed together with its storage. When
        /// the VM itself was exported, its detached disks are reattached first and then its power
        /// state is restored if the pre-action changed it. Null info or a null Ref does nothing.
        /// </summary>
        protected void FinalizeExportBasedJob(VMOrSnapshotInfo oVMOrSnapInfo)
        {
            if (oVMOrSnapInfo != null && oVMOrSnapInfo.Ref != null)
            {
                if (oVMOrSnapInfo.IsSnapshot)
                {
                    RaiseVMAction("Removing Snapshot of [" + oVMOrSnapInfo.OriginalName + "]", true);
                    XenAPITools.KillVMAndStorage(_session, oVMOrSnapInfo.Ref, true, false, null);
                }
                else
                {
                    AttachVDIs(m_lstDetachedVDIs);

                    if (oVMOrSnapInfo.PreProcessingState != oVMOrSnapInfo.PostProcessingState)
                        UnPerformPreAction(oVMOrSnapInfo.Ref, _job.VMs.VMActionBeforeSnapshotting);
                }
            }
        }

        /// <summary>
        /// Entry point for one VM. It always raises start and complete events and logs every
        /// exception instead of throwing, so false means failure or abort. The subclass's
        /// InternalProcessVMAsync runs only after m_oVM and m_lstDetachedVDIs are set and the job
        /// has not been aborted.
        /// </summary>
        public async Task<bool> ProcessVMAsync()
        {
            bool bRes = false;

            try
            {
                if (_job.Backup != null && !_job.Backup.SnapshotOnly)
                {
                    // A saved location is needed only when the backup writes files; a
                    // snapshot-only job or one without backup settings skips the lookup.
                    this._savedLocation = Obmeno.Core.Settings.ObmenoCoreSettings.Instance.SavedLocations.FirstOrDefault(x => x.Id == _job.Backup.SavedLocationId);

                    if (_savedLocation == null)
                        throw new ApplicationException("The Job refers to a Saved Location that does not exist.");
                }

                RaiseVMStarted(DestinationDisplayName);
                XenRef<XenAPI.VM> vmRef;

                vmRef = XenAPI.VM.get_by_uuid(_session, m_oVMInfo.UUID);
                m_oVM = XenAPI.VM.get_record(_session, vmRef);
                m_oVM.opaque_ref = vmRef;

                // A new list per run, so DetachVDIs and AttachVDIs never see records from an
                // earlier VM.
                m_lstDetachedVDIs = new List<VDIDetachmentRecord>();

                if (!Aborted)
                    bRes = await InternalProcessVMAsync();
                else
                    LogError("The Job was aborted before this VM got a chance to Start.");
            }
            catch (Exception ex1)
            {
                LogException(ex1);
                LogError("This VM Job could not be executed. Check previous Error messages.");
            }
            finally
            {
                RaiseVMComplete();
            }

            return bRes;
        }

        protected abstract Task<bool> InternalProcessVMAsync();

        protected abstract string DestinationDisplayName { get; }

        /// <summary>
        /// Decides whether to discard the existing master snapshot. If one exists and forceFlag or
        /// MasterForceRequired says so, it is destroyed, oMasterSnapShot becomes null and forceFlag
        /// is cleared. If destruction fails, both are left as they were. In every other case
        /// forceFlag ends false; for example, forceFlag true with no master becomes false with
        /// nothing destroyed.
        /// </summary>
        protected void CheckForceNewMaster(ref bool forceFlag, ref VMOrSnapshotInfo oMasterSnapShot)
        {
            if (oMasterSnapShot != null)
            {
                bool bForced = forceFlag || MasterForceRequired(oMasterSnapShot);

                if (bForced)
                {
                    LogInfo("Forcing a new Master Snapshot...");

                    try
                    {
                        XenAPITools.KillVMAndStorage(_session, oMasterSnapShot.Ref, false, true, null);
                        oMasterSnapShot = null;
                        forceFlag = false;
                        LogInfo("Master Snapshot has been removed");
                    }
                    catch (Exception)
                    {
                        LogWarning("Master Snapshot could not be removed. Force New Master could not be applied.");
                    }
                }
                else
                {
                    forceFlag = false;
                }
            }
            else
            {
                forceFlag = false;
            }
        }

        /// <summary>
        /// Hook for subclasses to demand a new master from the snapshot's own state; by default
        /// none is required.
        /// </summary>
        protected virtual bool MasterForceRequired(VMOrSnapshotInfo oMasterSnapShot)
        {
            return false;
        }

        #endregion Protected Methods
    }
}
