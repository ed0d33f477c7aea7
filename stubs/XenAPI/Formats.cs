// Stand-in for the XenServer pool's transfer formats, written from their public descriptions and from the
// callers (not from the SDK or the server's source): the XVA export (a tar holding ova.xml and each disk
// in 1 MiB chunks "Ref:N/NNNNNNNN" with a "Ref:N/NNNNNNNN.checksum" SHA-1 entry; all-zero chunks are left
// out except each disk's last) and the VHD of a raw disk export (a dynamic VHD with 2 MiB blocks).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Security.Cryptography;
using System.Text;
using System.Xml.Linq;

namespace XenAPI
{
    internal static class Tar
    {
        public static void WriteEntry(Stream o, string name, byte[] data, int length)
        {
            var h = new byte[512];
            Encoding.ASCII.GetBytes(name, 0, name.Length, h, 0);
            Octal(h, 100, 8, 420);
            Octal(h, 108, 8, 0);
            Octal(h, 116, 8, 0);
            Octal(h, 124, 12, length);
            Octal(h, 136, 12, (long)(DateTime.UtcNow - new DateTime(1970, 1, 1)).TotalSeconds);
            h[156] = (byte)'0';
            Encoding.ASCII.GetBytes("ustar\0" + "00", 0, 8, h, 257);
            for (int i = 148; i < 156; i++) h[i] = (byte)' ';
            Octal(h, 148, 7, h.Sum(b => (long)b));
            o.Write(h, 0, 512);
            o.Write(data, 0, length);
            if (length % 512 != 0) o.Write(new byte[512 - length % 512], 0, 512 - length % 512);
        }

        public static void WriteEnd(Stream o) => o.Write(new byte[1024], 0, 1024);

        static void Octal(byte[] h, int at, int width, long value)
        {
            string s = Convert.ToString(value, 8).PadLeft(width - 1, '0');
            Encoding.ASCII.GetBytes(s, 0, width - 1, h, at);
        }

        /// <summary>Reads the next entry's header; false at the end of the archive.</summary>
        public static bool Next(Stream s, out string name, out int size)
        {
            var h = new byte[512];
            name = null;
            size = 0;
            if (!Io.TryReadFully(s, h, 512) || h.All(b => b == 0)) return false;
            // Only the ustar name and prefix fields and a plain octal size are read, and the size
            // goes into an int. GNU tar's long-name entries and base-256 size fields are not
            // understood here. The type flag is never looked at, so directory and link entries
            // come back like ordinary files.
            name = Field(h, 0, 100);
            string prefix = Field(h, 345, 155);
            if (prefix != "" && Encoding.ASCII.GetString(h, 257, 5) == "ustar") name = prefix + "/" + name;
            size = Convert.ToInt32(Field(h, 124, 12).Trim(), 8);
            return true;
        }

        public static byte[] Data(Stream s, int size)
        {
            var data = new byte[size];
            Io.ReadFully(s, data, size);
            if (size % 512 != 0) Io.ReadFully(s, new byte[512], 512 - size % 512);
            return data;
        }

        static string Field(byte[] h, int at, int width) => Encoding.ASCII.GetString(h, at, width).Split('\0')[0].Trim();
    }

    internal static class Io
    {
        public static bool TryReadFully(Stream s, byte[] buffer, int count)
        {
            int done = 0;
            while (done < count)
            {
                int n = s.Read(buffer, done, count - done);
                if (n <= 0)
                {
                    if (done == 0) return false;
                    throw new EndOfStreamException();
                }
                done += n;
            }
            return true;
        }

        public static void ReadFully(Stream s, byte[] buffer, int count)
        {
            if (!TryReadFully(s, buffer, count) && count > 0) throw new EndOfStreamException();
        }

        /// <summary>Reads up to count bytes of a file from offset, zeros past its end.</summary>
        public static void ReadAt(FileStream f, long offset, byte[] buffer, int count)
        {
            Array.Clear(buffer, 0, buffer.Length);
            f.Position = offset;
            int done = 0, n;
            while (done < count && (n = f.Read(buffer, done, count - done)) > 0) done += n;
        }

        public static bool IsZero(byte[] b, int count)
        {
            for (int i = 0; i < count; i++) if (b[i] != 0) return false;
            return true;
        }

        public static string Sha1(byte[] b, int count)
        {
            using (var sha = SHA1.Create())
                return string.Concat(sha.ComputeHash(b, 0, count).Select(x => x.ToString("x2")));
        }
    }

    /// <summary>ova.xml: the exported objects, each a struct of its record's fields, as XML-RPC values.</summary>
    internal static class Ova
    {
        const string DateFormat = "yyyyMMdd'T'HH:mm:ss'Z'";

