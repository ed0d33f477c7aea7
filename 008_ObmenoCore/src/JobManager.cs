/*
 * Stores each job as an indented JSON file, named after its unique id, in a jobs folder under the
 * application path, and offers load, save, clone, import, export, delete and file-based locking
 * over that folder. The static constructor runs before first use: it creates the folder, moves
 * jobs from an older LiteDB database into JSON files, then trims run histories and links backups
 * to saved locations. Saves into the store go through SaveJob, which writes a temporary file and
 * moves it into place under a mutex; exports use InternalSaveJob, which keeps a ".bak" copy
 * instead. Locks are separate ".lck" files beside the job files.
 */
using Melvevan.Libraries.VelviTia;
using Melvevan.Libraries.VelviTia.ApplicationFeedback;
using Melvevan.Libraries.VelviTia.Files;
using LiteDB;
using Microsoft.Win32;
using Newtonsoft.Json;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Threading;
using System.Xml;
using System.Xml.Serialization;
using Obmeno.Core.Jobs;
using Obmeno.Core.Settings;
using static Obmeno.Core.Jobs.ObmenoJob;

namespace Obmeno.Core
{
    public static class JobManager
    {
        #region public Constants

        /// <summary>
        /// A lock file shares the job's unique id with the job file and differs only in this
        /// extension, e.g. "abc.lck" beside "abc.xj2", so a lock check is just a file-exists test.
        /// </summary>
        public const string OBMENO_JOB_LOCK_EXT = ".lck";
        /// <summary>
        /// GetJobs and GetJobCount find jobs by this extension alone, so any file in the jobs
        /// folder that ends with it counts as a job.
        /// </summary>
        public const string OBMENO_NEW_JOB_EXT = ".xj2";

        #endregion public Constants

        #region Application Constants

        public const string OBMENO_APP_NAME = "Obmeno";

        #endregion Application Constants

        /// <summary>
        /// Set to true at the start of the static constructor, so the patch pass there runs on that
        /// first and only construction.
        /// </summary>
        private static readonly bool m_bFirstInit;

        static JobManager()
        {
            m_bFirstInit = true;

            // The mutexes must exist before the calls below, since ConvertDatabase,
            // PatchAndFixJobs and SaveJob wait on them. Being unnamed, they order threads of this
            // process only, not other processes sharing the folder.
            _conversionMutex = new Mutex();
            _patchingMutex = new Mutex();
            _savingMutex = new Mutex();
            Logging.LogDebug("Calling Assembly of JobManager is : " + System.Reflection.Assembly.GetCallingAssembly().FullName);
            Logging.LogDebug("Entry Assembly JobManager is : " + System.Reflection.Assembly.GetEntryAssembly().FullName);

            // The folder must exist before conversion and GetJobs, because Directory.GetFiles
            // throws on a missing directory; CreateDirectory does nothing when it already exists.
            Directory.CreateDirectory(JobPath);

            // Conversion runs before patching so that jobs moved out of the old database are also
            // trimmed and linked.
            ConvertDatabase();

            if (m_bFirstInit)
            {
                PatchAndFixJobs();

                Logging.LogDebug("Jobs folder is : " + JobPath);
                m_bFirstInit = false;
            }
        }

        /// <summary>
        /// Copies every job from the old LiteDB file into a JSON job file through SaveJob, then
        /// renames the database to ".old", so the next start finds no database and skips this step.
        /// The rename happens only after every job has been saved.
        /// </summary>
        private static void ConvertDatabase()
        {
            _conversionMutex.WaitOne();
            if (File.Exists(OldJobsDatabase))
            {
                // The using block closes the database before File.Move below, which cannot move a
                // file that is still open.
                using (var db = new LiteDatabase(@$"Filename={OldJobsDatabase}"))
                {
                    // Get a collection (or create, if doesn't exist)
                    var col = db.GetCollection<ObmenoJob>();
                    var found = col.FindAll();
                    foreach (ObmenoJob job in found)
                    {
                        SaveJob(job);
                    }
                }

                // File.Move without overwrite throws when the target exists, so an earlier ".old"
                // is deleted first.
                if (File.Exists(OldJobsDatabase + ".old")) File.Delete(OldJobsDatabase + ".old");
                File.Move(OldJobsDatabase, OldJobsDatabase + ".old");
            }
            _conversionMutex.ReleaseMutex();
        }

