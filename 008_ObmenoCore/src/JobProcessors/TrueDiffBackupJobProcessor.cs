/*
 * Backup job processor that hands each VM to a TrueDiffBackupVMProcessor, passing the job,
 * session, SSH client, cancellation token and job logger.
 */
using Obmeno.Core.Jobs;
using Obmeno.Core.VMProcessors.Backup;
using Obmeno.Core.VMProcessors.Base;

namespace Obmeno.Core.JobProcessors;

public class TrueDiffBackupJobProcessor : BaseBackupJobProcessor
{
    protected override BaseVMExportProcessor VMProcessorFactory(VMInfo oVMInfo)
    {
        return new TrueDiffBackupVMProcessor(m_oJob, oVMInfo, m_oSession, _sshHClient, _cancellationTokenSource.Token,_jobLogger);
    }
}
