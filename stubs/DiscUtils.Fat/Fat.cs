// Stand-in for DiscUtils.Fat (the package is not served), written from the extract wizard's calls and the
// FAT format's public description: FileSystemManager.DetectFileSystems finds a FAT12, FAT16 or FAT32 volume
// through the factory below, and FatFileSystem lists its folders and files (short and long names) and reads
// files through their cluster chains. Read only.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using DiscUtils.StandIn;
using DiscUtils.Streams;
using DiscUtils.Vfs;

namespace DiscUtils.Fat
{
    [VfsFileSystemFactory]
    public sealed class FileSystemFactory : VfsFileSystemFactory
    {
        public override FileSystemInfo[] Detect(Stream stream, VolumeInfo volumeInfo) => FatFileSystem.Detect(stream)
            ? new FileSystemInfo[] { new VfsFileSystemInfo("FAT", "Microsoft FAT", (s, v, p) => new FatFileSystem(s)) }
            : new FileSystemInfo[0];
    }

    /// <summary>
    /// This class derives from the read-only base, so it can only list and read. The DiscUtils
    /// FatFileSystem can also create, write and delete files and folders.
    /// </summary>
    public sealed class FatFileSystem : ReadOnlyDiscFileSystem
    {
        private readonly Stream _data;
        private readonly int _bytesPerSector, _clusterBytes, _bits;
        private readonly long _firstDataSector, _rootSector, _totalSectors;
        private readonly int _rootEntries;
        private readonly uint _rootCluster, _clusterCount;
        private readonly byte[] _fat;
        private readonly string _label;

        private sealed class Entry
        {
            public string Name, ShortName;
            public FileAttributes Attributes;
            public uint FirstCluster;
            public long Length;
            public DateTime Created, Accessed, Written;
            public bool IsDirectory => Attributes.HasFlag(FileAttributes.Directory);
        }

        public static bool Detect(Stream stream)
        {
            if (stream.Length < 512) return false;
            var b = new byte[512];
            stream.Position = 0;
            if (stream.Read(b, 0, 512) < 512 || b[510] != 0x55 || b[511] != 0xAA) return false;
            int bps = BitConverter.ToUInt16(b, 11), spc = b[13];
            return (bps == 512 || bps == 1024 || bps == 2048 || bps == 4096) && spc > 0 && (spc & (spc - 1)) == 0 && b[16] > 0
                && (Encoding.ASCII.GetString(b, 54, 3) == "FAT" || Encoding.ASCII.GetString(b, 82, 5) == "FAT32");
        }

        public FatFileSystem(Stream data)
        {
            _data = data;
            var b = Read(0, 512);
            _bytesPerSector = BitConverter.ToUInt16(b, 11);
            _clusterBytes = b[13] * _bytesPerSector;
            int reserved = BitConverter.ToUInt16(b, 14), fats = b[16];
            _rootEntries = BitConverter.ToUInt16(b, 17);
            _totalSectors = BitConverter.ToUInt16(b, 19) != 0 ? BitConverter.ToUInt16(b, 19) : BitConverter.ToUInt32(b, 32);
            long fatSectors = BitConverter.ToUInt16(b, 22) != 0 ? BitConverter.ToUInt16(b, 22) : BitConverter.ToUInt32(b, 36);
            _rootSector = reserved + fats * fatSectors;
            _firstDataSector = _rootSector + (_rootEntries * 32 + _bytesPerSector - 1) / _bytesPerSector;
            _clusterCount = (uint)((_totalSectors - _firstDataSector) / b[13]);
            _bits = _clusterCount < 4085 ? 12 : _clusterCount < 65525 ? 16 : 32;
            _rootCluster = _bits == 32 ? BitConverter.ToUInt32(b, 44) : 0;
            _label = Encoding.ASCII.GetString(b, _bits == 32 ? 71 : 43, 11).Trim();
            _fat = Read(reserved * (long)_bytesPerSector, (int)(fatSectors * _bytesPerSector));
        }

        private byte[] Read(long at, int count)
        {
            var b = new byte[count];
            _data.Position = at;
            int done = 0, n;
            while (done < count && (n = _data.Read(b, done, count - done)) > 0) done += n;
            return b;
        }

