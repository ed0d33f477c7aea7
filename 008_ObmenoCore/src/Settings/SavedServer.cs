using Melvevan.Libraries.VelviTia.Encryption;
using Newtonsoft.Json;
using System;
using Obmeno.Core.Jobs;

namespace Obmeno.Core.Settings
{
    /// <summary>
    /// Represents a server that has been used in a previous session.
    /// </summary>
    public class SavedServer
    {
        // Holds encryption key.
        private const string _encryptionKey = "ENCRYPTION_KEY_PLACEHOLDER";


        /// <summary>
        /// A guid that identifies this saved server.
        /// </summary>
        public string Id { get; set; }

        /// <summary>
        /// The last time this server was contacted successfullyy.
        /// </summary>
        public DateTime? LastContacted { get; set; }


        /// <summary>
        /// The initial server address for connections to this server.
        /// </summary>
        public string Server { get; set; }

        /// <summary>
        /// The username used to connect to the server.
        /// </summary>
        public string Username { get; set; }

        /// <summary>
        /// Password used to connect to the server.
        /// </summary>
        [JsonConverter(typeof(EncryptingJsonConverter), _encryptionKey)]
        public string Password { get; set; }

        /// <summary>
        /// Username used to connect to NFS server via SSH.
        /// </summary>
        public string SSHUsername { get; set; }

        /// <summary>
        /// Password used to connect to NFS server via SSH.
        /// </summary>
        [JsonConverter(typeof(EncryptingJsonConverter), _encryptionKey)]
        public string SSHPassword { get; set; }

        /// <summary>
        /// User-supplied description of this server. Defaults to user@host:port
        /// </summary>
        public string Description { get; set; }

        /// <summary>
        /// Port used to connect to the server.
        /// </summary>
        public int Port { get; set; } = 80;

        /// <summary>
        /// Port used to connect to the NFS SSH server.
        /// </summary>
        public int SSHPort { get; set; } = 22;

        /// <summary>
        /// Xapi version of remote host.
        /// </summary>
        public string Version { get; set; }

        /// <summary>
        /// Is this server using a secure connection (https)?
        /// </summary>
        public bool SecureConnection { get; set; }

        /// <summary>
        /// Xen Server edition of remote host, if available.
        /// </summary>
        public string Edition { get; set; }

        /// <summary>
        /// Host name of remote host, if available.
        /// </summary>
        public string HostName { get; set; }

        /// <summary>
        /// Is this server the one that was provided as a default?
        /// </summary>
        public bool IsDefault { get; set; }

        public SavedServer()
        {
        }

        public override string ToString()
        {
            // The description should be unique between saved servers.
            if (!string.IsNullOrEmpty(Description)) 
                return Description;

            return string.Format("{0}@{1}:{2}", Username, Server, Port);
        }

        public SavedServer(string server, int port, int sshPort, string userName, string password, string description,
            string sshUserName, string sshPassword, string sshKeyFile, string sshPassphrase)
        {
            Id = Guid.NewGuid().ToString();
            Server = server;
            Port = port;
            Username = userName;
            Password = password;
            Description = description;
            SSHPort = sshPort;
            SSHUsername = sshUserName;
            SSHPassword = sshPassword;
            SSHKeyFile = sshKeyFile;
            SSHPassphrase = sshPassphrase;
        }

        public SavedServer(ServerDetails serverDetails)
        {
            Id = Guid.NewGuid().ToString();
            Server = serverDetails.ServerAddress;
            Port = serverDetails.Port;
            Username = serverDetails.UserName;
            Password = serverDetails.Password;
            SSHPort = serverDetails.SSHPort;
            SSHUsername = serverDetails.SSHUserName;
            SSHPassword = serverDetails.SSHPassword;
            SSHKeyFile = serverDetails.SSHKeyFile;
            SSHPassphrase = serverDetails.SSHPassphrase;
        }

        [JsonIgnore]
        public string EffectiveSSHUsername
        {
            get
            {
                if (string.IsNullOrEmpty(SSHUsername))
                    return Username;

                return SSHUsername;
            }
        }

        [JsonIgnore]
        public string EffectiveSSHPassword
        {
            get
            {
                if (string.IsNullOrEmpty(SSHPassword))
                    return Password;

                return SSHPassword;
            }
        }

        public string BuildDate { get; set; }

        /// <summary>
        /// Path to SSH key file in PuTTY format (.ppk). If this is provided, then the .ssh/authorized_keys2 file
        /// on the remote server will be used to authorize the connection.
        /// </summary>
        public string SSHKeyFile { get; set; }

        /// <summary>
        /// Passphrase needed to unlock the private key file used to connect to the server.
        /// </summary>
        [JsonConverter(typeof(EncryptingJsonConverter), _encryptionKey)]
        public string SSHPassphrase { get; set; }

        /// <summary>
        /// Converts this saved server object to a server details object.
        /// </summary>
        /// <returns>New Server Details object is returned, with the values from this object copied to it.</returns>
        public ServerDetails AsServerDetails()
        {
            var result = new ServerDetails();

            result.ServerAddress = Server;
            result.Port = Port;
            result.UserName = Username;
            result.Password = Password;

            result.SSHPort = SSHPort;
            result.SSHUserName = SSHUsername;
            result.SSHPassword = SSHPassword;
            result.SSHKeyFile = SSHKeyFile;
            result.SSHPassphrase = SSHPassphrase;

            return result;
        }
    }
}
