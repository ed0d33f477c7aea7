/*
 * Holds shared job types. These are the progress event data, the replication settings bundle, and
 * an equality comparer that treats run-history entries as duplicates when their display names
 * match regardless of case.
 */
using Melvevan.Libraries.VelviTia.Extensions;
using System;
using System.Collections.Generic;

namespace Obmeno.Core.Jobs
{
	public class BasicProgressEventArgs : EventArgs
	{

		public long TransferredSize { get; set; }
		public long? BackupSize { get; set; }
		public double Percentage { get; set; }
		public double Rate { get; set; }
		public TimeSpan JobDuration { get; set; }
	}

	public class ReplicationSettings
	{

		public int? RetentionCount { get; set; } = 2;
		public bool ApplyRetentionFirst { get; set; }
		public bool ForceMasterOnNextRun { get; set; } = false;
		//time settings
		public int? MaximumNoOfDifferentials { get; set; } = 2;
		/// <summary>
		/// 168 hours is seven days.
		/// </summary>
		public TimeSpan MaximumAgeOfMaster { get; set; } = TimeSpan.FromHours(168);
		public bool UseMaximumAge { get; set; } = false;
		public bool UseDifferentialReplication { get; set; } = false;
		public bool Preserve { get; set; } = false;
		public bool UseTempFiles { get; set; } = false;

		//locations
		public string StorageId { get; set; }
		public ServerDetails DestinationServer { get; set; }
		public List<NetworkMapping> NetworkMap { get; set; } = new List<NetworkMapping>();


		//schedule
		public ScheduleSettings Schedule { get; set; }

		/// <summary>
		/// Makes sure DestinationServer, NetworkMap and Schedule are not null on a freshly built
		/// instance.
		/// </summary>
		public ReplicationSettings()
		{
			DestinationServer = new ServerDetails();
			NetworkMap = new List<NetworkMapping>();
			Schedule = new ScheduleSettings();
		}
	}

	public class RunHistoryItemComparer : IEqualityComparer<RunHistoryItem>
	{
		/// <summary>
		/// Two entries are equal when they are the same reference, or when their lowercased
		/// DisplayName values match, so "Job1" equals "JOB1". A null on only one side is unequal.
		/// </summary>
		public bool Equals(RunHistoryItem x, RunHistoryItem y)
		{
			if (Object.ReferenceEquals(x, y)) return true;
			if (x == null || y == null) return false;
			return x.DisplayName.ToLower() == y.DisplayName.ToLower();
		}

		/// <summary>
		/// Hashes the same lowercased DisplayName that Equals compares, so equal entries get equal
		/// hashes. A null item or null name hashes to 0.
		/// </summary>
		public int GetHashCode(RunHistoryItem runHist)
		{
			if (runHist == null) return 0;

			int hashDisplayName = runHist.DisplayName == null ? 0 : runHist.DisplayName.ToLower().GetHashCode();
			return hashDisplayName;
		}
	}
}
