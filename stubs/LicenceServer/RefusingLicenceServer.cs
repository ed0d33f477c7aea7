// Stand-in for the licensing server (a sign-in/billing service these machines lack), written from the
// calls of CommonLicensing.Lib.LicensingManager and the VB cLicensing client. It ALWAYS refuses: every
// call under /licensing/, /usage/, /activation/ or /transaction/ is answered HTTP 200 with JSON, [] for the
// calls that return a list and {"Success":false,"Message":...,"Value":null} for every other one (a
// GenericResult). So an activation gives no licence data, and no licence is ever made. It listens on
// loopback; the program's appSettings "LicensingURL" (default http://localhost:58526/) points at it.
//   LicenceServerStandIn.exe [--port 58526]     runs until it is stopped; each request is logged on stdout
using System;
using System.Collections.Concurrent;
using System.Linq;
using System.Net;
using System.Text;
using System.Threading;

namespace LicenceServerStandIn
{
    public sealed class RefusingLicenceServer : IDisposable
    {
        /// <summary>The calls whose answer is a list.</summary>
        private static readonly string[] ListCalls =
            { "findlicenseinfo", "mostrecent", "expiring", "getversioncounts", "usageinfo", "activationinfo", "gettransactions" };

        private readonly HttpListener _listener = new HttpListener();

        public int Port { get; }

        /// <summary>The path and query of each call received, in order.</summary>
        public ConcurrentQueue<string> Requests { get; } = new ConcurrentQueue<string>();

        private RefusingLicenceServer(int port)
        {
            Port = port;
            _listener.Prefixes.Add($"http://localhost:{port}/");
            _listener.Start();
            new Thread(Serve) { IsBackground = true, Name = "Licence server stand-in" }.Start();
        }

        public static RefusingLicenceServer Start(int port = 58526) => new RefusingLicenceServer(port);

        private void Serve()
        {
            while (_listener.IsListening)
            {
                HttpListenerContext context;
                try { context = _listener.GetContext(); }
                catch (Exception) { return; }
                string call = context.Request.Url.AbsolutePath.TrimEnd('/').Split('/').Last().ToLowerInvariant();
                Requests.Enqueue(context.Request.Url.PathAndQuery);
                string json = ListCalls.Contains(call)
                    ? "[]"
                    : "{\"Success\":false,\"Message\":\"The licence server refuses every request: " + call + " is not granted.\",\"Value\":null}";
                var body = Encoding.UTF8.GetBytes(json);
                context.Response.StatusCode = 200;
                context.Response.ContentType = "application/json";
                context.Response.ContentLength64 = body.Length;
                context.Response.OutputStream.Write(body, 0, body.Length);
                context.Response.Close();
            }
        }

        public void Dispose() => _listener.Close();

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
