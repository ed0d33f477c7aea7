using Melvevan.Libraries.VelviTia.Extensions;
using Renci.SshNet;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using Obmeno.Core.Artifacts;
using Obmeno.Core.Exceptions;
using Obmeno.Core.JobProcessors;
using Obmeno.Core.Jobs;
using Obmeno.Core.VMProcessors.Migration;
using XenAPI;

namespace Obmeno.Core.VMProcessors.Replication
{
    /// <summary>
    /// Replicates a VM to a second pool, either as a full copy or as per-disk differences against a
    /// master snapshot kept on the source. On the destination, copies are named
    /// "Replicated-&lt;machine&gt;~&lt;setId&gt;", so retention can find them by mask and sort them
    /// by set id.
    /// </summary>
    internal class TrueDiffReplicationVMProcessor : MigrationVMProcessor
    {
        public TrueDiffReplicationVMProcessor( ObmenoJob oJob,
                                               VMInfo oVMInfo,
                                               SessionAndInfo oSession,
                                               SessionAndInfo oDestinationSession,
                                               SshClient oSSHClient,
                                               CancellationToken cancellationToken,
                                               IJobLogger jobLogger) : base( oJob, oVMInfo, oSession, oDestinationSession, oSSHClient, cancellationToken, jobLogger)
        {
        }

        protected override string ActionVerb => @"Replicating";

        /// <summary>
        /// Exceptions are caught here, so a failed run returns false instead of throwing. On abort
        /// only the message is logged, not the full exception.
        /// </summary>
        protected override async Task<bool> InternalProcessVMAsync()
        {
            bool ret = false;
            try
            {
                // The newest master is located before the force check, because CheckForceNewMaster
                // can replace or clear it by reference.
                VMOrSnapshotInfo oMasterSnapShot = FindMasterSnapShot();

                bool bForce = _job.Replication.ForceMasterOnNextRun;
                CheckForceNewMaster( ref bForce, ref oMasterSnapShot );
                // Written back even when unchanged. The check may have reset or set the flag, and
                // the next run reads the stored value.
                _job.Replication.ForceMasterOnNextRun = bForce; // Override after check because the job class makes it into a non pausable job.

                // A full master is made when differential mode is off or when no usable master
                // remains after the force check.
                if (_job.Replication.UseDifferentialReplication == false  ||
                    oMasterSnapShot == null )
                {
                    // Pruning first frees a slot for the copy about to be made. Pruning afterwards
                    // runs only on success, so a failed master never causes an existing copy to be
                    // deleted.
                    if( _job.Replication.ApplyRetentionFirst )
                        EnforceRetention(true);

                    ret = await ProcessMasterAsync();

                    if( ret && 
                        _job.Replication.ApplyRetentionFirst == false )
                        EnforceRetention( false );
                }
                else
                {
                    // A master exists and differential mode is on, so only disk differences are
                    // sent.
                    ret = await ProcessDelta(oMasterSnapShot);
                }
            }
            catch (Exception ex)
            {
                if (Aborted)
                    LogError(ex.Message);
                else
                {
                    LogException(ex);
                    if (ex.InnerException != null)
                        LogException(ex.InnerException);
                }
            }

            return ret;
        }

        protected override string DestinationDisplayName => _job.Replication.DestinationServer.ServerAddress;

        /// <summary>
        /// The set id is built from local time to the minute. Two runs in the same minute produce
        /// the same VM and snapshot names, and sorting cannot tell them apart.
        /// </summary>
        private async Task<bool> ProcessMasterAsync()
        {
            // Generate a set id which will be used to label the VM and Snapshot.
            string sSetId = DateTime.Now.ToString("yyMMddHHmm");

            // Generate the Source Machine Name.
            string sReplicatedVMName = string.Format( "{0}-{1}~{2}", "Replicated", _vmStatus.MachineName, sSetId );

            // In differential mode the snapshot is named with the master mask so
            // FindMasterSnapShot can find it on later runs. Otherwise it gets a plain name and is
            // removed after import.
            RaiseVMAction( $"Generating Master Snapshot", true);
            
            VMOrSnapshotInfo oVMOrSnapInfo;
            // Create a master snapshot.
            if ( _job.Replication.UseDifferentialReplication)
            {
                // Generate the snapshot name.
                string sSnapshotName = string.Format( TruDiffMasterFile.MASTER_SNAP_MASK, _job.UniqueID, _vmStatus.MachineName, sSetId ) ;
                oVMOrSnapInfo = PrepareMachineForExport(m_oVM, sSnapshotName, true);
            }
            else
            {
                // Prepare non-differential snapshot
                string sSnapshotName = "Obmeno-" + _job.UniqueID + "-" + _vmStatus.MachineName;
                oVMOrSnapInfo = PrepareMachineForExport( m_oVM, sSnapshotName, false );
            }

            // Passes true because this method created the snapshot, so it is destroyed if the
            // replication fails.
            bool bSuccess = await ReplicateMasterAsync(sReplicatedVMName, oVMOrSnapInfo, true);

            return bSuccess;
        }

