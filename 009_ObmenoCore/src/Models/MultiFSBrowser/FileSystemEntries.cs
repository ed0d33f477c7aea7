/*
 * Lists the entries found under one path, together with that path's classification.
 */
using Melvevan.Libraries.VelviTia.Extensions;
using System.Collections.Generic;

namespace Obmeno.Core.Models.MultiFSBrowser
{
    public class FileSystemEntries
    {
        public string Path { get; set; }

        public PathInfo Info { get; set; } = new PathInfo();

        public List<FileSystemEntry> Items { get; set; } = new List<FileSystemEntry>();
    }
}
