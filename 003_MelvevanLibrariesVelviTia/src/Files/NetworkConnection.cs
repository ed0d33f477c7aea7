using System;
using System.ComponentModel;
using System.IO;
using System.Net;
using System.Runtime.InteropServices;

namespace Melvevan.Libraries.VelviTia.Files
{
    /// <summary>
    /// Creates a new network connection.  The credentials for this connection do
    /// not carry across to other sessions.  So even if that network is already mapped
    /// to a drive letter, you need to map the drive again to gain access to the resources.
    /// </summary>
    public class NetworkConnection : IDisposable
    {
        private string _networkName;
        private bool _isNetworkDrive;
        private bool _newConnectionRequired;

        public enum ResourceScope
        {
            Connected = 1,
            GlobalNetwork,
            Remembered,
            Recent,
            Context
        };

        public enum ResourceType
        {
            Any = 0,
            Disk = 1,
            Print = 2,
            Reserved = 8,
        }

        public enum ResourceDisplaytype
        {
            Generic = 0x0,
            Domain = 0x01,
            Server = 0x02,
            Share = 0x03,
            File = 0x04,
            Group = 0x05,
            Network = 0x06,
            Root = 0x07,
            Shareadmin = 0x08,
            Directory = 0x09,
            Tree = 0x0a,
            Ndscontainer = 0x0b
        }

        [StructLayout(LayoutKind.Sequential)]
        public class NetResource
        {
            public ResourceScope Scope;
            public ResourceType ResourceType;
            public ResourceDisplaytype DisplayType;
            public int Usage;
            public string LocalName;
            public string RemoteName;
            public string Comment;
            public string Provider;
        }

        [DllImport("mpr.dll")]
        private static extern int WNetAddConnection2(NetResource netResource,
                                                     string password, string username, int flags);

        [DllImport("mpr.dll")]
        private static extern int WNetCancelConnection2(string name, int flags, bool force);


        /// <summary>
        /// Creates a new connection with windows file shares that require credentials, not AD!!!
        /// </summary>
        /// <param name="networkName">The remote resource and location.  This is
        /// usually in the format of \\ServerName\ShareName</param>
        /// <param name="userName">User name used to authenticate the mapping of the remote network drive.</param>
        /// <param name="password">Password of the user.</param>
        /// <param name="domain">Domain of the user.</param>
        public NetworkConnection(string networkName,
                                 string userName, string password, string domain)
        {
            if (networkName.EndsWith("\\"))
            {
                networkName = networkName.Substring(0, networkName.Length - 1);
            }

            NetworkCredential remoteCredentials = CredentialCache.DefaultNetworkCredentials;
            if (!string.IsNullOrEmpty(userName))
            {
                remoteCredentials = new NetworkCredential(userName, password, domain);
            }

            SetupConnection(networkName, remoteCredentials);
        }

        public NetworkConnection(string networkName, NetworkCredential credentials)
        {
            SetupConnection(networkName, credentials);
        }

        /// <summary>
        /// Disposes the instance where the resource is disconnected.
        /// </summary>
        ~NetworkConnection()
        {
            Dispose(false);
        }

        private static bool IsNetwork(string path)
        {
            if (path.StartsWith("\\\\")) //Directories that are network-based will start with 2 slashes
                return true;

            DirectoryInfo dir = new DirectoryInfo(path);
            DriveInfo drive = new DriveInfo(dir.Root.ToString());
            return (drive.DriveType == DriveType.Network);
        }

        private void SetupConnection(string networkName, NetworkCredential credentials)
        {
            _networkName = networkName;

            _isNetworkDrive = IsNetwork(networkName);
            _newConnectionRequired = !Directory.Exists(networkName);

            if (! _isNetworkDrive || ! _newConnectionRequired)
                return;

            var oNr = new NetResource();
            oNr.Scope = ResourceScope.GlobalNetwork;
            oNr.ResourceType = ResourceType.Disk;
            oNr.DisplayType = ResourceDisplaytype.Share;
            oNr.RemoteName = networkName;

            bool useDefault = string.IsNullOrEmpty(credentials.UserName);
            var userName = useDefault
                               ? null
                               : string.IsNullOrEmpty(credentials.Domain)
                               ? credentials.UserName
                               : string.Format(@"{0}\{1}", 
                                               credentials.Domain, 
                                               credentials.UserName);
            var password = useDefault ? null : credentials.Password;

            int iResult = WNetAddConnection2(oNr, password, userName, 0);

            switch(iResult)
            {
                case 0: //Successfully connected
                case 1219: //Already connected
                    return;

                default:
                    throw new Win32Exception(iResult);
            }
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        protected virtual void Dispose(bool disposing)
        {
            if (_isNetworkDrive && _newConnectionRequired)
            {
                WNetCancelConnection2(_networkName, 0, true);
            }
        }
    }
}
