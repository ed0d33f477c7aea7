/*
 * Holds the job runner's command-line settings, which the CommandLine library fills from the
 * Option attribute on each property. Only the job id must be given. Every other option falls back
 * to the DefaultValue in its attribute when left out. GetUsage builds the help text from these
 * same attributes, and IsLocal turns the free-text Mode into a local or remote choice.
 */
using CommandLine;
using CommandLine.Text;
using Melvevan.Libraries.VelviTia.ErrorHandling;

namespace Obmeno.JobRunner
{
    public class Options
    {
        private string _Mode;
        /// <summary>
        /// The default is lower case while the help text names 'Local' and 'Server'. Because
        /// IsLocal ignores case, both the default and '-m Local' run locally, while '-m Server', or
        /// a misspelt '-m lcoal', runs remotely.
        /// </summary>
        [Option('m', "mode", DefaultValue = "local", HelpText = "The run Mode, can be 'Local' or 'Server'")]
        public string Mode
        {
            get
            {
                return _Mode;
            }
            set
            {
                _Mode = value;
            }
        }

        private string _JobUniqueId;
        /// <summary>
        /// Because this option is required, a command line without -u or --uniqueid fails to parse.
        /// </summary>
        [Option('u', "uniqueid", Required = true, HelpText = "The UUID of the Job you wish to run")]
        public string JobUniqueId
        {
            get
            {
                return _JobUniqueId;
            }
            set
            {
                _JobUniqueId = value;
            }
        }

        private string _Host;
        [Option('h', "host", Required = false, DefaultValue = "localhost", HelpText = "The Host Name / IP address to use.")]
        public string Host
        {
            get
            {
                return _Host;
            }
            set
            {
                _Host = value;
            }
        }

        private string _Port;
        /// <summary>
        /// Kept as a string and converted to a number on each API call.
        /// </summary>
        [Option('p', "port", Required = false, DefaultValue = "19077", HelpText = "The Port to use.")]
        public string Port
        {
            get
            {
                return _Port;
            }
            set
            {
                _Port = value;
            }
        }

        private bool _Wait;
        [Option('w', "wait", DefaultValue = false, HelpText = "Wait for the Job to complete. Not used for Local Job execution.")]
        public bool Wait
        {
            get
            {
                return _Wait;
            }
            set
            {
                _Wait = value;
            }
        }

        private bool _Force;
        [Option('f', "force", DefaultValue = false, HelpText = "Forces a job to run even if it is Running or locked.")]
        public bool Force
        {
            get
            {
                return _Force;
            }
            set
            {
                _Force = value;
            }
        }

        private bool _ResumeFailedJobs;
        [Option('r', "resume", DefaultValue = false, HelpText = "Resumes a job and processes failed VMs.")]
        public bool ResumeFailedJobs
        {
            get
            {
                return _ResumeFailedJobs;
            }
            set
            {
                _ResumeFailedJobs = value;
            }
        }

        private IParserState _LastParserState;
        /// <summary>
        /// The parser stores its state here, including the errors of a failed parse. GetUsage
        /// depends on this, because DefaultParsingErrorsHandler reads those errors from it.
        /// </summary>
        [ParserState]
        public IParserState LastParserState
        {
            get
            {
                return _LastParserState;
            }
            set
            {
                _LastParserState = value;
            }
        }

        [HelpOption]
        public string GetUsage()
        {
            // The usage text, including any parsing errors, is also written to the log.
            return HelpText.AutoBuild(this, (HelpText current) =>
            {
                // Adds the parse errors held in LastParserState to the help text, so the logged
                // text shows why parsing failed and not only the usage.
                HelpText.DefaultParsingErrorsHandler(this, current);

                //write to the log
                Logger.WriteLine(current.ToString());
            });
        }

        public bool IsLocal
        {
            // Mode must be set before this is read. The parser gives it at least its default, but
            // on an Options built by hand without a Mode, ToLower throws on the null.
            get
            {
                // The comparison ignores case, so "Local" or "LOCAL" run locally, and any other
                // mode value, not only "server", is treated as remote.
                return Mode.ToLower() == "local";
            }
        }
    }
}