        /// <summary>
        /// Recomputed on every access; JobPath, the backup file and the old database path all
        /// derive from it.
        /// </summary>
        public static string BaseAppPath { get => General.GetApplicationPath("Melvevan", OBMENO_APP_NAME); }
        public static string JobPath { get => Path.Combine(BaseAppPath, "jobs"); }
        /// <summary>
        /// For example, id "abc" maps to "&lt;JobPath&gt;/abc.xj2"; the id is used as it is, with
        /// no check on its characters.
        /// </summary>
        private static string GetJobFileName(string uniqueId) => System.IO.Path.Combine(JobPath, uniqueId + OBMENO_NEW_JOB_EXT);
        
        private static string GetJobLockFileName(string uniqueId) => System.IO.Path.Combine(JobPath, uniqueId + OBMENO_JOB_LOCK_EXT);

        private static string JobsBackupFile { get => Path.Combine(BaseAppPath, "backup-obmeno-jobs.json"); }

        public static string OldJobsDatabase { get => Path.Combine(BaseAppPath, "obmeno-jobs.db"); }

        private static Mutex _conversionMutex;
        private static Mutex _patchingMutex;
        private static Mutex _savingMutex;

        /// <summary>
        /// Writes directly to the target, keeping a ".bak" copy of the previous content. On failure
        /// the copy is copied back; the finally block removes any copy that's left, so after a
        /// successful write no ".bak" remains. Returns false rather than throwing.
        /// </summary>
        private static bool InternalSaveJob(ObmenoJob oJob, string sJobFile)
        {
            var backupFile = $"{sJobFile}.bak";
            var saved = false;
            try
            {
                try
                {
                    // A stale ".bak" is removed first, because File.Copy without overwrite throws
                    // when the target already exists.
                    if (File.Exists(backupFile)) File.Delete(backupFile);
                    // When the target is new, no copy is made, so a failed write leaves whatever
                    // partial file it produced.
                    if (File.Exists(sJobFile)) File.Copy(sJobFile, backupFile);
                    var str = JsonConvert.SerializeObject(oJob, Newtonsoft.Json.Formatting.Indented);
                    File.WriteAllText(sJobFile, str);
                    saved = true;
                }
                catch (Exception ex)
                {
                    Logging.LogError("EXCEPTION : InternalSaveJob | " + ex.Message, ex);
                    // The failed write may have left a partial file at sJobFile, so the copy
                    // overwrites it.
                    if (File.Exists(backupFile)) File.Copy(backupFile, sJobFile, true);
                }
            }
            finally
            {
                if (File.Exists(backupFile)) File.Delete(backupFile);
            }
            return saved;
        }

        public static string GetJSONData(string sFileName)
        {
            var sText = File.ReadAllText(sFileName);
            return sText;
        }

        /// <summary>
        /// Runs once from the static constructor while holding the patching mutex. It keeps at most
        /// 500 run-history entries per job and links every job that has a backup to a saved
        /// location, then calls SaveJob once bSave is set. Exceptions propagate after the mutex is
        /// released.
        /// </summary>
        private static void PatchAndFixJobs()
        {
            var bSave = false;
            _patchingMutex.WaitOne();
            try
            {
                // GetJobs reads fresh copies from disk, so the edits below persist only through
                // SaveJob.
                var jobs = GetJobs();
                foreach (var job in jobs)
                {
                    // No more than 500 records
                    if (job.RunHistory.Count > 500)
                    {
                        // With 520 entries, RemoveRange(0, 20) drops the first 20 in the list and
                        // leaves the last 500.
                        job.RunHistory.RemoveRange(0, job.RunHistory.Count - 500);
                        bSave = true;
                    }

                    if (job.Backup is not null)
                    {
                        bSave = true;
                        ConvertJobLocationsToSaved(job);
                    }

                    if (bSave) SaveJob(job);
                }
            }
            catch (System.Exception ex)
            {
                throw;
            }
            finally
            {
                _patchingMutex.ReleaseMutex();
            }
        }