        /// <summary>
        /// Exports the VM or snapshot from the source and imports it at the destination as a whole
        /// machine. It never throws; failures are logged and false is returned. When
        /// bIsInControlOfSnapshot is true, a snapshot is destroyed on failure so a half-made master
        /// is not reused as a base.
        /// </summary>
        private async Task<bool> ReplicateMasterAsync( string sReplicatedVMName, VMOrSnapshotInfo oVMOrSnap, bool bIsInControlOfSnapshot )
        {
            bool bSuccess = false;

            XenAPI.Task taskDest = null;
            try
            {
                RaiseVMAction($"Replicating Master Template [{sReplicatedVMName}]", true);

                string sExportURL = ServerTools.GetVMExportURL( _job.SourceServer,
                                                                    _session.opaque_ref,
                                                                    oVMOrSnap.UUID,
                                                                    _job.VMs.ServerCompression,
                                                                    false );

                string sImportURL = ServerTools.GetVMImportURL( _job.Replication.DestinationServer,
                                                                    _destSession.opaque_ref,
                                                                    _job.Replication.StorageId,
                                                                    _job.Replication.Preserve);

                taskDest = await TransferURLToURLAsync( sExportURL, sImportURL, _job.Replication.UseTempFiles );

                LogTaskResult(taskDest);

                // Pending is treated like success. Finalization then depends on FindVMRef locating
                // the imported VM, and throws if it cannot.
                switch(taskDest.status)
                {
                    case task_status_type.cancelled:
                        throw new JobAbortedError();

                    case task_status_type.failure:
                        {
                            string sErr = string.Join(Environment.NewLine, taskDest.error_info );
                            throw new NonRecoverableProcessingError( sErr );
                        }

                    case task_status_type.success:
                    case task_status_type.pending:

                        // Complete the import by locating and renaming etc.
                        bSuccess = PerformMigrationFinalization( taskDest, sReplicatedVMName, oVMOrSnap );

                        RaiseVMAction("Replication complete.", true);
                        break;
                }
            }
            catch( Exception ex )
            {
                // Removes whatever the failed import left at the destination before logging.
                CleanUpFailedImport( _destSession, taskDest );
                if( Aborted)
                    LogError(ex.Message);
                else
                    LogException(ex);
            }
            finally
            {
                // If the process did not succeed and we are responsible for the snapshot then kill it!
                if ( bSuccess == false )
                {
                    // A snapshot passed in by the caller, such as an existing master used for a
                    // rebuild, is never destroyed here.
                    if( bIsInControlOfSnapshot && oVMOrSnap.IsSnapshot)
                        XenAPITools.KillVMAndStorage( _session, oVMOrSnap.Ref, true, false, _jobLogger);
                }
            }

            return bSuccess;
        }

