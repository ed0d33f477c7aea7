/*
 * Runs a migration into a second, destination pool: on top of the base source API and SSH
 * connections it opens a destination API session and hands both sessions to a MigrationVMProcessor
 * for each VM.
 */
using Obmeno.Core.Jobs;
using Obmeno.Core.VMProcessors.Base;
using Obmeno.Core.VMProcessors.Migration;


namespace Obmeno.Core.JobProcessors
{
    public class MigrationJobProcessor : BaseExportJobProcessor
    {
        /// <summary>
        /// Gets the destination Xen API Session
        /// </summary>
        protected XenAPI.SessionAndInfo m_oDestSession;

        protected override BaseVMExportProcessor VMProcessorFactory(VMInfo oVMInfo)
        {
            return new MigrationVMProcessor(m_oJob, oVMInfo, m_oSession, m_oDestSession, _sshHClient, _cancellationTokenSource.Token, this._jobLogger);
        }

        protected override void ExtendedConnect()
        {
            RaiseUpdate(string.Format("Connecting to Xen API {0}:{1} as {2}", m_oJob.DestinationServer.ServerAddress, m_oJob.DestinationServer.Port, m_oJob.DestinationServer.UserName));
            m_oDestSession = ServerTools.GenerateSession(m_oJob.DestinationServer, out var connectedHost, m_oDestSession);

            RaiseUpdate($@"Connected to {m_oDestSession.HostInfo.Edition} version {m_oDestSession.HostInfo.ProductVersion}");

            // If another host answered, the job's destination address is rewritten; the base run
            // saves the job when it held the lock, so the change persists.
            if (connectedHost != m_oJob.DestinationServer.ServerAddress)
            {
                _jobLogger.Warning($"The connection to {m_oJob.DestinationServer.ServerAddress} failed, it may not be a master, a connection to {connectedHost} will be made instead. The Job has been automatically updated.");
                m_oJob.DestinationServer.ServerAddress = connectedHost;
            }

        }

        protected override void ExtendedDisconnect()
        {
            // The null check lets this run twice, since both the finally block of ProcessJobAsync
            // and Dispose call Disconnect.
            if (null != m_oDestSession)
            {
                m_oDestSession.logout();
                m_oDestSession = null;
            }
        }
    }
}
