/*
 * Backs up a VM by having the remote host reached through the SSH client download the XenServer
 * export straight into a file under a mount point, so no backup data passes through a local
 * stream. The destination folder is built from the mount-point callback plus the resolved
 * sub-location and created with mkdir -p, and the download lands in the processing file. After the
 * download, the file is chmodded and renamed to its final name. Retention pruning runs either
 * before the transfer or after the rename, depending on ApplyRetentionFirst. All remote listing,
 * deleting and commands go through the shared _sshClient.
 */
using Renci.SshNet;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using Obmeno.Core.Artifacts;
using Obmeno.Core.Jobs;
using Melvevan.Libraries.VelviTia.Files;
using Melvevan.Libraries.VelviTia;
using XenAPI;
using Obmeno.Core.StreamProcessing;
using Melvevan.Libraries.VelviTia.Extensions;
using Obmeno.Core.JobProcessors;
using System.Threading;

namespace Obmeno.Core.VMProcessors.Backup
{
    public class SSHBackupVMProcessor : BaseBackupVMProcessor
    {
        /// <summary>
        /// Read each time a destination is prepared, not at construction, so the mount point in
        /// effect at that moment is used.
        /// </summary>
        readonly Func<string> m_fGetMountPoint;

        public SSHBackupVMProcessor(ObmenoJob oJob, VMInfo oVMInfo, SessionAndInfo oSession, SshClient oSSHClient, Func<string> fGetMountPoint, CancellationToken cancellationToken, IJobLogger jobLogger)
            : base(oJob, oVMInfo, oSession, oSSHClient, cancellationToken, jobLogger)
        {
            m_fGetMountPoint = fGetMountPoint;
        }

        protected override String ActionVerb
        {
            get
            {
                return "Server Controlled Backup";
            }
        }


        /// <summary>
        /// The remote path is the qualified mount point followed by the qualified resolved
        /// sub-path, then normalised once more; colons are replaced after the general clean because
        /// they are unsafe in UNIX file names.
        /// </summary>
        protected override ObmenoFileInfo PrepareDestinationFile(String sMachineLabel)
        {
            String sXVAFN;
            String sRootPath, sSubPath;

            // Clean machine label
            sMachineLabel = FileHelpers.CleanFileName(sMachineLabel);

            //Replace any sketchy characters that will not work on a UNIX machine
            sMachineLabel = sMachineLabel.Replace(":", "_");

            // Build the destination file name
            sSubPath = ObmenoFileInfo.ResolvePathTokens(_job.Backup.BackupSubLocation, this.m_oVM, _job, _savedLocation);

            //Clean the root of the path up
            sRootPath = General.QualifyUNIXPath(m_fGetMountPoint.Invoke());

            //Build the path from the subpath
            sRootPath += General.QualifyUNIXPath(sSubPath);

            //Give it one final confirmation
            sRootPath = General.UNIXifyPath(sRootPath);

            //Create the directory
            var sshCommand = _sshClient.RunCommand("mkdir -p " + QuoteShellArgument(sRootPath));
            // A failed mkdir is only logged as a warning, and preparation continues and returns
            // the file info anyway.
            if (sshCommand.ExitStatus != 0)
                LogWarning(sshCommand.Error);

            //Build a mask for further searching
            sXVAFN = ObmenoFileInfo.GenerateXVAFileName(sRootPath, sMachineLabel, false);


            return new ObmenoFileInfo(sXVAFN);
        }

        /// <summary>
        /// The remote host writes the backup file itself, so there is no local stream to hand out.
        /// </summary>
        protected override Stream GetLocalStream(ObmenoFileInfo oObmenoFI)
        {
            throw new NotSupportedException();
        }

        protected override void PerformPreVMProcessingTasks(ObmenoFileInfo oObmenoFI)
        {
            // Perform retention enforcement first...
            if (_job.Backup.ApplyRetentionFirst)
                EnforceRetentionPeriods(oObmenoFI, true);

            // Remove any old .processing files...
            CleanUpOldProcessingFiles(oObmenoFI);
        }

