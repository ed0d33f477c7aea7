using Melvevan.Libraries.VelviTia.Mounting;

namespace Obmeno.Core.LocationBrowsing
{
    /// <summary>Browser for remotely accessible CIFS shares</summary>
    internal class RemoteCIFSBrowser : RemoteMountedBrowser
    {
        ///<summary>Remote CIFS ctor</summary>
        public RemoteCIFSBrowser(string pathToMount, string subPath, bool lockToToRoot, System.Func<RequestCredentialsArgs> requestCredentials) : base(pathToMount, subPath, lockToToRoot, Globals.Settings.MountCIFS, requestCredentials) { }
    }
}
