/*
 * Used for backup jobs marked SnapshotOnly; builds a SnapshotVMProcessor per VM from the source
 * session, SSH client, cancellation token and logger.
 */
using Obmeno.Core.Jobs;
using Obmeno.Core.VMProcessors.Backup;

namespace Obmeno.Core.JobProcessors
{
    public class SnapshotJobProcessor : BaseExportJobProcessor
    {
        protected override VMProcessors.Base.BaseVMExportProcessor VMProcessorFactory(VMInfo oVMInfo)
        {
            return new SnapshotVMProcessor(m_oJob, oVMInfo, m_oSession, _sshHClient, _cancellationTokenSource.Token, _jobLogger);
        }
    }
}
