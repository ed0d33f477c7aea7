/*
 * Defines the serializable settings for the legacy jobs, arranged as an inheritance chain. BaseJob
 * holds the connection, email, last-run, automation-task and run-history data. BaseExportBasedJob
 * adds VM selection. The backup, migration and restore bases add their destination and retention
 * settings, and the empty sealed-off subclasses at the end give them concrete types. RunHistory is
 * shared state: InitRunHistory makes sure it exists. ConvertVMLists moves VM selections from the
 * parallel UUID and name lists into IncludedVMs, after which the older lists are empty.
 */
using System;
using System.Collections.Generic;
using System.Xml.Serialization;
using System.IO;
using Melvevan.Libraries.VelviTia.Extensions;

namespace Obmeno.Core.Jobs.Legacy
{
	/// <summary>
	/// XmlInclude registers the backup and migration subclasses so that XmlSerializer can write and
	/// read them through a BaseJob-typed member. XenServerRestoreJob is not listed here.
	/// </summary>
	[Serializable, XmlInclude(typeof(XenServerBackupJob)), XmlInclude(typeof(XenServerMigrationJob)),Obsolete]
	public abstract class BaseJob
	{



		//general job properties
		public string ServerAddress { get; set; }
		public List<string> AlternateServers { get; set; }
		public int Port { get; set; } = 80;
		public bool UseSecureConnection { get; set; } = false;
		public int SecurePort { get; set; } = 443;

		public string UserName { get; set; } = "root";
		public string Password { get; set; }
		public string SSHUserName { get; set; }
		public string SSHPassword { get; set; }
		public int SSHPort { get; set; } = 22;
		public long? MaximumBytesPerSecond { get; set; }
		public bool CompressBeforeTransmit { get; set; }

		public string DisplayName { get; set; }
		public string Description { get; set; }
		public string UniqueID { get; set; }
		

		//email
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

		//last run information
		public string LastRunStatus { get; set; }
		public string LastRunMessage { get; set; }
		public DateTime LastRun { get; set; }
		public TimeSpan LastRunDuration { get; set; }

		
		//automation tasks
		public string PreTasks { get; set; }
		public string PostTasks { get; set; }

		
		//settings
		public bool StoreHistory { get; set; }
		/// <summary>
		/// eSnapshotType starts at 1, so the default value 0 would match no named member. This
		/// initializer makes Disks the starting value instead.
		/// </summary>
		public eSnapshotType SnapshotType { get; set; } = eSnapshotType.Disks;
		public string Group { get; set; } = "Default";
		public bool UseLegacyStreamingMethod { get; set; } = true;

		/// <summary>
		/// XmlSerializer calls this parameterless constructor and then assigns the stored
		/// properties. Each new instance therefore gets a fresh GUID, which stored data replaces
		/// when it contains a UniqueID.
		/// </summary>
		public BaseJob()
		{
			RunHistory = new List<RunHistoryItem>();
			UniqueID = Guid.NewGuid().ToString();
			
		}

		/// <summary>
		/// With bClear true, any existing history is replaced by an empty list. Otherwise a list is
		/// created only when RunHistory is null, for example after a deserialization set it to
		/// null, and an existing history is kept.
		/// </summary>
		public void InitRunHistory(bool bClear)
		{
			if (bClear || RunHistory == null)
				RunHistory = new List<RunHistoryItem>();
		}

		public enum eSnapshotType
		{
			Disks = 1,
			DisksWithQuiesce = 2,
			DiskAndMemory = 3,
		}


		[Serializable]
		public class RunHistoryItem
		{
			public RunHistoryItem()
			{
			}
			/// <summary>
			/// A new item starts out unsuccessful, with zero size and duration and a local-time
			/// RunDate, so the caller must update it once the run finishes.
			/// </summary>
			public RunHistoryItem(string sUUID, string sDisplayName)
			{
				UUID = sUUID;
				DisplayName = sDisplayName;
				Success = false;
				RunDate = DateTime.Now;
				Duration = TimeSpan.FromSeconds(0);
				Size = 0;
			}
			public string UUID { get; set; }
			public string DisplayName { get; set; }
			public bool Success { get; set; }
			public DateTime RunDate { get; set; }
			public long Size { get; set; }
			public TimeSpan Duration { get; set; }
			public string Log { get; set; }

