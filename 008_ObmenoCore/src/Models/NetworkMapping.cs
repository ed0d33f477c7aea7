/*
 * Maps a source network, by name and UUID, to a destination network.
 */
namespace Obmeno.Core.Models
{
    public class NetworkMapping
    {
        public string DestinationNetworkName { get; set; }

        public string DestinationUUID { get; set; }

        public string SourceNetworkName { get; set; }

        public string SourceUUID { get; set; }
    }
}
