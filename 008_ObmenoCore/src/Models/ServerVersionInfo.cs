/*
 * Carries server version, licence and job-count details and renders them as a labelled, multi-line
 * text block.
 */
using System;
using System.Text;

namespace Obmeno.Core.Models
{
    public class ServerVersionInfo
    {
        public string Platform;
        public string Version;
        public string CompanyName;
        public string LegalCopyright;
        public string LicenseInfo;
        public bool? IsLicensed;
        public string Id;
        public int JobCount;
        public int RunningJobs;

        /// <summary>
        /// IsLicensed is not printed. Every other field gets its own line, and a null string field
        /// appears as an empty value after its label.
        /// </summary>
        public override string ToString()
        {
            StringBuilder sb = new StringBuilder();
            sb.AppendLine("Platform : " + this.Platform);
            sb.AppendLine("Server Id : " + this.Id);
            sb.AppendLine("Version   : " + this.Version);
            sb.AppendLine("Company   : " + this.CompanyName);
            sb.AppendLine("Legal     : " + this.LegalCopyright);
            sb.AppendLine("License   : " + this.LicenseInfo);
            sb.AppendLine("Jobs      : " + this.JobCount);
            sb.AppendLine("Running   : " + this.RunningJobs);

            return sb.ToString();
        }
    }
}
