/*
 * Describes the mount of a remote path, with a display label that prefers the storage repository
 * name over the mount point.
 */
using System;
using Melvevan.Libraries.VelviTia.Extensions;

namespace Obmeno.Core.Models
{
    public class MountPointInfo
    {
        public string RemotePath { get; set; }

        public string MountPoint { get; set; }

        public string RepositoryName { get; set; }

        public String DisplayName
        {
            get
            {
                string retVal = null;

                // A non-empty RepositoryName wins; otherwise the label is built from MountPoint
                // passed through Truncate with a limit of 75.
                if (!string.IsNullOrEmpty(RepositoryName))
                    retVal = "Storeage Repository : " + RepositoryName;
                else
                    retVal = "Mount : " + MountPoint.Truncate(75);

                return retVal;
            }
        }
    }
}
