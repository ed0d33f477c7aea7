using System;
using System.Collections.Generic;
using System.Linq;
using System.IO;
using System.Text;
using System.Text.RegularExpressions;
using Obmeno.Core.Jobs;
using Obmeno.Core.LocationBrowsing;
using Obmeno.Core.Models.MultiFSBrowser;
using Obmeno.Core.MultiFSBrowser;
using Obmeno.Core.Models;
using Obmeno.Core.Settings;
using Renci.SshNet;
using XenAPI;
using Session = XenAPI.Session;

namespace Obmeno.Core
{
    /// <summary>
    /// Connections to a XenServer/XCP pool (API session and SSH) and the URLs of the host's HTTP
    /// handlers that the transfers use. The handlers are reached over https on port 443 and over
    /// plain http on any other port.
    /// </summary>
    public static class ServerTools
    {
        /// <summary>
        /// Reloads the settings, which another program may have changed, before a job is made.
        /// </summary>
        public static void ForceInit()
        {
            ObmenoCoreSettings.ReloadSettings();
        }

        private static string GetBaseURL(ServerDetails oServer, string sHost = null)
        {
            return string.Format("{0}://{1}:{2}", oServer.Port == 443 ? "https" : "http", sHost ?? oServer.ServerAddress, oServer.Port);
        }

        public static string GetVMExportURL(ServerDetails oServer, string sSessionRef, string sUUID, bool bCompress, bool bUseZStd)
        {
            string sURL = GetBaseURL(oServer) + "/export?session_id=" + sSessionRef + "&uuid=" + sUUID;
            if (bCompress) sURL += "&use_compression=" + (bUseZStd ? "zstd" : "true");
            return sURL;
        }

        public static string GetVMImportURL(ServerDetails oServer, string sSessionRef, string sSRUUID, bool bPreserve)
        {
            string sURL = GetBaseURL(oServer) + "/import?session_id=" + sSessionRef;
            if (!string.IsNullOrEmpty(sSRUUID)) sURL += "&sr_uuid=" + sSRUUID;
            if (bPreserve) sURL += "&restore=true";
            return sURL;
        }

        /// <summary>
        /// The disk as VHD; with a base disk, only the blocks that differ from it.
        /// </summary>
        public static string GetVHDExportURL(ServerDetails oServer, string sSessionRef, string sVDIRef, VDI oBaseVDI)
        {
            string sURL = GetBaseURL(oServer) + "/export_raw_vdi?session_id=" + sSessionRef + "&vdi=" + sVDIRef;
            if (oBaseVDI != null) sURL += "&base=" + oBaseVDI.uuid;
            return sURL + "&format=vhd";
        }

        public static string GetVDIImportURL(ServerDetails oServer, string sSessionRef, string sVDIUUID)
        {
            return GetBaseURL(oServer) + "/import_raw_vdi?session_id=" + sSessionRef + "&vdi=" + sVDIUUID + "&format=vhd";
        }

        private static SessionAndInfo Login(ServerDetails oServer, string sHost)
        {
            var oSession = new SessionAndInfo(GetBaseURL(oServer, sHost));
            oSession.login_with_password(oServer.UserName, oServer.Password);
            return oSession;
        }

        /// <summary>
        /// Logs in to the pool. A host that is not the master names the master, which is used
        /// instead; a host that cannot be reached is replaced by the first of the pool's other
        /// hosts (AlternateServers) that answers. sConnectedHost is the host logged in to, and
        /// HostInfo describes the pool master.
        /// </summary>
        public static SessionAndInfo GenerateSession(ServerDetails oServer, out string sConnectedHost, SessionAndInfo oOldSession)
        {
            if (oOldSession != null)
            {
                try { oOldSession.logout(); }
                catch (Exception) { }
            }

            var lstHosts = new List<string> { oServer.ServerAddress };
            if (oServer.AlternateServers != null) lstHosts.AddRange(oServer.AlternateServers.Where(h => !string.IsNullOrEmpty(h) && h != oServer.ServerAddress));

            Exception oFirstError = null;
            foreach (string sHost in lstHosts)
            {
                try
                {
                    sConnectedHost = sHost;
                    SessionAndInfo oSession;
                    try
                    {
                        oSession = Login(oServer, sHost);
                    }
                    catch (Failure f) when (f.ErrorDescription.FirstOrDefault() == "HOST_IS_SLAVE" && f.ErrorDescription.Count > 1)
                    {
                        sConnectedHost = f.ErrorDescription[1];
                        oSession = Login(oServer, sConnectedHost);
                    }
                    oSession.HostInfo = GetHostInfo(oSession);
                    return oSession;
                }
                catch (Exception ex)
                {
                    oFirstError = oFirstError ?? ex;
                }
            }
            throw oFirstError;
        }

