/*
 * RemoteNFSBrowser is the mounted-location browser set up with the MountNFS setting.
 * RequestCredentialsArgs is the value its credential callback returns, carrying SSH and UNC
 * credentials.
 */
using System;
using Melvevan.Libraries.VelviTia.ApplicationFeedback;
using Melvevan.Libraries.VelviTia.SSH;
namespace Obmeno.Core.LocationBrowsing
{
	class RemoteNFSBrowser : RemoteMountedBrowser
	{
		
		/// <summary>
		/// Passes the caller's arguments through unchanged and adds Globals.Settings.MountNFS as
		/// the fourth base argument.
		/// </summary>
		public RemoteNFSBrowser(string pathToMount, string subPath, bool lockToToRoot, Func<RequestCredentialsArgs> requestCredentials ) : base(pathToMount, subPath, lockToToRoot, Globals.Settings.MountNFS, requestCredentials)
		{
		}

	}
	public class RequestCredentialsArgs : EventArgs
	{
		public string SSHHost { get; set; }
		public int SSHPort { get; set; }
		public string SSHUserName { get; set; }
		public string SSHPassword { get; set; }
		public string UNCDomain { get; set; }
		public string UNCUserName { get; set; }
		public string UNCPassword { get; set; }
	}
}
