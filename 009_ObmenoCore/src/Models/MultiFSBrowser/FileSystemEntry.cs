/*
 * Describes one browsed file or folder by full path, name, kind and size, and works out a parent
 * path.
 */
using Melvevan.Libraries.VelviTia.Extensions;
using System.Linq;

namespace Obmeno.Core.Models.MultiFSBrowser
{
    public class FileSystemEntry
    {
        public string FullPath { get; set; }

        public string Name { get; set; }

        public bool IsFolder { get; set; }

        public long Size { get; set; }

        /// <summary>
        /// Uses a backslash as the separator if the path contains one, otherwise /. It trims
        /// trailing separators and cuts at the last remaining one, so /mnt/data/ becomes /mnt,
        /// which then has the separator ensured at its end.
        /// </summary>
        public static string GetParent(string path)
        {
            var sep = path.Contains("\\") ? "\\" : "/";
            var ret = path.TrimEnd(sep.ToCharArray());
            var lastPos = ret.LastIndexOf(sep);
            if (lastPos != -1)
            {
                ret = ret.Substring(0, lastPos);
            }
            ret = ret.EnsureEndsWith(sep);
            return ret;
        }
    }
}
