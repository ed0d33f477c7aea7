using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Reflection;
using System.Text;
using System.Threading;
using System.Threading.Tasks;
using Melvevan.Libraries.VelviTia;
using Melvevan.Libraries.VelviTia.ApplicationFeedback;
using Melvevan.Libraries.VelviTia.EmailHelpers;
using Melvevan.Libraries.VelviTia.Encryption;
using Melvevan.Libraries.VelviTia.Extensions;
using Melvevan.Libraries.VelviTia.Files;
using Renci.SshNet;
using Obmeno.Core.Exceptions;
using Obmeno.Core.Jobs;
using static Obmeno.Core.Jobs.LastRun;
using Obmeno.Core.Settings;
using Obmeno.Core.VMProcessors;
using Obmeno.Core.Events;
using System.Net.Mail;

namespace Obmeno.Core.JobProcessors
{
    /// <summary>
    /// Base class for Job Processor, extend to process a particular type of job.
    /// </summary>
    public abstract class BaseJobProcessor : IDisposable
    {
        #region Events

        /// <summary>
        /// Initilises the properties of this instance and performs any initial
        /// ops, for example reads in the settings files.
        /// </summary>
        public BaseJobProcessor()
        {
            // Reload the Application settings, just before we run
            ObmenoCoreSettings.ReloadSettings();
            // Registers the code page encodings, which .NET Standard does not include by default,
            // so that encodings other than the built-in ones can be resolved later in the run.
            // Mono has them built in, and there the provider's default code page calls Windows.
            if (Type.GetType("Mono.Runtime") == null)
                Encoding.RegisterProvider(CodePagesEncodingProvider.Instance);

            // The status object is created here, before any event can fire, because the abort
            // callback below and every Raise method write to it.
            _jobStatus = new JobStatus();

            // Forces TLS 1.2 for every outgoing connection in this process, which includes the
            // host API and the completion e-mail.
            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12;
            _cancellationTokenSource = new CancellationTokenSource();
            // The callback runs synchronously on the thread that sets Aborted to true. It uses
            // _jobLogger, which is only assigned in ProcessJobAsync, so an abort requested before
            // that call would hit a null logger.
            _cancellationTokenSource.Token.Register(() =>
            {
                RaiseUpdate("Aborting. Please Wait...", false);
                Abort?.Invoke(this, _jobStatus);
                _jobLogger.Error("USER REQUESTED ABORT @ " + DateTime.Now.ToShortDateString() + " " + DateTime.Now.ToShortTimeString());
            });
        }

        /// <summary>
        /// Raised when the Job is Started.
        /// </summary>
        public event EventHandler<JobStatus> Started;

        /// <summary>
        ///     Raised when the Job is Complete.
        /// </summary>
        public event EventHandler<JobStatus> Complete;

        /// <summary>
        /// Raised when the Job status is updated.
        /// </summary>
        public event EventHandler<JobStatus> Update;

        /// <summary>
        ///     Raised when the job is aborted.
        /// </summary>
        public event EventHandler<JobStatus> Abort;

        /// <summary>
        ///     Raised when a VM has started its processing.
        /// </summary>
        public event EventHandler<VMStatus> VMStarted;

        /// <summary>
        ///     Raised when a VM has completed its processing.
        /// </summary>
        public event EventHandler<VMStatus> VMComplete;

        /// <summary>
        ///     Raised when a VM has had its progress updated.
        /// </summary>
        public event EventHandler<VMStatus> VMProgress;

        /// <summary>
        ///     Raise a Job Started event.
        /// </summary>
        protected void RaiseStarted()
        {
            // The stopwatch starts here, so the Raise methods that read _stopWatch.Elapsed before
            // RaiseStarted report zero.
            _stopWatch = Stopwatch.StartNew();
            _jobStatus.RunDuration = _stopWatch.Elapsed;
            Started?.Invoke(this, _jobStatus);
            EventBus.Instance.Publish<JobStatus>(_jobStatus);
        }

        /// <summary>
        ///     Raise a Job Completed event.
        /// </summary>
        protected void RaiseComplete()
        {
            // Stops the clock so that the duration stays fixed once it has been recorded in the
            // finally block.
            _stopWatch.Stop();
            _jobStatus.RunDuration = _stopWatch.Elapsed;
            Complete?.Invoke(this, _jobStatus);
            EventBus.Instance.Publish<JobStatus>(_jobStatus);
        }

