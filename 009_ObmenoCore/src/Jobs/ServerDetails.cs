/*
 * Describes how to reach a server: its address and alternate addresses, the API port and the SSH
 * port, and a login for each. Passwords are held in encrypted properties, while the plain Password
 * and SSHPassword are left out of JSON and worked out on each get. The Effective members fall back
 * to the API login when no SSH login is set.
 */
using Melvevan.Libraries.VelviTia.Encryption;
using Melvevan.Libraries.VelviTia.Extensions;
using LiteDB;
using Newtonsoft.Json;
using System;
using System.Collections.Generic;

namespace Obmeno.Core.Jobs
{
    public class ServerDetails
    {
        public ServerDetails()
        {
            AlternateServers = new List<string>();
        }

        public int SSHPort { get; set; } = 22;
        public int Port { get; set; } = 443;
        public string ServerAddress { get; set; }

        public string Server { get => ServerAddress; }

        public List<string> AlternateServers { get; set; }

        public string UserName { get; set; }

        public string EncryptedPassword { get; set; }

        public string SSHUserName { get; set; }

        public string EncryptedSSHPassword { get; set; }

        /// <summary>
        /// Only ports 80 and 8080 give http; 443 and any other port give https.
        /// </summary>
        public string Protocol { get => Port == 8080 || Port == 80 ? "http" : "https"; }

        [JsonIgnore]
        public string Password
        {
            get
            {
                return Utils.Decrypt(EncryptedPassword, Obmeno.Core.Globals.ENC_KEY);
            }
            set
            {
                EncryptedPassword = Utils.Encrypt(value, Obmeno.Core.Globals.ENC_KEY);
            }
        }

        [JsonIgnore]
        public string SSHPassword
        {
            get
            {
                return Utils.Decrypt(EncryptedSSHPassword, Obmeno.Core.Globals.ENC_KEY);
            }
            set
            {
                EncryptedSSHPassword = Utils.Encrypt(value, Obmeno.Core.Globals.ENC_KEY);
            }
        }

        [JsonIgnore]
        public string EffectiveSSHUsername { get => string.IsNullOrEmpty(this.SSHUserName) ? this.UserName : this.SSHUserName; }

        [JsonIgnore]
        public string EffectiveSSHPassword { get => string.IsNullOrEmpty(this.SSHPassword) ? this.Password : this.SSHPassword; }

        public string SSHKeyFile { get; set; }
        public string SSHPassphrase { get; set; }

        public override string ToString()
        {
            // Gives the address and port, for example xs1:443.
            return String.Format("{0}:{1}", this.ServerAddress, this.Port);
        }
    }
}
