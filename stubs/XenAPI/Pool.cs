// Stand-in for the XenServer pool behind the SDK: a simulated pool kept in a folder, so that every program
// on the machine (separate processes) sees the same pool. Written from the callers, not from the SDK.
//
// Layout: the root folder is named by the environment variable XENAPI_STUB_POOL, else by the appSetting
// "XenAPIStubPool", else <LocalApplicationData>/XenAPIStub. It holds one folder per pool master, named
// "<host>_<port>" (host name in lower case, as the Session is given it): pool.json (every object by its
// opaque reference, the pool's user and password, the open sessions), pool.lock (a file lock guards
// pool.json against concurrent writers) and disks/<vdi uuid>.img (the bytes of each VDI). A host:port
// without a folder is unreachable. When the root holds no pool, the sample pools are made (SamplePool.cs).
// The roots in use are listed in <temp>/xenapi-stub-roots.txt, so that a host's listener (Http.cs) finds the
// pool of a request's session even when the listening process was given another root.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Configuration;
using System.IO;
using System.Linq;
using System.Threading;
using Newtonsoft.Json;
using Newtonsoft.Json.Converters;
using Newtonsoft.Json.Linq;

// The xe stand-in (stubs/Xe) acts on the pools as the host's own xe does, without a session.
[assembly: System.Runtime.CompilerServices.InternalsVisibleTo("xe")]

namespace XenAPI
{
    internal static class Pools
    {
        static readonly object Gate = new object();

        internal static readonly JsonSerializer Json = JsonSerializer.Create(new JsonSerializerSettings
        {
            Converters = { new StringEnumConverter(), new XenRefConverter() },
            Formatting = Formatting.Indented,
            DateTimeZoneHandling = DateTimeZoneHandling.Utc,
        });

        public static string Root =>
            Environment.GetEnvironmentVariable("XENAPI_STUB_POOL") is string env && env != ""
                ? env
                : ConfigurationManager.AppSettings["XenAPIStubPool"] is string setting && setting != ""
                    ? setting
                    : Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "XenAPIStub");

        /// <summary>The folder of the pool whose master is host:port, or null when there is none.</summary>
        public static string Folder(string host, int port)
        {
            string root = Root;
            if (!HasPools(root))
                lock (Gate)
                {
                    Directory.CreateDirectory(root);
                    Locked(Path.Combine(root, "root.lock"), () =>
                    {
                        if (!HasPools(root)) SamplePool.Create(root);
                        return 0;
                    });
                }
            lock (Gate)
                if (Registered.Add(root) && !File.ReadLines(Roots).Contains(root)) File.AppendAllLines(Roots, new[] { root });
            string folder = Path.Combine(root, host.ToLowerInvariant() + "_" + port);
            return File.Exists(Path.Combine(folder, "pool.json")) ? folder : null;
        }

        /// <summary>Every pool root in use on the machine, so that the host's listener finds a session's pool whichever root its process has.</summary>
        static string Roots
        {
            get
            {
                string file = Path.Combine(Path.GetTempPath(), "xenapi-stub-roots.txt");
                if (!File.Exists(file)) File.AppendAllText(file, "");
                return file;
            }
        }

        static readonly HashSet<string> Registered = new HashSet<string>();

        /// <summary>The folder of host:port in the root (this process's first) that holds the session.</summary>
        public static string FolderOfSession(string host, int port, string session) =>
            new[] { Root }.Concat(File.ReadLines(Roots)).Distinct()
                .Select(r => Path.Combine(r, host.ToLowerInvariant() + "_" + port))
                .FirstOrDefault(f => File.Exists(Path.Combine(f, "pool.json")) && Run(f, false, st => st.Sessions.ContainsKey(session ?? "")));

        /// <summary>Every pool folder in the roots in use on the machine, this process's root first.</summary>
        public static IEnumerable<string> AllFolders() =>
            new[] { Root }.Concat(File.ReadLines(Roots)).Distinct().Where(Directory.Exists)
                .SelectMany(Directory.GetDirectories).Where(f => File.Exists(Path.Combine(f, "pool.json")));