        /// <summary>ids maps each exported object's opaque reference to its id in the file (Ref:N).</summary>
        public static string Write(IEnumerable<object> objects, Dictionary<string, string> ids, Host host)
        {
            string Map(string r) => ids.TryGetValue(r ?? "", out var id) ? id : null;
            // Here build_number and the xapi version numbers are fixed values, whereas a real host
            // writes its own build and xapi version. Only hostname and the two software_version
            // keys come from the pool's master record.
            var version = new Dictionary<string, string>
            {
                ["hostname"] = host.hostname, ["date"] = DateTime.UtcNow.ToString("yyyy-MM-dd"),
                ["product_version"] = host.software_version.TryGetValue("product_version", out var v) ? v : "",
                ["product_brand"] = host.software_version.TryGetValue("product_brand", out var b) ? b : "",
                ["build_number"] = "stub", ["xapi_major"] = "1", ["xapi_minor"] = "20", ["export_vsn"] = "2",
            };
            var list = objects.Select(o => new Dictionary<string, object>
            {
                ["class"] = o is Network ? "network" : o.GetType().Name,
                ["id"] = Map(((IXenObject)o).opaque_ref),
                ["snapshot"] = o.GetType().GetProperties().Where(p => p.Name != "opaque_ref").ToDictionary(p => p.Name, p => p.GetValue(o)),
            }).ToList();
            var root = Value(new Dictionary<string, object> { ["version"] = version, ["objects"] = list }, Map);
            return root.ToString(SaveOptions.DisableFormatting);
        }

        static bool IsRef(object v) => v != null && v.GetType().IsGenericType && v.GetType().GetGenericTypeDefinition() == typeof(XenRef<>);

        static XElement Value(object v, Func<string, string> map)
        {
            object content;
            if (v == null) content = "";
            else if (v is bool b) content = new XElement("boolean", b ? "1" : "0");
            else if (v is DateTime d) content = new XElement("dateTime.iso8601", d.ToUniversalTime().ToString(DateFormat, CultureInfo.InvariantCulture));
            else if (IsRef(v)) content = map(v.ToString()) ?? Helper.NullOpaqueRef;
            else if (v is IDictionary dict)
                content = new XElement("struct", dict.Keys.Cast<object>().Select(k =>
                    new XElement("member", new XElement("name", k.ToString()), Value(dict[k], map))));
            else if (v is IEnumerable e && !(v is string))
                content = new XElement("array", new XElement("data",
                    e.Cast<object>().Where(x => !IsRef(x) || map(x.ToString()) != null).Select(x => Value(x, map))));
            else content = Convert.ToString(v, CultureInfo.InvariantCulture);
            return new XElement("value", content);
        }

        public class Entry
        {
            public string Class, Id;
            public Dictionary<string, object> Fields;
            public string Link(string field) => Fields.TryGetValue(field, out var v) ? v as string : null;
        }

        public static List<Entry> Read(string xml)
        {
            var root = (Dictionary<string, object>)Parse(XElement.Parse(xml));
            return ((List<object>)root["objects"]).Cast<Dictionary<string, object>>().Select(o => new Entry
            {
                Class = (string)o["class"], Id = (string)o["id"], Fields = (Dictionary<string, object>)o["snapshot"],
            }).ToList();
        }

        static object Parse(XElement value)
        {
            var c = value.Elements().FirstOrDefault();
            if (c == null) return value.Value;
            switch (c.Name.LocalName)
            {
                case "struct": return c.Elements("member").ToDictionary(m => m.Element("name").Value, m => Parse(m.Element("value")));
                case "array": return c.Element("data").Elements("value").Select(Parse).ToList();
                case "boolean": return c.Value == "1";
                default: return c.Value;
            }
        }

        /// <summary>Sets a new record's plain fields from an exported object; links (XenRef, lists) are left to the importer.</summary>
        public static T Fill<T>(T record, Dictionary<string, object> fields)
        {
            foreach (var p in typeof(T).GetProperties().Where(p => p.CanWrite && p.Name != "opaque_ref" && fields.ContainsKey(p.Name)))
            {
                Type t = p.PropertyType;
                object v = fields[p.Name];
                if (t.IsGenericType && t.GetGenericTypeDefinition() != typeof(Dictionary<,>)) continue;
                if (t == typeof(bool)) p.SetValue(record, v is bool b ? b : "true".Equals(v));
                else if (t.IsEnum) p.SetValue(record, Enum.Parse(t, (string)v, true));
                else if (t == typeof(DateTime))
                    p.SetValue(record, DateTime.TryParseExact((string)v, DateFormat, CultureInfo.InvariantCulture,
                        DateTimeStyles.AssumeUniversal | DateTimeStyles.AdjustToUniversal, out var d) ? d : default(DateTime));
                else if (t == typeof(string[])) p.SetValue(record, ((List<object>)v).Select(x => x.ToString()).ToArray());
                else if (t == typeof(Dictionary<string, string>)) p.SetValue(record, ((Dictionary<string, object>)v).ToDictionary(x => x.Key, x => x.Value.ToString()));
                else p.SetValue(record, Convert.ChangeType(v, t, CultureInfo.InvariantCulture));
            }
            return record;
        }
    }

