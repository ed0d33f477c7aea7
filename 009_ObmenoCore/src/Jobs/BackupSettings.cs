/*
 * Holds a backup job's options: where to write (a saved location id plus sub-location, or the
 * obsolete direct fields), retention and differential limits, compression and the schedule. The
 * constructor creates the Schedule, so a new instance never starts without one. The password is
 * kept only in encrypted form, and its plain-text property is left out of both JSON and LiteDB
 * documents.
 */
using Melvevan.Libraries.VelviTia.Encryption;
using LiteDB;
using Newtonsoft.Json;
using System;

namespace Obmeno.Core.Jobs
{
    public class BackupSettings
    {
        public BackupSettings()
        {
            Schedule = new ScheduleSettings();
        }
        private string _backupLocation;
        /// <summary>
        /// Members marked Obsolete still serialize and load as ordinary properties, but the
        /// compiler warns wherever they are used.
        /// </summary>
        [Obsolete("Location details should come from Saved Locations now")]
        public string BackupLocation { get => _backupLocation; set => _backupLocation = value; }
        [Obsolete("Location details should come from Saved Locations now")]
        public string UNCUserName { get; set; }
        [Obsolete("Location details should come from Saved Locations now")]
        public string UNCDomain { get; set; }

        [Obsolete("Location details should come from Saved Locations now")]
        public string EncryptedUNCPassword { get; set; }

        /// <summary>
        /// The older wizards' kind of location (numbered as ProtocolTypeEnum): Obmeno's own file, or
        /// a CIFS, NFS or mount point path that the host writes to.
        /// </summary>
        public enum eLocationType { CIFS = 1, NFS, Mount, Standard = 6, ObmenoLocalOrUNC = Standard, XenServerCIFS = CIFS, XenServerNFS = NFS, Mounts = Mount }
        [Obsolete("Location details should come from Saved Locations now")]
        public eLocationType LocationType { get; set; } = eLocationType.Standard;

        public string SavedLocationId { get; set; }

        public string BackupSubLocation { get; set; }


        public bool ApplyRetentionFirst { get; set; }
        /// <summary>
        /// Defaults to 2; it is nullable, so null can be stored apart from any count.
        /// </summary>
        public int? RetentionCount { get; set; } = 2;

        public int? MaximumNoOfDifferentials { get; set; } = 2;
        /// <summary>
        /// One week by default: 24 * 7 = 168 hours.
        /// </summary>
        public TimeSpan MaximumAgeOfMaster { get; set; } = TimeSpan.FromHours(24 * 7);

        public bool UseMaximumAge { get; set; } = false;
        public int CompressionLevel { get; set; } = 1;

        public bool ClientCompression { get; set; } = false;

        public bool SnapshotOnly { get; set; } = false;

        public bool SeparateFilesByMachine { get; set; } = true;

        public bool PerformDifferentialBackup { get; set; } = false;

        public bool ForceMasterOnNextRun { get; set; } = false;

        public bool LegacyDifferentialBackup { get; set; } = false;

        /// <summary>
        /// Only EncryptedUNCPassword is stored; each get decrypts it and each set encrypts the new
        /// value with Globals.ENC_KEY, so every read runs a decryption.
        /// </summary>
        [JsonIgnore]
        [BsonIgnore]
        [Obsolete("Location details should come from Saved Locations now")]
        public string UNCPassword
        {
            get
            {
                return Utils.Decrypt(EncryptedUNCPassword, Globals.ENC_KEY);
            }
            set
            {
                EncryptedUNCPassword = Utils.Encrypt(value, Globals.ENC_KEY);
            }
        }

        public ScheduleSettings Schedule { get; set; }
    }
}