        /// <summary>
        /// Links the job's backup to a saved location. It matches by stored id first and falls back
        /// to matching the root path; if neither matches, it adds a new location built from the
        /// job's UNC credentials and saves the settings, so that the engine, which reads them again
        /// before each job, finds it.
        /// </summary>
        public static void ConvertJobLocationsToSaved(ObmenoJob job)
        {
            var allLocations = ObmenoCoreSettings.Instance.SavedLocations;
            SavedLocation matchedLocation = null;

            // A job with no path and no known location (snapshot-only, or its location is gone) is
            // left as it is: no location is made from an empty path.
            if (string.IsNullOrEmpty(job.Backup.BackupLocation) && allLocations.All(x => x.Id != job.Backup.SavedLocationId)) return;

            if (job.Backup.SavedLocationId is null)
            {
                // With no stored id, only the root path can match, and it must be an exact string
                // match.
                matchedLocation = ObmenoCoreSettings.Instance.SavedLocations.FirstOrDefault(x =>  x.RootPath == job.Backup.BackupLocation);
            }
            else
            {
                matchedLocation = ObmenoCoreSettings.Instance.SavedLocations.FirstOrDefault(x => x.Id == job.Backup.SavedLocationId);

                // A stored id that no longer matches any location falls back to matching by path.
                if (matchedLocation is null) matchedLocation = ObmenoCoreSettings.Instance.SavedLocations.FirstOrDefault(x => x.RootPath == job.Backup.BackupLocation);
            }

            if (matchedLocation is null)
            {
                matchedLocation = new SavedLocation();
                matchedLocation.Id = Guid.NewGuid().ToString();
                matchedLocation.RootPath = job.Backup.BackupLocation;
                matchedLocation.Domain = job.Backup.UNCDomain;
                matchedLocation.Username = job.Backup.UNCUserName;
                matchedLocation.Password = job.Backup.UNCPassword;
                // A local path gets no server; any other path is tied to the job's source server.
                matchedLocation.ValidFromServer = matchedLocation.IsLocalFileSystem ? null : new SavedServer(job.SourceServer);
                ObmenoCoreSettings.Instance.SavedLocations.Add(matchedLocation);
                ObmenoCoreSettings.Instance.Save();
            }
            // This changes the job in memory only; the caller must save it, as PatchAndFixJobs
            // does.
            job.Backup.SavedLocationId = matchedLocation.Id;
        }

        /// <summary>
        /// Passing null means no filter on job type.
        /// </summary>
        public static List<ObmenoJob> GetJobs() { return GetJobs(null); }

        /// <summary>
        /// Loads every job file in the folder, logs and skips any that load as null, and keeps only
        /// jobs of the given type when one is passed.
        /// </summary>
        public static List<ObmenoJob> GetJobs(ObmenoJob.JobTypeEnum? jobType)
        {
            List<ObmenoJob> lst = new List<ObmenoJob>();

            var mFiles = Directory.GetFiles(JobPath, "*" + OBMENO_NEW_JOB_EXT);
            foreach (var file in mFiles)
            {
                var job = LoadJob(file);
                if (job is not null)
                {
                    // With a null jobType, the left side becomes the job's own type, so every job
                    // passes; otherwise only equal types do.
                    if ((jobType ?? job.JobType) == job.JobType)
                    {
                        lst.Add(job);
                    }
                }
                else
                {
                    Logging.LogError("The file " + file + " failed to Load. Null without Exception");
                }

            }
            return lst;
        }
        
        
        /// <summary>
        /// Counts files by extension without loading them, so files that fail to parse are counted
        /// here but skipped by GetJobs.
        /// </summary>
        public static int GetJobCount()
        {
            List<ObmenoJob> lst = new List<ObmenoJob>();

            var mFiles = Directory.GetFiles(JobPath, "*" + OBMENO_NEW_JOB_EXT);
            return mFiles.Count();
        }

