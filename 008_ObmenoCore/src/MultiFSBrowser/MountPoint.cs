using System;
using System.Linq;
using Renci.SshNet;
using Obmeno.Core.Models.MultiFSBrowser;

namespace Obmeno.Core.MultiFSBrowser
{
    /// <summary>
    /// Mounts a share at a given mount point via SSH.NET
    /// </summary>
    public class MountPoint : IDisposable
    {
        /// <summary>
        /// Holds the full command with the real password, so it must never be logged; use
        /// SafeMountCommand for display.
        /// </summary>
        string _mountCommand;
        SshClient _client;
        bool _mountComplete;
        public const string REMOTE_PATH_TOKEN = "%remotepath";
        public const string MOUNTPOINT_PATH_TOKEN = "%mountpointpath";
        public const string USERNAME_TOKEN = "%username";
        public const string PASSWORD_TOKEN = "%password";
        public const string DOMAIN_TOKEN = "%domain";

        /// <summary>
        /// The part of the remote file system that was mounted
        /// </summary>
        public string TempMountPoint { get; internal set; }

        /// <summary>
        /// A mount command that does not compromise the password
        /// </summary>
        public string SafeMountCommand { get; internal set; }

        /// <summary>
        /// The mount command template for mounting CIFS locations
        /// </summary>
        public static string MountCIFS { get; set; } = DefaultMountCIFS;

        /// <summary>
        /// The standard mount command template for mounting NFS shares
        /// </summary>
        public static string MountNFS { get; set; } = DefaultMountNFS;

        /// <summary>
        /// The standard mount command template for mounting all others than CIFS and NFS
        /// </summary>
        public static string MountOther { get; set; } = DefaultMountOther;

        /// <summary>
        /// The default mount command template for mounting CIFS locations
        /// </summary>
        public static string DefaultMountCIFS { get { return @"mount -t cifs ""%remotepath"" %mountpointpath -o sec=ntlmssp,username=""%username"",password=""%password"",domain=""%domain"",vers=2.0"; } }

        /// <summary>
        /// The default mount command template for mounting NFS shares
        /// </summary>
        public static string DefaultMountNFS { get { return @"mount -t nfs ""%remotepath"" %mountpointpath"; } }

        /// <summary>
        /// The standard mount command template for mounting all others than CIFS and NFS
        /// </summary>
        public static string DefaultMountOther { get { return @"mount -o bind ""%remotepath"" %mountpointpath"; } }

        /// <summary>
        /// Creeates a new Mount point object
        /// </summary>
        /// <param name="creds"></param>
        public MountPoint(BrowseCredentials creds)
        {
            Create(creds);
        }

        /// <summary>
        /// Creates a new mountpoint object
        /// </summary>
        public MountPoint(string path, string host, int port, string sshUsername, string sshPassword)
        {
            var creds = new BrowseCredentials()
            {
                Path = path,
                SSHHost = host,
                SSHPort = port,
                SSHUserName = sshUsername,
                SSHPassword = sshPassword
            };

            Create(creds);
        }

        /// <summary>
        /// The actual create metod
        /// </summary>
        /// <param name="creds"></param>
        private void Create(BrowseCredentials creds)
        {
            // A fresh GUID per instance keeps concurrent mounts on the same host from sharing a
            // directory.
            TempMountPoint = string.Format("/mnt/obmeno-{0}",Guid.NewGuid());

            // Built with bSafe true so the password token becomes a fixed mask, leaving a copy
            // that can be shown or logged.
            this.SafeMountCommand = GetMountCommand(
                creds.Path,
                TempMountPoint,
                creds.UNCDomain,
                creds.UNCUserName,
                creds.UNCPassword,
                true);

            this._mountCommand = GetMountCommand(
                creds.Path,
                TempMountPoint,
                creds.UNCDomain,
                creds.UNCUserName,
                creds.UNCPassword,
                false);

            // The client is only constructed here; nothing talks to the host until Connect is
            // called.
            _client = new SshClient(creds.SSHHost, creds.SSHPort, creds.SSHUserName, creds.SSHPassword);
        }

        /// <summary>
        /// Connects through SSH.NET
        /// </summary>
        public void Connect()
        {
            _client.Connect();
        }

        /// <summary>
        /// Perforns the actual mount from the mount command
        /// </summary>
        public void Mount()
        {
            // The mkdir result is not checked; a failure shows up only through the mount command's
            // exit status.
            _client.RunCommand("mkdir " + TempMountPoint);
            SshCommand command = _client.RunCommand(this._mountCommand);

            // On a failed mount the empty directory is removed so no stray folder is left under
            // /mnt, and the flag stays false so UnMount does nothing.
            if(command.ExitStatus != 0)
            {
                _client.RunCommand("rmdir " + TempMountPoint);
                throw new Exception(command.Error);

            }

            // Set only after a zero exit status, which is what lets UnMount and Dispose skip hosts
            // where nothing was mounted.
            this._mountComplete = true;
        }

        /// <summary>
        /// Both steps throw on failure; a failed Connect means Mount is never attempted.
        /// </summary>
        public void ConnectAndMount()
        {
            Connect();
            Mount();
        }

        /// <summary>
        /// Performs the umount command
        /// </summary>
        public void UnMount()
        {

            // We only run this if mounted
            if (this._client != null && this._mountComplete)
            {
                // umount must run before rmdir, since rmdir fails on a directory that is still a
                // mount point.
                _client.RunCommand("umount " + TempMountPoint);
                _client.RunCommand("rmdir " + TempMountPoint);

                // Clearing the flag makes repeated UnMount calls, including the one from Dispose,
                // do nothing.
                this._mountComplete = false;
            }
        }

