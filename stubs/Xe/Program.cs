// Stand-in for the xe command line of a XenServer host's shell (a host these machines lack), written from
// the commands the jobs send over SSH, not from the CLI's source. It acts on the XenAPI stand-in's
// simulated pool (stubs/XenAPI/Pool.cs) as the host's own xe acts on its pool, with no login: the pool is
// the one that holds the object named by uuid, in the pool roots in use on the machine (XENAPI_STUB_POOL
// first). Only the subcommands the jobs send:
//   xe vm-cd-eject uuid=<vm>                     empties the VM's CD drive
//   xe vbd-param-set uuid=<vbd> other-config:<key>=<value>
//   xe vbd-unplug uuid=<vbd> [force...]          xe vbd-plug uuid=<vbd>          xe vbd-destroy uuid=<vbd>
//   xe vbd-create vm-uuid= device= vdi-uuid= type= mode=   prints the new VBD's uuid
// An error is written to stderr with exit code 1. On the host-shell stand-in (a local sshd) a script named
// xe on the PATH runs it: exec mono /path/to/xe.exe "$@".
using System;
using System.Collections.Generic;
using System.Linq;
using XenAPI;
using Console = System.Console;

namespace Xe
{
    internal static class Program
    {
        private static int Main(string[] args)
        {
            try
            {
                if (args.Length == 0) throw new Failure("UNKNOWN_COMMAND", "");
                var p = args.Skip(1).Select(a => a.Split(new[] { '=' }, 2)).GroupBy(a => a[0]).ToDictionary(g => g.Key, g => g.First().ElementAtOrDefault(1) ?? "");
                string Param(string name) => p.TryGetValue(name, out var v) ? v : throw new Failure("MISSING_PARAMETER", name);
                switch (args[0])
                {
                    case "vm-cd-eject":
                        return On<VM>(Param("uuid"), (st, vm) =>
                        {
                            var cds = vm.VBDs.Select(r => st.Get<VBD>(r)).Where(b => b.type == vbd_type.CD && !Helper.IsNullOrEmptyOpaqueRef(b.VDI)).ToList();
                            if (cds.Count == 0) throw new Failure("VBD_IS_EMPTY", vm.opaque_ref);
                            cds.ForEach(b => { b.VDI = null; b.empty = true; });
                        });
                    case "vbd-param-set":
                        return On<VBD>(Param("uuid"), (st, vbd) =>
                        {
                            foreach (var kv in p.Where(kv => kv.Key != "uuid"))
                            {
                                if (!kv.Key.StartsWith("other-config:")) throw new Failure("INVALID_ARGUMENT", kv.Key);
                                vbd.other_config[kv.Key.Substring("other-config:".Length)] = kv.Value;
                            }
                        });
                    case "vbd-unplug":
                        return On<VBD>(Param("uuid"), (st, vbd) =>
                        {
                            if (!vbd.currently_attached) throw new Failure("DEVICE_ALREADY_DETACHED", vbd.opaque_ref);
                            vbd.currently_attached = false;
                        });
                    case "vbd-plug":
                        return On<VBD>(Param("uuid"), (st, vbd) =>
                        {
                            var state = st.Get<VM>(vbd.VM).power_state;
                            if (state != vm_power_state.Running) throw new Failure("VM_BAD_POWER_STATE", vbd.VM, "running", state.ToString().ToLowerInvariant());
                            if (vbd.currently_attached) throw new Failure("DEVICE_ALREADY_ATTACHED", vbd.opaque_ref);
                            vbd.currently_attached = true;
                        });
                    case "vbd-destroy":
                        return On<VBD>(Param("uuid"), (st, vbd) =>
                        {
                            if (vbd.currently_attached) throw new Failure("OPERATION_NOT_ALLOWED", "VBD is currently attached");
                            st.Remove<VBD>(vbd.opaque_ref);
                        });
                    case "vbd-create":
                        return On<VM>(Param("vm-uuid"), (st, vm) =>
                        {
                            var vbd = new VBD
                            {
                                VM = vm.opaque_ref, VDI = st.ByUuid<VDI>(Param("vdi-uuid")), userdevice = Param("device"),
                                type = (vbd_type)Enum.Parse(typeof(vbd_type), p.TryGetValue("type", out var t) ? t : "Disk", true),
                                mode = (vbd_mode)Enum.Parse(typeof(vbd_mode), p.TryGetValue("mode", out var m) ? m : "RW", true),
                            };
                            st.Add(vbd);
                            Console.WriteLine(vbd.uuid);
                        });
                    default:
                        throw new Failure("UNKNOWN_COMMAND", args[0]);
                }
            }
            catch (Failure f)
            {
                Console.Error.WriteLine(f.Message);
                return 1;
            }
        }

        /// <summary>Runs the change on the pool that holds the object with the uuid, and saves the pool.</summary>
        private static int On<T>(string uuid, Action<PoolState, T> change) where T : XenObject<T>
        {
            string folder = Pools.AllFolders().FirstOrDefault(f => Pools.Run(f, false, st => st.All<T>().Any(o => o.uuid == uuid)))
                ?? throw new Failure("UUID_INVALID", typeof(T).Name, uuid);
            Pools.Run(folder, true, st =>
            {
                change(st, st.Get<T>(st.ByUuid<T>(uuid)));
                st.Fixup();
                return 0;
            });
            return 0;
        }
    }
}
