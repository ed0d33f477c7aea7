/*
 * Opens a credentialed network connection to the browser root when credentials carrying a user
 * name exist, and releases it on disposal; browsing itself is inherited.
 */
using Melvevan.Libraries.VelviTia.Files;

namespace Obmeno.Core.LocationBrowsing
{
    /// <summary>Browser for local accessible CIFS shares</summary>
    internal class LocalCIFSBrowser : LocalFileSystemBrowser
    {
        private readonly UNCAccessWithCredentials _unc;

        ///<summary>Local ctor</summary>
        public LocalCIFSBrowser(string initialPath, string subPath, bool lockToToRoot, System.Func<RequestCredentialsArgs> requestCredentials) : base(initialPath, subPath, lockToToRoot, requestCredentials)
        {
            // Without a user name no connection is opened, so _unc stays null.
            if (_credentialArgs != null && !string.IsNullOrEmpty(_credentialArgs.UNCUserName))
            {
                _unc = new UNCAccessWithCredentials();
                _unc.NetUseWithCredentials(_root, _credentialArgs.UNCUserName, _credentialArgs.UNCDomain, _credentialArgs.UNCPassword);
            }
        }

        /* IDisposable */
        /// <summary>Dispose managed resources</summary>
        internal override void DisposeManagedObjects()
        {
            // The null check covers browsers whose constructor opened no connection.
            if (_unc != null) _unc.Dispose();
        }
    }
}
