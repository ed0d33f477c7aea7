/*
 * Loads one job, either locally through BackupJobManager or from a remote API, then prints its
 * details, checks its state, and runs it only when it is free. Local runs create a processor and
 * subscribe the status handlers directly to its events. Remote runs open a SignalR hub connection
 * to host:port, route the hub messages to the same handlers with a null sender, and invoke
 * StartJob. Every handler compares the status's job id with m_sJobId, which Main sets from the
 * loaded job before execution, so output for other jobs is ignored. Messages go to the console and
 * to Logger, whose file Main deletes at startup.
 */
using System;
using System.Linq;
using System.Threading.Tasks;
using Melvevan.Libraries.VelviTia.ErrorHandling;
using Obmeno.API.Proxy;
using Obmeno.Core;
using Obmeno.Core.Jobs;

using CommandLine;
using CommandLine.Text;
using Melvevan.Libraries.VelviTia;
using Microsoft.AspNet.SignalR.Client;

namespace Obmeno.JobRunner
{
    internal static class MainModule
    {
        private delegate void Started_Delegate(BaseProcessor sender, ProcessorStatus oStatus);
        private delegate void UpdateStatus_Delegate(BaseProcessor sender, ProcessorStatus oStatus);
        private delegate void Progress_Delegate(BaseProcessor sender, ProcessorStatus oStatus);
        private delegate void Complete_Delegate(BaseProcessor sender, ProcessorStatus oStatus);
        private delegate void VMStarted_Delegate(BaseProcessor sender, ProcessorStatus oStatus);
        private delegate void VMProgress_Delegate(BaseProcessor sender, ProcessorStatus oStatus);
        private delegate void VMComplete_Delegate(BaseProcessor sender, ProcessorStatus oStatus);

        /// <summary>
        /// Id of the job this run reports on. Main assigns it after loading the job and before
        /// starting it, and every status handler filters on it.
        /// </summary>
        private static string m_sJobId = "";

        /// <summary>
        /// Set only on the local path; the processor whose events the handlers are attached to.
        /// </summary>
        private static BaseProcessor m_oProcessor = null;
        /// <summary>
        /// Set only on the remote path; Complete clears it once the watched job finishes.
        /// </summary>
        private static HubConnection m_oProcessingHub;


        /// <summary>
        /// The console line gets a timestamp prefix, but Logger receives the bare message.
        /// </summary>
        private static void WriteMessage(string sMsg)
        {
            Console.WriteLine(DateTime.Now.ToString() + " | " + sMsg);

            Logger.WriteLine(sMsg);
        }

        /// <summary>
        /// Writes with no timestamp. The finally block restores the caller's colour even if writing
        /// throws, and the empty catch keeps a console or log failure from stopping the job flow.
        /// </summary>
        private static void WriteMessage(string sMsg, ConsoleColor oCol)
        {
            ConsoleColor oPreviousCol = Console.ForegroundColor;
            try
            {
                Console.ForegroundColor = oCol;
                Console.WriteLine(sMsg);

                Logger.WriteLine(sMsg);
            }
            catch (Exception)
            {
            }
            finally
            {
                Console.ForegroundColor = oPreviousCol;
            }
        }

        /// <summary>
        /// Prints only the stack trace, not the message: magenta for ObmenoAPIException and red for
        /// anything else. Callers then return their default value, so the failure shows up as a
        /// null job or a default state.
        /// </summary>
        private static void HandleAPICallError(Exception ex)
        {
            if (ex is ObmenoAPIException)
            {
                WriteMessage(ex.StackTrace, ConsoleColor.Magenta);
            }
            else
            {
                WriteMessage(ex.StackTrace, ConsoleColor.Red);
            }
        }