        /// <summary>
        /// What the pool master is: brand, version, build date and whether its exports can be
        /// compressed with zstd (version 8.1 on).
        /// </summary>
        private static XenServerTestResult GetHostInfo(Session oSession)
        {
            var oResult = new XenServerTestResult { Status = XenServerTestResult.ResultStatus.Success };
            var oPool = Pool.get_record(oSession, Pool.get_all(oSession).First());
            Host oMaster = Host.get_record(oSession, oPool.master);
            oResult.PoolMaster = oMaster.address;
            Dictionary<string, string> dicVersion = oMaster.software_version ?? new Dictionary<string, string>();
            oResult.Edition = dicVersion.TryGetValue("product_brand", out var sBrand) ? sBrand : "XenServer";
            oResult.ProductVersion = dicVersion.TryGetValue("product_version", out var sVersion) ? sVersion : "";
            if (dicVersion.TryGetValue("date", out var sDate) && DateTime.TryParse(sDate, out var dtBuild)) oResult.BuildDate = dtBuild;
            oResult.SupportsZSTDCompression = Version.TryParse(oResult.ProductVersion, out var oVersion) && oVersion >= new Version(8, 1);
            return oResult;
        }

        /// <summary>
        /// A connected SSH client for the pool host: by key file when one is given, otherwise by
        /// password (the API login when no SSH login is given). A connected old client for the same
        /// host is kept.
        /// </summary>
        public static SshClient GenerateSSHClient(ServerDetails oServer, SshClient oOldClient)
        {
            if (oOldClient != null)
            {
                if (oOldClient.IsConnected && oOldClient.ConnectionInfo.Host == oServer.ServerAddress) return oOldClient;
                try { oOldClient.Dispose(); }
                catch (Exception) { }
            }

            SshClient oClient;
            if (!string.IsNullOrEmpty(oServer.SSHKeyFile))
            {
                var oKey = string.IsNullOrEmpty(oServer.SSHPassphrase) ? new PrivateKeyFile(oServer.SSHKeyFile) : new PrivateKeyFile(oServer.SSHKeyFile, oServer.SSHPassphrase);
                oClient = new SshClient(oServer.ServerAddress, oServer.SSHPort, oServer.EffectiveSSHUsername, oKey);
            }
            else
                oClient = new SshClient(oServer.ServerAddress, oServer.SSHPort, oServer.EffectiveSSHUsername, oServer.EffectiveSSHPassword);
            oClient.KeepAliveInterval = TimeSpan.FromMinutes(5);
            oClient.Connect();
            return oClient;
        }

        /// <summary>
        /// Tests the API login (and, unless bSkipSSH, the SSH login) without throwing: Success with
        /// what the host is, NotMaster with the master's address, or Failure with the error.
        /// </summary>
        public static System.Threading.Tasks.Task<XenServerTestResult> TestServer(ServerDetails oServer, bool bSkipSSH)
        {
            return System.Threading.Tasks.Task.Run(() => InternalTestServer(oServer, bSkipSSH));
        }

        public static XenServerTestResult TestServer(string sServer, int iPort, string sUsername, string sPassword, int iSSHPort, string sSSHUsername, string sSSHPassword)
        {
            var oServer = new ServerDetails { ServerAddress = sServer, Port = iPort, UserName = sUsername, Password = sPassword, SSHPort = iSSHPort, SSHUserName = sSSHUsername, SSHPassword = sSSHPassword };
            return InternalTestServer(oServer, false);
        }

