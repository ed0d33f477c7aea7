/*
 * Behaves as a migration, inheriting the destination session connect and disconnect, but builds a
 * TrueDiffReplicationVMProcessor per VM; CreateProcessor uses it for Replication jobs.
 */
using Obmeno.Core.Jobs;
using Obmeno.Core.VMProcessors.Base;
using Obmeno.Core.VMProcessors.Migration;
using Obmeno.Core.VMProcessors.Replication;

namespace Obmeno.Core.JobProcessors
{
    public class ReplicationTruDiffJobProcessor : MigrationJobProcessor
    {
        protected override BaseVMExportProcessor VMProcessorFactory(VMInfo oVMInfo)
        {
            return new TrueDiffReplicationVMProcessor(m_oJob, oVMInfo, m_oSession, m_oDestSession, _sshHClient, _cancellationTokenSource.Token, this._jobLogger);
        }
    }
}
