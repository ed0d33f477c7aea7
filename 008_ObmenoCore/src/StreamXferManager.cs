/*
 * Transfers a disk or VM image between a XenServer host's HTTP handlers and a local stream, a
 * second host, or a file on the host that curl reads or writes over SSH. Each public method
 * creates a XenServer task and appends its reference as task_id to the URL, so the host binds the
 * HTTP transfer to that task. The copy reports progress from the task's own percentage, and the
 * method then polls the task until it leaves pending. Copy errors are logged, not thrown, so
 * callers read the outcome from the returned task's status. The cancellation callback set up in
 * the constructor acts on whichever tasks, request and SSH command are in the fields at that
 * moment.
 */
using System;
using System.IO;
using System.Linq;
using System.Net;
using System.Text.RegularExpressions;
using System.Threading;
using Melvevan.Libraries.VelviTia.Streams;
using Renci.SshNet;
using XenAPI;
using Session = XenAPI.Session;
using SysTask = System.Threading.Tasks.Task;
using XenTask = XenAPI.Task;

namespace Obmeno.Core
{
    /// <summary>
    /// Moves a VM or disk stream between a XenServer host's HTTP handlers (export, import,
    /// export_raw_vdi, import_raw_vdi) and a local stream, another host, or a file on the host
    /// (curl run over SSH). Each transfer is tracked by a XenServer task, which is returned when it
    /// has finished; an abort cancels the tasks and the transfer. (The async C# successor of the
    /// VB StreamXferManager.)
    /// </summary>
    public class StreamXferManager : IDisposable
    {
        public event EventHandler<StreamMetricsArgs> StreamXferProgress;
        public event EventHandler<string> LogInfo;
        public event EventHandler<string> LogWarning;
        public event EventHandler<string> LogError;
        public event EventHandler<Exception> LogException;

        /// <summary>
        /// Upper bound on GetCompletedTask's polling; a task still pending after 120 seconds is
        /// returned as pending.
        /// </summary>
        private const int TASK_WAIT_SECONDS = 120;
        private readonly string _purpose;
        private readonly Session _session;
        private readonly Session _destSession;
        private readonly CancellationToken _cancellationToken;
        private readonly CancellationTokenRegistration _cancellationRegistration;
        /// <summary>
        /// Set by each transfer method before its copy starts, so the cancellation callback can
        /// cancel the task that is current.
        /// </summary>
        private XenRef<XenTask> _taskRef;
        private XenRef<XenTask> _destTaskRef;
        /// <summary>
        /// Replaced by every CreateRequest call, so an abort reaches only the latest request.
        /// </summary>
        private HttpWebRequest _request;
        private SshCommand _transferCmd;

        public StreamXferManager(string purpose, SessionAndInfo session, SessionAndInfo destSession, CancellationToken cancellationToken)
        {
            _purpose = purpose;
            _session = session;
            _destSession = destSession;
            _cancellationToken = cancellationToken;
            // Every step is wrapped or null-checked, so one failed cancel does not stop the rest,
            // and a cancel before any transfer finds null fields and does nothing.
            _cancellationRegistration = cancellationToken.Register(() =>
            {
                TryCancel(_session, _taskRef);
                TryCancel(_destSession, _destTaskRef);
                try { _request?.Abort(); } catch (Exception) { }
                try { _transferCmd?.CancelAsync(); } catch (Exception) { }
            });
        }

        /// <summary>
        /// Read from the token itself, so the callback, the logging and GetCompletedTask all agree
        /// on whether an abort happened.
        /// </summary>
        public bool Aborted => _cancellationToken.IsCancellationRequested;

        private static void TryCancel(Session oSession, XenRef<XenTask> oTaskRef)
        {
            // A null reference means no task was created for that session; errors from the cancel
            // call are swallowed so the callback goes on.
            if (oTaskRef == null) return;
            try { XenTask.cancel(oSession, oTaskRef); } catch (Exception) { }
        }