        /// <summary>
        /// Turns the imported VM into the replica: drops the delta counter, maps networks, renames,
        /// resets power state and sets template status. Always returns true; every failure throws.
        /// </summary>
        private bool PerformMigrationFinalization( XenAPI.Task oDestTask,
                                                   string sReplicatedVMName,
                                                   VMOrSnapshotInfo oVMOrSnap)
        {
            LogInfo("Looking for Replicated Machine...");
            // Now find the replicated machine at the destination.
            XenRef<VM> oReplicatedVMRef = XenAPITools.FindVMRef(oDestTask, _destSession, oVMOrSnap.SnapshotName);
            if( oReplicatedVMRef == null )
                throw new NonRecoverableProcessingError("The migrated machine could not be located. The migration may have failed.");

            // Remove the obmeno beacon as the snapshot has been renamed and is now simply a replicated machine.
            Dictionary<string, string> dic = VM.get_other_config(_destSession, oReplicatedVMRef);
            // Any counter copied from the source is removed, so FindNextDelta on the new replica
            // starts again at 1.
            dic.Remove("Obmeno-Delta");
            VM.set_other_config( _destSession, oReplicatedVMRef, dic );

            RaiseVMAction($"Mapping Networks...", true);

            SetVIFs( m_oVM.opaque_ref, oReplicatedVMRef, _job.Replication.NetworkMap);

            // If this was not a differential replication then we want to kill off the snapshot,
            if ( _job.Replication.UseDifferentialReplication == false && oVMOrSnap.IsSnapshot)
            {
                RaiseVMAction($"Removing Snapshot of [{oVMOrSnap.OriginalName}]", true);
                // In full mode the snapshot was only a transfer source, so it is removed. In
                // differential mode it is kept as the master.
                XenAPITools.KillVMAndStorage( _session, oVMOrSnap.Ref, false, false, null );
            }

            VM.set_name_description( _destSession, oReplicatedVMRef, $"Replicated by Obmeno on {DateTime.Now.ToLongDateString()} {DateTime.Now.ToLongTimeString()}");
            // Now rename it to a sensible name.
            VM.set_name_label(_destSession, oReplicatedVMRef, sReplicatedVMName);
            // Clears any running power state carried over by the import so the VM can be started
            // or templated.
            VM.power_state_reset( _destSession, oReplicatedVMRef );

            // Set the template flag:
            bool bShouldBeTemplate = _job.Replication.UseDifferentialReplication; // no snapshot required
            bool bIsTemplate = VM.get_is_a_template(_destSession, oReplicatedVMRef);
            if (bShouldBeTemplate != bIsTemplate)
            {
                VM.set_is_a_template(_destSession, oReplicatedVMRef, bShouldBeTemplate);
                LogInfo($"Setting Template status to : {bShouldBeTemplate}");
            }

            // If we should start the VM after the replication has been imported, then do so now!
            if( _job.Replication.UseDifferentialReplication == false &&
                _job.Replication.StartAfter )
            {
                RaiseVMAction("Starting replicated machine.", true);
                XenAPITools.SafeStart( _destSession, oReplicatedVMRef, false, _jobLogger);
            }

            return true;
        }

        /// <summary>
        /// Returns true when the master is too old, or when the source VM's disk layout differs
        /// from the master's, since deltas cannot be applied then.
        /// </summary>
        protected override bool MasterForceRequired( VMOrSnapshotInfo oMasterSnapShot )
        {
            bool bForceRequired = false;

            // Check the MasterAge
            if( _job.Replication.UseMaximumAge )
            {
                // Age is counted from the set id stored in the snapshot name, not from the
                // snapshot's own creation time.
                DateTime dtCreationDateTime = TruDiffMasterFile.GetBackupDate(oMasterSnapShot.SnapshotName);
                TimeSpan oAge = DateTime.Now.Subtract( dtCreationDateTime );
                if( oAge > _job.Replication.MaximumAgeOfMaster )
                {
                    LogInfo($"A Master snapshot was found however it is {oAge.AsTimeString(true, true)}" +
                            $"old. The maximum allowed age is {_job.Replication.MaximumAgeOfMaster.AsTimeString(true, true)}");

                    bForceRequired = true;
                }
            }

            // If a master is required anyway then no need to check the totally optional disk signatures.
            if( bForceRequired == false )
            {
                // Keyed by userdevice. Two VDIs on the same device position would make Add throw.
                Dictionary<string, long> vmDiskSigs = new Dictionary<string, long>();
                Dictionary<string, long> snapshotDiskSigs =new Dictionary<string, long>();

                // Extract the Disk layout for the VM.
                XenAPITools.ForEachVDI( _session, m_oVM.opaque_ref, (VBD oVBD, VDI oVDI) =>
                {
                    // To generate a signature we should use the devices available in the VM. The physical size should also be enough
                    // to determine if more space is required (although some wasted) and require a new master.
                    // Additionally when restoring to another VM, the user needs the disks mapped to individual disk positions in the VBD.
                    // If a disk's Vendor ID changes, with the same size, then the following string should tell us that. 
                    vmDiskSigs.Add(oVBD.userdevice, oVDI.virtual_size);
                });

                // Extract the disk layouts of the Master Snapshot
                XenAPITools.ForEachVDI(_session, oMasterSnapShot.Ref, ( VBD oVBD, VDI oVDI ) =>
                {
                    // Use the same strategy for determining disk signatures.
                    snapshotDiskSigs.Add(oVBD.userdevice, oVDI.virtual_size);
                } );

                // Signature format is "device[virtualSize]|" per disk, sorted by device, e.g.
                // "0[10737418240]|1[2147483648]|". Adding, removing or resizing any disk changes
                // it.
                string sVMSig = "";
                foreach (var disk in vmDiskSigs.OrderBy(x => x.Key))
                    sVMSig += $"{disk.Key}[{disk.Value}]|";

                string sMasterSig = "";
                foreach (var disk in snapshotDiskSigs.OrderBy(x => x.Key))
                    sMasterSig += $"{disk.Key}[{disk.Value}]|";

                // If the disk signatures do not match, this VM may be different an invalidating the master.
                if (sVMSig != sMasterSig)
                {
                    LogWarning("The Master Snapshot and the source VM had different disk signatures, a new Master is required.");
                    bForceRequired = true;
                }
            }

            return bForceRequired;
        }

