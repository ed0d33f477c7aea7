/*
 * Carries a path to browse and the logins that may be needed to reach it over SSH or a UNC share;
 * every string starts empty rather than null, and the SSH port starts at 22.
 */
namespace Obmeno.Core.Models.MultiFSBrowser
{
    public class BrowseCredentials
    {
        public string Path { get; set; } = "";
        public string SSHHost { get; set; } = "";
        public int SSHPort { get; set; } = 22;
        public string SSHUserName { get; set; } = "";
        public string SSHPassword { get; set; } = "";
        public string UNCDomain { get; set; } = "";
        public string UNCUserName { get; set; } = "";
        public string UNCPassword { get; set; } = "";
    }
}
