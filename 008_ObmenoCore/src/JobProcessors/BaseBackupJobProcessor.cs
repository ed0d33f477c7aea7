/*
 * Opens a network connection to the job's saved location before VM processing starts and disposes
 * of it afterwards, by overriding the export base class's pre- and post-processing hooks.
 */
using Melvevan.Libraries.VelviTia.Files;
using Obmeno.Core.VMProcessors.Base;

namespace Obmeno.Core.JobProcessors
{
    public abstract class BaseBackupJobProcessor : BaseExportJobProcessor
    {
        private NetworkConnection _netConnection;

        protected override void PerformPreJobProcessingTasks()
        {
            // Snapshot-only jobs leave _savedLocation null, so no connection is opened and the
            // later dispose does nothing.
            if (_savedLocation == null)
                return;
            _netConnection = new NetworkConnection(_savedLocation.RootPath, _savedLocation.Username, _savedLocation.Password, _savedLocation.Domain);            
        }

        protected override void PerformPostJobProcessingTasks()
        {
            _netConnection?.Dispose();
        }
    }
}