        /// <summary>
        /// The chmod result is not checked. A failed mv throws, which skips the post-transfer
        /// retention pass and leaves the file under its processing name.
        /// </summary>
        protected override void PerformPostVMProcessingTasks(ObmenoFileInfo oObmenoFI)
        {
            //Update file permissions
            _sshClient.RunCommand(String.Format("chmod 666 {0}", QuoteShellArgument(oObmenoFI.ProcessingFile)));

            // Now that the backup is complete, remove the .processing qualifier...
            var mvCommand = _sshClient.RunCommand(String.Format("mv {0} {1}", QuoteShellArgument(oObmenoFI.ProcessingFile), QuoteShellArgument(oObmenoFI.ObmenoFile)));
            if (mvCommand.ExitStatus != 0)
                throw new IOException("Failed to rename [" + oObmenoFI.ProcessingFile + "] to [" + oObmenoFI.ObmenoFile + "]: " + mvCommand.Error);

            // Enforce retention again...
            if (!_job.Backup.ApplyRetentionFirst)
                EnforceRetentionPeriods(oObmenoFI, false);
        }

        /// <summary>
        /// Runs only with a connected client. The rm exit status is ignored, so a processing file
        /// already renamed away raises no error here.
        /// </summary>
        protected override void FinalizeExportFileBasedJob(ObmenoFileInfo oObmenoFI)
        {
            if(_sshClient is object && _sshClient.IsConnected)
            {
                _sshClient.RunCommand("rm " + QuoteShellArgument(oObmenoFI.ProcessingFile));
            }
        }

        /// <summary>
        /// Deletes any leftover processing file before the download, then returns the XenAPI task
        /// produced by the stream manager's curl of the export URL.
        /// </summary>
        protected async override Task<XenAPI.Task> TransferCoreAsync(ObmenoFileInfo oObmenoFI, VMOrSnapshotInfo oVMOrSnapInfo, Boolean supportsZStd)
        {
            Int64 lInitialXenUsedPerc = GetXenPartitionUsedSpacePercentage();
            LogInfo("Root Partition on XenServer is at : " + lInitialXenUsedPerc.ToString() + "%");

            //Clean up any trash that might have been left behind
            _sshClient.RunCommand("rm " + QuoteShellArgument(oObmenoFI.ProcessingFile));

            //Determine the compression level
            Int32 iCompressionLevel = -1;
            // -1 means no client compression. When it is enabled, any level of 0 or more is raised
            // to at least 1, so 0 becomes 1 and 6 stays 6.
            if (_job.Backup.ClientCompression && _job.Backup.CompressionLevel > -1)
                iCompressionLevel = Math.Max(_job.Backup.CompressionLevel, 1);

            // Select function based on TransferMode
            RaiseVMAction("Generating Backup File [" + oObmenoFI.ObmenoFile + "]", true);

            // zstd is requested only when both the job allows it and the caller reports that the
            // server supports it.
            Boolean useZStd = _job.VMs.AllowZStandard && supportsZStd;

            String sURL = ServerTools.GetVMExportURL(_job.SourceServer, _session.opaque_ref, oVMOrSnapInfo.UUID, _job.VMs.ServerCompression, useZStd);
            XenAPI.Task  oTask;
            using var sm = InitializeStreamManager("");
            // The partition-usage method is passed as a delegate, so the stream manager can query
            // it again during the transfer, not just once at the start.
            oTask =  await sm.CurlFileFromURLAsync(_sshClient, sURL, oObmenoFI.ProcessingFile, iCompressionLevel, GetXenPartitionUsedSpacePercentage);
            return oTask;
        }


        /// <summary>
        /// Runs `df -h / | grep /` on the SSH host, splits the line on spaces, takes the one token
        /// containing %, and parses it without the sign. For example, "/dev/sda1 18G 9.1G 7.8G 54%
        /// /" yields 54. Returns 0 when the client is missing or disconnected, the output is empty,
        /// or parsing fails.
        /// </summary>
        private Int64 GetXenPartitionUsedSpacePercentage()
        {
            Int64 lPerc = 0;
            if (_sshClient is object && _sshClient.IsConnected)
            {
                String sd;
                var sshCommand = _sshClient.RunCommand("df -h / | grep /");
                if (sshCommand.Result != "")
                {
                    String[] sParts = sshCommand.Result.Split(" ".ToCharArray());
                    sd = sParts.Where(s => s.Contains("%")).SingleOrDefault();
                    sd = sd.Replace("%", "");
                    Int64.TryParse(sd, out lPerc);
                }
            }
            return lPerc;
        }

