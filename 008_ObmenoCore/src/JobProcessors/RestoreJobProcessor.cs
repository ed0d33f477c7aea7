/*
 * Restores a single machine: after the base run has connected to the source pool, it picks a
 * restore processor from the job's restore settings, forwards that processor's VM events into the
 * job status, awaits RestoreMachineAsync and stores the result on the job status. Exceptions
 * propagate to ProcessJobAsync, whose catch blocks log them and, apart from JobAbortedError, mark
 * the run Fatal.
 */
using System;
using System.IO;
using System.Threading.Tasks;
using Obmeno.Core.Exceptions;
using Obmeno.Core.Jobs;
using Obmeno.Core.VMProcessors.Restore;

namespace Obmeno.Core.JobProcessors
{
    public class RestoreJobProcessor : BaseJobProcessor
    {
        private BaseVMRestoreProcessor _activeVMProcessor;

        protected override async Task InternalProcessJobAsync()
        {
            // Passing false keeps this status text out of the log, since the next line logs the
            // fuller message.
            RaiseUpdate("Restoring...", false);
            _jobLogger.Info("Starting Restore process to [" + m_oJob.SourceServer.ServerAddress + ":" +
                        m_oJob.SourceServer.Port + "]");

            _activeVMProcessor = CreateVMProcessor();
            _jobStatus.RestoredVMRef = (string)await _activeVMProcessor.RestoreMachineAsync();

            // RunDuration is the value stamped by the last RaiseUpdate or RaiseVMProgress, not a
            // fresh reading; the RaiseUpdate above ensures it has a value.
            _jobLogger.Info("Complete Restore process. Duration (seconds) : " + _jobStatus.RunDuration.Value.TotalSeconds.ToString());
            RaiseUpdate("Complete", false);
        }

        /// <summary>
        /// Creates the Restore Processor.
        /// </summary>
        /// <returns></returns>
        private BaseVMRestoreProcessor CreateVMProcessor()
        {
            BaseVMRestoreProcessor oProcessor = null;

            // Reload the Application Server settings before we do anything,
            // could have been carried out via another app, such as Zerman.Core
            ServerTools.ForceInit();

            switch (m_oJob.JobType)
            {
                case ObmenoJob.JobTypeEnum.Backup:
                case ObmenoJob.JobTypeEnum.Migration:
                case ObmenoJob.JobTypeEnum.Replication:
                    // ProcessJobAsync catches this error, sets the status to Fatal and logs its
                    // advice.
                    throw new NonRecoverableProcessingError("The BaseRestoreJobProcessor should not be trying to use NON-Restore type Jobs.");
                case ObmenoJob.JobTypeEnum.Restore:
                {
                    // Check if its an export
                    if (m_oJob.Restore.IsObmenoManged)
                    {
                        // The match is case-sensitive on the extension with its dot, so backup.x2d
                        // picks the differential processor while backup.X2D falls to the standard
                        // one.
                        switch (Path.GetExtension(m_oJob.Restore.ObmenoFileName))
                        {
                            case ".x2m":
                            case ".x2d":
                                oProcessor = new DifferentialRestoreVMProcessor(m_oJob, m_oSession, _sshHClient, _cancellationTokenSource.Token, _jobLogger);
                                break;
                            default:
                                oProcessor = new StandardRestoreVMProcessor(m_oJob, m_oSession, _sshHClient, _cancellationTokenSource.Token, _jobLogger);
                                break;
                        }
                    }
                    else
                    {
                        oProcessor = new SSHRestoreVMProcessor(m_oJob, m_oSession, _sshHClient, _cancellationTokenSource.Token, _jobLogger);
                    }

                    break;
                }
            }
            // Wiring these before returning lets RaiseVMStarted record the VM in the job status
            // and mark a repeated VM UUID as a retry.
            oProcessor.VMStarted += RaiseVMStarted;
            oProcessor.VMProgress += RaiseVMProgress;
            oProcessor.VMComplete += RaiseVMComplete;

            return oProcessor;
        }
    }
}