        private VMOrSnapshotInfo FindMasterSnapShot()
        {
            VMOrSnapshotInfo oMasterVM = null;

            // Uses "*" in place of the set id so every master of this job and machine matches.
            string sMasterSnapshotMask = string.Format( TruDiffMasterFile.MASTER_SNAP_MASK, _job.UniqueID, _vmStatus.MachineName, "*" );
            var existingMastersSnaphots = from c in (VM.get_all_records(_session))
                                          where c.Value.is_a_snapshot && c.Value.name_label.Like( sMasterSnapshotMask)
                                          orderby  TruDiffMasterFile.SetIdToDate( c.Value.name_label.Split('~').Last() ) descending
                                          select c.Value;

            var latestMaster = existingMastersSnaphots.FirstOrDefault();
            if( latestMaster != null )
            {
                oMasterVM = new VMOrSnapshotInfo(latestMaster.name_label,
                                                        latestMaster.name_label,
                                                        VM.get_by_uuid(_session, latestMaster.uuid),
                                                        latestMaster.uuid,
                                                        true);
            }

            return oMasterVM;
        }


        /// <summary>
        /// Sends each disk's changes since the master into the matching disk of the destination
        /// replica, then bumps the delta counter. Disks are transferred in parallel.
        /// </summary>
        private async Task<bool> ProcessDelta( VMOrSnapshotInfo oMasterSnapshotInfo )
        {
            // Extract the Set ID from the Master Snapshot.
            string sSetId = TruDiffMasterFile.GetSetId( oMasterSnapshotInfo.SnapshotName);

            // Generate the Source Machine Name.
            string sReplicatedVMName = string.Format( "{0}-{1}~{2}", "Replicated", _vmStatus.MachineName, sSetId );

            LogInfo("Replication mode is Differential. Starting differential Replication.");

            // Search the destination for a machine with the same name.
            XenRef<VM> oDestinationVMRef = await ValidateDestinationTargetAsync(oMasterSnapshotInfo, sReplicatedVMName);

            // Determine the next delta number. This is simply found by looking at the replicated machine and looking for
            // Obmeno-Delta variable. This has the added bonus of being bullet proof if the incremental is run again after a failure.
            int iNextDelta = FindNextDelta( oDestinationVMRef, sSetId );

            RaiseVMAction("Replicating Differences", false);
            List<System.Threading.Tasks.Task> vdiReplications = new List<System.Threading.Tasks.Task>();
            Func<VBD, VDI, System.Threading.Tasks.Task> replicateVDIAsync = async ( VBD oVBD, VDI oVDI ) =>
            {
                // Only data disks are sent; CD drives and other devices are skipped.
                if (oVBD.type != vbd_type.Disk)
                    return;

                // Excluded disks are left out. Their destination disk keeps its earlier contents.
                if( m_oVMInfo.ExcludedVDIs.Contains( oVDI.uuid))
                {
                    LogInfo($"Skipping device [{oVBD.userdevice}]");
                    return;
                }

                LogInfo($"Replicating Differences [{oVBD.device}]");

                // Create a snapshot
                VDI oSnapshotVDI = GenerateVDISnaphot( oVDI );

                // Get the master VDI
                VDI masterVDI = XenAPITools.FindVDIByUserDevice(_session, oVBD.userdevice, oMasterSnapshotInfo.Ref);

                string sExportURL = ServerTools.GetVHDExportURL(_job.SourceServer,
                                                                    _session.opaque_ref,
                                                                    oSnapshotVDI.opaque_ref,
                                                                    masterVDI );

                try
                {
                    // Get the vhd at the destination.
                    VDI destinationVDI = XenAPITools.FindVDIByUserDevice(_destSession, oVBD.userdevice, oDestinationVMRef);

                    string sImportURL = ServerTools.GetVDIImportURL( _job.Replication.DestinationServer,
                                                                         _destSession.opaque_ref,
                                                                         destinationVDI.uuid );

                    RaiseVMAction($"Replicating [{oVBD.device}]", true);
                    XenAPI.Task t = await TransferURLToURLAsync( sExportURL, sImportURL, _job.Replication.UseTempFiles );
                    {
                        if( t == null )
                            throw new NonRecoverableProcessingError("No Task object was created");

                        LogTaskResult(t);

                        switch (t.status)
                        {
                            case task_status_type.cancelled:
                                throw new JobAbortedError();

                            case task_status_type.failure:
                                {
                                    string sErr = string.Join(Environment.NewLine, t.error_info);
                                    throw new NonRecoverableProcessingError(sErr);
                                }

                            case task_status_type.success:
                            case task_status_type.pending:

                                // Update the description to show the replicated vhd. The VHD was replaced at the destination, which would
                                // lead to no description, so we should add one to the updated VDI.
                                VDI.set_name_description( _destSession,
                                                            destinationVDI.opaque_ref,
                                                            $"Replicated (Differential) by Obmeno on {DateTime.Now.ToLongDateString()} {DateTime.Now.ToLongTimeString()}");
                                RaiseVMAction("Download complete.", true);
                                break;
                        }
                    }
                }
                finally
                {
                    // Failures while destroying the temporary snapshot are swallowed so they
                    // cannot hide the result of the transfer.
                    try
                    {
                        // Remove the snapshot now we're done.
                        RaiseVMAction("Removing VDI Snapshot...", true);
                        if (oSnapshotVDI != null)
                            VDI.destroy(_session, oSnapshotVDI.opaque_ref);
                    }
                    catch (Exception)
                    {
                        // Worse case the VDI will be left in the Source Pool and reclaimed via a coalesce in XenCenter later.
                    }
                }
            };
            // All disk tasks are started before any is awaited. WhenAll then rethrows the first
            // failure, and the counter below is not updated.
            XenAPITools.ForEachVDI(_session, m_oVM.opaque_ref, ( VBD oVBD, VDI oVDI ) => vdiReplications.Add( replicateVDIAsync( oVBD, oVDI ) ) );
            await System.Threading.Tasks.Task.WhenAll( vdiReplications );


            // Tag the replicated machine with the latest delta. This will be the next delta in sequence.
            Dictionary<string, string> otherConfig = VM.get_other_config(_destSession, oDestinationVMRef);
            // Written only after every disk succeeded, so a failed run reuses the same delta
            // number next time.
            otherConfig["Obmeno-Delta"] = Convert.ToString( iNextDelta );
            VM.set_other_config( _destSession, oDestinationVMRef, otherConfig );

            // Update the description to show the replicated status.
            string sDescription = $"Replicated (Differential) by Obmeno on {DateTime.Now.ToLongDateString()} {DateTime.Now.ToLongTimeString()}";
            VM.set_name_description(_destSession, oDestinationVMRef, sDescription);

            LogInfo("Replication process complete.");

            // Check and see if we need to re-base the Master snapshot if a specfic number of incremental are used.
            if( _job.Replication.UseMaximumAge == false)
            {
                if (iNextDelta >= _job.Replication.MaximumNoOfDifferentials)
                {
                    LogInfo($"This is Differential {iNextDelta} of {_job.Replication.MaximumNoOfDifferentials}. A new Master will be created on the next Run.");

                    // New Master required next replication.
                    XenAPITools.KillVMAndStorage( _session, oMasterSnapshotInfo.Ref, false, false, null);
                }
            }
            return true;
        }