        /// <summary>
        /// Hides session ids before a URL or command is written to the log.
        /// </summary>
        private static string MaskSessionId(string sText) => string.IsNullOrEmpty(sText) ? sText : Regex.Replace(sText, "session_id=[^&'\"\\s]*", "session_id=****");

        /// <summary>
        /// Prepares a value for single quotes in the shell: each ' becomes '\'' (close, escaped
        /// quote, reopen), so it's inside quotes gives it's back; null stays null.
        /// </summary>
        private static string EscapeShellArg(string sValue) => sValue?.Replace("'", "'\\''");

        /// <summary>
        /// The purpose becomes the task description; null is stored as an empty string.
        /// </summary>
        private XenRef<XenTask> CreateTask(Session oSession, string sLabel) => XenTask.create(oSession, sLabel, _purpose ?? "");

        private CopyToProgress CreateProgress(Func<double?> fPercentage)
        {
            // Progress events are forwarded as StreamXferProgress with this manager as sender, and
            // fPercentage is given to the progress object as its external percentage.
            var oProgress = new CopyToProgress(_purpose) { ExternalPercentageCalc = fPercentage };
            oProgress.ProgressReporter = args => StreamXferProgress?.Invoke(this, args);
            return oProgress;
        }

        /// <summary>
        /// The percentage XenServer reports for the task, when it is known.
        /// </summary>
        private Func<double?> TaskPercentage(Session oSession, XenRef<XenTask> oTaskRef) => () =>
        {
            // XenServer reports progress as a fraction from 0 to 1, so 0.42 becomes 42; any error
            // gives null, so a failing query does not break the copy.
            try { return XenTask.get_progress(oSession, oTaskRef) * 100d; }
            catch (Exception) { return null; }
        };

        private HttpWebRequest CreateRequest(string sURL, string sMethod)
        {
            var oRequest = (HttpWebRequest)WebRequest.Create(sURL);
            oRequest.Method = sMethod;
            // Infinite timeouts keep a long transfer from being cut off by the default limits, and
            // unbuffered writes send the body out as it is copied instead of holding it in memory.
            oRequest.Timeout = Timeout.Infinite;
            oRequest.ReadWriteTimeout = Timeout.Infinite;
            oRequest.AllowWriteStreamBuffering = false;
            // Remembered so the cancellation callback can abort it.
            _request = oRequest;
            return oRequest;
        }

        /// <summary>
        /// Waits for the task to leave the pending state and returns its record (cancelled after an
        /// abort).
        /// </summary>
        private XenTask GetCompletedTask(Session oSession, XenRef<XenTask> oTaskRef)
        {
            var oWatch = System.Diagnostics.Stopwatch.StartNew();
            XenTask oTask = XenTask.get_record(oSession, oTaskRef);
            // Polls four times a second and stops early on abort or after TASK_WAIT_SECONDS.
            while (oTask.status == task_status_type.pending && !Aborted && oWatch.Elapsed.TotalSeconds < TASK_WAIT_SECONDS)
            {
                Thread.Sleep(250);
                oTask = XenTask.get_record(oSession, oTaskRef);
            }
            // The fetched record does not carry its own reference, so it is set here for callers.
            oTask.opaque_ref = oTaskRef;
            // After an abort the status is reported as cancelled whatever the host said.
            if (Aborted) oTask.status = task_status_type.cancelled;

            string sMessage = "XenServer Task result : " + oTask.status.ToString().ToUpper();
            switch (oTask.status)
            {
                case task_status_type.pending:
                case task_status_type.cancelled: LogWarning?.Invoke(this, sMessage); break;
                case task_status_type.failure: LogError?.Invoke(this, sMessage); break;
                case task_status_type.success: LogInfo?.Invoke(this, sMessage); break;
            }
            return oTask;
        }