        [STAThread]
        public static void Main()
        {
            //Delete the prev logfile
            if (System.IO.File.Exists(Logger.LogFile))
            {
                System.IO.File.Delete(Logger.LogFile);
            }

            bool bParsed;

            //Create the options parser, this will hold the parsed values
            Options oOptions = new Options();
            // A single argument is taken as a bare job id and forces local mode without the
            // parser. For example, "JobRunner abc123" runs job abc123 locally, while any other
            // argument count, zero included, goes through the CommandLine parser.
            if (My.MyProject.Application.CommandLineArgs.Count == 1)
            {
                bParsed = true;

                oOptions.JobUniqueId = My.MyProject.Application.CommandLineArgs.First();
                oOptions.Mode = "local";
            }
            else
            {
                bParsed = CommandLine.Parser.Default.ParseArguments(My.MyProject.Application.CommandLineArgs.ToArray(), oOptions);
            }

            if (bParsed)
            {
                //Get the job we are going to start
                try
                {
                    //Get the job they asked for
                    ObmenoJob oJob = GetJob(oOptions);

                    // GetJob returns null both when the source has no such job and when the lookup
                    // threw, after printing that error.
                    if (oJob != null)
                    {
                        //Show the Job Info
                        ShowJobInfo(oJob);

                        // Must be set before the job starts, because the handlers drop any status
                        // whose id differs.
                        m_sJobId = oJob.UniqueID;

                        //Ensure this job isn't already running.
                        BackupJobManager.JobStateEnum eState = GetJobState(oOptions, oJob);

                        // Flags are tested in the order Running, Locked, Free, so a state carrying
                        // both Running and Free is reported as running and not started. If
                        // GetJobState failed, it returns the enum's default value, which reaches
                        // the "not found" message unless one of these flags is zero.
                        if (eState.HasFlag(BackupJobManager.JobStateEnum.Running))
                        {
                            WriteMessage($"The Job {oJob.UniqueID} was already running.", ConsoleColor.Red);
                        }
                        else if (eState.HasFlag(BackupJobManager.JobStateEnum.Locked))
                        {
                            WriteMessage($"The Job {oJob.UniqueID} was locked.", ConsoleColor.Red);
                        }
                        else if (eState.HasFlag(BackupJobManager.JobStateEnum.Free))
                        {
                            if (oOptions.IsLocal)
                            {
                                // Local runs always block until processing ends. Wait wraps a
                                // failure in AggregateException, which the catch below prints by
                                // message.
                                ExecuteLocally(oJob).Wait();
                            }
                            else
                            {
                                // Without Wait, Main returns as soon as the StartJob invocation
                                // has been issued.
                                Task oProcessingTask = ExecuteJobRemotely(oJob, oOptions.Host, oOptions.Port);

                                //Wait if wanted to
                                if (oOptions.Wait)
                                {
                                    // While this blocks, hub callbacks keep printing progress
                                    // through the registered handlers.
                                    oProcessingTask.Wait();
                                }
                            }
                        }
                        else
                        {
                            WriteMessage($"The Job {oJob.UniqueID} was not found.", ConsoleColor.Red);
                        }
                    }
                    else
                    {
                        WriteMessage($"The Job {oOptions.JobUniqueId} could not be found Loaded.", ConsoleColor.Red);
                    }
                }
                catch (Exception ex)
                {
                    // Shows only the message, unlike HandleAPICallError, which shows the stack
                    // trace.
                    WriteMessage(ex.Message, ConsoleColor.Red);
                }
            }
            else
            {
                WriteMessage("The Command Line supplied was invalid.");
            }
        }


        /// <summary>
        /// Port is converted with Convert.ToInt32, so a non-numeric port throws FormatException
        /// inside the try, is printed by HandleAPICallError, and yields null.
        /// </summary>
        private static ObmenoJob GetJob(Options oOptions)
        {
            ObmenoJob oResult = null;

            try
            {
                if (oOptions.IsLocal)
                {
                    oResult = new BackupJobManager().GetJob(oOptions.JobUniqueId);
                }
                else
                {
                    oResult = new JobAPIProxy(oOptions.Host, Convert.ToInt32(oOptions.Port)).GetJob(oOptions.JobUniqueId);
                }
            }
            catch (Exception ex)
            {
                HandleAPICallError(ex);
            }

            return oResult;
        }

