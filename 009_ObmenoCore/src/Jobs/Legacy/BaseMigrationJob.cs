/*
 * Settings for a legacy migration job, on top of the export-based job. It holds the destination
 * server's address, ports and credentials, matching the source fields in BaseJob. It also has a
 * working location, the actions on the source and destination machines, and a map from source to
 * destination network UUIDs. The constructor gives a default name from the current local time.
 */
using System;
using System.Collections.Generic;
using System.Xml.Serialization;
using LiteDB;
namespace Obmeno.Core.Jobs.Legacy
{
    [Serializable]
    public abstract class BaseMigrationJob : BaseExportBasedJob
    {
        public string WorkingLocation { get; set; }

        public string DestinationServerAddress { get; set; }

        /// <summary>
        /// Same standard HTTP, SSH and HTTPS defaults as the source ports in BaseJob.
        /// </summary>
        public int DestinationPort { get; set; } = 80;

        public int DestinationSSHPort { get; set; } = 22;

        public int DestinationSecurePort { get; set; } = 443;

        public string DestinationUserName { get; set; } = "root";
        /// <summary>
        /// Unlike SSHUserName in BaseJob, which has no default, the destination SSH user starts as
        /// root.
        /// </summary>
        public string DestinationSSHUserName { get; set; } = "root";

        public bool DestinationSecureConnection { get; set; }

        public string DestinationPassword { get; set; }

        public string DestinationSSHPassword { get; set; }


        public bool ShutdownSourceMachine { get; set; } = false;

        public bool DeleteSourceMachine { get; set; } = false;

        public bool StartDestinationMachine { get; set; } = false;

        public bool WithRestore { get; set; } = false;
        /// <summary>
        /// Each entry pairs a source network UUID with the destination network UUID that replaces
        /// it.
        /// </summary>
        public List<NetworkMapping> NetworkMap { get; set; } = new List<NetworkMapping>();

        /// <summary>
        /// Defaults to null, unlike BaseBackupJob, which defaults to 2.
        /// </summary>
        public int? RetentionCount { get; set; } = null;

        public string StorageId { get; set; }

        public string ScheduleUser { get; set; }

        public string SchedulePassword { get; set; }

        public BaseMigrationJob()
        {
            DisplayName = "Migrate_" + DateTime.Now.ToString("HHmm-ddMMyy");
        }

        [Serializable]
        public class NetworkMapping
        {
            public string SrcNetworkUUID { get; set; }
            public string DestNetworkUUID { get; set; }

        }
    }
}