        /// <summary>
        /// Returns null when no file exists for the id or when it fails to deserialize.
        /// </summary>
        public static ObmenoJob GetJob(string sUniqueId)
        {
            var jobFile = GetJobFileName(sUniqueId);
            return LoadJob(jobFile);
        }

        /// <summary>
        /// A missing file yields null silently; a file that fails to read or parse is logged and
        /// also yields null, so no exception reaches the caller.
        /// </summary>
        private static ObmenoJob LoadJob(string jobFile)
        {
            ObmenoJob job = null;
            try
            {
                if (File.Exists(jobFile))
                {
                    var jsonData = GetJSONData(jobFile);
                    job = JsonConvert.DeserializeObject<ObmenoJob>(jsonData);
                }
            }
            catch (System.Exception ex)
            {
                Logging.LogError("The file " + jobFile + " failed to Deserialize to a Obmeno Job. Error " + ex.Message);
            }
            return job;
        }

        /// <summary>
        /// Writes the whole job to "&lt;id&gt;.xj2.tmp", deletes the old file and moves the temp
        /// file into its place, all under the saving mutex. It returns true or rethrows; it never
        /// returns false. The temp file is removed in every case.
        /// </summary>
        public static bool SaveJob(ObmenoJob oJob) 
        {
            var saved = false;
            _savingMutex.WaitOne();
            var jobFile = GetJobFileName(oJob.UniqueID);
            var tmpFile = jobFile + ".tmp";
            try
            {       
                // Delete the tmp file if it exists
                if (File.Exists(tmpFile)) File.Delete(tmpFile);

                // Serialize a copy out to a tmp file
                var str = JsonConvert.SerializeObject(oJob, Newtonsoft.Json.Formatting.Indented);
                File.WriteAllText(tmpFile, str);

                // Delete my original file
                if (File.Exists(jobFile)) File.Delete(jobFile);

                // Move the tmp file into place
                File.Move(tmpFile, jobFile);
                saved = true;
                Logging.LogDebug($"Job [{oJob.DisplayName}] has been saved @ " + DateTime.Now.ToString());
            }
            catch (System.Exception ex)
            {
                throw;
            }
            finally
            {
                _savingMutex.ReleaseMutex();
                // Delete the tmp file if it exists
                if (File.Exists(tmpFile)) File.Delete(tmpFile);
            }
            return saved;
        }

        /// <summary>
        /// Round-trips the job through JSON, so the clone shares no objects with the original, then
        /// imports it. The clone is saved with a cleared run history and a name starting "Clone
        /// of", numbered if that name is taken, and it gets a new unique id when the original is
        /// already in the store.
        /// </summary>
        public static ObmenoJob CloneJob(ObmenoJob oJob)
        {
            ObmenoJob oClone;

            var str = JsonConvert.SerializeObject(oJob, Newtonsoft.Json.Formatting.Indented);
            oClone = ImportJSONJob(str, "Clone of " + oJob.DisplayName);
            return oClone;
        }

        // Shell for future need to update a job
        // i.e. search and replace string in job files
        private static void UpgradeJob(ObmenoJob oJob)
        {
        }
        
