// Stand-in for the XenServer .NET SDK's records and their static calls: only the members that the code in
// this repository calls, over the simulated pool of Pool.cs. Written from the callers, not from the SDK.
using System;
using System.Collections.Generic;
using System.Linq;

namespace XenAPI
{
    public class VM : XenObject<VM>
    {
        public string name_label { get; set; } = "";
        public string name_description { get; set; } = "";
        public vm_power_state power_state { get; set; } = vm_power_state.Halted;
        public bool is_a_template { get; set; }
        public bool is_a_snapshot { get; set; }
        public bool is_control_domain { get; set; }
        public XenRef<VM> snapshot_of { get; set; }
        public List<XenRef<VM>> snapshots { get; set; } = new List<XenRef<VM>>();
        public DateTime snapshot_time { get; set; }
        public string[] tags { get; set; } = new string[0];
        public Dictionary<string, string> other_config { get; set; } = new Dictionary<string, string>();
        public List<XenRef<VBD>> VBDs { get; set; } = new List<XenRef<VBD>>();
        public List<XenRef<VIF>> VIFs { get; set; } = new List<XenRef<VIF>>();
        public XenRef<Host> resident_on { get; set; }

        public static VM get_record(Session session, string _vm) => session.Get(st => st.Get<VM>(_vm));
        public static Dictionary<XenRef<VM>, VM> get_all_records(Session session) => session.Get(st => st.Records<VM>());
        public static XenRef<VM> get_by_uuid(Session session, string _uuid) => session.Get(st => st.ByUuid<VM>(_uuid));
        public static List<XenRef<VM>> get_by_name_label(Session session, string _label) =>
            session.Get(st => st.All<VM>().Where(v => v.name_label == _label).Select(v => new XenRef<VM>(v)).ToList());
        public static string get_uuid(Session session, string _vm) => get_record(session, _vm).uuid;
        public static string get_name_label(Session session, string _vm) => get_record(session, _vm).name_label;
        public static vm_power_state get_power_state(Session session, string _vm) => get_record(session, _vm).power_state;
        public static bool get_is_a_template(Session session, string _vm) => get_record(session, _vm).is_a_template;
        public static bool get_is_a_snapshot(Session session, string _vm) => get_record(session, _vm).is_a_snapshot;
        public static string[] get_tags(Session session, string _vm) => get_record(session, _vm).tags;
        public static Dictionary<string, string> get_other_config(Session session, string _vm) => get_record(session, _vm).other_config;
        public static List<XenRef<VBD>> get_VBDs(Session session, string _vm) => get_record(session, _vm).VBDs;
        public static List<XenRef<VIF>> get_VIFs(Session session, string _vm) => get_record(session, _vm).VIFs;
        public static List<XenRef<VM>> get_snapshots(Session session, string _vm) => get_record(session, _vm).snapshots;

        public static void set_name_label(Session session, string _vm, string _label) => session.Set(st => { st.Get<VM>(_vm).name_label = _label; });
        public static void set_name_description(Session session, string _vm, string _description) => session.Set(st => { st.Get<VM>(_vm).name_description = _description; });
        public static void set_other_config(Session session, string _vm, Dictionary<string, string> _other_config) =>
            session.Set(st => { st.Get<VM>(_vm).other_config = new Dictionary<string, string>(_other_config); });
        public static void set_is_a_template(Session session, string _vm, bool _is_a_template) => session.Set(st => { st.Get<VM>(_vm).is_a_template = _is_a_template; });
        public static void add_tags(Session session, string _vm, string _value) =>
            session.Set(st => { var vm = st.Get<VM>(_vm); if (!vm.tags.Contains(_value)) vm.tags = vm.tags.Concat(new[] { _value }).ToArray(); });

        /// <summary>A disk-only snapshot: a template that copies the VM's disks (snapshot_of, snapshot_time, is_a_snapshot).</summary>
        public static XenRef<VM> snapshot(Session session, string _vm, string _new_name) =>
            session.Set(st => st.SnapshotVm(_vm, _new_name, vm_power_state.Halted));

