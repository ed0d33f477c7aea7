/*
 * Describes a saved location as a settings record: a root path with optional credentials, a
 * display name and a usage count. The protocol and accessibility kinds are worked out again from
 * RootPath through PathInfo on every read, and PathTypeString and IsLocalFileSystem build on them.
 * The password is stored only in EncryptedPassword, which the Password property fills and reads
 * with the class key.
 */
using Melvevan.Libraries.VelviTia.Encryption;
using Melvevan.Libraries.VelviTia.Extensions;
using Newtonsoft.Json;
using System;
using Obmeno.Core.Models.MultiFSBrowser;

namespace Obmeno.Core.Settings
{
    public class SavedLocation
    {
        private const string EncryptionKey = "ENCRYPTION_KEY_PLACEHOLDER";

        private string _displayName;

        public SavedLocation()
        {
        }

        public string Id { get; set; }
        public AccessibilityTypeEnum AccessibilityType => PathInfo.GetAccessibilityType(RootPath);
        public ProtocolTypeEnum ProtoType => PathInfo.GetProtocolType(RootPath);

        public string PathTypeString => "[" + ProtoType + "] " + AccessibilityType.GetDescription();
        public string DisplayName
        {
            get
            {
                // An empty or null name falls back to RootPath, so a location saved without a name
                // shows its path.
                return String.IsNullOrEmpty(_displayName) ? RootPath : _displayName;
            }
            set
            {
                _displayName = value;
            }
        }

        public string RootPath { get; set; }

        public string Domain { get; set; }
        public string Username { get; set; }
        public SavedServer ValidFromServer { get; set; }

        public string EncryptedPassword { get; set; }

        /// <summary>
        /// JsonIgnore keeps the plain password out of JSON, so only EncryptedPassword is written.
        /// </summary>
        [JsonIgnore]
        public string Password
        {
            get
            {
                return Utils.Decrypt(EncryptedPassword, EncryptionKey);
            }
            set
            {
                EncryptedPassword = Utils.Encrypt(value, EncryptionKey);
            }
        }

        /// <summary>
        /// Decrypts on each read and returns one asterisk per character, so a five-character
        /// password gives "*****".
        /// </summary>
        public string PasswordString => new string('*', Password.Length);
        public bool IsLocalFileSystem => AccessibilityType == AccessibilityTypeEnum.LocalFileSystem;

        public int UsageCount { get; set; }
    }
}
