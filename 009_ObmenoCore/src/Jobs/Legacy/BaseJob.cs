/*
 * Root of the legacy job hierarchy. It holds server connection details (ports, user names,
 * passwords, secure flag), snapshot type, a bandwidth cap, email settings, last-run results, run
 * history and pre/post task strings. XmlInclude names the backup and migration subclasses so XML
 * serialization through a BaseJob reference can handle them. Each new instance gets a fresh GUID
 * as UniqueID and an empty run history. Pre and post tasks are each stored as one semicolon-joined
 * string; SetTasks builds it and GetTasks splits it back.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Melvevan.Libraries.VelviTia.Extensions;
using System.Xml.Serialization;
using Newtonsoft.Json;
namespace Obmeno.Core.Jobs.Legacy
{
    [XmlInclude(typeof(XenServerBackupJob))]
    [XmlInclude(typeof(XenServerMigrationJob))]
    [Serializable]
    [Obsolete]
    public abstract class BaseJob
    {
        public string ServerAddress { get; set; }

        public List<string> AlternateServers { get; set; }

        /// <summary>
        /// The defaults are the standard HTTP, SSH and HTTPS port numbers.
        /// </summary>
        public int Port { get; set; } = 80;

        public int SSHPort { get; set; } = 22;

        public int SecurePort { get; set; } = 443;

        public string UserName { get; set; } = "root";
        public string SSHUserName { get; set; }

        public bool UseSecureConnection { get; set; } = false;

        public string Password { get; set; }

        public string SSHPassword { get; set; }

        /// <summary>
        /// eSnapshotType starts at 1, so the numeric default 0 matches no member; this initializer
        /// gives Disks instead.
        /// </summary>
        public eSnapshotType SnapshotType { get; set; } = eSnapshotType.Disks;

        public long? MaximumBytesPerSecond { get; set; }

        public bool CompressBeforeTransmit { get; set; }

        public string Group { get; set; } = "Default";

        public string DisplayName { get; set; }

        public string Description { get; set; }

        public string UniqueID { get; set; }

        public bool SendEmail { get; set; }
        public bool EmailOnlyOnErrors { get; set; }
        public string SMTPServer { get; set; }
        public string EmailFromAddress { get; set; }
        public string EmailUserName { get; set; }
        public string EmailPassword { get; set; }
        public int EmailPort { get; set; }
        public bool UseSSL { get; set; }
        public string PrimaryEmailAddress { get; set; }

        public string SecondaryEmailAddress { get; set; }

        public string LastRunStatus { get; set; }

        public string LastRunMessage { get; set; }

        public DateTime LastRun { get; set; }

        public TimeSpan LastRunDuration { get; set; }

        public bool UseLegacyStreamingMethod { get; set; } = true;

        public string PreTasks { get; set; }

        public string PostTasks { get; set; }

        public bool StoreHistory { get; set; }

        public List<RunHistoryItem> RunHistory { get; set; }


        public BaseJob()
        {
           
            RunHistory = new List<RunHistoryItem>();
            // XmlSerializer calls this constructor before assigning stored properties, so a loaded
            // UniqueID replaces this GUID.
            UniqueID = Guid.NewGuid().ToString();
        }

        /// <summary>
        /// Passing true always starts a fresh list. Passing false keeps existing entries and only
        /// replaces a null list.
        /// </summary>
        public void InitRunHistory(bool bClear)
        {
            if (bClear || RunHistory == null)
                RunHistory = new List<RunHistoryItem>();
        }

        [Serializable]
        public class RunHistoryItem
        {
            public string UUID { get; set; }
            public string DisplayName { get; set; }
            public bool Success { get; set; }
            public DateTime RunDate { get; set; }
            public long Size { get; set; }
            public TimeSpan Duration { get; set; }
            public string Log { get; set; }

            

            public RunHistoryItem()
            {
            }

            /// <summary>
            /// Creates an unsuccessful record stamped with the current local time, with zero size
            /// and zero duration.
            /// </summary>
            public RunHistoryItem(string sUUID, string sDisplayName)
            {
                UUID = sUUID;
                DisplayName = sDisplayName;
                Success = false;
                RunDate = DateTime.Now;
                Duration = new TimeSpan(0);
                Size = 0L;
            }

            public string DurationString => Duration.AsTimeString(true, true);

            /// <summary>
            /// Bytes per second: 1000 bytes over 4 seconds gives 250. Zero duration gives Infinity
            /// by double division, or NaN when Size is also zero.
            /// </summary>
            public double Rate => (double)Size / Duration.TotalSeconds;
        }

        /// <summary>
        /// Uses the same AsTimeString options as RunHistoryItem.DurationString.
        /// </summary>
        public string LastRunDurationString => LastRunDuration.AsTimeString(true, true);

        public enum eSnapshotType
        {
            Disks = 1,
            DisksWithQuiesce = 2,
            DiskAndMemory = 3

        }

        /// <summary>
        /// Overwrites the previous string. An entry that itself contains ';' comes back from
        /// GetTasks split into several entries.
        /// </summary>
        public void SetTasks(List<string> lstTasks, bool bIsPreTask)
        {
            if (bIsPreTask)
                PreTasks = string.Join(";", lstTasks.ToArray());
            else
                PostTasks = string.Join(";", lstTasks.ToArray());
        }

        public List<string> GetTasks(bool bIsPreTask)
        {
            List<string> strList = new List<string>();
            if (bIsPreTask)
            {
                // A null or empty string gives an empty list rather than one empty entry.
                if (!string.IsNullOrEmpty(PreTasks))
                    strList.AddRange(((IEnumerable<string>)PreTasks.Split(Convert.ToChar(";"))).ToList<string>());
            }
            else if (!string.IsNullOrEmpty(PostTasks))
                strList.AddRange(((IEnumerable<string>)PostTasks.Split(Convert.ToChar(";"))).ToList<string>());
            // A new list on each call, so editing it does not change the stored string until
            // SetTasks is called.
            return strList;
        }
    }
}