        /// <summary>Needs the guest's quiesce agent, which no simulated VM has.</summary>
        public static XenRef<VM> snapshot_with_quiesce(Session session, string _vm, string _new_name) =>
            session.Get<XenRef<VM>>(st => throw new Failure("VM_SNAPSHOT_WITH_QUIESCE_NOT_SUPPORTED", st.Get<VM>(_vm).opaque_ref));

        /// <summary>A snapshot with the memory of a running VM: it is taken in the suspended state.</summary>
        public static XenRef<VM> checkpoint(Session session, string _vm, string _new_name) => session.Set(st =>
        {
            var vm = st.Get<VM>(_vm);
            if (vm.power_state != vm_power_state.Running)
                throw new Failure("VM_BAD_POWER_STATE", _vm, "running", vm.power_state.ToString().ToLowerInvariant());
            return st.SnapshotVm(_vm, _new_name, vm_power_state.Suspended);
        });

        /// <summary>
        /// The _force argument is ignored here and only _start_paused is used, while the SDK's
        /// VM.start sends it to the pool, where it relaxes some of the checks done before starting.
        /// </summary>
        public static void start(Session session, string _vm, bool _start_paused, bool _force) =>
            session.Set(st => st.Power(_vm, _start_paused ? vm_power_state.Paused : vm_power_state.Running, vm_power_state.Halted));
        public static void clean_shutdown(Session session, string _vm) => session.Set(st => st.Power(_vm, vm_power_state.Halted, vm_power_state.Running));
        public static void hard_shutdown(Session session, string _vm) =>
            session.Set(st => st.Power(_vm, vm_power_state.Halted, vm_power_state.Running, vm_power_state.Paused, vm_power_state.Suspended));
        public static void suspend(Session session, string _vm) => session.Set(st => st.Power(_vm, vm_power_state.Suspended, vm_power_state.Running));
        /// <summary>
        /// As with start, _force is ignored in this stub, while the SDK passes it to the pool with
        /// the resume call.
        /// </summary>
        public static void resume(Session session, string _vm, bool _start_paused, bool _force) =>
            session.Set(st => st.Power(_vm, _start_paused ? vm_power_state.Paused : vm_power_state.Running, vm_power_state.Suspended));
        public static void unpause(Session session, string _vm) => session.Set(st => st.Power(_vm, vm_power_state.Running, vm_power_state.Paused));
        public static void power_state_reset(Session session, string _vm) =>
            session.Set(st => st.Power(_vm, vm_power_state.Halted, (vm_power_state[])Enum.GetValues(typeof(vm_power_state))));

        /// <summary>Removes the VM with its VBDs and VIFs; its disks (VDIs) stay, as on a pool.</summary>
        public static void destroy(Session session, string _vm) => session.Set(st =>
        {
            var vm = st.Get<VM>(_vm);
            if (vm.is_control_domain) throw new Failure("OPERATION_NOT_ALLOWED", "Control domains cannot be destroyed");
            if (vm.power_state == vm_power_state.Running || vm.power_state == vm_power_state.Paused)
                throw new Failure("VM_BAD_POWER_STATE", _vm, "halted", vm.power_state.ToString().ToLowerInvariant());
            foreach (var vbd in vm.VBDs) st.Remove<VBD>(vbd);
            foreach (var vif in vm.VIFs) st.Remove<VIF>(vif);
            st.Remove<VM>(_vm);
        });
    }

