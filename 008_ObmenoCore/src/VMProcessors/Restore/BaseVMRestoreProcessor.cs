using System;
using System.Threading;
using System.Threading.Tasks;
using Obmeno.Core.JobProcessors;
using Obmeno.Core.Jobs;
using Obmeno.Core.VMProcessors.Base;
using Renci.SshNet;
using XenAPI;

namespace Obmeno.Core.VMProcessors.Restore
{
    /// <summary>
    /// Base of the processors that restore one machine from a backup file (the async C#
    /// successor of the VB BaseVMRestoreProcessor).
    /// </summary>
    public abstract class BaseVMRestoreProcessor : BaseVMProcessor
    {
        public BaseVMRestoreProcessor(ObmenoJob oJob, SessionAndInfo oSession, SshClient oSSHClient, CancellationToken cancellationToken, IJobLogger jobLogger)
            : base(oJob, oSession, oSSHClient, cancellationToken, jobLogger)
        {
            _vmStatus.Prepare("DummyRestoreId", System.IO.Path.GetFileName(_job.Restore.ObmenoFileName));
        }

        /// <summary>
        /// VMComplete is raised whether or not a machine came back; a failed restore returns null.
        /// </summary>
        public async Task<XenRef<VM>> RestoreMachineAsync()
        {
            RaiseVMStarted(_job.SourceServer.ServerAddress);
            XenRef<VM> oVMRef = await InternalRestoreMachineAsync();
            RaiseVMComplete();
            return oVMRef;
        }

        protected abstract Task<XenRef<VM>> InternalRestoreMachineAsync();

        /// <summary>
        /// Names the VM that the finished import task created and makes it a normal VM.
        /// </summary>
        protected XenRef<VM> PerformRestoreFinalization(XenAPI.Task oImportTask, string sObmenoFile)
        {
            RaiseVMAction("Restore complete", true);
            LogInfo("Completed restore of [" + sObmenoFile + "]");

            LogInfo("Looking for restored Machine");
            XenRef<VM> oRestoredVMRef = oImportTask.GetResultOpaqueRef();
            if (oRestoredVMRef == null)
                throw new ApplicationException("The newly created machine could not be located. The import may have failed.");

            VM.set_name_description(_session, oRestoredVMRef, "Restored by Obmeno on " + DateTime.Now.ToLongDateString());
            VM.set_name_label(_session, oRestoredVMRef, _job.Restore.RestoredVMName);
            VM.set_is_a_template(_session, oRestoredVMRef, false);
            return oRestoredVMRef;
        }
    }
}