        private void LogTransferFailure(Exception ex)
        {
            // After an abort the exception comes from the aborted request, so only its message is
            // logged; otherwise the whole exception is passed on.
            if (Aborted) LogError?.Invoke(this, ex.Message);
            else LogException?.Invoke(this, ex);
        }

        /// <summary>
        /// Streams the export at sURL into oLocalStr.
        /// </summary>
        public async System.Threading.Tasks.Task<XenTask> ExportStreamFromURLAsync(string sURL, Stream oLocalStr)
        {
            _taskRef = CreateTask(_session, "URL to Stream Transfer (Source)");
            // Appended with &, so sURL must already have a query string.
            sURL += "&task_id=" + _taskRef.opaque_ref;
            LogInfo?.Invoke(this, "Exporting from " + MaskSessionId(sURL));
            try
            {
                using (var oResponse = await CreateRequest(sURL, "GET").GetResponseAsync())
                using (var oRemoteStr = oResponse.GetResponseStream())
                {
                    LogInfo?.Invoke(this, "Transfer Started");
                    // An unknown content length (-1) is passed to the copy as 0.
                    await oRemoteStr.CopyToAsync(Math.Max(0, oResponse.ContentLength), oLocalStr, CreateProgress(TaskPercentage(_session, _taskRef)), _cancellationToken);
                }
            }
            catch (Exception ex)
            {
                LogTransferFailure(ex);
            }
            // Reached on success and on failure, because the copy's exceptions are caught above.
            return GetCompletedTask(_session, _taskRef);
        }

        /// <summary>
        /// Uploads oLocalStr to the import at sURL.
        /// </summary>
        public async System.Threading.Tasks.Task<XenTask> ImportStreamToURLAsync(string sURL, Stream oLocalStr)
        {
            _taskRef = CreateTask(_session, "Stream to URL Transfer (Destination)");
            sURL += "&task_id=" + _taskRef.opaque_ref;
            LogInfo?.Invoke(this, "Importing to " + MaskSessionId(sURL));
            try
            {
                // A seekable stream sends only what is left: Length 1000 at Position 200 gives
                // 800; a stream that cannot seek gives -1, which PutStreamAsync sends chunked.
                await PutStreamAsync(sURL, oLocalStr, oLocalStr.CanSeek ? oLocalStr.Length - oLocalStr.Position : -1, TaskPercentage(_session, _taskRef));
            }
            catch (Exception ex)
            {
                LogTransferFailure(ex);
            }
            return GetCompletedTask(_session, _taskRef);
        }

        private async SysTask PutStreamAsync(string sURL, Stream oSourceStr, long lLength, Func<double?> fPercentage)
        {
            var oRequest = CreateRequest(sURL, "PUT");
            // A known length is sent as Content-Length; otherwise chunked encoding is used, as the
            // size need not be known up front.
            if (lLength >= 0) oRequest.ContentLength = lLength;
            else oRequest.SendChunked = true;
            using (var oImportStr = await oRequest.GetRequestStreamAsync())
                await oSourceStr.CopyToAsync(Math.Max(0, lLength), oImportStr, CreateProgress(fPercentage), _cancellationToken);
            // The response is fetched after the body is written so the upload completes; an HTTP
            // error status surfaces as a WebException, caught by the caller.
            using (await oRequest.GetResponseAsync()) { }
        }

