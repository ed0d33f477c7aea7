/*
 * Shared base for per-VM processing. It holds the job, XenAPI session, SSH client, cancellation
 * token, logger and one VMStatus object that is passed to every event, so listeners see its live
 * values. All log helpers go through Log, which writes to the job logger and raises
 * VMStatus.OverallStatus to the highest status seen. The Raise methods update VMStatus and fire
 * VMStarted, VMProgress and VMComplete; completion also adds a RunHistoryItem to the job. Further
 * helpers run SSH commands under a chosen failure policy, deal with a machine that already exists,
 * and remove a VM left by a failed import.
 */
using Melvevan.Libraries.VelviTia.Extensions;
using Melvevan.Libraries.VelviTia.Streams;
using Renci.SshNet;
using System;
using System.Threading;
using Obmeno.Core.Exceptions;
using Obmeno.Core.Jobs;
using static Obmeno.Core.Jobs.LastRun;
using Obmeno.Core.JobProcessors;
using Obmeno.Core.Models;
using Obmeno.Core.MultiFSBrowser;
using Obmeno.Core.Settings;
using Obmeno.Core.StreamProcessing;
using XenAPI;

namespace Obmeno.Core.VMProcessors.Base
{
    public abstract class BaseVMProcessor
    {
        //Private members
        protected readonly IJobLogger _jobLogger = null;
        protected readonly SessionAndInfo _session;
        protected readonly SshClient _sshClient = null;
        private readonly CancellationToken _cancellationToken;
        protected readonly ObmenoJob _job = null;
        /// <summary>
        /// Created in the constructor from the job's unique ID; it is the same object that every
        /// event hands to its listeners.
        /// </summary>
        protected readonly VMStatus _vmStatus = null;

        //Properties
        public bool Aborted { get { return _cancellationToken.IsCancellationRequested; } }

        //Abstract properties
        protected abstract string ActionVerb { get; }

        //Events
        public event EventHandler<VMStatus> VMProgress;
        public event EventHandler<VMStatus> VMComplete;
        public event EventHandler<VMStatus> VMStarted;

        public BaseVMProcessor(ObmenoJob oJob, SessionAndInfo oSession, SshClient oSSHClient, CancellationToken cancellationToken, IJobLogger jobLogger)
        {
            _jobLogger = jobLogger;
            _job = oJob;
            _session = oSession;
            _sshClient = oSSHClient;
            _cancellationToken = cancellationToken;
            _vmStatus = new VMStatus(_job.UniqueID);
            // These are static settings on MountPoint, so each construction copies the current
            // core settings into a process-wide state.
            MountPoint.MountNFS = ObmenoCoreSettings.Instance.MountNFS;
            MountPoint.MountCIFS = ObmenoCoreSettings.Instance.MountCIFS;
            MountPoint.MountOther = ObmenoCoreSettings.Instance.MountOther;
        }

        /// <summary>
        /// Virtual so subclasses can supply a different manager; the third constructor argument is
        /// passed as null.
        /// </summary>
        protected virtual StreamXferManager InternalInitializeStreamManager(string purpose, CancellationToken cancellationToken)
            {
            return new StreamXferManager(purpose, _session, null, cancellationToken);            
            }

        #region Logging

        /// <summary>
        /// The manager is created with the machine name and this processor's cancellation token,
        /// with progress and log events wired to its handlers. The caller owns and disposes it.
        /// </summary>
        protected StreamXferManager InitializeStreamManager(string purpose)
        {
            StreamXferManager sm = InternalInitializeStreamManager(_vmStatus.MachineName, _cancellationToken);
            sm.StreamXferProgress += (s, e) => RaiseVMProgress(e);
            sm.LogInfo += (s, e) => LogInfo(e);
            sm.LogWarning += (s, e) => LogWarning(e);
            sm.LogError += (s, e) => LogError(e);
            sm.LogException += (s, e) => LogException(e);
            return sm;
        }

        /// <summary>
        /// Newlines are replaced with " | " so a stack trace stays on a single log line.
        /// </summary>
        protected void LogException(Exception ex) => Log(RunStatusEnum.Exception, ex.ToString().Replace(Environment.NewLine, " | "));

