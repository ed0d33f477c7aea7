/*
 * View model for a Xen VM, snapshot or template, built from a XenAPI.VM record by Create.
 * BaseExportJobProcessor's filter matching reads its DisplayName, Description, State, VMType and
 * Tags.
 */
using System.Collections.Generic;

namespace Obmeno.Core.Models
{
    public class VMItem
    {
        public enum VMTypeEnum
        {
            Machine,
            Template,
            Snapshot
        }


        public bool? Included { get; set; }
        public List<string> ExcludedVDIs { get; set; }
        public bool ExcludeBeforeSnapshot { get; set; }
        public string DisplayName { get; set; }
        public string Description { get; set; }
        public string State { get; set; }
        /// <summary>
        /// Create sets 4 for snapshots and templates and the integer value of power_state for
        /// machines.
        /// </summary>
        public int StateEnum { get; set; }
        public List<string> Tags { get; set; }
        public VMTypeEnum VMType { get; set; }

        public string Ref { get; set; }
        public string UUID { get; set; }

        public string DiskLink
        {
            get
            {
                // Only an included machine shows the link text; a null Included counts as not
                // included. For example, two excluded disks give "2 Disks Excluded. Edit".
                if ((this.VMType == VMTypeEnum.Machine) && (this.Included ?? false))
                {
                    return $"{ExcludedVDIs.Count} Disks Excluded. Edit";
                }
                return string.Empty;
            }
        }

        public int? BackupOrder { get; set; }

        public static VMItem Create(XenAPI.VM oXenVM)
        {
            var vmItem = new VMItem();

            vmItem.DisplayName = oXenVM.name_label;
            vmItem.Description = oXenVM.name_description;
            vmItem.Ref = oXenVM.opaque_ref;
            vmItem.UUID = oXenVM.uuid;

            if (oXenVM.is_a_snapshot)
            {
                vmItem.VMType = VMItem.VMTypeEnum.Snapshot;
                vmItem.State = string.Empty;
                vmItem.StateEnum = 4;
            }
            else if (oXenVM.is_a_template)
            {
                vmItem.VMType = VMItem.VMTypeEnum.Template;
                vmItem.State = string.Empty;
                vmItem.StateEnum = 4;
            }
            else if (!oXenVM.is_control_domain)
            {
                vmItem.VMType = VMItem.VMTypeEnum.Machine;
                vmItem.State = oXenVM.power_state.ToString();
                vmItem.StateEnum = (int) oXenVM.power_state;
            }

            // Appends to the list created by the constructor.
            vmItem.Tags.AddRange(oXenVM.tags);

            return vmItem;
        }

        /// <summary>
        /// Both lists start empty so Create and callers can add to them without null checks.
        /// </summary>
        public VMItem()
        {
            this.ExcludedVDIs = new List<string>();
            this.Tags = new List<string>();
        }

        public override string ToString()
        {
            return $"{DisplayName} {VMType}";
        }
    }
}
