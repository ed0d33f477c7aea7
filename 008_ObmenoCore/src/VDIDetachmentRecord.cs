using XenAPI;

namespace Obmeno.Core
{
    /// <summary>
    /// A disk detached from a VM before its export, kept so that it can be attached again (C# copy
    /// of 011's VDIDetachmentRecord). All values are fixed at construction.
    /// </summary>
    public class VDIDetachmentRecord
    {
        public VDIDetachmentRecord(string sVM_Ref, string sVM_UUID, string sVDI_UUID, VBD oVBD)
        {
            VM_Ref = sVM_Ref;
            VM_UUID = sVM_UUID;
            VDI_UUID = sVDI_UUID;
            VBD = oVBD;
        }

        public string VM_Ref { get; }
        public string VM_UUID { get; }
        public string VDI_UUID { get; }
        public VBD VBD { get; }
    }
}