        /// <summary>
        /// Streams an export of the source host into an import of the destination host through
        /// this machine; with bUseTempFiles the export is first written to a temporary file.
        /// </summary>
        public async System.Threading.Tasks.Task<XenTask> ManagedTransferURLToURLAsync(string sExportURL, string sImportURL, bool bUseTempFiles)
        {
            _taskRef = CreateTask(_session, "Non-Direct URL to URL Transfer (Source)");
            sExportURL += "&task_id=" + _taskRef.opaque_ref;
            _destTaskRef = CreateTask(_destSession, "Non-Direct URL to URL Transfer (Destination)");
            sImportURL += "&task_id=" + _destTaskRef.opaque_ref;
            LogInfo?.Invoke(this, "Exporting from " + MaskSessionId(sExportURL));
            LogInfo?.Invoke(this, "Importing to " + MaskSessionId(sImportURL));

            // GetTempFileName creates an empty file at once, which is why the finally block
            // deletes it even if the export never starts.
            string sTempFile = bUseTempFiles ? Path.GetTempFileName() : null;
            try
            {
                using (var oResponse = await CreateRequest(sExportURL, "GET").GetResponseAsync())
                using (var oRemoteStr = oResponse.GetResponseStream())
                {
                    // Without a temporary file the export response body is piped straight into the
                    // import PUT, passing the export's length (-1 makes it chunked); progress
                    // follows the source task.
                    if (sTempFile == null)
                        await PutStreamAsync(sImportURL, oRemoteStr, oResponse.ContentLength, TaskPercentage(_session, _taskRef));
                    else
                        using (var oTempStr = File.Create(sTempFile))
                            await oRemoteStr.CopyToAsync(Math.Max(0, oResponse.ContentLength), oTempStr, CreateProgress(TaskPercentage(_session, _taskRef)), _cancellationToken);
                }
                // The second stage starts only after the export response is closed, and its
                // progress follows the destination task.
                if (sTempFile != null)
                    using (var oTempStr = File.OpenRead(sTempFile))
                        await PutStreamAsync(sImportURL, oTempStr, oTempStr.Length, TaskPercentage(_destSession, _destTaskRef));
            }
            catch (Exception ex)
            {
                LogTransferFailure(ex);
            }
            finally
            {
                // Runs on success, failure and abort alike.
                if (sTempFile != null && File.Exists(sTempFile)) File.Delete(sTempFile);
            }
            // The destination task is returned because the import decides the result; the source
            // task is not waited for.
            return GetCompletedTask(_destSession, _destTaskRef);
        }

        /// <summary>
        /// Has the host fetch the export at sURL into sFile with curl (gzip at iCompressionLevel when
        /// it is above -1). The transfer is stopped when fSpaceCheck reports the host's root
        /// partition above 90 % used.
        /// </summary>
        public async System.Threading.Tasks.Task<XenTask> CurlFileFromURLAsync(SshClient oSSHClient, string sURL, string sFile, int iCompressionLevel, Func<long> fSpaceCheck)
        {
            _taskRef = CreateTask(_session, "Unmanaged URL to File (Source)");
            sURL += "&task_id=" + _taskRef.opaque_ref;
            // With level 6 this gives curl 'url' | gzip -c6 --rsyncable > 'file'; with -1 curl
            // writes the file itself with -o and nothing is compressed.
            string sCommand = iCompressionLevel > -1
                ? string.Format("curl '{0}' | gzip -c{2} --rsyncable > '{1}'", EscapeShellArg(sURL), EscapeShellArg(sFile), iCompressionLevel)
                : string.Format("curl -o '{1}' '{0}'", EscapeShellArg(sURL), EscapeShellArg(sFile));
            LogInfo?.Invoke(this, "Export Command is : " + MaskSessionId(sCommand));
            await RunCurlAsync(oSSHClient, sCommand, _session, _taskRef, () =>
            {
                // fSpaceCheck returns the percentage used: 90 or below lets the transfer go on,
                // while 93 stops it with the message below.
                long lUsed = fSpaceCheck();
                if (lUsed <= 90) return null;
                return "Root Partition on XenServer is at : " + lUsed + "%" + Environment.NewLine +
                       "The Backup was stopped because the free space on the XenServer Root partition dropped below 90%. This may indicate a failed mount point and processing was aborted to prevent server failure.";
            });
            return GetCompletedTask(_session, _taskRef);
        }