        private uint Next(uint cluster)
        {
            switch (_bits)
            {
                case 12:
                    int v = BitConverter.ToUInt16(_fat, (int)(cluster + cluster / 2));
                    v = (cluster & 1) != 0 ? v >> 4 : v & 0xFFF;
                    return v >= 0xFF8 ? uint.MaxValue : (uint)v;
                case 16:
                    uint w = BitConverter.ToUInt16(_fat, (int)cluster * 2);
                    return w >= 0xFFF8 ? uint.MaxValue : w;
                default:
                    uint d = BitConverter.ToUInt32(_fat, (int)cluster * 4) & 0x0FFFFFFF;
                    return d >= 0x0FFFFFF8 ? uint.MaxValue : d;
            }
        }

        private List<uint> Chain(uint first)
        {
            var chain = new List<uint>();
            for (uint c = first; c >= 2 && c < _clusterCount + 2 && chain.Count <= _clusterCount; c = Next(c)) chain.Add(c);
            return chain;
        }

        private long ClusterOffset(uint cluster) => (_firstDataSector * _bytesPerSector) + (long)(cluster - 2) * _clusterBytes;

        private List<Entry> ReadDirectory(uint firstCluster)
        {
            byte[] raw = firstCluster == 0 && _bits != 32 ? Read(_rootSector * _bytesPerSector, _rootEntries * 32)
                : Chain(firstCluster == 0 ? _rootCluster : firstCluster).SelectMany(c => Read(ClusterOffset(c), _clusterBytes)).ToArray();
            var entries = new List<Entry>();
            var longName = new SortedDictionary<int, string>();
            for (int at = 0; at + 32 <= raw.Length && raw[at] != 0; at += 32)
            {
                byte attr = raw[at + 11];
                if (raw[at] == 0xE5) { longName.Clear(); continue; }
                if (attr == 0x0F)
                {
                    var chars = new byte[26];
                    Array.Copy(raw, at + 1, chars, 0, 10);
                    Array.Copy(raw, at + 14, chars, 10, 12);
                    Array.Copy(raw, at + 28, chars, 22, 4);
                    longName[raw[at] & 0x1F] = Encoding.Unicode.GetString(chars);
                    continue;
                }
                string name = Encoding.ASCII.GetString(raw, at, 8).TrimEnd(), ext = Encoding.ASCII.GetString(raw, at + 8, 3).TrimEnd();
                if (raw[at] == 0x05) name = "\u00E5" + name.Substring(1);
                if ((raw[at + 12] & 0x08) != 0) name = name.ToLowerInvariant();
                if ((raw[at + 12] & 0x10) != 0) ext = ext.ToLowerInvariant();
                string shortName = ext.Length > 0 ? name + "." + ext : name;
                string full = longName.Count > 0 ? string.Concat(longName.Values).Split('\0')[0] : shortName;
                longName.Clear();
                if ((attr & 0x08) != 0 || shortName == "." || shortName == "..") continue;
                entries.Add(new Entry
                {
                    Name = full, ShortName = shortName, Attributes = (FileAttributes)(attr & 0x37),
                    FirstCluster = (uint)(BitConverter.ToUInt16(raw, at + 20) << 16 | BitConverter.ToUInt16(raw, at + 26)),
                    Length = BitConverter.ToUInt32(raw, at + 28),
                    Created = Time(BitConverter.ToUInt16(raw, at + 16), BitConverter.ToUInt16(raw, at + 14)),
                    Accessed = Time(BitConverter.ToUInt16(raw, at + 18), 0),
                    Written = Time(BitConverter.ToUInt16(raw, at + 24), BitConverter.ToUInt16(raw, at + 22)),
                });
            }
            return entries;
        }

        private static DateTime Time(int date, int time)
        {
            if (date == 0) return new DateTime(1980, 1, 1, 0, 0, 0, DateTimeKind.Utc);
            try { return new DateTime(1980 + (date >> 9), (date >> 5) & 15, date & 31, time >> 11, (time >> 5) & 63, (time & 31) * 2, DateTimeKind.Local).ToUniversalTime(); }
            catch (ArgumentException) { return new DateTime(1980, 1, 1, 0, 0, 0, DateTimeKind.Utc); }
        }

        private static string[] Parts(string path) => (path ?? "").Split(new[] { '\\', '/' }, StringSplitOptions.RemoveEmptyEntries);

        /// <summary>The entry at the path; null for the root, FileNotFoundException where there is none.</summary>
        private Entry Find(string path)
        {
            Entry entry = null;
            foreach (string part in Parts(path))
            {
                if (entry != null && !entry.IsDirectory) throw new FileNotFoundException("No such file or folder", path);
                entry = ReadDirectory(entry?.FirstCluster ?? 0).FirstOrDefault(e => string.Equals(e.Name, part, StringComparison.OrdinalIgnoreCase)
                    || string.Equals(e.ShortName, part, StringComparison.OrdinalIgnoreCase)) ?? throw new FileNotFoundException("No such file or folder", path);
            }
            return entry;
        }