			public string DurationString
			{
				get
				{
					return Duration.AsTimeString();
				}
			}
			/// <summary>
			/// Gives bytes per second, for example 1,000,000 bytes over 20 seconds gives 50,000.
			/// With a zero Duration, double division gives Infinity, or NaN when Size is also 0.
			/// </summary>
			public double Rate
			{
				get
				{
					return (double)Size / Duration.TotalSeconds;
				}
			}
		}
		public string LastRunDurationString
		{
			get
			{
				return LastRunDuration.AsTimeString();
			}
		}

		public List<RunHistoryItem> RunHistory { get; set; }
		//Helper functions
		public void SetTasks(List<string> lstTasks, bool bIsPreTask)
		{
			if (bIsPreTask)
				PreTasks = string.Join(";", lstTasks.ToArray());
			else
				PostTasks = string.Join(";", lstTasks.ToArray());
		}
		/// <summary>
		/// A null or empty string gives an empty list. Split keeps empty entries, so "a;;b" gives
		/// three items, the middle one "".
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



	}

	[Serializable]
	public abstract class BaseExportBasedJob : BaseJob
	{
		public bool StorageReclaimation { get; set; }
		public eVMActionBeforeSnapshotting VMActionBeforeProcessing { get; set; } = eVMActionBeforeSnapshotting.None;
		public eVMActionBeforeSnapshotting VMActionBeforeSnapshotting { get; set; } = eVMActionBeforeSnapshotting.None;
		public bool UseDynamicFilter { get; set; }
		public string DynamicFilter { get; set; }
		/// <summary>
		/// IncludedMachineUUIDs and IncludedMachineNames are parallel lists, matched by index.
		/// ConvertVMLists folds them into IncludedVMs.
		/// </summary>
		public List<string> IncludedMachineUUIDs { get; set; } = new List<string>();
		public List<VMInfo> IncludedVMs { get; set; } = new List<VMInfo>();
		public List<string> IncludedMachineNames { get; set; } = new List<string>();
		public BaseExportBasedJob()
		{
			IncludedVMs = new List<VMInfo>();
		}
		/// <summary>
		/// After ConvertVMLists has cleared IncludedMachineNames, this returns an empty string,
		/// even though IncludedVMs may hold display names.
		/// </summary>
		public string MachinesString
		{
			get
			{
				return string.Join(";", IncludedMachineNames.ToArray());
			}
		}
		public void ClearVMLists()
		{
			IncludedMachineUUIDs = new List<string>();
			IncludedMachineNames = new List<string>();
			IncludedVMs = new List<VMInfo>();
		}

		/// <summary>
		/// Returns false and leaves IncludedVMs untouched when there are no UUIDs. Otherwise it
		/// rebuilds IncludedVMs, empties both older lists and returns true. Example: UUIDs [u1,u2]
		/// with names [n1,n2] gives two named VMInfo entries, while names [n1] alone gives two
		/// entries with only their UUIDs.
		/// </summary>
		public bool ConvertVMLists()
		{
			bool bConverted = false;
			if (IncludedMachineUUIDs.Count > 0)
			{
				IncludedVMs = new List<VMInfo>();
				for (int i = 0; i <= IncludedMachineUUIDs.Count - 1; i++)
				{
					// Names are paired only when both lists have the same length. This keeps
					// IncludedMachineNames[i] inside its bounds.
					if (IncludedMachineUUIDs.Count == IncludedMachineNames.Count)
						IncludedVMs.Add(new VMInfo { 
							UUID = IncludedMachineUUIDs[i], 
							DisplayName = IncludedMachineNames[i] });
					else
						IncludedVMs.Add(new VMInfo { 
							UUID = IncludedMachineUUIDs[i] });
				}

				IncludedMachineUUIDs.Clear();
				IncludedMachineNames.Clear();
				bConverted = true;
			}
			return bConverted;
		}
		
		/// <summary>
		/// Uses public fields, which XmlSerializer serializes like properties. ExcludedVDIs starts
		/// empty, never null.
		/// </summary>
		[Serializable]
		public class VMInfo
		{
			public string UUID;
			public string DisplayName;
			public List<string> ExcludedVDIs = new List<string>();
		}

