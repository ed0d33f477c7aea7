/*
 * Builds a display row for one virtual disk attachment from a Xen VBD and its VDI. Name, formatted
 * size and VDIUUID come from the VDI; attachment state, reference and UUID come from the VBD.
 */
using Melvevan.Libraries.VelviTia.Extensions;
using XenAPI;

namespace Obmeno.Core.Models
{
    public class VBDItem
    {
        public string DisplayName { get; set; }
        public string State { get; set; }
        public string Size { get; set; }
        /// <summary>
        /// Create never sets this, so new items start as not excluded.
        /// </summary>
        public bool Excluded { get; set; }
        public string Ref { get; set; }
        public string UUID { get; set; }
        public string VDIUUID { get; set; }

        public static VBDItem Create(XenAPI.VBD oXenVBD, VDI oXenVDI)
        {
            var vbdItem = new VBDItem();

            vbdItem.DisplayName = oXenVDI.name_label;
            vbdItem.Size = oXenVDI.virtual_size.AsByteString("0.00");

            // State reflects only whether the VBD is currently attached.
            if (oXenVBD.currently_attached)
                vbdItem.State = "Attached";
            else
                vbdItem.State = "Detached";

            vbdItem.Ref = oXenVBD.opaque_ref;
            vbdItem.UUID = oXenVBD.uuid;
            vbdItem.VDIUUID = oXenVDI.uuid;
            return vbdItem;
        }
    }
}
