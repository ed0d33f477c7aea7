/*
 * Records one run in a job's history: its id, name, status, start time, size, duration, log and
 * artifact, with derived display values left out of JSON.
 */
using Melvevan.Libraries.VelviTia.Extensions;
using Newtonsoft.Json;
using System;

namespace Obmeno.Core.Jobs
{
    public class RunHistoryItem
    {
        public string UUID { get; set; }
        public string DisplayName { get; set; }
        public LastRun.RunStatusEnum OverallStatus { get; set; }

        public DateTime RunDate { get; set; }

        [JsonIgnore]
        public string RunDateAgo { get => RunDate.AsAgeString(DateTime.Now, 3); }

        public long Size { get; set; }

        public TimeSpan Duration { get; set; }

        public string LogFile { get; set; }

        public string ArtifactName { get; set; }

        public RunHistoryItem() { }


        /// <summary>
        /// Starts the run as Unknown at the current time, with zero size and zero duration.
        /// </summary>
        public RunHistoryItem(string sUUID, string sDisplayName,string logFile)
        {
            UUID = sUUID;
            DisplayName = sDisplayName;
            OverallStatus = LastRun.RunStatusEnum.Unknown;
            this.RunDate = DateTime.Now;
            this.Duration = TimeSpan.FromSeconds(0);
            this.Size = 0;
            this.LogFile = logFile;
        }

        [JsonIgnore]
        public string DurationString { get => Duration.AsTimeString(true,true); }

        [JsonIgnore]
        public double Rate { get => Duration.TotalSeconds == 0 ? 0 : (double)Size / Duration.TotalSeconds; }

        [JsonIgnore]
        public string OverallStatusString { get => OverallStatus.ToString(); }
        [JsonIgnore]
        public bool Success { get => (int)OverallStatus <= (int)LastRun.RunStatusEnum.Warning; }
    }
}
