/*
 * Selected by CreateProcessor for local-file-system backups with both differential and legacy
 * differential modes on; each call returns a DeDuplicationBackupVMProcessor for the given VM.
 */
using Obmeno.Core.Jobs;
using Obmeno.Core.VMProcessors.Base;
using Obmeno.Core.VMProcessors.Backup;

namespace Obmeno.Core.JobProcessors
{
    public class DeDuplicationBackupJobProcessor : BaseBackupJobProcessor
    {

        protected override BaseVMExportProcessor VMProcessorFactory(VMInfo oVMInfo)
        {
            return new DeDuplicationBackupVMProcessor(m_oJob, oVMInfo, m_oSession, _sshHClient, _cancellationTokenSource.Token, _jobLogger);
        }
    }
}