        /// <summary>
        ///     Raise a Job update event.
        /// </summary>
        protected void RaiseUpdate(string sMsg, bool bWithProcessingLog = true)
        {
            _jobStatus.LastMessage = sMsg;
            _jobStatus.RunDuration = _stopWatch.Elapsed;
            // Pass false to update the UI and event bus without writing the message to the job
            // log, for example for transient messages such as "Restoring...".
            if (bWithProcessingLog) _jobLogger.Info(sMsg);
            Update?.Invoke(this, _jobStatus);
            EventBus.Instance.Publish<JobStatus>(_jobStatus);
        }

        /// <summary>
        ///     Raise a VM Started event.
        /// </summary>
        protected void RaiseVMStarted(object sender, VMStatus vmStatus)
        {
            vmStatus.IsRunning = true;
            // A VM that starts again is treated as a retry. Its old entry is replaced, so each
            // UUID keeps exactly one entry and the progress sums are not counted twice.
            if (_jobStatus.VMStatuses.Any(x => x.VMUUID == vmStatus.VMUUID))
            {
                _jobStatus.VMStatuses.RemoveAll(x => x.VMUUID == vmStatus.VMUUID);
                vmStatus.IsRetry = true;
            }
            _jobStatus.VMStatuses.Add(vmStatus);
            VMStarted?.Invoke(sender, vmStatus);
        }

        /// <summary>
        ///     Raise a VM Status update event.
        /// </summary>
        protected void RaiseVMProgress(object sender, VMStatus vmStatus)
        {
            _jobStatus.OverallRate = _jobStatus.VMStatuses.Where(x => x != null && x.IsRunning).Sum(x => x.AverageRate);
            // Overall progress is the mean of the per-VM percentages across TotalVMs. VMs that
            // have not started count as 0. For example, with 4 VMs at 100, 50, 0 and not started,
            // the result is 150 / 4 = 37.5. If TotalVMs is 0 the result is NaN or infinity.
            _jobStatus.OverallProgress = _jobStatus.VMStatuses.Where(x => x != null).Sum(x => x.Percentage ?? 0) / (double)_jobStatus.TotalVMs;
            _jobStatus.RunDuration = _stopWatch.Elapsed;
            VMProgress?.Invoke(sender, vmStatus);
            Update?.Invoke(this, _jobStatus);
            EventBus.Instance.Publish<JobStatus>(_jobStatus);
        }

        /// <summary>
        ///     Raise a VM Complete event.
        /// </summary>
        protected void RaiseVMComplete(object sender, VMStatus vmStatus)
        {
            vmStatus.IsRunning = false;
            _jobStatus.OverallRate = _jobStatus.VMStatuses.Where(x => x != null && x.IsRunning).Sum(x => x.AverageRate);
            // Unlike RaiseVMProgress, this does not replace a null Percentage with 0. Sum of
            // nullable values skips nulls, so the result is the same.
            _jobStatus.OverallProgress = _jobStatus.VMStatuses.Where(x => x != null).Sum(x => x.Percentage) / (double) _jobStatus.TotalVMs;
            if (vmStatus.OverallStatus == RunStatusEnum.CompleteWithSuccess || vmStatus.OverallStatus == RunStatusEnum.Complete)
            {
                // A VM that succeeded is removed from the failed list, so a later resume run does
                // not process it again.
                m_oJob.LastRun.FailedVMs.Remove(vmStatus.VMUUID);
            }
            VMComplete?.Invoke(sender, vmStatus);
            Update?.Invoke(this, _jobStatus);
            EventBus.Instance.Publish<JobStatus>(_jobStatus);
        }

        #endregion

        #region Private/Protected Methods

        #region XenAPI Conn