        private static XenServerTestResult InternalTestServer(ServerDetails oServer, bool bSkipSSH)
        {
            var oLog = new StringBuilder();
            XenServerTestResult oResult;
            try
            {
                SessionAndInfo oSession = GenerateSession(oServer, out string sConnectedHost, null);
                oResult = oSession.HostInfo;
                try { oSession.logout(); }
                catch (Exception) { }
                oLog.AppendLine($"Connected to {oResult.Edition} version {oResult.ProductVersion} at {sConnectedHost}:{oServer.Port}");
                if (sConnectedHost != oServer.ServerAddress)
                {
                    oResult.Status = XenServerTestResult.ResultStatus.NotMaster;
                    oResult.PoolMaster = sConnectedHost;
                }
                if (!bSkipSSH)
                {
                    using (SshClient oClient = GenerateSSHClient(new ServerDetails { ServerAddress = sConnectedHost, SSHPort = oServer.SSHPort, UserName = oServer.UserName, Password = oServer.Password, SSHUserName = oServer.SSHUserName, SSHPassword = oServer.SSHPassword, SSHKeyFile = oServer.SSHKeyFile, SSHPassphrase = oServer.SSHPassphrase }, null))
                    {
                        oLog.AppendLine($"Connected via SSH to {sConnectedHost}:{oServer.SSHPort}");
                        oClient.Disconnect();
                    }
                }
            }
            catch (Exception ex)
            {
                oResult = new XenServerTestResult { Status = XenServerTestResult.ResultStatus.Failure };
                oLog.AppendLine(ex.Message);
            }
            oResult.Message = oLog.ToString();
            return oResult;
        }

        /// <summary>
        /// The addresses of the pool's hosts other than the master.
        /// </summary>
        public static List<string> GetPoolSlaves(string sServer, int iPort, string sUsername, string sPassword)
        {
            var oServer = new ServerDetails { ServerAddress = sServer, Port = iPort, UserName = sUsername, Password = sPassword };
            SessionAndInfo oSession = GenerateSession(oServer, out _, null);
            try
            {
                string sMasterRef = Pool.get_record(oSession, Pool.get_all(oSession).First()).master;
                return Host.get_all_records(oSession).Where(kvp => kvp.Key.opaque_ref != sMasterRef).Select(kvp => kvp.Value.address).ToList();
            }
            finally
            {
                oSession.logout();
            }
        }

        /// <summary>
        /// Tests that the pool host can reach the location: an SSH login, then a mount of the path
        /// (CIFS, NFS or other, by its form) at a temporary mount point, which is removed again.
        /// </summary>
        public static LocationTestResult MountTest(ServerDetails oServer, string sUserName, string sDomain, string sPassword, string sRootPath)
        {
            var oResult = new LocationTestResult();
            var oConnect = new LocationTest("SSH connection to " + oServer.ServerAddress + ":" + oServer.SSHPort);
            var oMount = new LocationTest("Mount of [" + sRootPath + "]");
            oResult.Tests.Add(oConnect);
            oResult.Tests.Add(oMount);
            try
            {
                var oCreds = new BrowseCredentials { Path = sRootPath, SSHHost = oServer.ServerAddress, SSHPort = oServer.SSHPort, SSHUserName = oServer.EffectiveSSHUsername, SSHPassword = oServer.EffectiveSSHPassword, UNCDomain = sDomain, UNCUserName = sUserName, UNCPassword = sPassword };
                using (var oMountPoint = new MountPoint(oCreds))
                {
                    oMountPoint.Connect();
                    oConnect.SetResult(true, "Connected");
                    oMountPoint.Mount();
                    oMount.SetResult(true, oMountPoint.SafeMountCommand);
                }
            }
            catch (Exception ex)
            {
                (oConnect.Status == null ? oConnect : oMount).SetResult(false, ex.Message);
            }
            return oResult;
        }

