/*
 * Settings for a legacy restore job: the file to restore, its storage id, whether it is read from
 * the local or server file system, a temp folder, and whether to start the machine. It derives
 * from BaseJob directly. The constructor names the job from the current local time.
 */
using System;
using System.IO;
using System.Xml.Serialization;

namespace Obmeno.Core.Jobs.Legacy
{
    public abstract class BaseRestoreJob : BaseJob
    {
        public enum RestoreLocationType
        {
            LocalFileSystem,
            ServerFileSystem
        }

        private string _tempFolder;
        public string ObmenoFile { get; set; }
        public string StorageId { get; set; }
        public RestoreLocationType LocationType { get; set; } = RestoreLocationType.LocalFileSystem;

        public string TempFolder
        {
            get
            {
                // Only an empty string means the system temp folder; a null value is returned as
                // null.
                if (_tempFolder == "")
                {
                    // GetTempPath ends with a separator; TrimEnd removes it so the result is a
                    // bare folder path.
                    return Path.GetTempPath().TrimEnd(Path.DirectorySeparatorChar);
                }
                else
                    return _tempFolder;
            }
            set
            {
                _tempFolder = value;
            }
        }

        public bool WithRestore { get; set; } = false;
        public bool StartMachine { get; set; } = false;

        public BaseRestoreJob()
        {
            // Same hour, minute, day, month and year format as the backup and migration names.
            DisplayName = "Restore_" + DateTime.Now.ToString("HHmm-ddMMyy");
        }
    }
}
