/*
 * A console entry point that runs one Obmeno job, given by its UUID, through the API and prints
 * progress until the job ends. Main connects the shared ObmenoAPIConnection, subscribes the
 * handlers to its job and VM events and parses the command line. RunMainCodeAsync then asks the
 * service by POST to start the job and polls a flag. The event handlers ignore other jobs and
 * print progress. Complete, Aborted or a refused start clears _jobIsActive, which ends the
 * polling; Complete and Aborted also set _exitCode, which Main returns.
 */
using Fclp;
using Melvevan.Libraries.VelviTia.Extensions;
using CommonLicensing.Lib;
using System;
using System.Configuration;
using System.Net.Http;
using System.Text;
using System.Threading.Tasks;
using Obmeno.APIInteraction;
using Obmeno.Core.JobProcessors;
using Obmeno.Core.VMProcessors;
using static Obmeno.Core.Jobs.LastRun;
using Application = System.Windows.Forms.Application;

namespace Obmeno.JobRunner
{
    internal static class ConsoleRunner
    {
        static readonly Options _options = new Options();
        /// <summary>
        /// The last job message printed, kept so UpdateStatus can skip repeats.
        /// </summary>
        static string _lastJobStatus = string.Empty;
        static string _jobUUID;
        /// <summary>
        /// Set before the start request and cleared by Complete, Aborted or a refused start; the
        /// wait loop in RunMainCodeAsync polls it.
        /// </summary>
        static bool _jobIsActive = false;
        /// <summary>
        /// The last whole percentage seen by VMProgress, shared by every VM of the job.
        /// </summary>
        static int _lastPerc = 0;
        // The exit code: 0 when the job completed without errors, 1 on any failure.
        static int _exitCode = 1;

        public static async Task<int> Main()
        {
            try
            {
                LicensingManager.ImpersonatedProductName = "Obmeno";

                WriteMessage("Connecting to Obmeno Job Server...", ConsoleColor.DarkCyan);
                
                // Call Older .net framework settings
                try
                {
                    // The URL comes from the appSettings key ObmenoAPIUrl. The next call blocks
                    // for up to 10 seconds on InitAsync, and an exception thrown in that time
                    // arrives wrapped in an AggregateException, which the catch below unwraps.
                    var url = ConfigurationManager.AppSettings["ObmenoAPIUrl"];
                    // Local API control
                    ObmenoAPIConnection.Instance.InitAsync(url).Wait(10000);
                    // Subscribed before RunMainCodeAsync requests the job, so the handlers are in
                    // place when its events start arriving.
                    ObmenoAPIConnection.Instance.JobUpdate += UpdateStatus;
                    ObmenoAPIConnection.Instance.JobStart += Started;
                    ObmenoAPIConnection.Instance.JobComplete += Complete;
                    ObmenoAPIConnection.Instance.JobAbort += JobAborted;
                    ObmenoAPIConnection.Instance.VMStart += VMStarted;
                    ObmenoAPIConnection.Instance.VMComplete += VMComplete;
                    ObmenoAPIConnection.Instance.VMUpdate += VMProgress;

                    var commandLineResult = ParseCommandLine();

                    // A missing -u/--uniqueid makes this true. The key press keeps the console
                    // open so the error can be read, and _exitCode is still 1.
                    if (commandLineResult.HasErrors)
                    {
                        WriteMessage(commandLineResult.ErrorText, ConsoleColor.Red);
                        WriteMessage("Any key to continue...", ConsoleColor.Red);
                        Console.ReadKey();
                        return _exitCode;
                    }

                    await RunMainCodeAsync();
                }
                catch (Exception ex)
                {
                    // Errors here, including HTTP failures from the start request, end the run
                    // with whatever _exitCode holds: 1 unless Complete has already set 0.
                    WriteMessage("Obmeno API failure", ConsoleColor.DarkRed);
                    WriteMessage((ex.InnerException ?? ex).Message, ConsoleColor.DarkRed);
                }
            }
            catch (Exception e)
            {
                // Reached only for exceptions outside the inner try, or ones thrown while printing
                // in its catch. The full text with the stack trace is shown, then a key press is
                // awaited.
                if (e.InnerException != null)
                    WriteMessage(e.InnerException.ToString(), ConsoleColor.Red);
                else
                    WriteMessage(e.ToString(), ConsoleColor.Red);

                WriteMessage("Any key to continue...", ConsoleColor.Red);
                Console.ReadKey();
            }
            finally
            {
                // Runs on every path, including the early return on command-line errors. Under Mono
                // without a display there is no windowing system, and so no window to close.
                try { Application.Exit(); } catch (TypeInitializationException) { }
            }
            return _exitCode;
        }