        /// <summary>
        /// Does nothing unless RetentionCount is above 0. Lists matching backups in the machine
        /// folder, sorts them with BackupDateComparer and deletes from the front of the list, so
        /// the comparer's order decides which backups go. Returns the number deleted.
        /// </summary>
        Int32 EnforceRetentionPeriods(ObmenoFileInfo oObmenoFI, Boolean bIsPreRetention)
        {
            String sSearchMask;
            Int32 iFilesInPeriod, iDesiredPeriods, iFilesToPrune;
            Int32 iFilesActuallyPruned = 0;
            Int32 iVMsToPrune = 0;
            Int32 iLoopIndex;


            // Look for old files only if the parameter was set...
            if (_job.Backup.RetentionCount is int ds&& ds > 0)
            {
                // Get all the backups that have previously been made with this 
                // job and machine name...
                sSearchMask = oObmenoFI.GenerateObmenoFileMask();

                LogInfo("Enforcing Backup file retention...");
                LogInfo("Finding all Obmeno files matching [" + sSearchMask + "]");

                var folder = General.UNIXifyPath(oObmenoFI.BaseMachinePath);
                
                // Before the transfer, one slot is kept free for the backup about to be written.
                if (bIsPreRetention)
                    iVMsToPrune = 1;

                List<String> files = _sshClient.GetFiles(folder, sSearchMask);
                files.Sort(new ObmenoFileInfo.BackupDateComparer());

                iFilesInPeriod = files.Count();
                iDesiredPeriods = _job.Backup.RetentionCount.Value;
                // With RetentionCount 3 and 4 files found, the pre pass deletes 4 - (3 - 1) = 2
                // and the post pass deletes 4 - 3 = 1. A zero or negative result deletes nothing.
                iFilesToPrune = (iFilesInPeriod) - (iDesiredPeriods - iVMsToPrune);

                if (iFilesToPrune > 0)
                {
                    LogInfo(iFilesInPeriod + " matching VMs were found, " + _job.Backup.RetentionCount.ToString() + " are allowed. Retention Clean Up starting.");

                    iFilesActuallyPruned = 0;
                    for (iLoopIndex = 0; iLoopIndex <= iFilesToPrune - 1; iLoopIndex++)
                    {
                        _sshClient.DeleteFile(files[iLoopIndex]);
                        iFilesActuallyPruned++;
                    }
                }
                else
                {
                    LogInfo("Clean up not required. Only " + iFilesInPeriod + " files were found, " + _job.Backup.RetentionCount.ToString() + " are allowed.");
                }

                LogInfo("Retention completed. Removed " + iFilesActuallyPruned.ToString() + " files.");
            }
            return iFilesActuallyPruned;
        }

        /// <summary>
        /// Lists *.xva.processing files and takes each file's date from its name via GetBackupDate,
        /// not from file timestamps. It deletes those more than 14 days older than the local clock.
        /// A failed delete is logged and the loop moves on to the next file.
        /// </summary>
        protected override void CleanUpOldProcessingFiles(ObmenoFileInfo oObmenoFI)
        {
            DateTime oDate;
            LogInfo("Searching for old Temporary Backup files...");

            var folder = General.UNIXifyPath(oObmenoFI.BaseMachinePath);

            var files = _sshClient.GetFiles(folder, "*.xva.processing");
            foreach (var file in files)
            {
                oDate = ObmenoFileInfo.GetBackupDate(file);
                if (DateTime.Now.Subtract(oDate).TotalDays > 14)
                {
                    try
                    {
                        _sshClient.DeleteFile(file);
                        LogInfo("Removed : " + file);
                    }
                    catch (Exception ex)
                    {
                        LogInfo("Failed to remove : " + file + " Reason : " + ex.Message);
                    }
                }
            }

            LogInfo("Temporary Backup file clean up complete.");
        }

        // Wraps a value in single quotes so the remote shell treats it as one literal argument
        private static String QuoteShellArgument(String sValue)
        {
            // Each embedded quote becomes '\'' (close, escaped quote, reopen), so a'b becomes
            // 'a'\''b'. Null becomes ''.
            return "'" + (sValue ?? "").Replace("'", "'\\''") + "'";
        }
    }
}
