// Stand-in for the SMTP server that the completion e-mails of jobs are sent to (a host these machines
// lack). The SMTP conversation is netDumbster's (a served package); this keeps each message received as a
// file <folder>/<n>.eml holding the message as sent (headers, a blank line, the body), where a test or a
// person reads it. It listens on loopback only, without TLS or AUTH: a job's e-mail settings point at it
// with SMTP server localhost, its port and "use SSL" off.
//   SmtpStandIn.exe [--port 2525] [--folder ./mail]     runs until it is stopped
using System;
using System.IO;
using System.Net;
using System.Threading;
using netDumbster.smtp;

namespace SmtpStandIn
{
    public sealed class MailDrop : IDisposable
    {
        private readonly SimpleSmtpServer _server;
        private int _count;

        public int Port => _server.Configuration.Port;
        public string Folder { get; }

        private MailDrop(int port, string folder)
        {
            Folder = Path.GetFullPath(folder);
            Directory.CreateDirectory(Folder);
            var config = Configuration.Configure().WithAddress(IPAddress.Loopback);
            _server = (port == 0 ? config.WithRandomPort() : config.WithPort(port)).Build();
            _server.MessageReceived += (s, e) =>
                File.WriteAllText(Path.Combine(Folder, Interlocked.Increment(ref _count).ToString("D4") + ".eml"), e.Message.Data);
        }

        /// <summary>Receives on localhost:port (0 for any free port) and keeps the messages in folder.</summary>
        public static MailDrop Start(int port, string folder) => new MailDrop(port, folder);

        public void Dispose() => _server.Stop();

        private static void Main(string[] args)
        {
            int port = 2525;
            string folder = "mail";
            for (int i = 0; i + 1 < args.Length; i += 2)
            {
                if (args[i] == "--port") port = int.Parse(args[i + 1]);
                else if (args[i] == "--folder") folder = args[i + 1];
            }
            using (var drop = Start(port, folder))
            {
                Console.WriteLine($"SMTP stand-in on localhost:{drop.Port}, messages kept in {drop.Folder}");
                Thread.Sleep(Timeout.Infinite);
            }
        }
    }
}