    public class VDI : XenObject<VDI>
    {
        public string name_label { get; set; } = "";
        public string name_description { get; set; } = "";
        public XenRef<SR> SR { get; set; }
        public List<XenRef<VBD>> VBDs { get; set; } = new List<XenRef<VBD>>();
        public long virtual_size { get; set; }
        public long physical_utilisation { get; set; }
        public bool read_only { get; set; }
        public bool is_a_snapshot { get; set; }
        public XenRef<VDI> snapshot_of { get; set; }
        public List<XenRef<VDI>> snapshots { get; set; } = new List<XenRef<VDI>>();
        public DateTime snapshot_time { get; set; }
        public bool is_tools_iso { get; set; }
        public string[] tags { get; set; } = new string[0];
        public Dictionary<string, string> other_config { get; set; } = new Dictionary<string, string>();

        public static VDI get_record(Session session, string _vdi) => session.Get(st => st.Get<VDI>(_vdi));
        public static List<XenRef<VDI>> get_all(Session session) => session.Get(st => st.Refs<VDI>());
        public static Dictionary<XenRef<VDI>, VDI> get_all_records(Session session) => session.Get(st => st.Records<VDI>());
        public static void set_name_label(Session session, string _vdi, string _label) => session.Set(st => { st.Get<VDI>(_vdi).name_label = _label; });
        public static void set_name_description(Session session, string _vdi, string _description) => session.Set(st => { st.Get<VDI>(_vdi).name_description = _description; });
        public static void add_tags(Session session, string _vdi, string _value) =>
            session.Set(st => { var vdi = st.Get<VDI>(_vdi); if (!vdi.tags.Contains(_value)) vdi.tags = vdi.tags.Concat(new[] { _value }).ToArray(); });

        /// <summary>A copy of the disk's bytes as it is now, marked as a snapshot of it.</summary>
        public static XenRef<VDI> snapshot(Session session, string _vdi, Dictionary<string, string> _driver_params) => session.Set(st => st.SnapshotVdi(_vdi));

        /// <summary>A new empty disk of virtual_size bytes on the record's SR.</summary>
        public static XenRef<Task> async_create(Session session, VDI _record) => session.Async("VDI.create", st =>
        {
            st.Get<SR>(_record.SR);
            var vdi = st.Copy(_record);
            // Here a new disk always uses its full virtual size, e.g. a 10 GiB request reports 10
            // GiB used. On a pool, the space used depends on the SR's storage type, and a
            // thin-provisioned SR reports far less for an empty disk.
            vdi.physical_utilisation = vdi.virtual_size;
            return st.CreateVdi(vdi);
        });

        /// <summary>Refused while a VBD has it plugged; otherwise the disk, its bytes and its VBDs go.</summary>
        public static void destroy(Session session, string _vdi) => session.Set(st =>
        {
            var vdi = st.Get<VDI>(_vdi);
            if (vdi.VBDs.Any(v => st.Get<VBD>(v).currently_attached)) throw new Failure("VDI_IN_USE", _vdi, "destroy");
            foreach (var vbd in vdi.VBDs) st.Remove<VBD>(vbd);
            st.Remove<VDI>(_vdi);
            System.IO.File.Delete(st.DiskPath(vdi));
        });
    }

    public class VBD : XenObject<VBD>
    {
        public XenRef<VM> VM { get; set; }
        public XenRef<VDI> VDI { get; set; }
        public string userdevice { get; set; } = "";
        public string device { get; set; } = "";
        public vbd_type type { get; set; } = vbd_type.Disk;
        public vbd_mode mode { get; set; } = vbd_mode.RW;
        public bool bootable { get; set; }
        public bool empty { get; set; }
        public bool currently_attached { get; set; }
        public Dictionary<string, string> other_config { get; set; } = new Dictionary<string, string>();

        public static VBD get_record(Session session, string _vbd) => session.Get(st => st.Get<VBD>(_vbd));
        public static void set_other_config(Session session, string _vbd, Dictionary<string, string> _other_config) =>
            session.Set(st => { st.Get<VBD>(_vbd).other_config = new Dictionary<string, string>(_other_config); });

