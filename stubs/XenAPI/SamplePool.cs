// Stand-in for a XenServer pool: the sample pools that the simulated pool root starts with (Pool.cs),
// made in code at first use. Written from the callers, not from the SDK.
//   localhost:8580  "Sample Pool", host xs-sample-1: VMs "Debian Small" (running; an 8 MiB disk with an MBR
//                   partition table and a FAT16 file system holding README.TXT, an empty CD drive),
//                   "Web Server" (halted; two disks, two networks) and "Build Agent" (suspended; one disk),
//                   a control domain, a template, the SR "Local storage", two networks.
//   localhost:8581  "Replica Pool", host xs-sample-2: the same SR and networks, no VMs (a destination for
//                   migration and replication).
// Both: user root, password xenstub.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;

namespace XenAPI
{
    /// <summary>
    /// Builds the simulated pools' starting state on disk. Create lays out one folder per pool.
    /// Make fills a PoolState with a host and its two CPUs, a storage repository attached through a
    /// PBD, two networks with a management PIF on the first, the pool record, a control domain and
    /// a template, then saves it with Pools.Save. AddVM, used only for the first pool, does three
    /// things. It makes a VDI for each size in diskMiB and writes the bytes from its content
    /// callback into that VDI's file, cut at the virtual size. It adds VBDs, an optional empty CD
    /// and one VIF per network. It sets the power state, taking running VMs through PoolState.Power
    /// from Halted. PatternDisk and FatDisk supply disk bytes, and Le writes little-endian
    /// integers.
    /// </summary>
    internal static class SamplePool
    {
        const int MiB = 1 << 20;

        public static void Create(string root)
        {
            Make(Path.Combine(root, "localhost_8580"), "Sample Pool", "xs-sample-1", true);
            Make(Path.Combine(root, "localhost_8581"), "Replica Pool", "xs-sample-2", false);
        }

        static void Make(string folder, string poolName, string hostName, bool withVMs)
        {
            Directory.CreateDirectory(Path.Combine(folder, "disks"));
            var st = new PoolState { Folder = folder, User = "root", Password = "xenstub" };
            var host = st.Add(new Host
            {
                name_label = hostName, name_description = "Simulated host", hostname = hostName, address = "localhost", edition = "free",
                software_version = new Dictionary<string, string>
                {
                    ["product_brand"] = "XenServer", ["product_version"] = "8.0.0", ["date"] = "2019-06-01", ["build_number"] = "stub",
                    ["xapi"] = "1.20", ["xs:main"] = "Base Pack, version 8.0.0",
                },
                cpu_info = new Dictionary<string, string> { ["cpu_count"] = "2", ["vendor"] = "GenuineIntel", ["modelname"] = "Simulated CPU @ 2.40GHz" },
            });
            for (int i = 0; i < 2; i++)
                st.Add(new Host_cpu { host = host, number = i, vendor = "GenuineIntel", modelname = "Simulated CPU @ 2.40GHz", speed = 2400 });
            var sr = st.Add(new SR { name_label = "Local storage", type = "ext", content_type = "user", physical_size = 64L * 1024 * MiB });
            st.Add(new PBD { host = host, SR = sr, currently_attached = true, device_config = new Dictionary<string, string> { ["device"] = "/dev/sda3" } });
            var lan = st.Add(new Network { name_label = "Pool-wide network associated with eth0", bridge = "xenbr0" });
            var internalNet = st.Add(new Network { name_label = "Internal network", name_description = "Private network between VMs", bridge = "xapi1" });
            st.Add(new PIF { device = "eth0", network = lan, host = host, MAC = "02:00:00:00:00:01", IP = "127.0.0.1", management = true, currently_attached = true });
            st.Add(new Pool { name_label = poolName, master = host, default_SR = sr });
            st.Add(new VM { name_label = "Control domain on host: " + hostName, is_control_domain = true, power_state = vm_power_state.Running, resident_on = host });
            st.Add(new VM { name_label = "Other install media", name_description = "Template for VMs installed from media", is_a_template = true });
            if (withVMs)
            {
                AddVM(st, "Debian Small", "Small VM whose disk holds a FAT file system", vm_power_state.Running, sr, new[] { lan }, new[] { 8 }, true, (name, i) => FatDisk(name));
                AddVM(st, "Web Server", "Two disks, two networks", vm_power_state.Halted, sr, new[] { lan, internalNet }, new[] { 4, 2 }, false, PatternDisk);
                AddVM(st, "Build Agent", "Suspended VM", vm_power_state.Suspended, sr, new[] { lan }, new[] { 4 }, false, PatternDisk);
            }
            Pools.Save(st);
        }