        /// <summary>
        /// Returns false when the file is missing or cannot be deleted; any lock file for the id is
        /// left untouched.
        /// </summary>
        public static bool DeleteJob(string sUniqueId)
        {
            bool bRet = false;
            var jobFile = GetJobFileName(sUniqueId);

            if (File.Exists(jobFile))
            {
                try
                {
                    File.Delete(jobFile);
                    bRet = true;
                }
                catch (System.Exception ex)
                {
                    Logging.LogWarn("The file " + jobFile + " could not be delete. Error " + ex.Message);
                    bRet = false;
                }
            }
            return bRet;
        }

        /// <summary>
        /// Each job's file is named from its cleaned display name rather than its id. The first job
        /// that fails to write throws an IOException, and the files already written stay in place.
        /// </summary>
        public static void ExportJobs(IEnumerable<ObmenoJob> lstJobs, string sPath)
        {
            foreach (ObmenoJob oJob in lstJobs)
            {
                var sFile = Path.Combine(sPath, oJob.DisplayName.CleanFileName() + OBMENO_NEW_JOB_EXT);
                if (!InternalSaveJob(oJob, sFile)) throw new IOException("Job [" + oJob.DisplayName + "] could not be exported to " + sFile);
            }
        }

        /// <summary>
        /// Deserializes the file and imports it with its run history cleared. The returned job
        /// carries any new id or renamed display name; if the JSON deserializes to null, nothing is
        /// saved and null is returned.
        /// </summary>
        public static ObmenoJob ImportJob(string sFileName, string sDisplayName = "")
        {
            string sDoc = GetJSONData(sFileName);
            ObmenoJob oRet = JsonConvert.DeserializeObject<ObmenoJob>(sDoc);

            ImportJob(oRet, true, sDisplayName);
            return oRet;
        }

        public static ObmenoJob ImportJSONJob(string sJSONData, string sDisplayName = "")
        {
            ObmenoJob oRet = JsonConvert.DeserializeObject<ObmenoJob>(sJSONData);

            ImportJob(oRet, true, sDisplayName);
            return oRet;
        }

        /// <summary>
        /// A null name writes to the default backup file under BaseAppPath; the path written is
        /// returned.
        /// </summary>
        public static string ExportJSONJobs(string fileName = null)
        {
            if (fileName is null) fileName = JobsBackupFile;
            var jobs = GetJobs();
            return ExportJSONJobs(jobs, fileName);
        }

        /// <summary>
        /// Writes all jobs as one JSON array, the format that ImportJSONJobs reads back, replacing
        /// any existing file.
        /// </summary>
        public static string ExportJSONJobs(List<ObmenoJob> jobs, string fileName)
        {
            var buFile = JsonConvert.SerializeObject(jobs, Newtonsoft.Json.Formatting.Indented);
            if (File.Exists(fileName)) File.Delete(fileName);
            File.WriteAllText(fileName, buFile);
            return fileName;
        }

        /// <summary>
        /// Whole days since the default backup was last written, or 60 when it does not exist. For
        /// example, a write 2.7 days ago gives -2.7 from Subtract, the cast truncates it to -2, and
        /// Abs returns 2.
        /// </summary>
        public static int GetAgeOfDefaultJobsBackup()
        {
            var rValue = 60;
            if (File.Exists(JobsBackupFile))
            {
                FileInfo file = new FileInfo(JobsBackupFile);
                rValue = Math.Abs((int)file.LastWriteTime.Subtract(DateTime.Now).TotalDays);
            }
            return rValue;
        }

        /// <summary>
        /// Unlike the single-job imports, this keeps each job's run history and passes no new name.
        /// JSON that deserializes to null imports nothing.
        /// </summary>
        public static void ImportJSONJobs(string sJSONData)
        {
            List<ObmenoJob> lst = JsonConvert.DeserializeObject<List<ObmenoJob>>(sJSONData);
            if (lst is not null)
            {
                foreach (ObmenoJob oImport in lst)
                {
                    ImportJob(oImport, false, "");
                }
            }
        }