        /// <summary>Attaches a disk (or an empty drive) to a VM; it is plugged when the VM next starts.</summary>
        public static XenRef<Task> async_create(Session session, VBD _record) => session.Async("VBD.create", st =>
        {
            st.Get<VM>(_record.VM);
            if (!Helper.IsNullOrEmptyOpaqueRef(_record.VDI)) st.Get<VDI>(_record.VDI);
            var vbd = st.Copy(_record);
            vbd.currently_attached = false;
            return st.Add(vbd);
        });

        public static void unplug_force(Session session, string _vbd) => session.Set(st =>
        {
            var vbd = st.Get<VBD>(_vbd);
            if (!vbd.currently_attached) throw new Failure("DEVICE_ALREADY_DETACHED", _vbd);
            vbd.currently_attached = false;
        });

        public static void destroy(Session session, string _vbd) => session.Set(st =>
        {
            if (st.Get<VBD>(_vbd).currently_attached) throw new Failure("OPERATION_NOT_ALLOWED", "VBD is currently attached");
            st.Remove<VBD>(_vbd);
        });
    }

    public class VIF : XenObject<VIF>
    {
        public XenRef<VM> VM { get; set; }
        public XenRef<Network> network { get; set; }
        public string device { get; set; } = "";
        public string MAC { get; set; } = "";
        public long MTU { get; set; } = 1500;
        public bool currently_attached { get; set; }
        public Dictionary<string, string> other_config { get; set; } = new Dictionary<string, string>();

        public static VIF get_record(Session session, string _vif) => session.Get(st => st.Get<VIF>(_vif));
        public static string get_device(Session session, string _vif) => get_record(session, _vif).device;

        public static XenRef<VIF> create(Session session, VIF _record) => session.Set(st =>
        {
            st.Get<VM>(_record.VM);
            st.Get<Network>(_record.network);
            var vif = st.Copy(_record);
            vif.currently_attached = false;
            return st.Add(vif);
        });

        public static void destroy(Session session, string _vif) => session.Set(st => st.Remove<VIF>(_vif));
    }

    public class Network : XenObject<Network>
    {
        public string name_label { get; set; } = "";
        public string name_description { get; set; } = "";
        public string bridge { get; set; } = "";
        public List<XenRef<VIF>> VIFs { get; set; } = new List<XenRef<VIF>>();
        public List<XenRef<PIF>> PIFs { get; set; } = new List<XenRef<PIF>>();
        public Dictionary<string, string> other_config { get; set; } = new Dictionary<string, string>();

        public static Network get_record(Session session, string _network) => session.Get(st => st.Get<Network>(_network));
        public static XenRef<Network> get_by_uuid(Session session, string _uuid) => session.Get(st => st.ByUuid<Network>(_uuid));
        public static Dictionary<XenRef<Network>, Network> get_all_records(Session session) => session.Get(st => st.Records<Network>());
    }

    public class PIF : XenObject<PIF>
    {
        public string device { get; set; } = "";
        public XenRef<Network> network { get; set; }
        public XenRef<Host> host { get; set; }
        public string MAC { get; set; } = "";
        public string IP { get; set; } = "";
        public bool management { get; set; }
        public bool currently_attached { get; set; }

        public static PIF get_record(Session session, string _pif) => session.Get(st => st.Get<PIF>(_pif));
    }

    public class SR : XenObject<SR>
    {
        public string name_label { get; set; } = "";
        public string name_description { get; set; } = "";
        public string type { get; set; } = "";
        public string content_type { get; set; } = "";
        public bool shared { get; set; }
        public long physical_size { get; set; }
        public long physical_utilisation { get; set; }
        public List<XenRef<VDI>> VDIs { get; set; } = new List<XenRef<VDI>>();
        public List<XenRef<PBD>> PBDs { get; set; } = new List<XenRef<PBD>>();
        public Dictionary<string, string> other_config { get; set; } = new Dictionary<string, string>();