        /// <summary>
        /// Cleans up the object
        /// </summary>
        void CleanUp()
        {
            // Dispose the client
            if (_client != null)
            {
                if (_client.IsConnected)
                    _client.Disconnect();

                _client.Dispose();

            }
        }

        #region IDisposable Support
        private bool _disposedValue = false;

        /// <summary>
        /// Unmounting needs a live SSH connection, so it runs before CleanUp disconnects and
        /// disposes the client.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            if (!_disposedValue)
            {
                if (disposing)
                {
                    UnMount();

                    CleanUp();

                }

                _disposedValue = true;
            }
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }
        #endregion

        /// <summary>
        /// Returns an updated mount command with actual tokenized values
        /// </summary>
        /// <param name="remotePath"></param>
        /// <param name="mountPoint"></param>
        /// <param name="locationDomain"></param>
        /// <param name="locationUserName"></param>
        /// <param name="locationPassword"></param>
        /// <param name="bSafe"></param>
        /// <returns></returns>
        public static string GetMountCommand(string remotePath,string mountPoint, string locationDomain, string locationUserName, string locationPassword,bool bSafe)
        {
            string retVal = string.Empty;
            string mountCommand = string.Empty;

            // Resolve the match from the basepath
            ProtocolTypeEnum protocolType = PathInfo.GetProtocolType(remotePath);

            switch (protocolType)
            {
                case ProtocolTypeEnum.SSHFS:
                case ProtocolTypeEnum.HTTP:
                    mountCommand = MountOther;
                    break;
                case ProtocolTypeEnum.CIFS:
                    if (!string.IsNullOrEmpty(locationUserName))
                    {
                        locationUserName = locationUserName.Replace("\\", "/");

                        if (locationUserName.Contains("/"))
                        {
                            // Part of the string has a domain ...
                           var values = locationUserName.Split("/".ToCharArray());
                            // Only the first two parts are used, so "a/b/c" gives domain "a" and
                            // user "b"; the domain passed in is replaced.
                            locationDomain = values[0];
                            locationUserName = values[1];
                        }
                    }
                    mountCommand = MountCIFS;
                    break;
                case ProtocolTypeEnum.NFS:
                    mountCommand = MountNFS;
                    break;
                // Windows paths cannot be mounted on the remote host, so callers must route them
                // elsewhere.
                case ProtocolTypeEnum.LocalDir:
                case ProtocolTypeEnum.UNC:
                    throw new Exception("The mount command does not support local (windows) Paths");
                case ProtocolTypeEnum.Unknown:
                default:
                    mountCommand = MountOther;
                    break;
            }

            // A template with no credential tokens, such as the NFS one, is left unchanged except
            // for the path and mount point.
            retVal = DetokenizeMountCommand
                (
                    mountCommand,
                    remotePath,
                    mountPoint,
                    locationDomain,
                    locationUserName,
                    locationPassword,
                    bSafe
                );

            return retVal;
        }

        /// <summary>
        /// Input String Detokenizer
        /// </summary>
        /// <param name="input"></param>
        /// <param name="remotePath"></param>
        /// <param name="mountPoint"></param>
        /// <param name="remoteDomain"></param>
        /// <param name="remoteUserName"></param>
        /// <param name="remotePassword"></param>
        /// <param name="bSafe"></param>
        /// <returns></returns>
        public static string DetokenizeMountCommand(string input,string remotePath, string mountPoint, string remoteDomain, string remoteUserName, string remotePassword, bool bSafe)
        {
            // Tokens are replaced by plain string substitution, so a template must contain them
            // exactly as declared.
            string retVal = input;

            // Append a trailing forward slash
            if (!remotePath.EndsWith("/"))
                remotePath += "/";

            // The trailing slash is added before escaping, e.g. "//srv/share" becomes
            // "//srv/share/".
            retVal = retVal.Replace(REMOTE_PATH_TOKEN, EscapeShellValue(remotePath));
            // The mount point is inserted unquoted and unescaped, so it must be a path without
            // spaces or shell characters, as the generated /mnt path is.
            retVal = retVal.Replace(MOUNTPOINT_PATH_TOKEN, mountPoint);
            retVal = retVal.Replace(USERNAME_TOKEN, EscapeShellValue(remoteUserName));
            // The mask is fixed in length, so the safe command does not reveal how long the
            // password is.
            retVal = retVal.Replace(PASSWORD_TOKEN, bSafe ? "XXXXXXXXX" : EscapeShellValue(remotePassword));
            retVal = retVal.Replace(DOMAIN_TOKEN, EscapeShellValue(remoteDomain));

            return retVal;

        }

        /// <summary>
        /// Escapes the characters the shell interprets inside a double quoted value
        /// </summary>
        /// <param name="value"></param>
        /// <returns></returns>
        private static string EscapeShellValue(string value)
        {
            // Null or empty values are returned as they are; an empty user name leaves an empty
            // quoted value in the command.
            if (string.IsNullOrEmpty(value))
                return value;

            // Backslash is escaped first; doing it later would double the backslashes added for
            // the other characters.
            return value
                .Replace("\\", "\\\\")
                .Replace("\"", "\\\"")
                .Replace("$", "\\$")
                .Replace("`", "\\`");
        }

    }
}