    /// <summary>The disk of a raw VDI export: a dynamic VHD, 2 MiB blocks, every sector of a written block present.</summary>
    internal static class Vhd
    {
        public const int Block = 2 << 20;
        const long DataStart = 1536;

        static int Entries(long size) => (int)((size + Block - 1) / Block);
        static long BatBytes(long size) => (Entries(size) * 4L + 511) / 512 * 512;

        /// <summary>The blocks to write: those holding data or, against a base disk, those that differ from it.</summary>
        public static List<int> Blocks(string file, long size, string baseFile)
        {
            var list = new List<int>();
            var a = new byte[Block];
            var b = new byte[Block];
            using (var f = File.OpenRead(file))
            using (var fb = baseFile == null ? null : File.OpenRead(baseFile))
                for (int i = 0; i < Entries(size); i++)
                {
                    Io.ReadAt(f, (long)i * Block, a, (int)Math.Min(Block, size - (long)i * Block));
                    if (fb == null ? !Io.IsZero(a, Block) : !a.SequenceEqual(Read(fb, i, b, size))) list.Add(i);
                }
            return list;
        }

        static byte[] Read(FileStream f, int block, byte[] buffer, long size)
        {
            Io.ReadAt(f, (long)block * Block, buffer, (int)Math.Max(0, Math.Min(Block, Math.Min(size, f.Length) - (long)block * Block)));
            return buffer;
        }

        public static long Length(long size, int blocks) => DataStart + BatBytes(size) + blocks * (512L + Block) + 512;

        public static void Write(Stream o, string file, long size, List<int> blocks, Action<double> progress)
        {
            var footer = Footer(size);
            o.Write(footer, 0, 512);
            var header = new byte[1024];
            Ascii(header, 0, "cxsparse");
            Be(header, 8, 8, ulong.MaxValue);
            Be(header, 16, 8, (ulong)DataStart);
            Be(header, 24, 4, 0x10000);
            Be(header, 28, 4, (ulong)Entries(size));
            Be(header, 32, 4, Block);
            Be(header, 36, 4, Checksum(header));
            o.Write(header, 0, 1024);
            var bat = Enumerable.Repeat((byte)0xFF, (int)BatBytes(size)).ToArray();
            for (int k = 0; k < blocks.Count; k++)
                Be(bat, blocks[k] * 4, 4, (ulong)((DataStart + BatBytes(size) + k * (512L + Block)) / 512));
            o.Write(bat, 0, bat.Length);
            var bitmap = Enumerable.Repeat((byte)0xFF, 512).ToArray();
            var data = new byte[Block];
            using (var f = File.OpenRead(file))
                for (int k = 0; k < blocks.Count; k++)
                {
                    Read(f, blocks[k], data, size);
                    o.Write(bitmap, 0, 512);
                    o.Write(data, 0, Block);
                    progress((k + 1.0) / blocks.Count);
                }
            o.Write(footer, 0, 512);
        }

