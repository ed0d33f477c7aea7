using System;
using System.IO;
using System.IO.Compression;
using System.Linq;
using XenAPI;

namespace Obmeno.Core.Tests
{
    /// <summary>
    /// The sample pool of the XenAPI stand-in (stubs/XenAPI/SamplePool.cs) and reads of what it
    /// holds.
    /// </summary>
    internal static class SamplePool
    {
        public const string Host = "localhost";
        public const int Port = 8580;
        public const string User = "root";
        public const string Password = "xenstub";

        /// <summary>
        /// The bytes of the VM's first disk, as the pool keeps them.
        /// </summary>
        public static byte[] DiskBytes(Session session, VM vm)
        {
            var vdi = VM.get_VBDs(session, vm.opaque_ref).Select(r => VBD.get_record(session, r)).First(b => b.type == vbd_type.Disk).VDI;
            string uuid = VDI.get_record(session, vdi).uuid;
            return File.ReadAllBytes(Path.Combine(Environment.GetEnvironmentVariable("XENAPI_STUB_POOL"), Host + "_" + Port, "disks", uuid + ".img"));
        }

        /// <summary>
        /// Whether the file (gzip'd or not) holds the first 4 KiB of the disk that are not all zero.
        /// </summary>
        public static bool Contains(byte[] file, byte[] disk)
        {
            if (file.Length > 2 && file[0] == 0x1f && file[1] == 0x8b)
                using (var gz = new GZipStream(new MemoryStream(file), CompressionMode.Decompress))
                using (var ms = new MemoryStream())
                {
                    gz.CopyTo(ms);
                    file = ms.ToArray();
                }
            const int window = 4096;
            int start = Enumerable.Range(0, disk.Length / window).Select(i => i * window).First(o => disk.Skip(o).Take(window).Any(b => b != 0));
            byte[] needle = disk.Skip(start).Take(window).ToArray();
            for (int i = 0; i + needle.Length <= file.Length; i++)
            {
                if (file[i] != needle[0]) continue;
                int j = 1;
                while (j < needle.Length && file[i + j] == needle[j]) j++;
                if (j == needle.Length) return true;
            }
            return false;
        }
    }
}