        /// <summary>
        /// Has the host upload sFile to the import at sURL with curl.
        /// </summary>
        public async System.Threading.Tasks.Task<XenTask> CurlFileToURLAsync(SshClient oSSHClient, string sURL, string sFile)
        {
            _taskRef = CreateTask(_session, "Unmanaged File to URL (Destination)");
            sURL += "&task_id=" + _taskRef.opaque_ref;
            // The empty Transfer-Encoding header removes that header from curl's upload, -k skips
            // certificate checks, and -T sends the file as the request body.
            string sCommand = string.Format("curl -H 'Transfer-Encoding:' -k -T '{0}' '{1}'", EscapeShellArg(sFile), EscapeShellArg(sURL));
            LogInfo?.Invoke(this, "Import Command is : " + MaskSessionId(sCommand));
            // An upload has no stop condition, so the check always returns null.
            await RunCurlAsync(oSSHClient, sCommand, _session, _taskRef, () => null);
            return GetCompletedTask(_session, _taskRef);
        }

        /// <summary>
        /// Runs the command on the host, reporting the task's progress every two seconds;
        /// fStopReason gives a reason to stop it early.
        /// </summary>
        private async SysTask RunCurlAsync(SshClient oSSHClient, string sCommand, Session oSession, XenRef<XenTask> oTaskRef, Func<string> fStopReason)
        {
            var oProgress = CreateProgress(TaskPercentage(oSession, oTaskRef));
            oProgress.ReportingInterval = 0;
            _transferCmd = oSSHClient.CreateCommand(sCommand);
            // The command starts without blocking; the loop below polls it until it ends.
            var oAsync = _transferCmd.BeginExecute();
            oProgress.Report((0, 0, StreamStateEnum.Start));
            while (!oAsync.IsCompleted)
            {
                // The wait is not tied to the token; an abort cancels the command through the
                // constructor's callback, and the loop then sees it completed.
                await SysTask.Delay(2000);
                string sStop = null;
                // An exception from the check is logged and counts as no reason to stop.
                try { sStop = fStopReason(); } catch (Exception ex) { LogException?.Invoke(this, ex); }
                if (sStop != null)
                {
                    LogError?.Invoke(this, sStop);
                    // Cancels the command and then its task; break leaves the loop so EndExecute
                    // can collect the result.
                    try { _transferCmd.CancelAsync(); } catch (Exception) { }
                    TryCancel(oSession, oTaskRef);
                    break;
                }
                oProgress.Report((0, 0, StreamStateEnum.Progress));
            }
            // A failure here, such as one caused by a cancel, is logged as a transfer failure and
            // does not stop the completion report.
            try { _transferCmd.EndExecute(oAsync); } catch (Exception ex) { LogTransferFailure(ex); }
            oProgress.Report((0, 0, StreamStateEnum.Complete));

            // Exit 0 logs any output, 141 and 56 are logged as warnings, and any other code logs
            // the last stderr line that starts with curl, or nothing when there is none.
            switch (_transferCmd.ExitStatus)
            {
                case 0:
                    if (!string.IsNullOrEmpty(_transferCmd.Result)) LogInfo?.Invoke(this, "Command Result is : " + _transferCmd.Result);
                    break;
                case 141:
                    LogWarning?.Invoke(this, "Command finished with Exit Code = " + _transferCmd.ExitStatus);
                    break;
                case 56:
                    LogWarning?.Invoke(this, "Command finished with Exit Code = " + _transferCmd.ExitStatus + ". This is expected, but your VM should be checked manually.");
                    break;
                default:
                    string sLast = (_transferCmd.Error ?? "").Split('\n').LastOrDefault(s => s.StartsWith("curl"));
                    if (sLast != null) LogError?.Invoke(this, sLast);
                    break;
            }
        }

        public void Dispose()
        {
            // Unregistering stops the cancellation callback from touching this object after
            // disposal.
            _cancellationRegistration.Dispose();
            _transferCmd?.Dispose();
        }
    }
}