        /// <summary>
        /// Returns the replica with this set's name, or rebuilds it from the master. It can still
        /// return null if the rebuild failed, because ReplicateMasterAsync does not throw.
        /// </summary>
        private async Task<XenRef<VM>> ValidateDestinationTargetAsync( VMOrSnapshotInfo oMasterSnapshotInfo, string sReplicatedVMName )
        {
            XenRef<VM> targetRef = XenAPITools.FindVMRef(null, _destSession, sReplicatedVMName );
            if( targetRef == null )
            {
                LogWarning("Could not find Destination VM Template. This will be recreated from the existing Snapshot.");

                // Passes false so the existing master is not destroyed if the rebuild fails.
                await ReplicateMasterAsync(sReplicatedVMName, oMasterSnapshotInfo, false  );

                targetRef = XenAPITools.FindVMRef(null, _destSession, sReplicatedVMName );
            }

            return targetRef;
        }

        /// <summary>
        /// A missing counter gives 1. Otherwise the stored value plus one is used, e.g. stored "3"
        /// gives 4. A non-numeric value makes Convert throw.
        /// </summary>
        private int FindNextDelta( XenRef<VM> oDestinationVMRef, string sSetId )
        {
            string sDelta = null;
            int iLastDelta = 1;

            // Obtain the version from the replicated machine its self, no need to search snapshots as they may be incomplete.
            Dictionary<string, string> otherConfig = VM.get_other_config(_destSession, oDestinationVMRef);
            if( otherConfig.TryGetValue( "Obmeno-Delta", out sDelta ))
                iLastDelta = Convert.ToInt32(sDelta) + 1;

            return iLastDelta;
        }