        /// <summary>
        /// The local path passes the loaded job object, while the remote path sends only the id
        /// from the options. On any exception the enum default is returned.
        /// </summary>
        private static BackupJobManager.JobStateEnum GetJobState(Options oOptions, ObmenoJob oJob)
        {
            BackupJobManager.JobStateEnum oResult = default(BackupJobManager.JobStateEnum);

            try
            {
                if (oOptions.IsLocal)
                {
                    oResult = new BackupJobManager().GetJobState(oJob);
                }
                else
                {
                    oResult = new JobAPIProxy(oOptions.Host, Convert.ToInt32(oOptions.Port)).GetJobState(oOptions.JobUniqueId);
                }
            }
            catch (Exception ex)
            {
                HandleAPICallError(ex);
            }

            return oResult;
        }

        /// <summary>
        /// All seven events are subscribed before ProcessJobAsync starts, so even the Started
        /// notification reaches the handlers. The new BackupJobManager is handed to the processor
        /// for the run.
        /// </summary>
        private static Task ExecuteLocally(ObmenoJob oJob)
        {
            BackupJobManager oJobRunner = new BackupJobManager();

            //Enable Monitoring Events
            m_oProcessor = BaseProcessor.CreateProcessor(oJob);

            m_oProcessor.Started += Started;
            m_oProcessor.Complete += Complete;
            m_oProcessor.Update += UpdateStatus;
            m_oProcessor.Progress += Progress;
            m_oProcessor.VMStarted += VMStarted;
            m_oProcessor.VMComplete += VMComplete;
            m_oProcessor.VMProgress += VMProgress;

            //Start Job
            return m_oProcessor.ProcessJobAsync(oJob, oJobRunner);
        }

        /// <summary>
        /// Returns null if building, connecting or invoking throws; the stack trace is printed in
        /// that case.
        /// </summary>
        private static Task ExecuteJobRemotely(ObmenoJob oJob, string sHost, string sPort)
        {
            Task oProcessingTask = null;

            try
            {
                //Create the processing hub 
                string sUrl = $"http://{sHost}:{sPort}/";
                m_oProcessingHub = new HubConnection(sUrl);

                // The proxy and its handlers are created before Start(), because the SignalR
                // client only subscribes to hubs whose proxies exist when the connection starts.
                IHubProxy oProcessingHubProxy = m_oProcessingHub.CreateHubProxy("ProcessingHub");

                // Hub messages carry no processor, so each handler is called with a null sender;
                // none of the handlers reads it.
                oProcessingHubProxy.On<ProcessorStatus>("Started", s => Started(null, s));
                oProcessingHubProxy.On<ProcessorStatus>("Complete", s => Complete(null, s));
                oProcessingHubProxy.On<ProcessorStatus>("UpdateStatus", s => UpdateStatus(null, s));
                oProcessingHubProxy.On<ProcessorStatus>("Progress", s => Progress(null, s));
                oProcessingHubProxy.On<ProcessorStatus>("VMStarted", s => VMStarted(null, s));
                oProcessingHubProxy.On<ProcessorStatus>("VMComplete", s => VMComplete(null, s));
                oProcessingHubProxy.On<ProcessorStatus>("VMProgress", s => VMProgress(null, s));

                //Connect to the hub
                m_oProcessingHub.Start().Wait();

                //Kick off the Job
                oProcessingTask = oProcessingHubProxy.Invoke("StartJob", oJob.UniqueID);

            }
            catch (Exception ex)
            {
                WriteMessage(ex.StackTrace, ConsoleColor.Red);
            }

            return oProcessingTask;
        }

