/*
 * Holds a migration job's options: what happens to the source and destination machines, the
 * working location, retention, storage, network mapping, the destination server and the schedule.
 * The constructor replaces the initialized NetworkMap with another empty list and creates the
 * destination and the schedule, so none of them is null on a new instance.
 */
using System.Collections.Generic;

namespace Obmeno.Core.Jobs
{
    public class MigrationSettings
    {
        public MigrationSettings()
        {
            DestinationServer = new ServerDetails();
            NetworkMap = new List<NetworkMapping>();
            Schedule = new ScheduleSettings();
        }
        public bool ShutdownSourceMachine { get; set; } = false;
        public bool DeleteSourceMachine { get; set; } = false;

        public bool StartDestinationMachine { get; set; } = false;

        public string WorkingLocation { get; set; }
        public bool Preserve { get; set; } = false;
        public bool UseTempFiles { get; set; } = false;

        private int? _retentionCount = null;
        /// <summary>
        /// Null by default, unlike the backup and replication counts, which default to 2.
        /// </summary>
        public int? RetentionCount { get => _retentionCount; set => _retentionCount = value; }

        public string StorageId { get; set; }


        public List<NetworkMapping> NetworkMap { get; set; } = new List<NetworkMapping>();

        public ServerDetails DestinationServer { get; set; }

        /// <summary>
        /// ObmenoJob.DestinationServer and DestinationServerId read these two when the job has a
        /// migration part and no replication part.
        /// </summary>
        public string DestinationServerId { get; set; }

        public ScheduleSettings Schedule { get; set; }
    }

    /// <summary>
    /// Pairs a source network UUID with the destination network UUID it maps to.
    /// </summary>
    public class NetworkMapping
    {
        public string SrcNetworkUUID { get; set; }

        public string DestNetworkUUID { get; set; }

    }

}
