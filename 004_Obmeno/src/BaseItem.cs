namespace Obmeno
{
    /// <summary>
    /// A row of the clean-up wizard's lists: the XenServer object it stands for (its opaque
    /// reference) and what is shown of it.
    /// </summary>
    public class BaseItem
    {
        public string DisplayName { get; set; }
        public string Description { get; set; }
        public string Ref { get; set; }
        public string[] Tags { get; set; }
    }
}
