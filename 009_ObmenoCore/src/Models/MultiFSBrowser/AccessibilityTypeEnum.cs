/*
 * Says whether a file system location is reachable locally or through a remote mount, with
 * descriptions for display.
 */
namespace Obmeno.Core.Models.MultiFSBrowser
{
    public enum AccessibilityTypeEnum
    {
        [System.ComponentModel.Description("Unknown")]
        Unknown,
        [System.ComponentModel.Description("Locally Accessible")]
        Local,
        [System.ComponentModel.Description("Remotely Accessible via Mount")]
        Remote,
        /// <summary>
        /// These aliases share values with Local and Remote, so they compare equal to them.
        /// </summary>
        LocalFileSystem = Local, RemoteServerTransfer = Remote
    }
}
