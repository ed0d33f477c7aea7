// Stand-in for DiscUtils.Vhd (the package is not served), written from the extract wizard's calls and the
// VHD format's public specification: VirtualDisk.GetDiskType("VHD", "dynamic") and
// VirtualDisk.CreateDisk("VHD", "dynamic", path, ...) make a dynamic VHD (footer, dynamic header, block
// allocation table, 2 MiB blocks each behind a full sector bitmap, footer copy at the end). Blocks are
// allocated when non-zero data is written to them; opening existing VHD files is not offered.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using DiscUtils.Internal;
using DiscUtils.StandIn;
using DiscUtils.Streams;

namespace DiscUtils.Vhd
{
    [VirtualDiskFactory("VHD", ".vhd")]
    public sealed class DiskFactory : VirtualDiskFactory
    {
        public override string[] Variants => new[] { "dynamic" };

        public override VirtualDiskTypeInfo GetDiskTypeInformation(string variant) => new VirtualDiskTypeInfo
        {
            Name = "VHD", Variant = variant, CanBeHardDisk = true, DeterministicGeometry = true, PreservesBiosGeometry = false,
            CalcGeometry = c => Geometry.FromCapacity(c),
        };

        public override VirtualDisk CreateDisk(FileLocator locator, string variant, string path, VirtualDiskParameters diskParameters)
        {
            if (variant != "dynamic") throw new NotSupportedException("Only dynamic VHD files can be created.");
            var file = locator.Open(path, FileMode.Create, FileAccess.ReadWrite, FileShare.None);
            return new Disk(file, diskParameters.Capacity, diskParameters.Geometry ?? Geometry.FromCapacity(diskParameters.Capacity));
        }

        public override DiskImageBuilder GetImageBuilder(string variant) => throw new NotSupportedException();
        public override VirtualDisk OpenDisk(string path, FileAccess access) => throw new NotSupportedException("Opening VHD files is not available in this build.");
        public override VirtualDisk OpenDisk(FileLocator locator, string path, FileAccess access) => OpenDisk(path, access);
        public override VirtualDiskLayer OpenDiskLayer(FileLocator locator, string path, FileAccess access) => throw new NotSupportedException();
    }

    /// <summary>A new dynamic VHD; its content is written through Content and the file is closed on Dispose.</summary>
    public sealed class Disk : VirtualDisk
    {
        private const int BlockSize = 2 << 20;
        private const long TableOffset = 1536;
        private readonly Stream _file;
        private readonly Geometry _geometry;
        private readonly BlockStream _content;

        internal Disk(Stream file, long capacity, Geometry geometry)
        {
            _file = file;
            _geometry = geometry;
            _content = new BlockStream(this, capacity);
            uint blocks = (uint)((capacity + BlockSize - 1) / BlockSize);
            var header = new byte[1024];
            Put(header, 0, "cxsparse");
            Put(header, 8, ulong.MaxValue);
            Put(header, 16, (ulong)TableOffset);
            Put(header, 24, 0x00010000u);
            Put(header, 28, blocks);
            Put(header, 32, (uint)BlockSize);
            Put(header, 36, Checksum(header));
            _file.Position = 512;
            _file.Write(header, 0, header.Length);
            var table = Enumerable.Repeat((byte)0xFF, (int)((blocks * 4 + 511) / 512 * 512)).ToArray();
            _file.Write(table, 0, table.Length);
            _content.Table = new uint[blocks];
            for (int i = 0; i < blocks; i++) _content.Table[i] = uint.MaxValue;
            _content.End = TableOffset + table.Length;
            WriteFooter();
        }

        public override long Capacity => _content.Length;
        public override Geometry Geometry => _geometry;
        public override VirtualDiskClass DiskClass => VirtualDiskClass.HardDisk;
        public override SparseStream Content => _content;
        public override IEnumerable<VirtualDiskLayer> Layers => new VirtualDiskLayer[0];
        public override VirtualDiskTypeInfo DiskTypeInfo => new DiskFactory().GetDiskTypeInformation("dynamic");
        public override VirtualDisk CreateDifferencingDisk(DiscFileSystem fileSystem, string path) => throw new NotSupportedException();
        public override VirtualDisk CreateDifferencingDisk(string path) => throw new NotSupportedException();