        /// <summary>
        /// Override this method to create one or more additional connections before starting the job processing.
        /// </summary>
        protected virtual void ExtendedConnect()
        {
        }
        /// <summary>
        /// Setup the connections required by the Job before we start Processing.
        /// </summary>
        private void Connect()
        {
            RaiseUpdate(string.Format("Connecting to Xen API {0}:{1} as {2}", m_oJob.SourceServer.ServerAddress, m_oJob.SourceServer.Port, m_oJob.SourceServer.UserName));
            // Passing the old session lets ServerTools reuse or replace it. The out host may
            // differ from the configured address when the configured host is not the pool master.
            m_oSession = ServerTools.GenerateSession(m_oJob.SourceServer, out var connectedHost, m_oSession);

            RaiseUpdate($@"Connected to {m_oSession.HostInfo.Edition} version {m_oSession.HostInfo.ProductVersion} build {m_oSession.HostInfo.BuildDate.ToLongDateString()}");

            if (connectedHost != m_oJob.SourceServer.ServerAddress)
            {
                _jobLogger.Warning($"The connection to {m_oJob.SourceServer.ServerAddress} failed, it may not be a master, a connection to {connectedHost} will be made instead. The Job has been automatically updated.");
                // The job is changed in memory and then persisted by SaveJob in the finally block,
                // so future runs connect directly to the host that answered.
                m_oJob.SourceServer.ServerAddress = connectedHost;
            }

            // SSH uses the address that may have just been updated, so it reaches the same host as
            // the API session.
            RaiseUpdate(string.Format("Connecting to SSH {0}:{1} as {2}", m_oJob.SourceServer.ServerAddress, m_oJob.SourceServer.SSHPort, m_oJob.SourceServer.SSHUserName));
            _sshHClient = ServerTools.GenerateSSHClient(m_oJob.SourceServer, _sshHClient);
            _sshHClient.ErrorOccurred += sshClient_ErrorOccurred;
            RaiseUpdate("Connected via SSH");

            // Subclasses add their connections only after the source API and SSH sessions exist.
            ExtendedConnect();
        }

        private void sshClient_ErrorOccurred(object sender, Renci.SshNet.Common.ExceptionEventArgs e)
        {
            _jobLogger.Error("An error occured in the SSH Connection : " + e.Exception.Message);
        }

        /// <summary>
        /// Override this method to Disconnect the additional connections
        /// </summary>
        protected virtual void ExtendedDisconnect()
        {
        }
        /// <summary>
        /// Disconnect all connections. Called before we exit the Processing.
        /// Inheriting classes should have their own copies of this
        /// method.
        /// </summary>
        private void Disconnect()
        {
            if (null != m_oSession)
            {
                _jobLogger.Info("Logging out of XenServer API Session");
                // Logout errors are swallowed so that cleanup always continues to SSH and to
                // ExtendedDisconnect.
                try { m_oSession.logout(); }
                catch { }
                m_oSession = null;
            }

            if (null != _sshHClient)
            {
                _jobLogger.Info("Logging out of XenServer SSH Session");
                try
                {
                    if (_sshHClient.IsConnected) _sshHClient.Disconnect();
                    _sshHClient.Dispose();
                }
                catch { }
                _sshHClient = null;
            }
            // Called even when the base connections were never made, so overrides must handle
            // their own fields being null.
            ExtendedDisconnect();
        }
        #endregion XenAPI Conn

        /// <summary>
        /// Process our job, needs to be overridden.
        /// </summary>
        protected abstract Task InternalProcessJobAsync();
        #endregion

