/*
 * Makes differential backups. The export is written to a processing file. Post-processing then
 * checks whether the latest master already has its maximum number of diffs. If it does not, the
 * tool from Globals.GetXDeltaEXE builds a diff against that master; otherwise the processing file
 * is renamed to a new numbered master. Finally, the oldest master sets beyond the retention count
 * are deleted together with their diffs. If the diff tool fails, the export is kept as a standard
 * file instead of being lost.
 */
using System;
using System.Linq;
using System.Threading;
using Obmeno.Core.Artifacts;
using Obmeno.Core.Jobs;
using Melvevan.Libraries.VelviTia;
using Melvevan.Libraries.VelviTia.Extensions;
using System.IO;
using Melvevan.Libraries.VelviTia.Files;
using XenAPI;
using Renci.SshNet;
using Obmeno.Core.JobProcessors;
using System.Diagnostics;

namespace Obmeno.Core.VMProcessors.Backup
{
    public class DeDuplicationBackupVMProcessor : BaseBackupVMProcessor
    {
        //Properties
        protected override string ActionVerb => "Differential Backup";
  
        //Constructors
        public DeDuplicationBackupVMProcessor(ObmenoJob oJob, VMInfo oVMInfo, SessionAndInfo oSession, SshClient oSSHClient, CancellationToken cancellationToken, IJobLogger jobLogger) : 
            base(oJob, oVMInfo, oSession, oSSHClient, cancellationToken, jobLogger)
        {
        }

        #region Overrides

        /// <summary>
        /// No preparation is needed; the export writes straight into the processing file.
        /// </summary>
        protected override void PerformPreVMProcessingTasks(ObmenoFileInfo oObmenoFI)
        {
            //No-Op.
        }

        /// <summary>
        /// The full-backup check runs before CreateDifferentialFile adds a new master, so it sees
        /// only earlier sets. Retention runs afterwards, so a newly created master counts toward
        /// the retained sets.
        /// </summary>
        protected override void PerformPostVMProcessingTasks(ObmenoFileInfo oObmenoFI)
        {
            string sLastMasterOrEmpty;
            bool bForceFullBackup = GetEnforceFullBackup(oObmenoFI);
            sLastMasterOrEmpty = CreateDifferentialFile(oObmenoFI, bForceFullBackup);
            EnforceRetentionPeriods(oObmenoFI);
        }

        /// <summary>
        /// The label is cleaned for use as a file name, and the backup sub-location tokens are
        /// resolved under the saved location's root before the XVA file name is generated.
        /// </summary>
        protected override ObmenoFileInfo PrepareDestinationFile(string sMachineLabel)
        {
            sMachineLabel = sMachineLabel.CleanFileName();
            string sRootName = Path.Combine(_savedLocation.RootPath, ObmenoFileInfo.ResolvePathTokens(_job.Backup.BackupSubLocation, m_oVM, _job, _savedLocation));
            string sObmenoFile = ObmenoFileInfo.GenerateXVAFileName(sRootName, sMachineLabel,true);
            return new ObmenoFileInfo(sObmenoFile);
        }

        protected override Stream GetLocalStream(ObmenoFileInfo oObmenoFI)
        {
            Stream oStr = null;
            // The stream is returned open; TransferCoreAsync disposes it after the export.
            oStr = File.OpenWrite(oObmenoFI.ProcessingFile);            
            return oStr;
        }       

        #endregion

        #region Difference Process

