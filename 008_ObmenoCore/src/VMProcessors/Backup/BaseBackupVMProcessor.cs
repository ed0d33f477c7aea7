/*
 * Backs up one VM to a file. InternalProcessVMAsync asks the subclass for a destination file and
 * runs the pre-processing hook. It then prepares the machine for export and streams the XenServer
 * export URL into the subclass's local stream through TransferCoreAsync. The returned XenAPI task
 * status decides what follows: cancelled becomes JobAbortedError, failure becomes
 * NonRecoverableProcessingError, and success or pending runs the post-processing hook. Exceptions
 * are logged rather than rethrown. The finally block always runs both finalizers, so export
 * preparation is undone and any leftover processing file is removed.
 */
using System;
using System.IO;
using Renci.SshNet;
using XenAPI;
using Obmeno.Core.Jobs;
using Obmeno.Core.StreamProcessing;
using Obmeno.Core.Exceptions;
using System.Threading;
using Obmeno.Core.Artifacts;
using Obmeno.Core.VMProcessors.Base;
using Obmeno.Core.JobProcessors;
using System.Threading.Tasks;

namespace Obmeno.Core.VMProcessors.Backup
{
    public abstract class BaseBackupVMProcessor : BaseVMExportProcessor
    {
        protected override string DestinationDisplayName => _savedLocation.RootPath;

        /// <summary>
        /// The returned file info supplies ObmenoFile (the artifact name shown in status) and
        /// ProcessingFile (the path the export is streamed into).
        /// </summary>
        protected abstract ObmenoFileInfo PrepareDestinationFile(string sMachineLabel);

        /// <summary>
        /// The stream receives the raw export bytes; TransferCoreAsync disposes it when the
        /// transfer ends.
        /// </summary>
        protected abstract Stream GetLocalStream(ObmenoFileInfo oObmenoFI);

        protected abstract void CleanUpOldProcessingFiles(ObmenoFileInfo oObmenoFI);
       
        public BaseBackupVMProcessor(ObmenoJob oJob, VMInfo oVMInfo, SessionAndInfo oSession, SshClient oSSHClient, CancellationToken cancellationToken, IJobLogger jobLogger) : 
            base(oJob, oVMInfo, oSession, oSSHClient, cancellationToken, jobLogger)
        {
        }

        /// <summary>
        /// Runs from the finally block, so it also runs after failures. If post-processing already
        /// moved or deleted the processing file, nothing happens; otherwise a partial or unused
        /// download is removed. oObmenoFI is null when PrepareDestinationFile threw.
        /// </summary>
        protected virtual void FinalizeExportFileBasedJob(ObmenoFileInfo oObmenoFI)
        {
            if (oObmenoFI != null)
            {
                if (File.Exists(oObmenoFI.ProcessingFile)) File.Delete(oObmenoFI.ProcessingFile);
            }
        }



        #region Export Tasks

        protected virtual async Task<XenAPI.Task> TransferCoreAsync(ObmenoFileInfo oObmenoFI, VMOrSnapshotInfo oVMOrSnapInfo, bool supportsZStd)
        {
            // Zstandard is requested only when both the job allows it and the connected host
            // reports support for it.
            bool useZStd = _job.VMs.AllowZStandard && supportsZStd;
            string sURL = ServerTools.GetVMExportURL(_job.SourceServer, _session.opaque_ref, oVMOrSnapInfo.UUID, _job.VMs.ServerCompression, useZStd);
            using (Stream oStr = GetLocalStream(oObmenoFI))
            {
                RaiseVMAction($"Generating Backup File [{oObmenoFI.ObmenoFile}]", true);
                // The stream manager comes with its progress and log events already wired to this
                // processor.
                using (StreamXferManager sm = InitializeStreamManager(""))
                    {
                    // The awaited XenAPI task is returned without checking its status; the caller
                    // decides what each status means.
                    return await sm.ExportStreamFromURLAsync(sURL, oStr);
                    }
                    
            }
            
        }

        

        #endregion

        protected override async Task<bool> InternalProcessVMAsync()
        {
            //By Default, in the event of an expected error, we will return false, signifiying an unsuccessful processing run specific to this VM.
            //This should not be confused with Job Aborts.
            bool ret = false;
            ObmenoFileInfo oObmenoFI = null;
            VMOrSnapshotInfo oVMOrSnapInfo = null;
            try
            {
                //Setup Initial Destination file Name
                oObmenoFI = PrepareDestinationFile(_vmStatus.MachineName);

                //Update the file name in status for any monitoring tools
                _vmStatus.ArtifactName = oObmenoFI.ObmenoFile;

                //Prepare whatever we need to for a specific Export Type. 
                PerformPreVMProcessingTasks(oObmenoFI);

                //Do preparation that is standard for all export types.
                oVMOrSnapInfo = PrepareMachineForExport(m_oVM, $"Obmeno-{_job.UniqueID}-{_vmStatus.MachineName}", false);

                //Initiate the Remote XenServer task to stream the files.
                XenAPI.Task oTask = await TransferCoreAsync(oObmenoFI, oVMOrSnapInfo,_session.HostInfo.SupportsZSTDCompression);
                LogTaskResult(oTask);
                // Cancelled and failed tasks are turned into exceptions so that they reach the
                // shared catch block and its logging.
                switch (oTask.status)
                {
                    case task_status_type.cancelled:
                        throw new JobAbortedError();
                    case task_status_type.failure:
                        string sErr = string.Join(Environment.NewLine, oTask.error_info);
                        throw new NonRecoverableProcessingError(sErr);
                    // A pending task still runs post-processing, but ret below stays false because
                    // only success counts.
                    case task_status_type.pending:
                    case task_status_type.success:
                        RaiseVMAction("Export complete.", true);
                        //Perform any finalization for specific Export types
                        PerformPostVMProcessingTasks(oObmenoFI);
                        break;
                    default:
                        break;
                }
                ret = oTask.status == task_status_type.success;
            }
            catch (Exception ex)
            {
                // During an abort only the message is logged; other failures log the full
                // exception and its inner exception.
                if (Aborted) LogError(ex.Message);
                else
                {
                    LogException(ex);
                    if (ex.InnerException != null) LogException(ex.InnerException);
                }
            }
            finally
            {
                // oVMOrSnapInfo is still null if the failure happened before
                // PrepareMachineForExport returned.
                FinalizeExportBasedJob(oVMOrSnapInfo);
                FinalizeExportFileBasedJob(oObmenoFI);
            }
            return ret;
        }
    }
}