        static bool HasPools(string root) => Directory.Exists(root) && Directory.GetDirectories(root).Any(d => File.Exists(Path.Combine(d, "pool.json")));

        /// <summary>The port of the pool on which a session is open (for calls given only a host name).</summary>
        public static int PortOfSession(string session)
        {
            foreach (string folder in Directory.GetDirectories(Root).Where(d => File.Exists(Path.Combine(d, "pool.json"))))
                if (Run(folder, false, st => st.Sessions.ContainsKey(session)))
                    return int.Parse(folder.Substring(folder.LastIndexOf('_') + 1));
            throw new Failure("SESSION_INVALID", session);
        }

        /// <summary>Loads the pool's state under its lock, runs f, and saves the state when f changes it.</summary>
        public static R Run<R>(string folder, bool write, Func<PoolState, R> f)
        {
            lock (Gate)
                return Locked(Path.Combine(folder, "pool.lock"), () =>
                {
                    var st = Load(folder);
                    R r = f(st);
                    if (write) Save(st);
                    return r;
                });
        }

        /// <summary>A lock between processes (fcntl through FileStream.Lock); Gate covers the threads of this one.</summary>
        static R Locked<R>(string lockFile, Func<R> f)
        {
            using (var fs = new FileStream(lockFile, FileMode.OpenOrCreate, FileAccess.ReadWrite, FileShare.ReadWrite))
            {
                while (true)
                {
                    try { fs.Lock(0, 1); break; }
                    catch (IOException) { Thread.Sleep(5); }
                }
                try { return f(); }
                finally { fs.Unlock(0, 1); }
            }
        }

        static PoolState Load(string folder)
        {
            var st = JObject.Parse(File.ReadAllText(Path.Combine(folder, "pool.json"))).ToObject<PoolState>(Json);
            st.Folder = folder;
            foreach (var table in st.Tables)
            {
                Type type = typeof(PoolState).Assembly.GetType("XenAPI." + table.Key);
                foreach (var item in table.Value)
                    st.Table(type)[item.Key] = item.Value.ToObject(type, Json);
            }
            st.Tables.Clear();
            st.Fixup();
            return st;
        }

