using XenAPI;

namespace Obmeno.Core
{
    /// <summary>
    /// A VM, or the snapshot taken of it, that an export works on: its name, reference, UUID and
    /// the power states around the pre-action (C# copy of 011's VMOrSnapshotInfo, with the
    /// snapshot name).
    /// </summary>
    public class VMOrSnapshotInfo
    {
        public VMOrSnapshotInfo(string sSnapshotName, string sOriginalName, XenRef<VM> oRef, string sUUID, bool bIsSnapshot)
        {
            SnapshotName = sSnapshotName;
            OriginalName = sOriginalName;
            Ref = oRef;
            UUID = sUUID;
            IsSnapshot = bIsSnapshot;
        }

        public string SnapshotName { get; set; }
        public string OriginalName { get; set; }
        public XenRef<VM> Ref { get; set; }
        public string UUID { get; set; }
        public bool IsSnapshot { get; set; }
        public vm_power_state PreProcessingState { get; set; }
        public vm_power_state PostProcessingState { get; set; }
    }
}