        /// <summary>
        /// Returns the master used for the diff or the one newly created, or an empty string when
        /// diffing failed and the standard-file fallback was used.
        /// </summary>
        private string CreateDifferentialFile(ObmenoFileInfo oObmenoFI, bool bForceFullBackup)
        {
            string sLatestMaster = "";
            LogInfo($"Backup mode file was Differential. Starting differential file creation process.");
            // When a full backup is forced, sLatestMaster stays empty, so the else branch creates
            // a new master even if masters exist.
            if (!bForceFullBackup) sLatestMaster = oObmenoFI.GetObmenoMasters().LastOrDefault();
            if (!string.IsNullOrEmpty(sLatestMaster))
            {
                //Generate Difference File:
                string sDestinationDiffFile = oObmenoFI.GenerateDiffFileName(sLatestMaster);
                string sDiffEXE = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, Globals.GetXDeltaEXE());
                // The command names the master as source, then the new export, then the output
                // diff path.
                string sCommandArgs = $" -f -vv -I 0 -e -s \"{sLatestMaster}\" \"{oObmenoFI.ProcessingFile}\" \"{sDestinationDiffFile}\"";
                RaiseVMAction("Generating Difference File.", true);
                LogInfo($"Generating Difference File [{sDestinationDiffFile} ]. Args : {sCommandArgs}");
                    try
                    {
                        General.ShellandWait(sDiffEXE, sCommandArgs, true, null, null, false);
                        // The processing file is deleted only when the diff file exists; if the
                        // tool produced nothing, the standard file fallback below is used.
                        if (!File.Exists(sDestinationDiffFile)) throw new FileNotFoundException("The difference file was not created.", sDestinationDiffFile);
                        File.Delete(oObmenoFI.ProcessingFile);
                        oObmenoFI.ObmenoFile = sDestinationDiffFile;
                        LogInfo($"Differencing process complete.");
                    }
                    catch (Exception ex)
                    {
                        // On failure the processing file is renamed to the name
                        // PrepareDestinationFile chose, so the export survives as a standalone
                        // file.
                        LogError($"Unable to start the differencing process. Error {ex.Message}");
                        LogError("The differencing process will be skipped. A Standard Obmeno file has been created.");
                        if (File.Exists(oObmenoFI.ProcessingFile)) File.Move(oObmenoFI.ProcessingFile, oObmenoFI.ObmenoFile);
                        sLatestMaster = "";
                    }
            }
            //Generate Master File:
            else
            {
                int iMax = 0;
                string[] sMasters = oObmenoFI.GetObmenoMasters();
                // The set number follows the last master, which assumes GetObmenoMasters returns
                // masters in set order; for example a last set of 7 gives 8.
                if (sMasters.Length != 0) iMax = ObmenoFileInfo.GetSetNumber(sMasters.Last()) + 1;
                // Set numbers wrap: a last set of 999 gives 1000, which becomes 0.
                if (iMax > 999) iMax = 0;
                
                sLatestMaster = oObmenoFI.GenerateMasterFileName(iMax);
                // Moving the processing file means the finalizer later finds nothing to delete.
                File.Move(oObmenoFI.ProcessingFile, sLatestMaster);
                oObmenoFI.ObmenoFile = sLatestMaster;
            }
            return sLatestMaster;
        }

        /// <summary>
        /// A full backup is forced only when the latest master already has at least
        /// MaximumNoOfDifferentials diffs. For example, with a maximum of 6 and 6 diffs found, it
        /// returns true. With no master it returns false, and CreateDifferentialFile still makes a
        /// master because none is found.
        /// </summary>
        private bool GetEnforceFullBackup(ObmenoFileInfo oObmenoFI)
        {
            bool bForceFullBackup = false;
            string[] sDiffs;
            string sLastMasterBackupSet = "";
            LogInfo("Check Full Backup Conditions...");
            sLastMasterBackupSet = oObmenoFI.GetObmenoMasters().LastOrDefault();
            if (!string.IsNullOrEmpty(sLastMasterBackupSet))
            {
                sDiffs = oObmenoFI.GetObmenoDiffs(sLastMasterBackupSet);
                LogInfo($"Found [{sDiffs.Length}] of [{_job.Backup.MaximumNoOfDifferentials}] allowable Diff files.");

                if (sDiffs.Length >= _job.Backup.MaximumNoOfDifferentials)
                {
                    LogInfo("-----> Full backup WILL be forced.");
                    bForceFullBackup = true;
                }
                else LogInfo("-----> Full backup will NOT be forced.");
            }
            else LogInfo("No Masters found a full backup will be used.");
            return bForceFullBackup;
        }


        /// <summary>
        /// Removes whole sets from the start of the master list, each master together with its
        /// diffs. For example, 5 masters with a retention count of 3 gives 2, so the sets at
        /// indices 0 and 1 are deleted. Returns the number of sets removed.
        /// </summary>
        private int EnforceRetentionPeriods(ObmenoFileInfo oObmenoFI)
        {
            string[] oMasters;
            int iRemovedSets = 0;
            int iCntr = 0;
            string sBackupSet = string.Empty;
            LogInfo("Enforcing Differential Backup file retention...");
            LogInfo("Finding all Differential Obmeno files matching [" + oObmenoFI.GenerateMasterFileMask() + "]");
            oMasters = oObmenoFI.GetObmenoMasters();
            iRemovedSets = Convert.ToInt32(oMasters.Length - _job.Backup.RetentionCount);
            if (iRemovedSets > 0)
            {
                RaiseVMAction("Removing old Differential Backups...", true);
                for (iCntr = 0; iCntr <= iRemovedSets - 1; iCntr++)
                {
                    sBackupSet = oMasters[iCntr];
                    // Diffs are deleted before their master, because GetObmenoDiffs is looked up
                    // by the master's name.
                    foreach (string sDiffFile in oObmenoFI.GetObmenoDiffs(sBackupSet))
                    {
                        LogInfo($"Deleting Difference File [{sDiffFile}]");
                        File.Delete(sDiffFile);
                    }
                    LogInfo($"Deleting Master File [{sBackupSet}]");
                    File.Delete(sBackupSet);
                }
            }
            else LogInfo($"Clean up not required. Only {oMasters.Length} Sets were found, {_job.Backup.RetentionCount} are allowed.");
            LogInfo($"Differential Retention completed. Removed {iCntr} Sets.");
            return iCntr;
        }

        protected override void CleanUpOldProcessingFiles(ObmenoFileInfo oObmenoFI)
        {
            //NoOp
        }

        #endregion
    }
}
