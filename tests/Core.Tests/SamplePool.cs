using System;
using System.IO;
using System.IO.Compression;
using System.Linq;
using XenAPI;

namespace Obmeno.Core.Tests
{
    /// <summary>
    /// The sample pools of the XenAPI stand-in (stubs/XenAPI/SamplePool.cs) and reads and writes of
    /// what they hold.
    /// </summary>
    internal static class SamplePool
    {
        public const string Host = "localhost";
        public const int Port = 8580;
        public const int ReplicaPort = 8581;
        public const string User = "root";
        public const string Password = "xenstub";
        public const int MiB = 1 << 20;

        static string DiskFile(Session session, string vdiRef) =>
            Path.Combine(Environment.GetEnvironmentVariable("XENAPI_STUB_POOL"), Host + "_" + new Uri(session.Url).Port, "disks", VDI.get_record(session, vdiRef).uuid + ".img");

        static string FirstDisk(Session session, string vmRef) =>
            VM.get_VBDs(session, vmRef).Select(r => VBD.get_record(session, r)).First(b => b.type == vbd_type.Disk).VDI;

        /// <summary>
        /// The bytes of the VM's first disk, as the pool keeps them.
        /// </summary>
        public static byte[] DiskBytes(Session session, VM vm) => File.ReadAllBytes(DiskFile(session, FirstDisk(session, vm.opaque_ref)));

        /// <summary>
        /// What the VM's guest writes to its first disk.
        /// </summary>
        public static void WriteDisk(Session session, VM vm, long offset, byte[] data)
        {
            using (var f = new FileStream(DiskFile(session, FirstDisk(session, vm.opaque_ref)), FileMode.Open))
            {
                f.Position = offset;
                f.Write(data, 0, data.Length);
            }
        }

        /// <summary>
        /// A new VM on the pool (or the pool of into): an export of a snapshot of the named one,
        /// imported under a new name (halted).
        /// </summary>
        public static VM CopyVM(Session session, string name, string newName, Session into = null)
        {
            string snapshot = VM.snapshot(session, VM.get_by_name_label(session, name).First(), "copy");
            var export = new MemoryStream();
            using (var s = HTTP.GET(new Uri(session.Url + "/export?session_id=" + session.opaque_ref + "&ref=" + snapshot), null, 0))
                s.CopyTo(export);
            var disks = VM.get_VBDs(session, snapshot).Select(r => VBD.get_record(session, r).VDI).Where(r => !Helper.IsNullOrEmptyOpaqueRef(r)).ToList();
            VM.destroy(session, snapshot);
            disks.ForEach(d => VDI.destroy(session, d));
            session = into ?? session;
            string task = Task.create(session, "copy", "");
            using (var s = HTTP.PUT(new Uri(session.Url + "/import?session_id=" + session.opaque_ref + "&task_id=" + task), null, export.Length, 0))
                s.Write(export.ToArray(), 0, (int)export.Length);
            string copy = Task.get_record(session, task).result.Split(new[] { "<value>", "</value>" }, StringSplitOptions.RemoveEmptyEntries).First(p => p.StartsWith("OpaqueRef:"));
            VM.set_name_label(session, copy, newName);
            VM.set_is_a_template(session, copy, false);
            var record = VM.get_record(session, copy);
            record.opaque_ref = copy;
            return record;
        }

        /// <summary>
        /// Whether the data (gzip'd or not) holds the needle.
        /// </summary>
        public static bool Contains(byte[] data, byte[] needle)
        {
            if (data.Length > 2 && data[0] == 0x1f && data[1] == 0x8b)
                using (var gz = new GZipStream(new MemoryStream(data), CompressionMode.Decompress))
                using (var ms = new MemoryStream())
                {
                    gz.CopyTo(ms);
                    data = ms.ToArray();
                }
            for (int i = 0; i + needle.Length <= data.Length; i++)
            {
                if (data[i] != needle[0]) continue;
                int j = 1;
                while (j < needle.Length && data[i + j] == needle[j]) j++;
                if (j == needle.Length) return true;
            }
            return false;
        }

        /// <summary>
        /// The first 4 KiB of the disk that are not all zero.
        /// </summary>
        public static byte[] FirstData(byte[] disk)
        {
            const int window = 4096;
            int start = Enumerable.Range(0, disk.Length / window).Select(i => i * window).First(o => disk.Skip(o).Take(window).Any(b => b != 0));
            return disk.Skip(start).Take(window).ToArray();
        }
    }
}
