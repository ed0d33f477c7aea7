using System;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;
using Obmeno.Core.JobProcessors;
using XenAPI;
using static Obmeno.Core.Jobs.LastRun;

namespace Obmeno.Core
{
    /// <summary>
    /// Helpers on the XenServer API that the VM processors share (the C# successors of the
    /// protected helpers of the VB BaseVMProcessor). Each writes to the given job log, when there
    /// is one.
    /// </summary>
    public static class XenAPITools
    {
        private static void Log(IJobLogger jobLogger, RunStatusEnum status, string message) => jobLogger?.Log(status, "", message);

        /// <summary>
        /// Calls fAction for each disk of the VM that has a VDI (an empty CD drive is skipped). The
        /// VDI record carries its reference.
        /// </summary>
        public static void ForEachVDI(Session oSession, string sVMRef, Action<VBD, VDI> fAction)
        {
            foreach (XenRef<VBD> oVBDRef in VM.get_VBDs(oSession, sVMRef))
            {
                VBD oVBD = VBD.get_record(oSession, oVBDRef);
                if (!Helper.IsNullOrEmptyOpaqueRef(oVBD.VDI))
                {
                    VDI oVDI = VDI.get_record(oSession, oVBD.VDI);
                    oVDI.opaque_ref = oVBD.VDI;
                    fAction(oVBD, oVDI);
                }
            }
        }

        /// <summary>
        /// The VDI behind the VM's disk with the given user device, or null.
        /// </summary>
        public static VDI FindVDIByUserDevice(Session oSession, string sUserDevice, string sVMRef)
        {
            VDI oFound = null;
            ForEachVDI(oSession, sVMRef, (oVBD, oVDI) =>
            {
                if (oFound == null && oVBD.userdevice == sUserDevice) oFound = oVDI;
            });
            return oFound;
        }

        /// <summary>
        /// The VM that the task created (its result) when a task is given, otherwise the first VM
        /// with the name; null when there is none.
        /// </summary>
        public static XenRef<VM> FindVMRef(Task oTask, Session oSession, string sName)
        {
            XenRef<VM> oFound = oTask?.GetResultOpaqueRef();
            if (oFound == null || Helper.IsNullOrEmptyOpaqueRef(oFound))
                oFound = VM.get_by_name_label(oSession, sName).FirstOrDefault();
            return oFound;
        }

        /// <summary>
        /// The VM whose other_config "import_task" names the task, or null.
        /// </summary>
        public static XenRef<VM> FindVMRefCreatedByTask(Session oSession, string sCreationTaskRef)
        {
            return VM.get_all_records(oSession)
                .Where(kvp => kvp.Value.other_config != null && kvp.Value.other_config.TryGetValue("import_task", out var sTaskRef) && sTaskRef == sCreationTaskRef)
                .Select(kvp => kvp.Key).FirstOrDefault();
        }

        /// <summary>
        /// The reference that a finished task returned (its result holds an OpaqueRef), or null.
        /// </summary>
        public static XenRef<VM> GetResultOpaqueRef(this Task oTask)
        {
            var oMatch = Regex.Match(oTask?.result ?? "", "OpaqueRef:[^<\\s\"]*");
            return oMatch.Success ? new XenRef<VM>(oMatch.Value) : null;
        }

        /// <summary>
        /// The value of the record's field or property with the given name (any case when
        /// bIgnoreCase), or the default when it has none.
        /// </summary>
        public static T GetProperty<T>(this IXenObject oObject, string sName, bool bIgnoreCase)
        {
            var eFlags = System.Reflection.BindingFlags.Public | System.Reflection.BindingFlags.Instance | (bIgnoreCase ? System.Reflection.BindingFlags.IgnoreCase : 0);
            object oValue = oObject.GetType().GetProperty(sName, eFlags)?.GetValue(oObject) ?? oObject.GetType().GetField(sName, eFlags)?.GetValue(oObject);
            return oValue is T t ? t : default(T);
        }

        public static void KillVMAndStorage(Session oSession, VM oVM, bool bShutDownFirst, bool bThrowOnError = false, IJobLogger jobLogger = null)
        {
            KillVMAndStorage(oSession, VM.get_by_uuid(oSession, oVM.uuid), bShutDownFirst, bThrowOnError, jobLogger);
        }

        public static void KillVMAndStorage(Session oSession, XenRef<VM> oVMRef, bool bShutDownFirst, bool bThrowOnError = false, IJobLogger jobLogger = null)
        {
            KillVMAndStorage(oSession, (string)oVMRef, bShutDownFirst, bThrowOnError, jobLogger);
        }