        /// <summary>The space used is that of the SR's disks.</summary>
        public static SR get_record(Session session, string _sr) => session.Get(st =>
        {
            var sr = st.Get<SR>(_sr);
            // The stub works out the used space on each read as the sum of the SR's disks and
            // writes it into the stored record. On a pool, this field holds what the SR's storage
            // reports, which can include space beyond the disks listed in VDIs.
            sr.physical_utilisation = sr.VDIs.Sum(v => st.Get<VDI>(v).physical_utilisation);
            return sr;
        });
        public static List<XenRef<SR>> get_all(Session session) => session.Get(st => st.Refs<SR>());
        public static XenRef<SR> get_by_uuid(Session session, string _uuid) => session.Get(st => st.ByUuid<SR>(_uuid));
    }

    public class PBD : XenObject<PBD>
    {
        public XenRef<Host> host { get; set; }
        public XenRef<SR> SR { get; set; }
        public bool currently_attached { get; set; }
        public Dictionary<string, string> device_config { get; set; } = new Dictionary<string, string>();

        public static PBD get_record(Session session, string _pbd) => session.Get(st => st.Get<PBD>(_pbd));
    }

    public class Host : XenObject<Host>
    {
        public string name_label { get; set; } = "";
        public string name_description { get; set; } = "";
        public string hostname { get; set; } = "";
        public string address { get; set; } = "";
        public string edition { get; set; } = "";
        public bool enabled { get; set; } = true;
        public Dictionary<string, string> software_version { get; set; } = new Dictionary<string, string>();
        public Dictionary<string, string> cpu_info { get; set; } = new Dictionary<string, string>();
        public List<XenRef<Host_cpu>> host_CPUs { get; set; } = new List<XenRef<Host_cpu>>();
        public List<XenRef<VM>> resident_VMs { get; set; } = new List<XenRef<VM>>();
        public List<XenRef<PBD>> PBDs { get; set; } = new List<XenRef<PBD>>();
        public List<XenRef<PIF>> PIFs { get; set; } = new List<XenRef<PIF>>();
        public List<XenRef<Host_patch>> patches { get; set; } = new List<XenRef<Host_patch>>();
        public Dictionary<string, string> other_config { get; set; } = new Dictionary<string, string>();

        public static Host get_record(Session session, string _host) => session.Get(st => st.Get<Host>(_host));
        public static List<XenRef<Host>> get_all(Session session) => session.Get(st => st.Refs<Host>());
        public static Dictionary<XenRef<Host>, Host> get_all_records(Session session) => session.Get(st => st.Records<Host>());
        public static Dictionary<string, string> get_software_version(Session session, string _host) => get_record(session, _host).software_version;
    }

    public class Host_cpu : XenObject<Host_cpu>
    {
        public XenRef<Host> host { get; set; }
        public long number { get; set; }
        public string vendor { get; set; } = "";
        public string modelname { get; set; } = "";
        public long speed { get; set; }

        public static Host_cpu get_record(Session session, string _host_cpu) => session.Get(st => st.Get<Host_cpu>(_host_cpu));
    }

    public class Pool : XenObject<Pool>
    {
        public string name_label { get; set; } = "";
        public string name_description { get; set; } = "";
        public XenRef<Host> master { get; set; }
        public XenRef<SR> default_SR { get; set; }
        public Dictionary<string, string> other_config { get; set; } = new Dictionary<string, string>();

        public static Pool get_record(Session session, string _pool) => session.Get(st => st.Get<Pool>(_pool));
        public static XenRef<Host> get_master(Session session, string _pool) => get_record(session, _pool).master;
        public static List<XenRef<Pool>> get_all(Session session) => session.Get(st => st.Refs<Pool>());
        public static Dictionary<XenRef<Pool>, Pool> get_all_records(Session session) => session.Get(st => st.Records<Pool>());
    }

