/*
 * Adds four strings to BaseItem; State can be set only inside the assembly.
 */
namespace Obmeno
{
    class VDIItem : BaseItem
    {
        public string UUID { get; set; }
        public string Size { get; set; }
        public string Used { get; set; }
        public string State { get; internal set; }
    }
}
