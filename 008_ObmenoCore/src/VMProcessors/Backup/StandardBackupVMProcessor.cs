using Ionic.Zip;
using System;
using System.IO;
using System.Linq;
using System.Threading;
using Obmeno.Core.Artifacts;
using Obmeno.Core.Jobs;
using Obmeno.Core.JobProcessors;
using Renci.SshNet;

namespace Obmeno.Core.VMProcessors.Backup
{
    /// <summary>
    /// Writes the export to a local or network path through System.IO, optionally wrapping it in a
    /// zip.
    /// </summary>
    public class StandardBackupVMProcessor : BaseBackupVMProcessor
    {
        public StandardBackupVMProcessor(ObmenoJob oJob, VMInfo oVMInfo, XenAPI.SessionAndInfo oSession, SshClient oSSHClient, CancellationToken cancellationToken, IJobLogger jobLogger)
            : base(oJob, oVMInfo, oSession, oSSHClient, cancellationToken, jobLogger)
        {

        }

        protected override String ActionVerb
        {
            get
            {
                return "Backup";
            }
        }

        protected override ObmenoFileInfo PrepareDestinationFile(String sMachineLabel)
        {
            String sXVAFN;
            String sRootPath;

            // Clean machine label
            sMachineLabel = Melvevan.Libraries.VelviTia.Files.FileHelpers.CleanFileName(sMachineLabel);

            // Build the destination file name
            sRootPath = Path.Combine(_savedLocation.RootPath, ObmenoFileInfo.ResolvePathTokens(_job.Backup.BackupSubLocation, this.m_oVM, _job, _savedLocation));

            // Create out folder if it doesn't exist...
            System.IO.Directory.CreateDirectory(sRootPath);

            // Build a mask for further searching
            if (_job.Backup.ClientCompression && _job.Backup.CompressionLevel > -1)
                sXVAFN = ObmenoFileInfo.GenerateObmenoFileName(sRootPath, sMachineLabel);
            else
                sXVAFN = ObmenoFileInfo.GenerateXVAFileName(sRootPath, sMachineLabel, false);

            return new ObmenoFileInfo(sXVAFN);
        }

        protected override Stream GetLocalStream(ObmenoFileInfo oObmenoFI)
        {
            string sFolder = Path.GetDirectoryName(oObmenoFI.ObmenoFile);

            if (_job.Backup.ClientCompression && _job.Backup.CompressionLevel > -1)
            {
                // Save it to ObmenoFI.ProcessingFile as a .zip with an uncompressed XVA packaged inside it
                ZipOutputStream zStream = new ZipOutputStream(oObmenoFI.ProcessingFile);
                // The configured level is cast straight to the DotNetZip enum; its value range is
                // not checked here.
                zStream.CompressionLevel = (Ionic.Zlib.CompressionLevel)_job.Backup.CompressionLevel;
                // A threshold of 0 makes DotNetZip always use parallel deflate.
                zStream.ParallelDeflateThreshold = 0;
                // Zip64 is forced because VM images can exceed the 4 GB limit of standard zip.
                zStream.EnableZip64 = Zip64Option.Always;
                // The archive holds a single entry named after the machine label with an .xva
                // extension.
                zStream.PutNextEntry(oObmenoFI.BaseMachineLabel + ".xva");

                return zStream;
            }
            else
            {
                // Save it to ObmenoFI.ProcessingFile
               return File.OpenWrite(oObmenoFI.ProcessingFile);
            }

        }

        protected override void PerformPreVMProcessingTasks(ObmenoFileInfo oObmenoFI)
        {
            // Perform retention enforcement first...
            if (_job.Backup.ApplyRetentionFirst)
                EnforceRetentionPeriods(oObmenoFI, true);

            CleanUpOldProcessingFiles(oObmenoFI);
        }

        protected override void PerformPostVMProcessingTasks(ObmenoFileInfo oObmenoFI)
        {
            // Now that the backup is complete, remove the .processing qualifier...
            if (File.Exists(oObmenoFI.ProcessingFile))
                File.Move(oObmenoFI.ProcessingFile, oObmenoFI.ObmenoFile);

            // Enforce retention again...
            if (!_job.Backup.ApplyRetentionFirst)
                EnforceRetentionPeriods(oObmenoFI, false);
        }

        Int32 EnforceRetentionPeriods(ObmenoFileInfo oObmenoFI, Boolean bIsPreRetention)
        {
            String[] sFIs;
            String sSearchMask;
            Int32 iFilesInPeriod, iThreshold, iFilesToPrune;
            Int32 iFilesActuallyPruned = 0;
            Int32 iFIsToPrune = 0;
            Int32 iLoopIndex;

            // Look for old files only if the parameter was set...
            if ((_job.Backup.RetentionCount ??0)> 0)
            {
                // Get all the backups that have previously been made with this 
                // job and machine name... 
                // We should now include old stuff in the mask so it rotates those out too.
                sSearchMask = oObmenoFI.GenerateObmenoFileMask();

                LogInfo("Enforcing Backup file retention [Pre-Retention = " + bIsPreRetention.ToString() + "]");
                LogInfo("   Finding all Obmeno files matching [" + sSearchMask + "]");

                if (bIsPreRetention)
                    iFIsToPrune = 1;

                sFIs = ObmenoFileInfo.GetObmenoFiles(oObmenoFI.BaseMachinePath, sSearchMask);

                LogInfo(string.Format("   {0} matching VMs were found, {1} are allowed.", sFIs.Count(), _job.Backup.RetentionCount));

                iFilesInPeriod = sFIs.Length;
                // A null RetentionCount gives 0, but the outer check has already required a value
                // above 0.
                iThreshold = (_job.Backup.RetentionCount - iFIsToPrune) as int? ?? 0;
                iFilesToPrune = Convert.ToInt32((iFilesInPeriod) - (iThreshold));

                if (iFilesToPrune > 0)  // If Files to prune > 0
                {
                    LogInfo("   Retention Clean Up starting...");

                    iFilesActuallyPruned = 0;
                    // GetObmenoFiles is expected to return files oldest first, since deletion runs
                    // from index 0.
                    for (iLoopIndex = 0; iLoopIndex <= iFilesToPrune - 1; iLoopIndex++)
                    {
                        File.Delete(sFIs[iLoopIndex]);
                        iFilesActuallyPruned++;
                    }
                    LogInfo(string.Format("Retention completed. Removed {0} VMs.", iFilesActuallyPruned));
                }
                else
                {
                    LogInfo("Retention Clean up not required.");
                }
            }

            return iFilesActuallyPruned;
        }

        protected override void CleanUpOldProcessingFiles(ObmenoFileInfo oObmenoFI)
        {
            String[] sFIs;
            DateTime oDate;

            LogInfo("Searching for old Temporary Backup files...");

            // The pattern matches any .processing file, not only .xva.processing. Age is taken
            // from the last write time.
            sFIs = Directory.GetFiles(oObmenoFI.BaseMachinePath, "*.processing");
            foreach (String sFI in sFIs)
            {
                // Get the last write date as an actual DateTime so that we can compare it
                oDate = File.GetLastWriteTime(sFI);

                if (DateTime.Now.Subtract(oDate).TotalDays > 14)
                {
                    try
                    {
                        File.Delete(sFI);
                        LogInfo("Removed : " + sFI);
                    }
                    catch (Exception ex)
                    {
                        LogInfo("Failed to remove : " + sFI + " Reason : " + ex.Message);
                    }
                }
            }

            LogInfo("Temporary Backup file clean up complete.");
        }
    }

}