        protected void LogException(string message) => Log(RunStatusEnum.Exception, message);


        /// <summary>
        /// Errors are recorded with FatalError status, which also raises OverallStatus through Log.
        /// </summary>
        protected void LogError(string message) => Log(RunStatusEnum.FatalError, message);


        protected void LogWarning(string message) => Log(RunStatusEnum.Warning, message);


        protected void LogInfo(string message) => Log(RunStatusEnum.Running, message);
        
        /// <summary>
        /// OverallStatus only moves to a higher enum value and never back down, so a later
        /// informational entry cannot hide an earlier warning or error.
        /// </summary>
        private void Log(RunStatusEnum status, string message)
        {
            string machine = "Unknown";
            if (_vmStatus != null)
            {
                machine = _vmStatus.MachineName;
                if (status > _vmStatus.OverallStatus) _vmStatus.OverallStatus = status;
            }
            _jobLogger.Log(status, machine, message);
        }

        protected void LogTaskResult(Task oTask)
        {
            // Pending is logged as a warning, the same as cancelled.
            string sMsg = $"XenServer Task result : {oTask.status.ToString().ToUpper()}";

            switch (oTask.status)
            {
                case task_status_type.pending:
                case task_status_type.cancelled: LogWarning(sMsg); break;
                case task_status_type.failure: LogError(sMsg); break;
                case task_status_type.success: LogInfo(sMsg); break;
            }
        }
        #endregion

        #region Raising Events

        /// <summary>
        /// The status message is stored before the event fires, so listeners read the new text.
        /// </summary>
        protected void RaiseVMAction(string sMsg, bool bWithProcessingLog = true)
        {
            _vmStatus.LastMessage = sMsg;
            if (bWithProcessingLog) LogInfo(sMsg);
            VMProgress?.Invoke(this, _vmStatus);
        }

        /// <summary>
        /// Starts the stopwatch that RaiseVMComplete later stops for its duration and summary.
        /// </summary>
        protected void RaiseVMStarted(string sDestination)
        {
            LogInfo($"Starting {ActionVerb} of {_vmStatus.MachineName} from [{_job.SourceServer.ServerAddress}:{_job.SourceServer.Port}] to {sDestination}.");
            LogInfo($"===================================================================================");
            LogInfo($"Starting {ActionVerb} of {_vmStatus.MachineName}");
            _vmStatus.StopWatch.Start();
            VMStarted?.Invoke(this, _vmStatus);
        }

        /// <summary>
        /// The summary and run history are written only when VMStatus exists; VMComplete fires in
        /// either case.
        /// </summary>
        protected void RaiseVMComplete()
        {
            if (_vmStatus != null)
            {
                _vmStatus.StopWatch.Stop();
                LogInfo($"Summary ----------------------------------------------");
                LogInfo($"   Action       : {ActionVerb}");
                if (_vmStatus.ArtifactName != null) LogInfo($"   Artifact     : {_vmStatus.ArtifactName}");
                LogInfo($"   Size         : {_vmStatus.BytesProcessed.AsByteString("0.00")}");
                LogInfo($"   Duration     : {_vmStatus.StopWatch.Elapsed.AsTimeString(true, true)}");
                LogInfo($"   Rate         : {_vmStatus.Rate.AsByteString("0.00")}/s");
                LogInfo($"===================================================================================");
                _vmStatus.LastMessage = "Complete";
                _vmStatus.Percentage = 100.0;

                RunHistoryItem runHist = new RunHistoryItem(_vmStatus.VMUUID, _vmStatus.MachineName, _jobLogger.LogFile);
                runHist.OverallStatus = _vmStatus.OverallStatus;
                runHist.Duration = _vmStatus.StopWatch.Elapsed;
                runHist.Size = _vmStatus.BytesProcessed;
                runHist.ArtifactName = _vmStatus.ArtifactName;
                // The run history entry copies the status values at this moment, including the
                // highest status logged.
                _job.RunHistory.Add(runHist);
            }
            VMComplete?.Invoke(this, _vmStatus);
        }