        private Entry TryFind(string path)
        {
            try { return Find(path); }
            catch (FileNotFoundException) { return null; }
        }

        private IEnumerable<string> List(string path, string pattern, SearchOption option, bool dirs, bool files)
        {
            var entry = Find(path);
            if (entry != null && !entry.IsDirectory) throw new DirectoryNotFoundException(path);
            var match = pattern == null || pattern == "*" || pattern == "*.*" ? null
                : new Regex("^" + Regex.Escape(pattern).Replace("\\*", ".*").Replace("\\?", ".") + "$", RegexOptions.IgnoreCase);
            string prefix = string.Join("\\", Parts(path));
            foreach (var e in ReadDirectory(entry?.FirstCluster ?? 0))
            {
                string full = prefix.Length > 0 ? prefix + "\\" + e.Name : e.Name;
                if ((e.IsDirectory ? dirs : files) && (match == null || match.IsMatch(e.Name))) yield return full;
                if (e.IsDirectory && option == SearchOption.AllDirectories)
                    foreach (string sub in List(full, pattern, option, dirs, files)) yield return sub;
            }
        }

        public override string FriendlyName => "Microsoft FAT";
        public override string VolumeLabel => _label;
        public override bool DirectoryExists(string path) => Parts(path).Length == 0 || TryFind(path)?.IsDirectory == true;
        public override bool FileExists(string path) => TryFind(path)?.IsDirectory == false;
        public override string[] GetDirectories(string path, string searchPattern, SearchOption searchOption) => List(path, searchPattern, searchOption, true, false).ToArray();
        public override string[] GetFiles(string path, string searchPattern, SearchOption searchOption) => List(path, searchPattern, searchOption, false, true).ToArray();
        public override string[] GetFileSystemEntries(string path) => List(path, null, SearchOption.TopDirectoryOnly, true, true).ToArray();
        public override string[] GetFileSystemEntries(string path, string searchPattern) => List(path, searchPattern, SearchOption.TopDirectoryOnly, true, true).ToArray();
        public override FileAttributes GetAttributes(string path) => Find(path)?.Attributes ?? FileAttributes.Directory;
        public override DateTime GetCreationTimeUtc(string path) => Find(path)?.Created ?? new DateTime(1980, 1, 1, 0, 0, 0, DateTimeKind.Utc);
        public override DateTime GetLastAccessTimeUtc(string path) => Find(path)?.Accessed ?? new DateTime(1980, 1, 1, 0, 0, 0, DateTimeKind.Utc);
        public override DateTime GetLastWriteTimeUtc(string path) => Find(path)?.Written ?? new DateTime(1980, 1, 1, 0, 0, 0, DateTimeKind.Utc);
        public override long GetFileLength(string path) => Find(path)?.Length ?? 0;
        public override long Size => _totalSectors * _bytesPerSector;
        public override long UsedSpace => Enumerable.Range(2, (int)_clusterCount).LongCount(c => Next((uint)c) != 0) * _clusterBytes;
        public override long AvailableSpace => _clusterCount * (long)_clusterBytes - UsedSpace;

        public override SparseStream OpenFile(string path, FileMode mode, FileAccess access)
        {
            // Any mode other than Open or OpenOrCreate, or any access other than Read, throws
            // here. The DiscUtils class would instead open the file for writing or create it.
            if (mode != FileMode.Open && mode != FileMode.OpenOrCreate || access != FileAccess.Read) throw new UnauthorizedAccessException("The FAT file system is read only.");
            var entry = Find(path);
            if (entry == null || entry.IsDirectory) throw new FileNotFoundException("No such file", path);
            return new ChainStream(this, Chain(entry.FirstCluster), entry.Length);
        }

        /// <summary>A file's bytes through its cluster chain.</summary>
        private sealed class ChainStream : BlockMappedStream
        {
            private readonly FatFileSystem _fs;
            private readonly List<uint> _clusters;

            public ChainStream(FatFileSystem fs, List<uint> clusters, long length)
                : base(fs._clusterBytes, Math.Min(length, (long)clusters.Count * fs._clusterBytes))
            {
                _fs = fs;
                _clusters = clusters;
            }

            protected override Stream Locate(long block, out long start)
            {
                start = _fs.ClusterOffset(_clusters[(int)block]);
                return _fs._data;
            }

            public override IEnumerable<StreamExtent> Extents => new[] { new StreamExtent(0, Length) };
        }
    }
}