        internal static void Save(PoolState st)
        {
            st.Tables = st.Objects.ToDictionary(t => t.Key, t => t.Value.ToDictionary(o => o.Key, o => JObject.FromObject(o.Value, Json)));
            Directory.CreateDirectory(Path.Combine(st.Folder, "disks"));
            string file = Path.Combine(st.Folder, "pool.json");
            using (var w = new StreamWriter(file + ".tmp"))
                Json.Serialize(w, st);
            File.Copy(file + ".tmp", file, true);
            File.Delete(file + ".tmp");
        }
    }

    /// <summary>Writes a XenRef as its opaque reference.</summary>
    internal class XenRefConverter : JsonConverter
    {
        public override bool CanConvert(Type t) => t.IsGenericType && t.GetGenericTypeDefinition() == typeof(XenRef<>);
        public override void WriteJson(JsonWriter w, object value, JsonSerializer s) => w.WriteValue(value?.ToString());
        public override object ReadJson(JsonReader r, Type t, object existing, JsonSerializer s) =>
            r.Value == null ? null : Activator.CreateInstance(t, (string)r.Value);
    }

    /// <summary>The state of one pool, as loaded for one call.</summary>
    internal class PoolState
    {
        public string User { get; set; }
        public string Password { get; set; }
        public Dictionary<string, string> Sessions { get; set; } = new Dictionary<string, string>();
        /// <summary>The objects as stored: class name, then opaque reference.</summary>
        [JsonProperty("Objects")]
        public Dictionary<string, Dictionary<string, JObject>> Tables { get; set; } = new Dictionary<string, Dictionary<string, JObject>>();

        [JsonIgnore] public string Folder;
        [JsonIgnore] public readonly Dictionary<string, Dictionary<string, object>> Objects = new Dictionary<string, Dictionary<string, object>>();

        public Dictionary<string, object> Table(Type t)
        {
            if (!Objects.TryGetValue(t.Name, out var table)) Objects[t.Name] = table = new Dictionary<string, object>();
            return table;
        }

        public T Get<T>(string opaqueRef) where T : XenObject<T>
        {
            if (opaqueRef != null && Table(typeof(T)).TryGetValue(opaqueRef, out var o)) return (T)o;
            throw new Failure("HANDLE_INVALID", typeof(T).Name, opaqueRef ?? "");
        }

        public IEnumerable<T> All<T>() where T : XenObject<T> => Table(typeof(T)).Values.Cast<T>();

        public Dictionary<XenRef<T>, T> Records<T>() where T : XenObject<T> => All<T>().ToDictionary(o => new XenRef<T>(o.opaque_ref), o => o);

        public List<XenRef<T>> Refs<T>() where T : XenObject<T> => All<T>().Select(o => new XenRef<T>(o.opaque_ref)).ToList();

        public XenRef<T> ByUuid<T>(string uuid) where T : XenObject<T> =>
            All<T>().Where(o => o.uuid == uuid).Select(o => new XenRef<T>(o.opaque_ref)).FirstOrDefault()
            ?? throw new Failure("UUID_INVALID", typeof(T).Name, uuid ?? "");

        public XenRef<T> Add<T>(T record) where T : XenObject<T>
        {
            record.opaque_ref = "OpaqueRef:" + Guid.NewGuid();
            if (string.IsNullOrEmpty(record.uuid) || All<T>().Any(o => o.uuid == record.uuid)) record.uuid = Guid.NewGuid().ToString();
            Table(typeof(T))[record.opaque_ref] = record;
            Fixup();
            return new XenRef<T>(record.opaque_ref);
        }

        public void Remove<T>(string opaqueRef) where T : XenObject<T>
        {
            Get<T>(opaqueRef);
            Table(typeof(T)).Remove(opaqueRef);
            Fixup();
        }

        /// <summary>A copy of a record with a new identity (a snapshot, an imported object).</summary>
        public T Copy<T>(T record) where T : XenObject<T>
        {
            var copy = JObject.FromObject(record, Pools.Json).ToObject<T>(Pools.Json);
            copy.uuid = null;
            return copy;
        }

        /// <summary>
        /// The pool stores each link once (a VBD names its VM); the lists on the other side (VM.VBDs) are
        /// worked out here, and a link to nothing reads as OpaqueRef:NULL, as the pool reports it.
        /// </summary>
        static readonly string[][] Links =
        {
            new[] { "VM", "VBDs", "VBD", "VM" }, new[] { "VM", "VIFs", "VIF", "VM" }, new[] { "VM", "snapshots", "VM", "snapshot_of" },
            new[] { "VDI", "VBDs", "VBD", "VDI" }, new[] { "VDI", "snapshots", "VDI", "snapshot_of" }, new[] { "SR", "VDIs", "VDI", "SR" },
            new[] { "SR", "PBDs", "PBD", "SR" }, new[] { "Host", "PBDs", "PBD", "host" }, new[] { "Host", "PIFs", "PIF", "host" },
            new[] { "Host", "resident_VMs", "VM", "resident_on" }, new[] { "Host", "host_CPUs", "Host_cpu", "host" },
            new[] { "Host", "patches", "Host_patch", "host" }, new[] { "Network", "VIFs", "VIF", "network" },
            new[] { "Network", "PIFs", "PIF", "network" }, new[] { "Pool_patch", "host_patches", "Host_patch", "pool_patch" },
        };

        public void Fixup()
        {
            foreach (var table in Objects)
                foreach (var o in table.Value)
                {
                    o.Value.GetType().GetProperty("opaque_ref").SetValue(o.Value, o.Key);
                    foreach (var p in o.Value.GetType().GetProperties().Where(p => p.CanWrite))
                    {
                        if (p.PropertyType.IsGenericType && p.PropertyType.GetGenericTypeDefinition() == typeof(XenRef<>) && p.GetValue(o.Value) == null)
                            p.SetValue(o.Value, Activator.CreateInstance(p.PropertyType, Helper.NullOpaqueRef));
                    }
                }
            foreach (var link in Links)
            {
                if (!Objects.TryGetValue(link[0], out var owners)) continue;
                Objects.TryGetValue(link[2], out var children);
                foreach (var owner in owners.Values)
                {
                    var list = (IList)Activator.CreateInstance(owner.GetType().GetProperty(link[1]).PropertyType);
                    foreach (var child in children?.Values ?? Enumerable.Empty<object>())
                    {
                        var r = child.GetType().GetProperty(link[3]).GetValue(child);
                        if (r?.ToString() == ((IXenObject)owner).opaque_ref) list.Add(Activator.CreateInstance(list.GetType().GetGenericArguments()[0], ((IXenObject)child).opaque_ref));
                    }
                    owner.GetType().GetProperty(link[1]).SetValue(owner, list);
                }
            }
        }

        public string DiskPath(VDI vdi) => Path.Combine(Folder, "disks", vdi.uuid + ".img");

        [JsonIgnore] public Host Master => Get<Host>(All<Pool>().First().master);

        public XenRef<Task> NewTask(string label, string description) =>
            Add(new Task { name_label = label, name_description = description, status = task_status_type.pending, created = DateTime.UtcNow });

        public XenRef<VDI> CreateVdi(VDI record)
        {
            var r = Add(record);
            using (var fs = new FileStream(DiskPath(record), FileMode.Create)) fs.SetLength(record.virtual_size);
            return r;
        }

        public XenRef<VDI> SnapshotVdi(string vdiRef)
        {
            var vdi = Get<VDI>(vdiRef);
            var snap = Copy(vdi);
            snap.is_a_snapshot = true;
            snap.snapshot_of = new XenRef<VDI>(vdiRef);
            snap.snapshot_time = DateTime.UtcNow;
            var r = Add(snap);
            File.Copy(DiskPath(vdi), DiskPath(snap));
            return r;
        }

        public XenRef<VM> SnapshotVm(string vmRef, string name, vm_power_state state)
        {
            var vm = Get<VM>(vmRef);
            var snap = Copy(vm);
            snap.name_label = name;
            snap.is_a_snapshot = snap.is_a_template = true;
            snap.snapshot_of = new XenRef<VM>(vmRef);
            snap.snapshot_time = DateTime.UtcNow;
            snap.power_state = state;
            snap.resident_on = null;
            var sref = Add(snap);
            foreach (var vbd in vm.VBDs.Select(r => Get<VBD>(r)).ToList())
            {
                var copy = Copy(vbd);
                copy.VM = sref;
                copy.currently_attached = false;
                if (vbd.type == vbd_type.Disk && !Helper.IsNullOrEmptyOpaqueRef(vbd.VDI)) copy.VDI = SnapshotVdi(vbd.VDI);
                Add(copy);
            }
            foreach (var vif in vm.VIFs.Select(r => Get<VIF>(r)).ToList())
            {
                var copy = Copy(vif);
                copy.VM = sref;
                copy.currently_attached = false;
                Add(copy);
            }
            return sref;
        }

        /// <summary>A power transition, refused as the pool refuses it when the VM is not in one of the states given.</summary>
        public void Power(string vmRef, vm_power_state to, params vm_power_state[] from)
        {
            var vm = Get<VM>(vmRef);
            if (vm.is_a_template && to != vm_power_state.Halted) throw new Failure("VM_IS_TEMPLATE", vmRef);
            if (!from.Contains(vm.power_state))
                throw new Failure("VM_BAD_POWER_STATE", vmRef, from[0].ToString().ToLowerInvariant(), vm.power_state.ToString().ToLowerInvariant());
            vm.power_state = to;
            bool attached = to == vm_power_state.Running || to == vm_power_state.Paused;
            vm.resident_on = attached ? new XenRef<Host>(Master.opaque_ref) : null;
            foreach (var vbd in vm.VBDs) Get<VBD>(vbd).currently_attached = attached;
            foreach (var vif in vm.VIFs) Get<VIF>(vif).currently_attached = attached;
        }
    }
}
