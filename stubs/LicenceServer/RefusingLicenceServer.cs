// Stand-in for the licensing server (a sign-in/billing service these machines lack), written from the
// calls of CommonLicensing.Lib.LicensingManager and the VB cLicensing client. It ALWAYS refuses: every
// call under /licensing/, /usage/, /activation/ or /transaction/ is answered HTTP 200 with JSON, [] for the
// calls that return a list and {"Success":false,"Message":...,"Value":null} for every other one (a
// GenericResult). So an activation gives no licence data, and no licence is ever made. It listens on
// loopback; the program's appSettings "LicensingURL" (default http://localhost:58526/) points at it. It
// reads HTTP/1.1 itself over a socket (HttpListener under Mono fails in a process whose encodings come from
// the CodePages provider, as the engine's do).
//   LicenceServerStandIn.exe [--port 58526]     runs until it is stopped; each request is logged on stdout
using System;
using System.Collections.Concurrent;
using System.Linq;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace LicenceServerStandIn
{
    public sealed class RefusingLicenceServer : IDisposable
    {
        /// <summary>The calls whose answer is a list.</summary>
        private static readonly string[] ListCalls =
            { "findlicenseinfo", "mostrecent", "expiring", "getversioncounts", "usageinfo", "activationinfo", "gettransactions" };

        private readonly TcpListener _listener;

        public int Port { get; }

        /// <summary>The path and query of each call received, in order.</summary>
        public ConcurrentQueue<string> Requests { get; } = new ConcurrentQueue<string>();

        private RefusingLicenceServer(int port)
        {
            Port = port;
            _listener = new TcpListener(IPAddress.Loopback, port);
            _listener.Start();
            new Thread(Serve) { IsBackground = true, Name = "Licence server stand-in" }.Start();
        }

        public static RefusingLicenceServer Start(int port = 58526) => new RefusingLicenceServer(port);

        private void Serve()
        {
            while (true)
            {
                TcpClient client;
                try { client = _listener.AcceptTcpClient(); }
                catch (Exception) { return; }
                new Thread(() => Answer(client)) { IsBackground = true }.Start();
            }
        }

        /// <summary>Answers one request and closes the connection (the body of a POST is ignored).</summary>
        private void Answer(TcpClient client)
        {
            using (client)
            using (var net = client.GetStream())
            using (var reader = new StreamReader(net, Encoding.ASCII))
                try
                {
                    string line = reader.ReadLine();
                    if (string.IsNullOrEmpty(line)) return;
                    string target = line.Split(' ')[1];
                    while (!string.IsNullOrEmpty(reader.ReadLine())) { }
                    Requests.Enqueue(target);
                    string call = target.Split('?')[0].TrimEnd('/').Split('/').Last().ToLowerInvariant();
                    // licenseinfo without a product code (the VB client's GetLicenseInfo(ser)) is a list too.
                    string json = ListCalls.Contains(call) || (call == "licenseinfo" && !target.Contains("pc="))
                        ? "[]"
                        : "{\"Success\":false,\"Message\":\"The licence server refuses every request: " + call + " is not granted.\",\"Value\":null}";
                    var body = Encoding.UTF8.GetBytes(json);
                    var head = Encoding.ASCII.GetBytes("HTTP/1.1 200 OK\r\nConnection: close\r\nContent-Type: application/json; charset=utf-8\r\nContent-Length: " + body.Length + "\r\n\r\n");
                    net.Write(head, 0, head.Length);
                    net.Write(body, 0, body.Length);
                }
                catch (IOException) { }
        }

        public void Dispose() => _listener.Stop();

        private static void Main(string[] args)
        {
            int port = args.Length > 1 && args[0] == "--port" ? int.Parse(args[1]) : 58526;
            using (var server = Start(port))
            {
                Console.WriteLine($"Licence server stand-in (refuses everything) on http://localhost:{server.Port}/");
                while (true)
                {
                    while (server.Requests.TryDequeue(out var request)) Console.WriteLine("refused " + request);
                    Thread.Sleep(500);
                }
            }
        }
    }
}
