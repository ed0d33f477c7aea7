using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Melvevan.Libraries.VelviTia;
using Melvevan.Libraries.VelviTia.CustomSettings;
using Obmeno.Core.MultiFSBrowser;

namespace Obmeno.Core.Settings
{
    /// <summary>
    /// The program's settings, shared by the desktop program, the API server and the job runner: a
    /// JSON file in the program's data folder (the folder of the jobs), read once and re-read on
    /// ReloadSettings.
    /// </summary>
    public class ObmenoCoreSettings : JSONApplicationSettingsBase
    {
        private const string COMPANY_NAME = "Melvevan";
        private static readonly object _instanceLock = new object();
        private static ObmenoCoreSettings _instance;

        /// <summary>
        /// The settings of this process, loaded from SettingsFile on first use.
        /// </summary>
        public static ObmenoCoreSettings Instance
        {
            get
            {
                lock (_instanceLock)
                {
                    if (_instance == null) _instance = Load<ObmenoCoreSettings>(JobManager.OBMENO_APP_NAME, false, SettingsFile);
                    return _instance;
                }
            }
        }

        public static string SettingsFile => Path.Combine(General.GetApplicationPath(COMPANY_NAME, JobManager.OBMENO_APP_NAME), JobManager.OBMENO_APP_NAME + ".config");

        /// <summary>
        /// Where the settings were kept before: the per-user file of the older settings provider.
        /// </summary>
        private static string OldSettingsFile => Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), COMPANY_NAME, JobManager.OBMENO_APP_NAME, "user.config");

        public List<SavedLocation> SavedLocations { get; set; } = new List<SavedLocation>();
        public List<SavedServer> SavedServers { get; set; } = new List<SavedServer>();

        public string MountCIFS { get; set; } = MountPoint.DefaultMountCIFS;
        public string MountNFS { get; set; } = MountPoint.DefaultMountNFS;
        public string MountOther { get; set; } = MountPoint.DefaultMountOther;

        public List<string> StorageLocations { get; set; } = new List<string>();
        public List<string> PreviousCIFSPaths { get; set; } = new List<string>();
        public List<string> PreviousNFSPaths { get; set; } = new List<string>();
        public List<string> PreviousMountPaths { get; set; } = new List<string>();

        public string ProductCode { get; set; }
        public string LicensingURL { get; set; }

        public string LandscapeAddress { get; set; }
        public string LandscapeOrganization { get; set; }
        public int LandscapePort { get; set; }
        public bool LandscapeSSL { get; set; }

        public bool SavedServerExists(string server, int port, string userName)
        {
            return SavedServers.Any(x => string.Equals(x.Server, server, StringComparison.OrdinalIgnoreCase) && x.Port == port && x.Username == userName);
        }

        /// <summary>
        /// Drops the settings held in memory and reads the file again, so changes saved by another
        /// program are seen.
        /// </summary>
        public static void ReloadSettings()
        {
            lock (_instanceLock)
            {
                _instance = null;
            }
        }

        /// <summary>
        /// Moves the settings from the older per-user file to SettingsFile, when there are none
        /// there yet.
        /// </summary>
        public static void MoveSettings()
        {
            if (File.Exists(OldSettingsFile) && !File.Exists(SettingsFile))
            {
                Directory.CreateDirectory(Path.GetDirectoryName(SettingsFile));
                File.Move(OldSettingsFile, SettingsFile);
                ReloadSettings();
            }
        }

        /// <summary>
        /// Rewrites a settings file still in the older XML format as JSON (Load reads either).
        /// </summary>
        public static void ConvertOldSettings()
        {
            if (File.Exists(SettingsFile) && File.ReadAllText(SettingsFile).StartsWith("<?xml"))
                Instance.Save();
        }

        /// <summary>
        /// Empties the collections that are marked Obsolete, so that they are not saved again.
        /// </summary>
        public static void ClearObsoleteCollections()
        {
            foreach (var property in typeof(ObmenoCoreSettings).GetProperties().Where(p => p.CanWrite && Attribute.IsDefined(p, typeof(ObsoleteAttribute))))
                if (property.GetValue(Instance) is System.Collections.IList list) list.Clear();
        }
    }
}