        static void AddVM(PoolState st, string name, string description, vm_power_state state, XenRef<SR> sr, XenRef<Network>[] networks,
            int[] diskMiB, bool cdDrive, Func<string, int, byte[]> content)
        {
            var vm = st.Add(new VM { name_label = name, name_description = description });
            for (int i = 0; i < diskMiB.Length; i++)
            {
                var vdi = new VDI { name_label = name + " disk " + i, SR = sr, virtual_size = diskMiB[i] * (long)MiB, physical_utilisation = diskMiB[i] * (long)MiB };
                var vdiRef = st.CreateVdi(vdi);
                var bytes = content(name, i);
                using (var f = new FileStream(st.DiskPath(vdi), FileMode.Open)) f.Write(bytes, 0, Math.Min(bytes.Length, (int)vdi.virtual_size));
                st.Add(new VBD { VM = vm, VDI = vdiRef, userdevice = i.ToString(), device = "xvd" + (char)('a' + i), bootable = i == 0, type = vbd_type.Disk, mode = vbd_mode.RW });
            }
            if (cdDrive)
                st.Add(new VBD { VM = vm, VDI = null, userdevice = "3", device = "xvdd", type = vbd_type.CD, mode = vbd_mode.RO, empty = true });
            for (int i = 0; i < networks.Length; i++)
                st.Add(new VIF { VM = vm, network = networks[i], device = i.ToString(), MAC = "02:00:00:" + Math.Abs(name.GetHashCode() % 256).ToString("x2") + ":00:" + (i + 2).ToString("x2") });
            if (state == vm_power_state.Running) st.Power(vm, state, vm_power_state.Halted);
            else st.Get<VM>(vm).power_state = state;
        }

        /// <summary>Text in the first 64 KiB of every other MiB, the rest zeros.</summary>
        static byte[] PatternDisk(string name, int disk)
        {
            var bytes = new byte[3 * MiB];
            for (int mib = 0; mib < 3; mib += 2)
            {
                var line = Encoding.ASCII.GetBytes($"Sample disk {disk} of {name}, MiB {mib}.\n");
                for (int at = mib * MiB; at + line.Length <= mib * MiB + 65536; at += line.Length) line.CopyTo(bytes, at);
            }
            return bytes;
        }

        /// <summary>An 8 MiB disk: an MBR with one partition from 1 MiB on, formatted FAT16, holding README.TXT.</summary>
        static byte[] FatDisk(string name)
        {
            const int start = 2048, sectors = 8 * MiB / 512 - start, rootSectors = 32, reserved = 1;
            var disk = new byte[8 * MiB];
            var text = Encoding.ASCII.GetBytes($"This is the disk of the sample VM \"{name}\".\r\nIt holds an MBR partition table and a FAT16 file system.\r\n");
            disk[446] = 0x80;
            disk[446 + 4] = 0x06;
            Le(disk, 446 + 8, 4, start);
            Le(disk, 446 + 12, 4, sectors);
            disk[510] = 0x55;
            disk[511] = 0xAA;

            int fatSectors = 1;
            while (fatSectors * 256 < (sectors - reserved - rootSectors - 2 * fatSectors) + 2) fatSectors++;
            int b = start * 512;
            new byte[] { 0xEB, 0x3C, 0x90 }.CopyTo(disk, b);
            Encoding.ASCII.GetBytes("MSWIN4.1").CopyTo(disk, b + 3);
            Le(disk, b + 11, 2, 512);
            disk[b + 13] = 1;
            Le(disk, b + 14, 2, reserved);
            disk[b + 16] = 2;
            Le(disk, b + 17, 2, rootSectors * 16);
            Le(disk, b + 19, 2, sectors);
            disk[b + 21] = 0xF8;
            Le(disk, b + 22, 2, fatSectors);
            Le(disk, b + 24, 2, 63);
            Le(disk, b + 26, 2, 255);
            Le(disk, b + 28, 4, start);
            disk[b + 36] = 0x80;
            disk[b + 38] = 0x29;
            Le(disk, b + 39, 4, 0x5A3B1C2D);
            Encoding.ASCII.GetBytes("SAMPLE     FAT16   ").CopyTo(disk, b + 43);
            disk[b + 510] = 0x55;
            disk[b + 511] = 0xAA;

            int clusters = (text.Length + 511) / 512;
            for (int fat = 0; fat < 2; fat++)
            {
                int f = b + (reserved + fat * fatSectors) * 512;
                Le(disk, f, 2, 0xFFF8);
                Le(disk, f + 2, 2, 0xFFFF);
                for (int c = 2; c < 2 + clusters; c++) Le(disk, f + c * 2, 2, c == 1 + clusters ? 0xFFFF : c + 1);
            }
            int root = b + (reserved + 2 * fatSectors) * 512;
            Encoding.ASCII.GetBytes("SAMPLE     ").CopyTo(disk, root);
            disk[root + 11] = 0x08;
            Encoding.ASCII.GetBytes("README  TXT").CopyTo(disk, root + 32);
            disk[root + 32 + 11] = 0x20;
            int date = (2024 - 1980) << 9 | 1 << 5 | 1, time = 12 << 11;
            foreach (int at in new[] { 14, 22 }) { Le(disk, root + 32 + at, 2, time); Le(disk, root + 32 + at + 2, 2, date); }
            Le(disk, root + 32 + 18, 2, date);
            Le(disk, root + 32 + 26, 2, 2);
            Le(disk, root + 32 + 28, 4, text.Length);
            text.CopyTo(disk, root + rootSectors * 512);
            return disk;
        }

        static void Le(byte[] b, int at, int width, long value)
        {
            for (int i = 0; i < width; i++, value >>= 8) b[at + i] = (byte)value;
        }
    }
}