        /// <summary>
        /// Destroys the VM, template or snapshot and the disks of its own (a disk would otherwise
        /// only be detached), shutting a VM down first when asked.
        /// </summary>
        public static void KillVMAndStorage(Session oSession, string sVMRef, bool bShutDownFirst, bool bThrowOnError = false, IJobLogger jobLogger = null)
        {
            string sVMName = "";
            string sType = "";
            try
            {
                sVMName = VM.get_name_label(oSession, sVMRef);
                bool bIsTemplate = VM.get_is_a_template(oSession, sVMRef);
                bool bIsSnapShot = VM.get_is_a_snapshot(oSession, sVMRef);
                sType = bIsSnapShot ? "Snapshot" : bIsTemplate ? "Template" : "VM";

                if (!bIsSnapShot && bShutDownFirst)
                    SafeShutdown(oSession, sVMRef, true, jobLogger);

                List<XenRef<VDI>> lstDisks = VM.get_VBDs(oSession, sVMRef)
                    .Select(vbd => VBD.get_record(oSession, vbd))
                    .Where(oVBD => oVBD.type == vbd_type.Disk && !Helper.IsNullOrEmptyOpaqueRef(oVBD.VDI))
                    .Select(oVBD => oVBD.VDI).ToList();

                VM.destroy(oSession, sVMRef);

                foreach (XenRef<VDI> vdi in lstDisks)
                {
                    // A disk that fails to go is left; the others are still tried.
                    try { VDI.destroy(oSession, vdi); }
                    catch (Exception) { }
                }
            }
            catch (Exception ex)
            {
                Log(jobLogger, RunStatusEnum.Error, "Error while removing " + sType + " [" + sVMName + "] : " + ex.Message);
                if (bThrowOnError) throw;
            }
            finally
            {
                Log(jobLogger, RunStatusEnum.Info, "Remove " + sType + " [" + sVMName + "] Complete");
            }
        }

        /// <summary>
        /// A VM already running counts as done. Other refusals by XenServer are logged as a warning
        /// and give false; other errors give false or are thrown.
        /// </summary>
        public static bool SafeStart(Session oSession, string sVMRef, bool bThrowOnError, IJobLogger jobLogger)
        {
            return SafePowerAction(jobLogger, "Starting Machine...", bThrowOnError, () => VM.start(oSession, sVMRef, false, false));
        }

        public static bool SafeResume(Session oSession, string sVMRef, bool bThrowOnError, IJobLogger jobLogger)
        {
            return SafePowerAction(jobLogger, "Resuming Machine...", bThrowOnError, () => VM.resume(oSession, sVMRef, false, false));
        }

        public static bool SafeUnpause(Session oSession, string sVMRef, bool bThrowOnError, IJobLogger jobLogger)
        {
            return SafePowerAction(jobLogger, "Un-Pausing Machine...", bThrowOnError, () => VM.unpause(oSession, sVMRef));
        }

        private static bool SafePowerAction(IJobLogger jobLogger, string sAction, bool bThrowOnError, Action fAction)
        {
            Log(jobLogger, RunStatusEnum.Info, sAction);
            try
            {
                fAction();
                return true;
            }
            catch (Failure ex)
            {
                Log(jobLogger, RunStatusEnum.Warning, ex.Message);
                return ex.ErrorDescription.FirstOrDefault() == "VM_BAD_POWER_STATE" && ex.ErrorDescription.Last() == "running";
            }
            catch (Exception ex)
            {
                if (bThrowOnError) throw;
                Log(jobLogger, RunStatusEnum.Error, ex.Message);
                return false;
            }
        }

        /// <summary>
        /// A clean shutdown; a VM already halted counts as done. Other refusals are forced when
        /// bAllowForce is set.
        /// </summary>
        public static bool SafeShutdown(Session oSession, string sVMRef, bool bAllowForce, IJobLogger jobLogger)
        {
            Log(jobLogger, RunStatusEnum.Info, "Shutting Down Machine...");
            try
            {
                VM.clean_shutdown(oSession, sVMRef);
                return true;
            }
            catch (Failure ex)
            {
                Log(jobLogger, RunStatusEnum.Warning, ex.Message);
                if (ex.ErrorDescription.FirstOrDefault() == "VM_BAD_POWER_STATE")
                    return ex.ErrorDescription.Last() == "halted";
                if (bAllowForce)
                {
                    Log(jobLogger, RunStatusEnum.Warning, "Forcing Shut Down...");
                    try
                    {
                        VM.hard_shutdown(oSession, sVMRef);
                        return true;
                    }
                    catch (Exception ex2)
                    {
                        Log(jobLogger, RunStatusEnum.Error, ex2.Message);
                    }
                }
                return false;
            }
        }

        /// <summary>
        /// A VM already suspended counts as done.
        /// </summary>
        public static bool SafeSuspend(Session oSession, string sVMRef, IJobLogger jobLogger)
        {
            Log(jobLogger, RunStatusEnum.Info, "Suspending Machine...");
            try
            {
                VM.suspend(oSession, sVMRef);
                return true;
            }
            catch (Failure ex)
            {
                Log(jobLogger, RunStatusEnum.Warning, ex.Message);
                return ex.ErrorDescription.FirstOrDefault() == "VM_BAD_POWER_STATE" && ex.ErrorDescription.Last() == "suspended";
            }
        }
    }
}