        public static XenServerTestResult MountTest(int iLocationType, string sServer, int iSSHPort, string sSSHUsername, string sSSHPassword, string sLocationUserName, string sLocationPassword, string sLocation)
        {
            var oServer = new ServerDetails { ServerAddress = sServer, SSHPort = iSSHPort, SSHUserName = sSSHUsername, SSHPassword = sSSHPassword };
            LocationTestResult oTest = MountTest(oServer, sLocationUserName, "", sLocationPassword, sLocation);
            return new XenServerTestResult { Status = oTest.Success ? XenServerTestResult.ResultStatus.Success : XenServerTestResult.ResultStatus.Failure, Message = oTest.ToString() };
        }

        /// <summary>
        /// The NFS, CIFS and local file systems mounted on the pool host; those of a storage
        /// repository carry its name.
        /// </summary>
        public static List<MountPointInfo> GetMountPointPaths(ServerDetails oServer)
        {
            SessionAndInfo oSession = GenerateSession(oServer, out string sHost, null);
            try
            {
                return GetMountPointPaths(oSession, sHost, oServer.SSHPort, oServer.EffectiveSSHUsername, oServer.EffectiveSSHPassword);
            }
            finally
            {
                oSession.logout();
            }
        }

        public static List<MountPointInfo> GetMountPointPaths(Session oSession, string sServer, int iSSHPort, string sSSHUsername, string sSSHPassword)
        {
            var dicSRs = SR.get_all(oSession).Select(r => SR.get_record(oSession, r)).Where(sr => !string.IsNullOrEmpty(sr.uuid)).ToDictionary(sr => sr.uuid, sr => sr.name_label);
            var lstMounts = new List<MountPointInfo>();
            using (var oClient = new SshClient(sServer, iSSHPort, sSSHUsername, sSSHPassword))
            {
                oClient.Connect();
                // Lines look like "<source> on <mountpoint> type <fs> (<options>)".
                foreach (string sLine in oClient.RunCommand("mount -t nfs,cifs,ext3,ext4").Result.Split('\n'))
                {
                    var m = Regex.Match(sLine, @"(?<RemotePath>.+)\son\s(?<MountPoint>.+)\stype\s.+\((?<Params>.+)");
                    if (!m.Success) continue;
                    string sMountPoint = m.Groups["MountPoint"].Value;
                    dicSRs.TryGetValue(Path.GetFileName(sMountPoint), out string sSRName);
                    lstMounts.Add(new MountPointInfo { RemotePath = m.Groups["RemotePath"].Value, MountPoint = sMountPoint, RepositoryName = sSRName });
                }
                oClient.Disconnect();
            }
            return lstMounts;
        }

        /// <summary>
        /// The folders and files of a folder on the host, over SFTP.
        /// </summary>
        public static List<BasicFileInfo> BrowseSSH(string sServer, int iSSHPort, string sSSHUsername, string sSSHPassword, string sPath)
        {
            using (var oClient = new SftpClient(sServer, iSSHPort, sSSHUsername, sSSHPassword))
            {
                oClient.Connect();
                var lstFiles = oClient.ListDirectory(string.IsNullOrEmpty(sPath) ? "/" : sPath).Where(f => f.Name != "." && f.Name != "..")
                    .Select(f => new BasicFileInfo { Name = f.Name, DisplayName = f.Name, FullName = f.FullName, IsDirectory = f.IsDirectory, IsRegularFile = f.IsRegularFile, Length = f.Length }).ToList();
                oClient.Disconnect();
                return lstFiles;
            }
        }

        /// <summary>
        /// The folders and files of a folder on this machine; the drives when no folder is given.
        /// </summary>
        public static List<BasicFileInfo> BrowseLocal(string sPath)
        {
            if (string.IsNullOrEmpty(sPath))
                return DriveInfo.GetDrives().Select(d => new BasicFileInfo { Name = d.Name, DisplayName = d.Name, FullName = d.RootDirectory.FullName, IsDrive = true, IsDirectory = true }).ToList();
            var oFolder = new DirectoryInfo(sPath);
            return oFolder.GetDirectories().Select(d => new BasicFileInfo { Name = d.Name, DisplayName = d.Name, FullName = d.FullName, IsDirectory = true })
                .Concat(oFolder.GetFiles().Select(f => new BasicFileInfo { Name = f.Name, DisplayName = f.Name, FullName = f.FullName, IsRegularFile = true, Length = f.Length })).ToList();
        }
    }
}