        /// <summary>
        /// Maps stream metrics onto VMStatus. MinutesSinceDataRead measures the time from the last
        /// progress change to now, which shows a stalled transfer.
        /// </summary>
        private void RaiseVMProgress(StreamMetricsArgs oArgs)
        {
            _vmStatus.AverageRate = oArgs.OverallByteRate;
            _vmStatus.BytesProcessed = oArgs.CurrentBytes;
            _vmStatus.Duration = oArgs.OverallElapsed;
            _vmStatus.EstimatedDuration = oArgs.ETC;
            _vmStatus.Percentage = oArgs.PercentComplete;
            _vmStatus.Rate = oArgs.CurrentByteRate;
            _vmStatus.MinutesSinceDataRead = DateTime.Now.Subtract(oArgs.LastProgressChange).TotalMinutes;
            VMProgress?.Invoke(this, _vmStatus);
        }
        #endregion

        #region SSH 

        protected enum FailedCommandAction
        {
            Exception,
            LogError,
            LogWarning,
            DoNothing
        }

        /// <summary>
        /// sCmd is a format string filled from asParams before the command runs. With the Exception
        /// policy, the command's error text becomes the exception message. The command is returned
        /// in every case, so callers can read its output.
        /// </summary>
        protected Renci.SshNet.SshCommand RunSSHCommand(FailedCommandAction eFailAction, string sCmd, params string[] asParams)
        {
            var oCmd = _sshClient.CreateCommand(string.Format(sCmd, asParams));
            oCmd.Execute();
            // A non-zero exit status counts as failure; what happens next depends on eFailAction.
            if (oCmd.ExitStatus != 0)
            {
                switch (eFailAction)
                {
                    case FailedCommandAction.DoNothing:
                        break;
                    case FailedCommandAction.Exception:
                        throw new Exception(oCmd.Error);
                    case FailedCommandAction.LogError:
                        LogError($"Error running : {oCmd.CommandText}");
                        LogError(oCmd.Error);
                        break;
                    case FailedCommandAction.LogWarning:
                        LogWarning($"Error running : {oCmd.CommandText}");
                        LogWarning(oCmd.Error);
                        break;
                    default:
                        break;
                }
            }
            return oCmd;
        }
        #endregion

        /// <summary>
        /// When a machine with the name exists, it is either destroyed with its storage and null is
        /// returned, or renamed to "[Existing] name" and looked up again under the new name. With
        /// no match, null is returned.
        /// </summary>
        protected XenRef<VM> ManagePreExistingMachine(XenAPI.Session oSession, string sVMName, bool bDeleteIt)
        {
            RaiseVMAction("Looking for existing Machine with name : " + sVMName, true);
            XenRef<VM> oExistingVM = XenAPITools.FindVMRef(null, oSession, sVMName);

            if (oExistingVM != null)
            {
                if (bDeleteIt)
                {
                    RaiseVMAction("Removing Pre-existing Machine...", true);
                    XenAPITools.KillVMAndStorage(oSession, oExistingVM, true, false);
                    oExistingVM = null;
                }
                else
                {
                    string sNewName = $"[Existing] {sVMName}";
                    VM.set_name_label(oSession, oExistingVM, sNewName);
                    oExistingVM = XenAPITools.FindVMRef(null, oSession, sNewName);
                    LogInfo($"Existing machine [{sVMName}] was renamed to [{sNewName}].");
                }
            }
            else LogInfo("No existing machine was found.");
            return oExistingVM;
        }

        /// <summary>
        /// Finds the VM that the given import task created and destroys it with its storage;
        /// nothing happens when the task is null or no such VM is found.
        /// </summary>
        protected void CleanUpFailedImport(XenAPI.Session oSession, Task creationTask)
        {
            if (creationTask != null)
            {
                XenRef<VM> failedVM = XenAPITools.FindVMRefCreatedByTask(oSession, creationTask.opaque_ref);
                if (failedVM != null) XenAPITools.KillVMAndStorage(oSession, failedVM, true, false);
            }
        }

    }
}