        /// <summary>
        /// Run this job. Will run the job on another thread.
        /// Async friendly.
        /// </summary>
        /// <param name="oJob"></param>
        public async Task ProcessJobAsync(ObmenoJob oJob, bool resumeFailedVMs = false, bool forceLockedJobs = false)
        {
            bool lockHeld = false;
            try
            {
                #region Setup the Global Job Objects

                // This must come first. The logger, the lock and every later step depend on m_oJob
                // and _jobLogger, and the finally block uses them too.
                m_oJob = oJob;
                _jobLogger = new JobLogger(m_oJob.UniqueID);

                // update the status with paths
                _jobStatus.JobUniqueId = m_oJob.UniqueID;
                _jobStatus.LogFile = _jobLogger.LogFile;
                m_oJob.LastRun.LogFile = _jobLogger.LogFile;

                // Update the Last Run specific data.
                m_oJob.LastRun.ExecutionDate = DateTime.Now;

                // True means only the VMs recorded as failed in the last run are processed.
                m_oJob.VMs.ProcessFailedVMs = resumeFailedVMs;
                
                // Grab the Lock
                var locked = JobManager.IsJobLocked(m_oJob.UniqueID);
                // The non-short-circuit & has the same result as && here because both operands are
                // plain bools. Passing forceLockedJobs ignores an existing lock.
                if (!forceLockedJobs & locked)
                    throw new InvalidOperationException("The Job cannot be run as it was already in the Locked State");
                // so far so good, lock the job.
                JobManager.LockJob(m_oJob.UniqueID, JobManager.LockReasonEnum.Processing);
                lockHeld = true;

                // This throw happens before RaiseStarted, so the finally block reads a stopwatch
                // that was never started, and the duration is recorded as zero.
                RaiseStarted();

                #endregion Setup the Global Job Objects

                LogApplicationDetails();
                // 'Before' processes run before any connection is made. A failure while launching
                // them is logged per task and does not stop the job.
                await ExecuteTasks(true);

                Connect();

                // reset the overall status and start the Execution of our Job
                RaiseUpdate(string.Empty);
                // An empty message clears whatever the connection steps left showing.
                await InternalProcessJobAsync();

            }
            catch (JobAbortedError abortEx)
            {
                // An abort is not marked Fatal. The overall status is whatever the VM statuses
                // imply.
                _jobLogger.Error(abortEx.Message);
            }
            catch (NonRecoverableProcessingError nrpError)
            {
                _jobStatus.Status = RunStatusEnum.Fatal;
                _jobLogger.Error(nrpError.Message);
                _jobLogger.Info(nrpError.GetErrorAdvice());
            }
            catch (Exception ex)
            {
                _jobStatus.Status = RunStatusEnum.Fatal;
                _jobLogger.Exception(ex);
                _jobLogger.Info(NonRecoverableProcessingError.GetErrorAdvice(ex.Message));
            }
            finally
            {
                #region Clean Up Code

                RaiseUpdate("Disconnecting...");
                // Disconnect runs before the 'After' processes, so those processes can act on the
                // host without this job's sessions being open.
                Disconnect();

                // Skipped when the job was aborted, as ExecuteTasks checks Aborted.
                await ExecuteTasks(false);

                // Record the duration of the run in the settings
                m_oJob.LastRun.Duration = _stopWatch.Elapsed;
                _jobStatus.RunDuration = m_oJob.LastRun.Duration;

                // Perform mailing of completion message.
                SendCompletionEmail(m_oJob.Email, m_oJob.DisplayName);

                // Update the Job Status and Message to completed,
                m_oJob.LastRun.RunStatus = _jobStatus.OverallStatus;
                RaiseUpdate($"Duration / Message / Status has been updated");

                // The job is saved before it is unlocked, so the stored job, including an updated
                // server address and the LastRun data, is current when another run can take the
                // lock.
                if (lockHeld)
                    JobManager.SaveJob(m_oJob);

                // Release the Lock
                if (lockHeld)
                    JobManager.UnlockJob(m_oJob.UniqueID);
                // The job is saved and unlocked even after an exception, as long as this run took
                // the lock. A lock that another run already held is left in place.
                _jobStatus.Complete = true;
                #endregion Clean Up Code
            }
            // Runs after the finally block, so subscribers see the final status with Complete
            // already true.
            RaiseComplete();
        }

        /// <summary>
        /// Gets the job associated with this processor
        /// </summary>
        public ObmenoJob Job => m_oJob;

        /// <summary>
        /// Aborts the current job processing, marks the Job as aborted,
        /// and terminates all backup/migration processes etc.
        /// </summary>
        public bool Aborted
        {
            // Aborting is one-way. Setting false does nothing, and setting true a second time does
            // not run the callback again.
            get => _cancellationTokenSource.IsCancellationRequested;
            set
            {
                if (value)
                    _cancellationTokenSource.Cancel();
            }
        }

        /// <summary>
        /// Provides current JobStatus, is Thread Safe
        /// </summary>
        public JobStatus Status => _jobStatus;

        #region Logging

        private readonly DateTime lastLoggedDate = DateTime.MinValue;

        // ReSharper disable InconsistentNaming
        private Stopwatch _stopWatch = new Stopwatch();
        // ReSharper restore InconsistentNaming

        #endregion

        #region Private/Protected

        // Defines the Jobs current status
        protected XenAPI.SessionAndInfo m_oSession;