        private static async Task RunMainCodeAsync()
        {
            _jobUUID = _options.JobUniqueId;

            // Ctrl+C sends a DELETE asking the service to abort this job. The runner goes on until
            // the job's Aborted event ends the wait below.
            Console.CancelKeyPress += async (s, e) => { e.Cancel = true; await StartAbortSequenceAsync(); };
            WriteMessage($"The Job {_jobUUID} is being executed.", ConsoleColor.DarkYellow);
            // Raised before the POST so that a Complete arriving while the request is still in
            // flight isn't dropped by Complete's check of this flag.
            _jobIsActive = true;

            // The booleans print as "True"/"False", for example api/processing/abc/False/False.
            // A refusal (no such job, running already) is printed and ends the wait. The loop after
            // it polls every 5 seconds until Complete or Aborted clears _jobIsActive.
            await RESTHelpers.ExecutePost<string>(ObmenoAPIConnection.Instance.HTTPClient,
                    $"api/processing/{_jobUUID}/{_options.Force}/{_options.ResumeFailedJobs}", null, error =>
                    {
                        // Called only for a non-success status. onSuccess is null, so an accepted
                        // start prints nothing here.
                        WriteMessage(error, ConsoleColor.Red);
                        _jobIsActive = false;
                    });

            // API has signalled this process to close down.
            while (_jobIsActive)
                await Task.Delay(5000);
        }

        /// <summary>
        /// The flags are -u/--uniqueid (required), -f/--force and -r/--resume. The last two take a
        /// value read by Boolean.Parse, so only true or false in any letter case, as in -f true.
        /// </summary>
        private static ICommandLineParserResult ParseCommandLine()
        {
            WriteMessage($"Command Line : {Environment.CommandLine}");

            var commandLineParser = new FluentCommandLineParser();

            commandLineParser.Setup<string>('u', "uniqueid")
                .Callback(value => _options.JobUniqueId = value)
                .Required()
                .WithDescription("The UUID of the Job you wish to run.");

            commandLineParser.Setup<string>('f', "force")
                .Callback(value => _options.Force = Boolean.Parse(value))
                .WithDescription("Forces a job to run even if it is Running or locked.");

            commandLineParser.Setup<string>('r', "resume")
               .Callback(value => _options.ResumeFailedJobs = Boolean.Parse(value))
               .WithDescription("Resumes a job and processes failed VMs.");


            return commandLineParser.Parse(Environment.GetCommandLineArgs());
        }

        /// <summary>
        /// No callbacks are passed, so the service's reply is not shown, even a refusal. Ending the
        /// run is left to JobAborted.
        /// </summary>
        private static async Task StartAbortSequenceAsync()
        {
            WriteMessage("The Job has been signalled to Abort... Please Wait", ConsoleColor.Yellow);

            await RESTHelpers.ExecuteDelete<string>(ObmenoAPIConnection.Instance.HTTPClient,
                $"api/processing/{_jobUUID}", null, null);
        }

        private static void JobAborted(object sender, JobStatus oStatus)
        {
            // Events for other jobs on the shared hub are ignored, and each handler below filters
            // the same way.
            if (oStatus.JobUniqueId != _jobUUID) return;
            // Besides Complete and a refused start, this is the only place that ends the wait loop
            // in RunMainCodeAsync.
            WriteMessage("Aborted @ " + DateTime.Now.ToString(), ConsoleColor.Red);
            _exitCode = 1;
            _jobIsActive = false;
        }

        #region Running/Progress update methods

        private static void Started(object sender, JobStatus oStatus)
        {
            if (oStatus.JobUniqueId != _jobUUID) return;
            WriteMessage("Starting @ " + DateTime.Now.ToString(), ConsoleColor.DarkYellow);
        }

