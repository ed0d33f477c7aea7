/*
 * Holds a job's machine selection and snapshot options: which machines are included, how to
 * snapshot them, what to do with a machine before the snapshot, compression and a dynamic filter.
 * MachinesString builds a display list from IncludedVMs, and ClearVMLists resets that selection.
 */
using Melvevan.Libraries.VelviTia.Extensions;
using Newtonsoft.Json;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;

namespace Obmeno.Core.Jobs
{
    public class VMSettings
    {
        /// <summary>
        /// None is 0, ShutDown 1, ShutDownWithForce 2, Suspend 3 and Pause 4; the earlier names are
        /// aliases that refer forward to these, which C# allows within one enum.
        /// </summary>
        public enum eVMActionBeforeSnapshotting
        {
            // The engine's names, declared first so that Enum.GetName keeps the names below.
            DoNothing = None, Shutdown = ShutDown, Shutdown_With_One_Attempt_Of_Force = ShutDownWithForce,
            IgnoreStatus = None, ShutdownForced = ShutDownWithForce,
            /// <summary>
            /// The Description texts are display labels; for example, ShutDown shows as Halted.
            /// </summary>
            [Description("None")]
            None = 0,
            [Description("Halted")]
            ShutDown,
            [Description("Halted (Allow Force)")]
            ShutDownWithForce,
            [Description("Suspended")]
            Suspend,
            [Description("Paused")]
            Pause
        }
        public int QuiesceSnapshotRetryCount { get; set; } = 2;
        

        /// <summary>
        /// Disks is 1, DisksWithQuiesce 2 and DiskAndMemory 3, and the other names are aliases; 0
        /// (ERROR_Blank) is what an unset value of this type holds.
        /// </summary>
        public enum eSnapshotType
        {
            Disks = 1,
            DisksWithQuiesce = 2,
            DiskAndMemory = 3,
            Snapshot = Disks, Quiesced_Snapshot = DisksWithQuiesce, Checkpoint = DiskAndMemory,
            ERROR_Blank = 0, Disk = Disks, Normal = Disks, DiskOnly = Disks, DiskOnly_Quiesced = DisksWithQuiesce, VSS = DisksWithQuiesce
        }

        
        /// <summary>
        /// Starts at Disks, so a new instance does not hold ERROR_Blank.
        /// </summary>
        public eSnapshotType SnapshotType { get; set; } = eSnapshotType.Disks;

        public bool DoNotSnapShotHalted { get; set; }

        public bool ServerCompression { get; set; } = true;
        public bool AllowZStandard { get; set; } = true;

        public eVMActionBeforeSnapshotting VMActionBeforeSnapshotting { get; set; } = eVMActionBeforeSnapshotting.None;

       
        public bool UseDynamicFilter { get; set; }
        public string DynamicFilter { get; set; }


        /// <summary>
        /// Joins the included machines' display names, not their UUIDs, with ';': machines web and
        /// db give web;db, and an empty list gives an empty string.
        /// </summary>
        public string MachinesString { get { 
               IEnumerable<string> listOfUUIDs = from v in IncludedVMs select v.DisplayName;
                return string.Join(";", listOfUUIDs.ToArray());
                }
        }

        public List<VMInfo> IncludedVMs { get; set; }

        public bool FailOnNoVMs { get; set; } = true;

        public bool ProcessFailedVMs { get; set; }

        public VMSettings()
        {
            IncludedVMs = new List<VMInfo>();
        }

        public void ClearVMLists()
        {
            // Replaces the list instead of clearing it, so a reference taken earlier keeps the old
            // machines.
            IncludedVMs = new List<VMInfo>();
        }
    }
}