        /// <summary>
        /// Deletes the oldest destination replicas of this machine beyond RetentionCount. A count
        /// of 0 or less disables pruning.
        /// </summary>
        private void EnforceRetention( bool bIsPre)
        {
            int iRemoved = 0;

            if( _job.Replication.RetentionCount >  0 )
            {
                // Artificially add 1 do accommodate a pre-clean and avoid a (current) + (pending Make new) < RetentionCount condition.
                // This means that in the pre-clean we should allow for the pending machine, and young up on the count accordingly.
                int iAdjustment = 0;
                if(bIsPre)
                    iAdjustment = 1;
                       
                string sMask = string.Format("{0}-{1}~{2}", "Replicated", _vmStatus.MachineName, "*");
                LogInfo("Enforcing Replication retention...");
                LogInfo($"Finding all VMs matching [{sMask}]");
     
                // Snapshots and control domains are excluded so only replica VMs count. The oldest
                // come first by set id.
                var existingMasters = from c in (VM.get_all_records(_destSession))
                                          where c.Value.name_label.Like(sMask) &&
                                                c.Value.is_control_domain == false &&
                                                c.Value.is_a_snapshot == false
                                          orderby TruDiffMasterFile.SetIdToDate(c.Value.name_label.Split('~').Last()) ascending
                                          select c.Value;
                var existingVMs = existingMasters.ToList();

                int iCount = existingVMs.Count + iAdjustment;
                
                // Example with RetentionCount 3 and 3 replicas: before a run 3 + 1 - 3 = 1 is
                // removed, leaving room for the new one; after a run 3 - 3 = 0 are removed.
                int iToBeRemoved = Convert.ToInt32(iCount - _job.Replication.RetentionCount);
                if( iToBeRemoved > 0 )
                {
                    LogInfo($"{existingVMs.Count} matching VMs were found, {_job.Replication.RetentionCount} are allowed. Retention Clean Up starting.");

                    // Remove the top x records.
                    for (iRemoved = 0; iRemoved <= (iToBeRemoved - 1); iRemoved++)
                    {
                        VM vm = existingVMs[iRemoved];

                        XenAPITools.KillVMAndStorage(_destSession, vm, false, false);
                    }
                }
                else
                {
                    LogInfo($"Clean up not required. Only {existingVMs.Count} matching VMs were found, {_job.Replication.RetentionCount} are allowed.");
                }

                LogInfo($"Retention completed. Removed {iRemoved} VMs.");
            }

        }
    }
}
