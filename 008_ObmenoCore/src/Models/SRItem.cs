/*
 * Holds display data for a storage repository. DisplayName shows free space as PhysicalSize minus
 * PhysicalUtilisation, formatted as a byte string with two decimals.
 */
using Melvevan.Libraries.VelviTia.Extensions;
using XenAPI;

namespace Obmeno.Core.Models
{
    public class SRItem
    {
        public string Type { get; set; }
        public string UUID { get; set; }

        public string Name { get; set; }

        public string Host { get; set; }

        public long PhysicalSize { get; set; }

        public long PhysicalUtilisation { get; set; }

        public string DisplayName
        {
            get => $"{this.Name} on {this.Host}, {(this.PhysicalSize - this.PhysicalUtilisation).AsByteString("0.00")} available";
        }
    }
}