        private static void ShowJobInfo(ObmenoJob oJob)
        {
            WriteMessage("- Job Information ----------------------------------------------------");
            WriteMessage($"- Name : {oJob.DisplayName}");
            WriteMessage($"- Id   : {oJob.UniqueID}");
            WriteMessage($"- VMs  : {oJob.VMs.MachinesString}");
            // Format "D" prints the enum's numeric value, e.g. a member valued 2 prints "2".
            WriteMessage("- Type : " + oJob.JobType.ToString("D"));
            WriteMessage("- --------------- ----------------------------------------------------");

            //Give some extra space
            WriteMessage("");
            WriteMessage("");
        }

        /// <summary>
        /// Like every handler below, this acts only when the status belongs to m_sJobId.
        /// </summary>
        private static void Started(BaseProcessor sender, ProcessorStatus oStatus)
        {
            if (oStatus.JobUniqueId == m_sJobId)
            {
                WriteMessage("Starting @ " + DateTime.Now.ToString(), ConsoleColor.DarkYellow);
            }
        }

        private static void Complete(BaseProcessor sender, ProcessorStatus oStatus)
        {
            if (oStatus.JobUniqueId == m_sJobId)
            {
                WriteMessage("Complete @ " + DateTime.Now.ToString(), ConsoleColor.DarkYellow);
                // Clears the hub reference in both modes; on the local path it is already null.
                m_oProcessingHub = null;
            }
        }

        private static void UpdateStatus(BaseProcessor sender, ProcessorStatus oStatus)
        {
            if (oStatus.JobUniqueId == m_sJobId)
            {
                WriteMessage(oStatus.LastMessage);
            }
        }

        private static void Progress(BaseProcessor sender, ProcessorStatus oStatus)
        {
            if (oStatus.JobUniqueId == m_sJobId)
            {
                WriteMessage($"Overall Progress {oStatus.Progress}");
            }
        }

        private static void VMStarted(BaseProcessor sender, ProcessorStatus oStatus)
        {
            if (oStatus.JobUniqueId == m_sJobId)
            {
                string sStatus = "Starting VM {0}";
                WriteMessage("================================================================");
                WriteMessage(string.Format(sStatus, oStatus.VM.CurrentMachine));
            }
        }

        private static void VMComplete(BaseProcessor sender, ProcessorStatus oStatus)
        {
            if (oStatus.JobUniqueId == m_sJobId)
            {
                WriteMessage(string.Format("Completed VM {0}", oStatus.VM.CurrentMachine));
                WriteMessage("================================================================");
            }
        }

        /// <summary>
        /// VM.Progress is a fraction scaled to a whole percent, e.g. 0.4567 becomes 45.67 and
        /// rounds to 46. When there is no value, the line shows 0.
        /// </summary>
        public static void VMProgress(BaseProcessor sender, ProcessorStatus oStatus)
        {
            if (oStatus.JobUniqueId == m_sJobId)
            {
                //Update the progress
                double iPcentComplete = 0;
                if (oStatus.VM.Progress.HasValue) iPcentComplete = Math.Round(oStatus.VM.Progress.Value * 100);

                // The byte and time fields go through General's reduce helpers, and the two rate
                // fields get "/s" appended to the reduced byte text.
                WriteMessage(string.Format("Complete {0}% | Read {1} | Written {2} | Duration {3} | ETA {4} | Rate {5} | Avg. Rate {6}",
                                             iPcentComplete,
                                             General.ReduceBytes(oStatus.VM.BytesRead),
                                             General.ReduceBytes(oStatus.VM.BytesWritten),
                                             General.ReduceTime(oStatus.VM.Duration),
                                             General.ReduceTime(oStatus.VM.EstimatedDuration),
                                             General.ReduceBytes(oStatus.VM.Rate) + "/s",
                                             General.ReduceBytes(oStatus.VM.AverageRate) + "/s"));
            }
        }
    }
}