        /// <summary>
        /// Resets Id to 0, replaces a unique id that already exists in the store, applies the
        /// optional name, clears the history if asked, makes the display name unique and saves the
        /// job. Each GetJobs call here reads every job file again.
        /// </summary>
        private static void ImportJob(ObmenoJob oJob, bool clear, string sDisplayName = "")
        {
            if (oJob is not null)
            {
                oJob.Id = 0;
                // New jobfile and therefore new ID
                if (GetJobs().Any(x => x.UniqueID == oJob.UniqueID)) oJob.UniqueID = Guid.NewGuid().ToString();
                
                // Display Name
                if (!string.IsNullOrEmpty(sDisplayName)) oJob.DisplayName = sDisplayName;
                UpgradeJob(oJob);
                if (clear) oJob.ClearRunHistory();
                var sName = oJob.DisplayName;
                var jobsNames = GetJobs().Select(j => j.DisplayName);
                var iDup = 1;
                // If "Daily" and "Daily [1]" are both taken, the loop tries "Daily [1]" and then
                // "Daily [2]". The suffix is always built on the original name, so suffixes never
                // stack.
                while (jobsNames.Contains(sName))
                {
                    sName = string.Format(oJob.DisplayName + " [{0}]", iDup);
                    iDup++;
                }
                oJob.DisplayName = sName;

                SaveJob(oJob);
            }
        }

        /// <summary>
        /// Writes a lock file with the current time and reason only when none exists; an existing
        /// lock keeps its first reason and timestamp.
        /// </summary>
        public static bool LockJob(string uniqueId, LockReasonEnum reason)
        {
            bool success = false;
            var lfn = GetJobLockFileName(uniqueId);
            if (!File.Exists(lfn))
            {
                LockDescriptor ld = new LockDescriptor()
                {
                    TimeStamp = DateTime.Now,
                    Reason = reason
                };
                var json = JsonConvert.SerializeObject(ld, Newtonsoft.Json.Formatting.Indented);
                File.WriteAllText(lfn, json);
                Logging.LogInfo($"Job [{uniqueId}] has been Locked for {reason}.");
            }
            return success;
        }

        /// <summary>
        /// Returns true only when a lock file existed and was deleted.
        /// </summary>
        public static bool UnlockJob(string uniqueId)
        {
            var success = false;
            var lfn = GetJobLockFileName(uniqueId);
            if (File.Exists(lfn))
            {
                File.Delete(lfn);
                Logging.LogInfo($"Job [{uniqueId}] has been Unlocked.");
                success = true;
            }
            return success;
        }

        /// <summary>
        /// Only the file's existence counts; its time and reason are not read, so a lock stays
        /// until UnlockJob removes it.
        /// </summary>
        public static bool IsJobLocked(string uniqueId)
        {
            var lfn = GetJobLockFileName(uniqueId);

            return File.Exists(lfn);
        }

        /// <summary>
        /// The JSON content of a lock file, as written by LockJob.
        /// </summary>
        private class LockDescriptor
        {
            public DateTime TimeStamp { get; set; }
            public LockReasonEnum Reason { get; set; }
        }

        public enum LockReasonEnum
        {
            Editing,
            Processing
        }

        /// <summary>
        /// The state of a job in the store, as the API server reports it: flags, so a job can be
        /// locked and running at once. NotFound (0) is the empty set; Running is added by the
        /// server from its running processors, never by GetJobState.
        /// </summary>
        [Flags]
        public enum JobStateEnum
        {
            NotFound = 0,
            Normal = 1,
            Locked = 2,
            Running = 4
        }

        /// <summary>
        /// NotFound when no job loads for the id, else Locked or Normal.
        /// </summary>
        public static JobStateEnum GetJobState(string uniqueId)
        {
            if (GetJob(uniqueId) is null) return JobStateEnum.NotFound;
            return IsJobLocked(uniqueId) ? JobStateEnum.Locked : JobStateEnum.Normal;
        }
    }
}
