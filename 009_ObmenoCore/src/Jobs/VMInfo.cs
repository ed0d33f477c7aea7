/*
 * Names one machine in a job by UUID and display name, with the disks to exclude, whether to
 * exclude them before the snapshot, and an optional order.
 */
using Melvevan.Libraries.VelviTia.Extensions;
using System.Collections.Generic;

namespace Obmeno.Core.Jobs
{
    public class VMInfo
    {
        public VMInfo()
        {
            ExcludedVDIs = new List<string>();
        }

        public string UUID { get; set; }
        public string DisplayName { get; set; }
        public List<string> ExcludedVDIs { get; set; }

        public bool ExcludeBeforeSnapshot { get; set; }

        public int? BackupOrder { get; set; }
    }
}