        protected SshClient _sshHClient;
        protected ObmenoJob m_oJob;
        protected JobStatus _jobStatus;
        protected CancellationTokenSource _cancellationTokenSource;
        protected JobLogger _jobLogger;

        /// <summary>
        /// Writes the application and library versions to the job log.
        /// </summary>
        private void LogApplicationDetails()
        {
            _jobLogger.Info("------------------------------------------------");
            // GetEntryAssembly can return null when the code is hosted by a non-managed entry
            // point.
            AssemblyName assemblyName = Assembly.GetEntryAssembly().GetName();
            _jobLogger.Info(assemblyName.Name + " Version : " + assemblyName.Version);
            assemblyName = Assembly.GetExecutingAssembly().GetName();
            _jobLogger.Info(assemblyName.Name + " Version : " + assemblyName.Version);
            _jobLogger.Info("Execution started at : " + DateTime.Now);
            _jobLogger.Info("------------------------------------------------");
        }

        /// <summary>
        /// Sends an completion email, if its enabled for this job.
        /// </summary>
        /// <param name="emailDetails"></param>
        private void SendCompletionEmail(EmailDetails emailDetails, string jobDisplayName)
        {
            try
            {
                // The comparison relies on RunStatusEnum being ordered by severity, so that values
                // from CompleteWithErrors upward count as errors.
                bool sendEmail = m_oJob.Email.SendEmail && (!m_oJob.Email.EmailOnlyOnErrors || _jobStatus.OverallStatus >= RunStatusEnum.CompleteWithErrors);
                if (sendEmail)
                {
                    string statusString = _jobStatus.OverallStatusString;
                    Email oEmail = new Email()
                    {
                        IsHtml = false,
                        Priority = _jobStatus.OverallStatus >= RunStatusEnum.CompleteWithErrors ? MailPriority.High : MailPriority.Normal,
                        FromAddress = emailDetails.EmailFromAddress,
                        ReplyAddress = emailDetails.EmailFromAddress,
                        ToAddress = emailDetails.PrimaryEmailAddress,
                        CcAddress = emailDetails.SecondaryEmailAddress,
                        Subject = $"Obmeno {_jobStatus.OverallStatusString.ToUpper()}. The job [" + jobDisplayName + "] has completed with status [" + _jobStatus.OverallStatusString + "]",
                        Body = System.IO.File.ReadAllText(_jobLogger.LogFile)
                    };
                    RaiseUpdate("Sending completion email.");
                    EmailClient oClient = new EmailClient( emailDetails.SMTPServer,  emailDetails.EmailPort,
                           emailDetails.EmailUserName, Melvevan.Libraries.VelviTia.Encryption.Utils.Decrypt(emailDetails.EmailPassword), emailDetails.UseSSL);
                    oClient.Send( oEmail);
                    _jobLogger.Info($"The completion email was sent successfully");
                    Logging.LogInfo($"The completion email was sent successfully");
               
                }
            }
            catch (Exception exc)
            {
                // Any e-mail failure is only logged, so it can never change the job status or stop
                // the save and unlock that follow.
                string emailError = EmailClient.GetFormattedEmailException(exc);
                _jobLogger.Warning($"FAILED: The completion email could not be sent: " + emailError);
                Logging.LogWarn($"FAILED: The completion email could not be sent: " + emailError);
            }

        }

