/*
 * Base for legacy jobs that act on a chosen set of VMs. It holds a dynamic filter and the action
 * to take on each VM before processing or snapshotting. The VM selection is kept in two forms:
 * older parallel lists of UUIDs and names, and IncludedVMs, which pairs each UUID with a display
 * name and a list of excluded disks. ConvertVMLists moves the parallel lists into IncludedVMs and
 * empties them, and ClearVMLists resets all three lists.
 */
using System;
using System.Collections.Generic;
using System.Xml.Serialization;
namespace Obmeno.Core.Jobs.Legacy
{
    [Serializable]
    public abstract class BaseExportBasedJob : BaseJob
    {
        public bool UseDynamicFilter { get; set; }
        public string DynamicFilter { get; set; }
        public BaseExportBasedJob.eVMActionBeforeSnapshotting VMActionBeforeProcessing { get; set; } = BaseExportBasedJob.eVMActionBeforeSnapshotting.None;
        public BaseExportBasedJob.eVMActionBeforeSnapshotting VMActionBeforeSnapshotting { get; set; } = BaseExportBasedJob.eVMActionBeforeSnapshotting.None;

        public bool StorageReclaimation { get; set; }

        public List<string> IncludedMachineUUIDs { get; set; } = new List<string>();
        public List<VMInfo> IncludedVMs { get; set; } = new List<VMInfo>();

        public List<string> IncludedMachineNames { get; set; } = new List<string>();

        public BaseExportBasedJob()
        {
            IncludedVMs = new List<VMInfo>();
        }

        [Serializable]
        public class VMInfo
        {
            public string UUID;
            public string DisplayName;

            /// <summary>
            /// Starts empty, so a VM converted from the old lists excludes no disks.
            /// </summary>
            public List<string> ExcludedVDIs = new List<string>();
        }

        public enum eVMActionBeforeSnapshotting
        {
            None,
            ShutDown,
            ShutDownWithForce,
            Suspend,
            Pause
        }

        /// <summary>
        /// Joins names only, not UUIDs; an empty list gives an empty string.
        /// </summary>
        public string MachinesString => string.Join(";", IncludedMachineNames.ToArray());

        public void ClearVMLists()
        {
            // New lists are assigned rather than cleared, so any code still holding the old list
            // objects keeps their contents.
            IncludedMachineUUIDs = new List<string>();
            IncludedMachineNames = new List<string>();
            IncludedVMs = new List<BaseExportBasedJob.VMInfo>();
        }

        public bool ConvertVMLists()
        {
            bool flag = false;
            // Runs only when the old UUID list has entries; otherwise IncludedVMs is left as it is
            // and false is returned.
            if (IncludedMachineUUIDs.Count > 0)
            {
                // Existing IncludedVMs entries are replaced, not merged.
                IncludedVMs = new List<BaseExportBasedJob.VMInfo>();
                for (int index = 0; index <= IncludedMachineUUIDs.Count - 1; ++index)
                {
                    // Names are paired by index only when both lists have the same length. For
                    // example, 3 UUIDs and 2 names give three entries with no DisplayName.
                    if (IncludedMachineUUIDs.Count == IncludedMachineNames.Count)
                        IncludedVMs.Add(new BaseExportBasedJob.VMInfo()
                        {
                            UUID = IncludedMachineUUIDs[index],
                            DisplayName = IncludedMachineNames[index]
                        });
                    else
                        IncludedVMs.Add(new BaseExportBasedJob.VMInfo()
                        {
                            UUID = IncludedMachineUUIDs[index]
                        });
                }
                // Emptying the old lists means a second call finds no UUIDs and returns false, so
                // the conversion runs once.
                IncludedMachineUUIDs.Clear();
                IncludedMachineNames.Clear();
                flag = true;
            }
            return flag;
        }
    }
}
