/*
 * Keeps two string lists, Snapshots and Files, which start empty; PurgeArtifacts empties them by
 * swapping in new lists, so a caller holding an old list keeps its contents.
 */
using Newtonsoft.Json;
using System.Collections.Generic;

namespace Obmeno.Core.Jobs
{
    public class Artifiacts
    {
        public Artifiacts()
        {
            Snapshots = new List<string>();
            Files = new List<string>();
        }

        public List<string> Snapshots { get; internal set; }
        public List<string> Files { get; internal set; }

        public  void PurgeArtifacts()
        {
            Snapshots = new List<string>();
            Files = new List<string>();

        }

    }
}
