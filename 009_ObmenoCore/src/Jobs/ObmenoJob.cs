/*
 * Describes one job of any kind: its identity, source server, pre and post tasks, VM selection,
 * mail, transfer options and run history, plus one settings object per kind. The typed constructor
 * creates a new GUID, a VM selection and only the settings object for its kind, leaving the other
 * three null. DestinationServer, DestinationServerId and ScheduleSettings work out the job's kind
 * from which settings object is present, not from JobType.
 */
using Melvevan.Libraries.VelviTia.Encryption;
using Melvevan.Libraries.VelviTia.Extensions;
using LiteDB;
using Newtonsoft.Json;
using System;
using System.Collections.Generic;
using System.ComponentModel;

namespace Obmeno.Core.Jobs
{
    public class ObmenoJob
    {
        /// <summary>
        /// Backup is 0, Migration 1, Restore 2 and Replicate 3; Replication and Migrate are second
        /// names for the same values.
        /// </summary>
        public enum JobTypeEnum
        {
            Backup,
            Migration,
            Restore,
            Replicate,
            Replication = Replicate, Migrate = Migration
        }

        public string Group { get; set; } = "Default";


        [DisplayName("Job Id")]
        public int Id { get; set; }
        public string DisplayName { get; set; }

        public string Description { get; set; }
        [DisplayName("Unique Id")]
        public string UniqueID { get; set; }

        public string PreTasks { get; set; } = "";
        public string PostTasks { get; set; } = "";

        public ServerDetails SourceServer { get; set; } = new ServerDetails();

        /// <summary>
        /// Gives the migration destination when only Migrate is set, the replication destination
        /// when only Replication is set, and null when neither or both are set.
        /// </summary>
        public ServerDetails DestinationServer { get
            {
                if (Migrate == null && Replication == null)
                    return null;
                else if (Migrate != null && Replication == null)
                    return Migrate.DestinationServer;
                else if (Migrate == null && Replication != null)
                    return Replication.DestinationServer;
                else
                    return null;
            }
        }

         public string SourceServerId { get; set; }

        /// <summary>
        /// Makes the same choice as DestinationServer, returning the id instead of the details.
        /// </summary>
        public string DestinationServerId
        {
            get
            {
                if (Migrate == null && Replication == null)
                    return null;
                else if (Migrate != null && Replication == null)
                    return Migrate.DestinationServerId;
                else if (Migrate == null && Replication != null)
                    return Replication.DestinationServerId;
                else
                    return null;
            }
        }


        public LastRun LastRun { get; set; } = new LastRun();

        public VMSettings VMs { get; set; }

        public EmailDetails Email { get; set; } = new EmailDetails();

        public BackupSettings Backup { get; set; }

        public MigrationSettings Migrate { get; set; }

        public RestoreSettings Restore { get; set; }
        public ReplicationSettings Replication { get; set; }

        public TransferOptions Transfer { get; set; } = new TransferOptions();

        /// <summary>
        /// Checks Backup, then Migrate, then Replication, and uses the first one present. A restore
        /// job has no schedule, so the getter returns null and the setter changes nothing.
        /// </summary>
        public ScheduleSettings ScheduleSettings
        {
            get
            {
                if (this.Backup != null)
                    return this.Backup.Schedule;
                else if (this.Migrate != null)
                    return this.Migrate.Schedule;
                else if(this.Replication != null)
                    return this.Replication.Schedule;
                else
                    return null;
            }
            set
            {
                if (this.Backup != null)
                    this.Backup.Schedule = value;
                else if (this.Migrate != null)
                    this.Migrate.Schedule = value;
                else if (this.Replication != null)
                    this.Replication.Schedule = value;
            }
        }




        public List<RunHistoryItem> RunHistory { get; set; } = new List<RunHistoryItem>();

        public JobTypeEnum JobType { get; set; }

        /// <summary>
        /// Leaves Backup, Migrate, Restore, Replication and VMs null and UniqueID unset.
        /// </summary>
        public ObmenoJob() { }
        public ObmenoJob(JobTypeEnum eType)
        {
            JobType = eType;
            UniqueID = Guid.NewGuid().ToString();
            switch (eType)
            {
                case JobTypeEnum.Backup:

                    VMs = new VMSettings();
                    Backup = new BackupSettings();
                    // The name ends with the hour and minute, then the day, month and two-digit
                    // year; a start at 14:05 gives Backup_1405- followed by six date digits.
                    DisplayName = $"Backup_{DateTime.Now.ToString("HHmm-ddMMyy")}";
                    break;
                case JobTypeEnum.Migration:

                    VMs = new VMSettings();
                    Migrate = new MigrationSettings();
                    DisplayName = $"Migrate_{DateTime.Now.ToString("HHmm-ddMMyy")}";
                    break;
                case JobTypeEnum.Restore:
                    VMs = new VMSettings();
                    Restore = new RestoreSettings();
                    DisplayName = $"Restore_{DateTime.Now.ToString("HHmm-ddMMyy")}";
                    break;
                case JobTypeEnum.Replicate:
                    VMs = new VMSettings();
                    Replication = new ReplicationSettings();
                    DisplayName = $"Replicate_{DateTime.Now.ToString("HHmm-ddMMyy")}";
                    break;

            }
        }

        /// <summary>
        /// Stores the tasks as one ';'-joined string, so a list of a and b becomes a;b. A task that
        /// itself contains ';' comes back from GetTasks as several tasks, and a null list throws.
        /// </summary>
        public void SetTasks(List<string> lstTasks, bool bIsPreTask)
        {
            if (bIsPreTask)
                PreTasks = string.Join(";", lstTasks.ToArray());
            else
                PostTasks = string.Join(";", lstTasks.ToArray());
        }

        /// <summary>
        /// Splits the stored string on ';'. A null or empty string gives an empty list, and a;;b
        /// gives three entries, the middle one empty.
        /// </summary>
        public List<string> GetTasks(bool bIsPreTask)
        {
            List<string> ret = new List<string>();
            if (bIsPreTask)
            {
                if (!string.IsNullOrEmpty(PreTasks))
                    ret.AddRange(PreTasks.Split(Convert.ToChar(";")));
            }
            else
            {
                if (!string.IsNullOrEmpty(PostTasks))
                    ret.AddRange(PostTasks.Split(Convert.ToChar(";")));
            }
            return ret;
        }

        /// <summary>
        /// Replaces both with fresh objects; the job's other settings and its identity stay as they
        /// are.
        /// </summary>
        public void ClearRunHistory()
        {
            this.RunHistory = new List<RunHistoryItem>();
            this.LastRun = new LastRun();
        }
    }
}
