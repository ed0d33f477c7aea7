using System;
using System.ComponentModel;
using System.IO;
using System.Runtime.InteropServices;
using Melvevan.Libraries.VelviTia.ApplicationFeedback;

namespace Melvevan.Libraries.VelviTia.Files
{
    /// <summary>
    /// Use this class if you need to beable to connect to a UNC share.  This would
    /// be useful if you need to save files to a network location.
    ///
    /// Obsoleting this due to class now being named incorrectly, an equivilant but more accurate class has since been created
    /// </summary>
    [Obsolete("Use NetworkFolder class instead", true)]
    public class UNCAccessWithCredentials : IDisposable
    {
        [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Unicode)]
        internal struct USE_INFO_2
        {
            internal string ui2_local;
            internal string ui2_remote;
            internal string ui2_password;
            internal uint ui2_status;
            internal uint ui2_asg_type;
            internal uint ui2_refcount;
            internal uint ui2_usecount;
            internal string ui2_username;
            internal string ui2_domainname;
        }

        [DllImport("NetApi32.dll", CharSet = CharSet.Unicode, SetLastError = true)]
        internal static extern uint NetUseAdd(string UncServerName, uint Level, ref USE_INFO_2 Buf, out uint ParmError);

        [DllImport("NetApi32.dll", CharSet = CharSet.Unicode, SetLastError = true)]
        private static extern uint NetUseDel(string UncServerName, string UseName, uint ForceCond);

        private bool disposed;
        private string sUNCPath;
        private string sUser;
        private string sPassword;
        private string sDomain;
        private int iLastError;

        public UNCAccessWithCredentials()
        {
        }

        public int LastError
        {
            get { return iLastError; }
        }

        public string LastErrorDetails
        {
            get
            {
                return new Win32Exception(iLastError).Message;
            }
        }

        public void Dispose()
        {
            if (!disposed)
            {
                NetUseDelete();
            }
            disposed = true;
            GC.SuppressFinalize(this); 
        }

        /// <summary>
        /// Connects to a UNC path using the credentials supplied.
        /// </summary>
        /// <param name="UNCPath">Fully qualified domain name UNC path</param>
        /// <param name="User">A user with sufficient rights to access the path.</param>
        /// <param name="Domain">Domain of User.</param>
        /// <param name="Password">Password of User</param>
        /// <returns>True if mapping succeeds.  Use LastError to get the system error code.</returns>
        public bool NetUseWithCredentials(string UNCPath, string User, string Domain, string Password)
        {
            sUNCPath = UNCPath;
            if (sUNCPath.EndsWith(Path.DirectorySeparatorChar.ToString()))
                sUNCPath = sUNCPath.Remove(sUNCPath.Length - 1, 1);
            
            sUser = User;
            sPassword = Password;
            sDomain = Domain;
            return InternalNetUseWithCredentials();
        }

        private bool InternalNetUseWithCredentials()
        {
            uint returncode = 0;

            if (Directory.Exists(Path.GetPathRoot(sUNCPath)))
            {
                Logging.LogInfo($"UNC access to {sUNCPath} was successful");
            }
            else
            {
                Logging.LogInfo($"Applying UNC Credentials to {sUNCPath}");
                 
                USE_INFO_2 useinfo = new USE_INFO_2();

                useinfo.ui2_remote = sUNCPath;
                useinfo.ui2_username = sUser;
                useinfo.ui2_domainname = sDomain;
                useinfo.ui2_password = sPassword;
                useinfo.ui2_asg_type = 0;
                useinfo.ui2_usecount = 1;
                uint paramErrorIndex;
                returncode = NetUseAdd(null, 2, ref useinfo, out paramErrorIndex);
                iLastError = Convert.ToInt32(returncode);

                if (returncode != 0)
                {
                    string sErr = $"An error occured while trying to Net Use [{sUNCPath}]. Details : {LastErrorDetails}";
                    Logging.LogError(sErr);
                    throw new ApplicationException(sErr);
                }
            }

            return returncode == 0;
        }

        public bool NetUseDelete()
        {
            try
            {
                uint returncode = NetUseDel(null, sUNCPath, 2);
                iLastError = Convert.ToInt32(returncode);
                return (returncode == 0);
            }
            catch
            {
                iLastError = Marshal.GetLastWin32Error();
                return false; ;
            }
        }
    }
}