        /// <summary>The footer, at the start and after the last block.</summary>
        private void WriteFooter()
        {
            var f = new byte[512];
            Put(f, 0, "conectix");
            Put(f, 8, 2u);
            Put(f, 12, 0x00010000u);
            Put(f, 16, 512ul);
            Put(f, 24, (uint)(DateTime.UtcNow - new DateTime(2000, 1, 1, 0, 0, 0, DateTimeKind.Utc)).TotalSeconds);
            Put(f, 28, "dutl");
            Put(f, 32, 0x00060001u);
            Put(f, 36, "Wi2k");
            Put(f, 40, (ulong)Capacity);
            Put(f, 48, (ulong)Capacity);
            f[56] = (byte)(_geometry.Cylinders >> 8);
            f[57] = (byte)_geometry.Cylinders;
            f[58] = (byte)_geometry.HeadsPerCylinder;
            f[59] = (byte)_geometry.SectorsPerTrack;
            Put(f, 60, 3u);
            Guid.NewGuid().ToByteArray().CopyTo(f, 68);
            Put(f, 64, Checksum(f));
            _file.Position = 0;
            _file.Write(f, 0, 512);
            _file.Position = _content.End;
            _file.Write(f, 0, 512);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                WriteFooter();
                _file.Dispose();
            }
            base.Dispose(disposing);
        }

        private static uint Checksum(byte[] b) => ~(uint)b.Sum(x => (long)x);
        private static void Put(byte[] b, int at, string s) => System.Text.Encoding.ASCII.GetBytes(s).CopyTo(b, at);
        private static void Put(byte[] b, int at, uint v) { for (int i = 0; i < 4; i++) b[at + i] = (byte)(v >> (24 - 8 * i)); }
        private static void Put(byte[] b, int at, ulong v) { for (int i = 0; i < 8; i++) b[at + i] = (byte)(v >> (56 - 8 * i)); }

        /// <summary>The disk's bytes in its blocks: a block is allocated at the end of the file on its first non-zero write.</summary>
        private sealed class BlockStream : BlockMappedStream
        {
            private readonly Disk _disk;
            public uint[] Table;
            public long End;

            public BlockStream(Disk disk, long length) : base(BlockSize, length)
            {
                _disk = disk;
            }

            private long DataAt(long block) => (long)Table[block] * 512 + 512;

            public override IEnumerable<StreamExtent> Extents =>
                Enumerable.Range(0, Table.Length).Where(i => Table[i] != uint.MaxValue)
                    .Select(i => new StreamExtent((long)i * BlockSize, Math.Min(BlockSize, Length - (long)i * BlockSize))).ToList();

            protected override Stream Locate(long block, out long start)
            {
                bool allocated = Table[block] != uint.MaxValue;
                start = allocated ? DataAt(block) : 0;
                return allocated ? _disk._file : null;
            }

            public override void Write(byte[] buffer, int offset, int count)
            {
                if (Position + count > Length) throw new IOException("Write past the end of the disk.");
                int done = 0;
                while (done < count)
                {
                    long block = Position / BlockSize;
                    int within = (int)(Position % BlockSize);
                    int n = Math.Min(count - done, BlockSize - within);
                    if (Table[block] == uint.MaxValue)
                    {
                        bool zero = true;
                        for (int i = 0; i < n && zero; i++) zero = buffer[offset + done + i] == 0;
                        if (!zero) Allocate(block);
                    }
                    if (Table[block] != uint.MaxValue)
                    {
                        _disk._file.Position = DataAt(block) + within;
                        _disk._file.Write(buffer, offset + done, n);
                    }
                    done += n;
                    Position += n;
                }
            }

            /// <summary>A full bitmap (every sector present) and a zeroed block where the footer copy was.</summary>
            private void Allocate(long block)
            {
                Table[block] = (uint)(End / 512);
                _disk._file.Position = End;
                _disk._file.Write(Enumerable.Repeat((byte)0xFF, 512).ToArray(), 0, 512);
                _disk._file.Write(new byte[BlockSize], 0, BlockSize);
                End += 512 + BlockSize;
                var entry = new byte[4];
                Put(entry, 0, Table[block]);
                _disk._file.Position = TableOffset + block * 4;
                _disk._file.Write(entry, 0, 4);
            }

            public override bool CanWrite => true;
            public override void Flush() => _disk._file.Flush();
        }
    }
}
