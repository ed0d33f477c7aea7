/*
 * Pairs a network's display name with its UUID.
 */
namespace Obmeno.Core.Models
{
    public class NetworkItem
    {
        public string DisplayName { get; set; }

        public string UUID { get; set; }
    }
}
