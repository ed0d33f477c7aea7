/*
 * Holds a replication job's options: retention and differential limits, whether to force a master
 * on the next run, the temp-file and preserve flags, storage, network mapping, the destination
 * server and the schedule. The constructor creates the destination, an empty NetworkMap and the
 * schedule, so none of them is null on a new instance.
 */
using System;
using System.Collections.Generic;

namespace Obmeno.Core.Jobs
{
    public class ReplicationSettings
    {

        public ReplicationSettings()
        {
            DestinationServer = new ServerDetails();
            NetworkMap = new List<NetworkMapping>();
            Schedule = new ScheduleSettings();
        }

        public bool ApplyRetentionFirst { get; set; }
        public int? RetentionCount { get; set; } = 2;

        public bool ForceMasterOnNextRun { get; set; } = false;

        public int? MaximumNoOfDifferentials { get; set; } = 2;

        /// <summary>
        /// One week by default: 24 * 7 = 168 hours.
        /// </summary>
        public TimeSpan MaximumAgeOfMaster { get; set; } = TimeSpan.FromHours(24 * 7);

        public bool UseMaximumAge { get; set; } = false;

        public bool UseDifferentialReplication { get; set; }

        public bool Preserve { get; set; } = false;
        public bool UseTempFiles { get; set; } = false;
        public bool StartAfter { get; set; }

        public string StorageId { get; set; }

        public List<NetworkMapping> NetworkMap { get; set; } = new List<NetworkMapping>();

        public ServerDetails DestinationServer { get; set; }

        /// <summary>
        /// ObmenoJob.DestinationServerId reads this when the job has this part and no migration
        /// part.
        /// </summary>
        public string DestinationServerId { get; set; }

        public ScheduleSettings Schedule { get; set; }
    }
}