    public class Task : XenObject<Task>
    {
        public string name_label { get; set; } = "";
        public string name_description { get; set; } = "";
        public task_status_type status { get; set; }
        /// <summary>From 0 to 1.</summary>
        public double progress { get; set; }
        public DateTime created { get; set; }
        public DateTime finished { get; set; }
        /// <summary>The call's result as the pool writes it, e.g. &lt;value&gt;OpaqueRef:...&lt;/value&gt;.</summary>
        public string result { get; set; } = "";
        public string[] error_info { get; set; } = new string[0];
        public Dictionary<string, string> other_config { get; set; } = new Dictionary<string, string>();

        public static XenRef<Task> create(Session session, string _label, string _description) => session.Set(st => st.NewTask(_label, _description));
        public static Task get_record(Session session, string _task) => session.Get(st => st.Get<Task>(_task));
        public static task_status_type get_status(Session session, string _task) => get_record(session, _task).status;
        public static double get_progress(Session session, string _task) => get_record(session, _task).progress;
        public static string get_result(Session session, string _task) => get_record(session, _task).result;
        public static List<XenRef<Task>> get_all(Session session) => session.Get(st => st.Refs<Task>());
        public static Dictionary<XenRef<Task>, Task> get_all_records(Session session) => session.Get(st => st.Records<Task>());
        public static void destroy(Session session, string _task) => session.Set(st => st.Remove<Task>(_task));

        /// <summary>A pending task is cancelled; an HTTP transfer working for it stops.</summary>
        public static void cancel(Session session, string _task) => session.Set(st =>
        {
            var task = st.Get<Task>(_task);
            if (task.status != task_status_type.pending) throw new Failure("OPERATION_NOT_ALLOWED", "Task is not pending");
            // This stub moves the task straight to cancelled and ends it at once. The SDK's
            // Task.cancel only asks the pool to cancel, so the task can stay pending or show as
            // cancelling for a time before it finishes.
            task.status = task_status_type.cancelled;
            task.finished = DateTime.UtcNow;
            task.error_info = new[] { "TASK_CANCELLED", _task };
        });
    }

    public class Pool_patch : XenObject<Pool_patch>
    {
        public string name_label { get; set; } = "";
        public string name_description { get; set; } = "";
        public string version { get; set; } = "";
        public long size { get; set; }
        public bool pool_applied { get; set; }
        public List<XenRef<Host_patch>> host_patches { get; set; } = new List<XenRef<Host_patch>>();

        public static Pool_patch get_record(Session session, string _pool_patch) => session.Get(st => st.Get<Pool_patch>(_pool_patch));

        public static string apply(Session session, string _pool_patch, string _host) => session.Set(st =>
        {
            var patch = st.Get<Pool_patch>(_pool_patch);
            st.Get<Host>(_host);
            var hp = patch.host_patches.Select(r => st.Get<Host_patch>(r)).FirstOrDefault(h => h.host == _host);
            if (hp == null) st.Add(hp = new Host_patch { name_label = patch.name_label, host = _host, pool_patch = _pool_patch });
            if (hp.applied) throw new Failure("PATCH_ALREADY_APPLIED", _pool_patch);
            // Applying a patch here only marks the host's patch record as applied and stamps the
            // time; nothing is run on the host, unlike a pool, which installs the patch there.
            hp.applied = true;
            hp.timestamp_applied = DateTime.UtcNow;
            patch.pool_applied = st.All<Host>().All(h => st.All<Host_patch>().Any(x => x.host == h.opaque_ref && x.pool_patch == _pool_patch && x.applied));
            // The result is always this fixed message, while the SDK's Pool_patch.apply returns
            // the output that the patch produced on the host.
            return "Patch " + patch.name_label + " applied";
        });

        public static void destroy(Session session, string _pool_patch) => session.Set(st =>
        {
            foreach (var hp in st.Get<Pool_patch>(_pool_patch).host_patches) st.Remove<Host_patch>(hp);
            st.Remove<Pool_patch>(_pool_patch);
        });
    }