		public enum eVMActionBeforeSnapshotting
		{
			None = 0,
			ShutDown = 1,
			ShutDownWithForce = 2,
			Suspend = 3,
			Pause = 4
		}
	}
	[Serializable]
	public abstract class BaseMigrationJob : BaseExportBasedJob
	{
		public string WorkingLocation { get; set; }
		public string DestinationServerAddress { get; set; }
		public int DestinationSSHPort { get; set; } = 22;
		public int DestinationPort { get; set; } = 80;
		public int DestinationSecurePort { get; set; } = 443;
		public string DestinationUserName { get; set; } = "root";
		public string DestinationSSHUserName { get; set; } = "root";
		public bool DestinationSecureConnection { get; set; }
		public string DestinationPassword { get; set; }
		public string DestinationSSHPassword { get; set; }
		public bool ShutdownSourceMachine { get; set; } = false;
		public bool DeleteSourceMachine { get; set; } = false;
		public bool StartDestinationMachine { get; set; } = false;
		public bool WithRestore { get; set; } = false;
		public List<NetworkMapping> NetworkMap { get; set; } = new List<NetworkMapping>();
		/// <summary>
		/// Defaults to null here, whereas BaseBackupJob.RetentionCount defaults to 2.
		/// </summary>
		public int? RetentionCount
		{
			get
			{
				return m_RetentionCount;
			}
			set
			{
				m_RetentionCount = value;
			}
		}

		private int? m_RetentionCount = null;
		public string StorageId { get; set; }
		public string ScheduleUser { get; set; }
		public string SchedulePassword { get; set; }

		public BaseMigrationJob()
		{
			// Runs after the base constructors and gives a name in the form Migrate_ followed by
			// hour and minute, a dash, then day, month and two-digit year. Stored data replaces it
			// on deserialization.
			DisplayName = "Migrate_" + DateTime.Now.ToString("HHmm-ddMMyy");
		}
		[Serializable]
		public class NetworkMapping
		{
			public string SrcNetworkUUID { get; set; }
			public string DestNetworkUUID { get; set; }
		}
	}

	[Serializable]
	public abstract class BaseBackupJob : BaseExportBasedJob
	{
		public eLocationType LocationType { get; set; } = eLocationType.ObmenoManaged;

		public string BackupLocation { get; set; }
		public string BackupSubLocation { get; set; }
		public string LocationUserName { get; set; }
		public string LocationPassword { get; set; }

		/// <summary>
		/// CompressionLevel -1, RetentionCount 2 and MaximumNoOfDifferentials 2 are the starting
		/// values for a new backup job.
		/// </summary>
		public int? RetentionCount { get; set; } = 2;
		public bool ApplyRetentionFirst { get; set; }
		public int? MaximumNoOfDifferentials { get; set; } = 2;
		public int CompressionLevel { get; set; } = -1;
		public bool? CompressAtClient { get; set; } = false;
		public bool SnapshotOnly { get; set; } = false;
		public bool SeparateFilesByMachine { get; set; } = true;
		public bool PerformDifferentialBackup { get; set; } = false;

		public string ScheduleUser { get; set; }
		public string SchedulePassword { get; set; }



		public BaseBackupJob()
		{
			DisplayName = "Backup_" + DateTime.Now.ToString("HHmm-ddMMyy");
		}
		public enum eLocationType
		{
			ObmenoManaged = 0,
			ServerCIFS = 1,
			ServerNFS = 2,
			SR = 3,
			ServerMount = 4
		}


	}
	public abstract class BaseRestoreJob : BaseJob
	{
		public string ObmenoFile { get; set; }
		public string StorageId { get; set; }
		private string m_sTempFolder;
		/// <summary>
		/// When unset, this returns the system temp folder.
		/// </summary>
		public string TempFolder
		{
			get
			{
				// Setting null or an empty string falls back to the system temp path with its
				// trailing separator removed. A path that was set is returned as given.
				if (string.IsNullOrEmpty(m_sTempFolder))
				{
					return Path.GetTempPath().TrimEnd(Path.DirectorySeparatorChar);
				}
				else
					return m_sTempFolder;
			}
			set
			{
				m_sTempFolder = value;
			}
		}
		public eRestoreLocationType LocationType { get; set; } = eRestoreLocationType.LocalFileSystem;

		public bool WithRestore { get; set; } = false;
		public bool StartMachine { get; set; } = false;
		public BaseRestoreJob()
		{
			DisplayName = "Restore_" + DateTime.Now.ToString("HHmm-ddMMyy");
		}


		public enum eRestoreLocationType
		{
			LocalFileSystem = 0,
			ServerFileSystem = 1
		}
	}

	//legacy compatibility

	[Serializable, Obsolete]
	public class XenServerBackupJob : BaseBackupJob
	{

	}

	/// <summary>
	/// These empty concrete subclasses give the abstract bases instantiable types for the
	/// serialized job data.
	/// </summary>
	[Serializable]
	public class XenServerMigrationJob : BaseMigrationJob
	{

	}

	
	[Serializable]
	public class XenServerRestoreJob : BaseRestoreJob
	{
		
	}


}