        private async Task ExecuteTasks(bool bIsPreTasks)
        {
            if (!Aborted)
            {
                RaiseUpdate("Executing " + (bIsPreTasks ? "\'Before\'" : "\'After\'") + " Processes");
                List<string> oProcs = m_oJob.GetTasks(bIsPreTasks);

                foreach (string defString in oProcs)
                {
                    ObmenoTask oTask = ObmenoTask.Deserialize(defString);
                    if (oTask.TaskType == ObmenoTask.TaskTypeEnum.Process)
                    {
                        try
                        {
                            Process proc = new Process();
                            proc.StartInfo.FileName = oTask.Process;
                            proc.StartInfo.Arguments = oTask.Arguments;
                            // UseShellExecute lets the task be a document or a script as well as
                            // an executable.
                            proc.StartInfo.UseShellExecute = true;
                            proc.StartInfo.WorkingDirectory = oTask.WorkingFolder;

                            if (oTask.WaitForCompletion)
                            {
                                proc.Start();
                                // Blocks the calling thread until the process exits. The await
                                // that follows adds no asynchrony.
                                proc.WaitForExit();
                                await Task.CompletedTask;
                                _jobLogger.Info($"Process {oTask.Process} Exited with code = {proc.ExitCode}");
                                proc.Dispose();
                            }
                            else
                            {
                                // Fire and forget. The returned task is not observed, and the
                                // process is disposed in its Exited handler.
                                RunProcessAsync(proc);
                                _jobLogger.Info($"Process {oTask.Process} No Exit code available. Not waiting for Exit");
                            }
                        }
                        catch (Exception exc)
                        {
                            // This is written to the application log, not the job log, so launch
                            // failures do not appear in the per-job log or the e-mail.
                            Logging.LogError("Launching [" + oTask.Process + "] caused " + exc.Message);
                        }
                    }
                }
            }
            else
            {
                _jobLogger.Info("Processes are not being launched because the Job was aborted by the user.");
            }
        }

        private static Task<int> RunProcessAsync(Process process)
        {
            var tcs = new TaskCompletionSource<int>();

            // Exited is only raised when EnableRaisingEvents is set before Start.
            process.EnableRaisingEvents = true;
            process.Exited += (sender, args) =>
            {
                // ExitCode is read before Dispose, because it is no longer available after
                // disposal.
                tcs.SetResult(process.ExitCode);
                process.Dispose();
            };

            process.Start();

            return tcs.Task;
        }

        /// <summary>
        /// Create a specific instance of a JobProcessor based on the job.
        /// Implemented as a factory method.
        /// </summary>
        /// <param name="oJob"></param>
        /// <returns></returns>
        public static BaseJobProcessor CreateProcessor(ObmenoJob oJob)
        {
            BaseJobProcessor processor = null;

            // Reload the Application Server settings before we do anything,
            // could have been carried out via another app, such as XeniumCore
            ServerTools.ForceInit();

            switch (oJob.JobType)
            {
                case ObmenoJob.JobTypeEnum.Backup:
                {
                    // Snapshot-only backups never touch a saved location, so the location is not
                    // looked up for them.
                    if (oJob.Backup.SnapshotOnly) 
                        processor = new SnapshotJobProcessor();
                    else
                    {
                        var savedLocation = ObmenoCoreSettings.Instance.SavedLocations.FirstOrDefault(x => x.Id == oJob.Backup.SavedLocationId);
                        if (savedLocation == null) throw new ApplicationException("The Job refers to a Saved Location that does not exist.");

                        // Local file system destinations choose between a legacy de-duplication
                        // backup, a true differential backup and a standard backup. Any other
                        // location uses the SSH processor.
                        if (savedLocation.IsLocalFileSystem)
                            if (oJob.Backup.PerformDifferentialBackup)
                            {
                                if (oJob.Backup.LegacyDifferentialBackup)
                                    processor = new DeDuplicationBackupJobProcessor();
                                else
                                    processor = new TrueDiffBackupJobProcessor();

                            }
                            else
                                processor = new StandardBackupJobProcessor();
                        else
                            processor = new SSHBackupJobProcessor();
                    }

                    break;
                }
                case ObmenoJob.JobTypeEnum.Migration:
                    processor = new MigrationJobProcessor();
                    break;
                case ObmenoJob.JobTypeEnum.Restore:
                    processor = new RestoreJobProcessor();
                    break;
                case ObmenoJob.JobTypeEnum.Replication:
                    processor = new ReplicationTruDiffJobProcessor();
                    break;
            }
            // Returns null for a JobType that none of these cases handle.
            return processor;
        }


        #endregion

        #region IDisposable Support

        private bool disposedValue = false; // To detect redundant calls

        protected virtual void Dispose(bool disposing)
        {
            if (!disposedValue)
            {
                if (disposing)
                {
                    // Dispose repeats Disconnect safely, because both fields are set to null after
                    // the first call.
                    Disconnect();
                }

                disposedValue = true;
            }
        }


        // This code added to correctly implement the disposable pattern.
        public void Dispose()
        {
            // Do not change this code. Put cleanup code in Dispose(bool disposing) above.
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        #endregion
    }
}
