using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using Obmeno.Core.Jobs;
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
    }
}
