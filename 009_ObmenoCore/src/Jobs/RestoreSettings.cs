/*
 * Holds a restore job's options: the source folder (BasePath and SubPath), its login, the restored
 * machine's name, storage, the temp folder and the start flags. Assigning BasePath also classifies
 * the path through PathInfo, and IsObmenoManged depends on that classification.
 */
using Melvevan.Libraries.VelviTia.Encryption;
using Melvevan.Libraries.VelviTia.Extensions;
using LiteDB;
using Newtonsoft.Json;
using System;
using System.IO;
using Obmeno.Core.Models.MultiFSBrowser;

namespace Obmeno.Core.Jobs
{
    public class RestoreSettings
    {

        private string _tempFolder;

        [BsonIgnore]
        public AccessibilityTypeEnum LocationType { get; private set; }

        public bool ManualNetworkMapping { get; set; } = true;
        [BsonIgnore]
        public bool IsObmenoManged { get => this.LocationType == AccessibilityTypeEnum.Local; }

        public string RestoredVMName { get; set; }

        public string ObmenoFileName { get; set; }


        private string _basePath;
        public string BasePath
        {
            get => _basePath;
            set
            {
                _basePath = value;
                this.LocationType = PathInfo.GetAccessibilityType(_basePath);
            }
        }
        public string SubPath { get; set; }

        public string LocationUserName { get; set; }

        public string LocationDomain { get; set; }


        public string EncryptedLocationPassword { get; set; }

        public string StorageId { get; set; }

        public string TempFolder
        {
            get
            {
                // A null or empty value falls back to the system temp path without its trailing
                // separator, so /tmp/ becomes /tmp; setting an empty string therefore brings the
                // fallback back.
                if (string.IsNullOrEmpty(_tempFolder))
                {
                    return System.IO.Path.GetTempPath().TrimEnd(System.IO.Path.DirectorySeparatorChar);
                }
                else
                    return _tempFolder;
            }
            set
            {
                _tempFolder = value;
            }
        }

        /// <summary>
        /// Only EncryptedLocationPassword is kept. The plain text is left out of JSON and LiteDB
        /// and is decrypted with Globals.ENC_KEY on each get.
        /// </summary>
        [JsonIgnore]
        [BsonIgnore]
        public string LocationPassword
        {
            get
            {
                return Utils.Decrypt(EncryptedLocationPassword, Globals.ENC_KEY);
            }
            set
            {
                EncryptedLocationPassword = Utils.Encrypt(value, Globals.ENC_KEY);
            }
        }

        [Obsolete("Use Preserve, With Restore is a different feature.")]
        public bool WithRestore { get; set; } = false;
        public bool StartMachine { get; set; } = false;

    }
}