        /// <summary>Writes a VHD's present sectors into a disk; the sectors it leaves out keep their bytes.</summary>
        public static void Apply(Stream body, FileStream disk, Action<double> progress)
        {
            var input = new Counted(body);
            var footer = new byte[512];
            Io.ReadFully(input, footer, 512);
            if (Encoding.ASCII.GetString(footer, 0, 8) != "conectix" || Get(footer, 60, 4) != 3)
            {
                // A fixed VHD: the sectors, then the footer (past the disk's end, so not written).
                disk.Position = 0;
                disk.Write(footer, 0, (int)Math.Min(512, disk.Length));
                var buffer = new byte[1 << 16];
                int n;
                while ((n = input.Read(buffer, 0, buffer.Length)) > 0)
                    if (disk.Position < disk.Length) disk.Write(buffer, 0, (int)Math.Min(n, disk.Length - disk.Position));
                return;
            }
            var header = new byte[1024];
            Io.ReadFully(input, header, 1024);
            long table = (long)Get(header, 16, 8);
            int entries = (int)Get(header, 28, 4), blockSize = (int)Get(header, 32, 4);
            int bitmapBytes = (blockSize / 512 / 8 + 511) / 512 * 512;
            input.SkipTo(table);
            var bat = new byte[entries * 4];
            Io.ReadFully(input, bat, bat.Length);
            var present = Enumerable.Range(0, entries).Where(i => Get(bat, i * 4, 4) != 0xFFFFFFFF).OrderBy(i => Get(bat, i * 4, 4)).ToList();
            var bitmap = new byte[bitmapBytes];
            var data = new byte[blockSize];
            int done = 0;
            foreach (int i in present)
            {
                input.SkipTo((long)Get(bat, i * 4, 4) * 512);
                Io.ReadFully(input, bitmap, bitmapBytes);
                Io.ReadFully(input, data, blockSize);
                for (int s = 0; s < blockSize / 512; s++)
                {
                    long at = (long)i * blockSize + s * 512L;
                    if ((bitmap[s / 8] & (0x80 >> (s % 8))) == 0 || at >= disk.Length) continue;
                    disk.Position = at;
                    disk.Write(data, s * 512, (int)Math.Min(512, disk.Length - at));
                }
                progress(++done / (double)present.Count);
            }
        }

        static byte[] Footer(long size)
        {
            var f = new byte[512];
            Ascii(f, 0, "conectix");
            Be(f, 8, 4, 2);
            Be(f, 12, 4, 0x10000);
            Be(f, 16, 8, 512);
            Be(f, 24, 4, (ulong)(DateTime.UtcNow - new DateTime(2000, 1, 1)).TotalSeconds);
            Ascii(f, 28, "tap ");
            Be(f, 32, 4, 0x10000);
            Ascii(f, 36, "Wi2k");
            Be(f, 40, 8, (ulong)size);
            Be(f, 48, 8, (ulong)size);
            Geometry(size, out int cylinders, out int heads, out int sectors);
            Be(f, 56, 2, (ulong)cylinders);
            f[58] = (byte)heads;
            f[59] = (byte)sectors;
            Be(f, 60, 4, 3);
            Guid.NewGuid().ToByteArray().CopyTo(f, 68);
            Be(f, 64, 4, Checksum(f));
            return f;
        }

        /// <summary>The CHS geometry that the VHD format asks for a disk of this size.</summary>
        static void Geometry(long size, out int cylinders, out int heads, out int sectors)
        {
            long total = Math.Min(size / 512, 65535L * 16 * 255);
            long cth;
            if (total >= 65535L * 16 * 63) { sectors = 255; heads = 16; cth = total / sectors; }
            else
            {
                sectors = 17;
                cth = total / sectors;
                heads = (int)Math.Max(4, (cth + 1023) / 1024);
                if (cth >= heads * 1024L || heads > 16) { sectors = 31; heads = 16; cth = total / sectors; }
                if (cth >= heads * 1024L) { sectors = 63; heads = 16; cth = total / sectors; }
            }
            cylinders = (int)(cth / heads);
        }

        static ulong Checksum(byte[] b) => ~(uint)b.Sum(x => (long)x) & 0xFFFFFFFF;
        static void Ascii(byte[] b, int at, string s) => Encoding.ASCII.GetBytes(s, 0, s.Length, b, at);

        static void Be(byte[] b, int at, int width, ulong value)
        {
            for (int i = width - 1; i >= 0; i--, value >>= 8) b[at + i] = (byte)value;
        }

        static ulong Get(byte[] b, int at, int width)
        {
            ulong v = 0;
            for (int i = 0; i < width; i++) v = v << 8 | b[at + i];
            return v;
        }

        /// <summary>A forward-only stream that knows its position, so that a VHD can be read as it arrives.</summary>
        class Counted : Stream
        {
            readonly Stream _inner;
            long _position;
            public Counted(Stream inner) { _inner = inner; }

            public void SkipTo(long position)
            {
                var skip = new byte[65536];
                while (_position < position) Io.ReadFully(this, skip, (int)Math.Min(skip.Length, position - _position));
            }

            public override int Read(byte[] buffer, int offset, int count)
            {
                int n = _inner.Read(buffer, offset, count);
                _position += Math.Max(0, n);
                return n;
            }

            public override bool CanRead => true;
            public override bool CanSeek => false;
            public override bool CanWrite => false;
            public override long Length => throw new NotSupportedException();
            public override long Position { get => _position; set => throw new NotSupportedException(); }
            public override void Flush() { }
            public override long Seek(long offset, SeekOrigin origin) => throw new NotSupportedException();
            public override void SetLength(long value) => throw new NotSupportedException();
            public override void Write(byte[] buffer, int offset, int count) => throw new NotSupportedException();
        }
    }
}
