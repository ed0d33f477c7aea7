/*
 * Settings for a legacy backup job, on top of the export-based job. They cover where backups go
 * (location type, path, sub-path and credentials), retention and differential limits, compression,
 * snapshot-only mode and schedule credentials. The constructor gives each new job a default name
 * built from the current local time.
 */
using System;
using System.Xml.Serialization;
using LiteDB;
namespace Obmeno.Core.Jobs.Legacy
{
    [Serializable]
    public abstract class BaseBackupJob : BaseExportBasedJob
    {
        public enum eLocationType
        {
            ObmenoManaged,
            ServerCIFS,
            ServerNFS,
            SR,
            ServerMount
        }

        public eLocationType LocationType { get; set; } = eLocationType.ObmenoManaged;
        public string BackupLocation { get; set; }
        public string BackupSubLocation { get; set; }
        public string LocationUserName { get; set; }
        public string LocationPassword { get; set; }
        /// <summary>
        /// Nullable, so a stored null is kept apart from the default of 2.
        /// </summary>
        public int? RetentionCount { get; set; } = 2;
        public bool ApplyRetentionFirst { get; set; }

        public int? MaximumNoOfDifferentials { get; set; } = 2;
        public int CompressionLevel { get; set; } = -1;
        public bool? CompressAtClient { get; set; } = false;

        public bool SnapshotOnly { get; set; } = false;

        public string ScheduleUser { get; set; }

        public string SchedulePassword { get; set; }

        public bool SeparateFilesByMachine { get; set; } = true;

        public bool PerformDifferentialBackup { get; set; } = false;

        public BaseBackupJob()
        {
            // The format puts hour and minute first, then day, month and two-digit year.
            DisplayName = "Backup_" + DateTime.Now.ToString("HHmm-ddMMyy");
        }
    }
}