        private static void Complete(object sender, JobStatus oStatus)
        {
            if (oStatus.JobUniqueId != _jobUUID) return;
            WriteMessage("Complete @ " + DateTime.Now.ToString(), ConsoleColor.DarkYellow);
            // The result prints for every Complete of this job, even one after Aborted; only the
            // exit code and the flag are guarded below.
            WriteMessage("Result : " + oStatus.OverallStatusString, ConsoleColor.DarkYellow);
            // Errors and fatal errors fail the run; success and warnings pass.
            if (!_jobIsActive) return;
            // Relies on RunStatusEnum's ordering: any value ordered below Error yields 0.
            _exitCode = oStatus.OverallStatus < RunStatusEnum.Error ? 0 : 1;
            _jobIsActive = false;
        }

        private static void UpdateStatus(object sender, JobStatus oStatus)
        {
            if (oStatus.JobUniqueId != _jobUUID) return;
            // Empty messages and repeats of the last printed one are skipped: updates A, A, B, A
            // print A, B, A.
            if (!string.IsNullOrEmpty(oStatus.LastMessage))
            {
                if (_lastJobStatus != oStatus.LastMessage)
                {
                    WriteMessage(oStatus.LastMessage);
                    _lastJobStatus = oStatus.LastMessage;
                }
            }
        }

        private static void VMStarted(object sender, VMStatus vmStatus)
        {
            if (vmStatus.JobUUID != _jobUUID) return;
            string vmStarted = "Starting VM {0}";
            WriteMessage("================================================================");
            WriteMessage(string.Format(vmStarted, vmStatus.MachineName));
        }

        private static void VMComplete(object sender, VMStatus vmStatus)
        {
            if (vmStatus.JobUUID != _jobUUID) return;
            string vmComplete = "Completed VM {0}";
            WriteMessage(string.Format(vmComplete, vmStatus.MachineName));
            WriteMessage("================================================================");
        }

        public static void VMProgress(object sender, VMStatus vmStatus)
        {
            if (vmStatus.JobUUID != _jobUUID) return;

            // A null Percentage counts as 0, and the cast truncates, so 42.9 shows as 42.
            int progress = 0;

            if (vmStatus.Percentage.HasValue)
                progress = (int)vmStatus.Percentage.Value;

            // Only show differing percentages
            if (_lastPerc != progress)
            {
                // Because _lastPerc is shared, 10.2 then 10.8 from one VM prints once, but two VMs
                // reporting different values in turn print on every update.
                StringBuilder sb = new StringBuilder();

                // Each line is pipe separated: time, machine, whole percent, bytes processed,
                // elapsed time, estimated duration, current rate and average rate per second.
                sb.AppendFormat("{0} | ", DateTime.Now);
                // The Stalled? marker is added when MinutesSinceDataRead exceeds 1.
                sb.AppendFormat("{0} | ", vmStatus.MachineName + (vmStatus.MinutesSinceDataRead > 1 ? " (Stalled?) " : ""));
                sb.AppendFormat("{0}% | ", progress);
                sb.AppendFormat("{0} | ", vmStatus.BytesProcessed.AsByteString());
                sb.AppendFormat("{0} | ", vmStatus.Duration.AsTimeString());
                sb.AppendFormat("{0} | ", vmStatus.EstimatedDuration.AsTimeString());
                sb.AppendFormat("{0} | ", vmStatus.Rate.AsByteString() + "/s");
                sb.AppendFormat("{0} | ", vmStatus.AverageRate.AsByteString() + "/s");

                WriteMessage(sb.ToString()); // No logger in this as its so common
            }
            // Stored even when nothing was printed, so it always equals the last reported value.
            _lastPerc = progress;
        }

        #endregion

        #region API Access Error Catch

        private static void HandleAPICallError(Exception ex)
        {
            // Prints the stack trace alone, without the exception message.
            WriteMessage(ex.StackTrace, ConsoleColor.Red);
        }

        #endregion

        #region Message Shortcuts

        private static void WriteMessage(string message)
        {
            // Resets to the default colour first, because the coloured overload below leaves its
            // colour set for later output.
            Console.ResetColor();
            Console.WriteLine(message);
        }

        private static void WriteMessage(string message, ConsoleColor displaycolor)
        {
            Console.ForegroundColor = displaycolor;
            Console.WriteLine(message);
        }

        #endregion
    }
}