    public class Host_patch : XenObject<Host_patch>
    {
        public string name_label { get; set; } = "";
        public XenRef<Host> host { get; set; }
        public XenRef<Pool_patch> pool_patch { get; set; }
        public bool applied { get; set; }
        public DateTime timestamp_applied { get; set; }

        public static Host_patch get_record(Session session, string _host_patch) => session.Get(st => st.Get<Host_patch>(_host_patch));
    }

    public class Pool_update : XenObject<Pool_update>
    {
        public string name_label { get; set; } = "";
        public string name_description { get; set; } = "";
        public string version { get; set; } = "";

        public static Pool_update get_record(Session session, string _pool_update) => session.Get(st => st.Get<Pool_update>(_pool_update));
    }

    // Records that only the pool explorer reads, with the fields it shows.
    public class VBD_metrics : XenObject<VBD_metrics>
    {
        /// <summary>
        /// The metrics and device records below have no fields of their own in this stub, or only a
        /// few, while the SDK's classes carry the full sets of figures and settings that a pool
        /// reports.
        /// </summary>
        public static VBD_metrics get_record(Session session, string _ref) => session.Get(st => st.Get<VBD_metrics>(_ref));
    }

    public class VM_metrics : XenObject<VM_metrics>
    {
        public static VM_metrics get_record(Session session, string _ref) => session.Get(st => st.Get<VM_metrics>(_ref));
    }

    public class VM_guest_metrics : XenObject<VM_guest_metrics>
    {
        public static VM_guest_metrics get_record(Session session, string _ref) => session.Get(st => st.Get<VM_guest_metrics>(_ref));
    }

    public class Host_metrics : XenObject<Host_metrics>
    {
        public static Host_metrics get_record(Session session, string _ref) => session.Get(st => st.Get<Host_metrics>(_ref));
    }

    public class PCI : XenObject<PCI>
    {
        public string class_name { get; set; } = "";
        public string vendor_name { get; set; } = "";
        public static PCI get_record(Session session, string _ref) => session.Get(st => st.Get<PCI>(_ref));
    }

    public class PGPU : XenObject<PGPU>
    {
        public static PGPU get_record(Session session, string _ref) => session.Get(st => st.Get<PGPU>(_ref));
    }

    public class GPU_group : XenObject<GPU_group>
    {
        public string name_label { get; set; } = "";
        public string name_description { get; set; } = "";
        public static GPU_group get_record(Session session, string _ref) => session.Get(st => st.Get<GPU_group>(_ref));
    }

    public class PUSB : XenObject<PUSB>
    {
        public string product_desc { get; set; } = "";
        public string description { get; set; } = "";
        public static PUSB get_record(Session session, string _ref) => session.Get(st => st.Get<PUSB>(_ref));
    }

    public class VMPP : XenObject<VMPP>
    {
        public string name_label { get; set; } = "";
        public string name_description { get; set; } = "";
        public static VMPP get_record(Session session, string _ref) => session.Get(st => st.Get<VMPP>(_ref));
    }

    public class VMSS : XenObject<VMSS>
    {
        public string name_label { get; set; } = "";
        public string name_description { get; set; } = "";
        public static VMSS get_record(Session session, string _ref) => session.Get(st => st.Get<VMSS>(_ref));
    }

    public class VM_appliance : XenObject<VM_appliance>
    {
        public string name_label { get; set; } = "";
        public string name_description { get; set; } = "";
        public static VM_appliance get_record(Session session, string _ref) => session.Get(st => st.Get<VM_appliance>(_ref));
    }

    public class DR_task : XenObject<DR_task>
    {
        public static DR_task get_record(Session session, string _ref) => session.Get(st => st.Get<DR_task>(_ref));
    }

    public class Console : XenObject<Console>
    {
        public string location { get; set; } = "";
        public static Console get_record(Session session, string _ref) => session.Get(st => st.Get<Console>(_ref));
    }
}
