// Stand-in for the HTTP side of a XenServer host (the export/import handlers) and for the SDK's HTTP client
// calls, written from the callers and the handlers' public documentation, not from the SDK's source.
// The handlers are served over plain HTTP on the pool master's address and port by the first process on the
// machine that opens a Session to it (or calls HTTP.GET/PUT on it), for clients such as curl; each request
// goes to the pool that holds its session_id, in any pool root in use on the machine (Pool.cs).
// HTTP.GET/PUT to a pool that the calling process's root holds are served in the calling process itself,
// through an in-memory pipe.
//   GET /export?session_id=&uuid=|ref=[&use_compression=true][&task_id=]         an XVA (gzip with compression)
//   PUT /import?session_id=[&sr_id=|sr_uuid=][&task_id=][&restore=true]          reads an XVA (or gzip'd XVA), makes the VM
//   GET /export_raw_vdi?session_id=&vdi=&format=vhd|raw[&base=][&task_id=]      the disk (with base=, the changed blocks)
//   PUT /import_raw_vdi?session_id=&vdi=&format=vhd|raw[&task_id=]               writes into an existing disk
//   PUT /pool_patch_upload?session_id=[&task_id=]                                 makes a Pool_patch
// A PUT body may have a Content-Length, be chunked, or run until the client closes its side. The task
// (task_id, or one made for the call) follows the transfer's progress and ends in success or failure with
// the result (for an import: <value><array><data><value>OpaqueRef:...</value></data></array></value>).
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace XenAPI
{
    public static class HTTP
    {
        /// <summary>
        /// proxy and timeout_ms are ignored, and an https URI still gets plain HTTP. The SDK
        /// connects through the proxy, applies the timeout to the connection and uses TLS for
        /// https.
        /// </summary>
        public static Stream GET(Uri uri, IWebProxy proxy, int timeout_ms)
        {
            var net = Connect(uri, "GET", null, out _);
            var head = Wire.ReadHead(net);
            var body = new Wire.Body(net, Wire.Headers(head));
            if (!head[0].Contains(" 200 "))
            {
                string message = new StreamReader(body).ReadToEnd();
                net.Dispose();
                throw new WebException(head[0] + ": " + message, WebExceptionStatus.ProtocolError);
            }
            return new Wire.Owned(body, net);
        }

        /// <summary>The request body: what is written goes to the host; disposing it ends the upload and waits for the host's answer.</summary>
        public static Stream PUT(Uri uri, IWebProxy proxy, long ContentLength, int timeout_ms)
        {
            // As in GET, proxy and timeout_ms are ignored and no TLS is used, unlike the SDK.
            var net = Connect(uri, "PUT", ContentLength == long.MaxValue ? (long?)null : ContentLength, out var endOfRequest);
            return new Wire.Upload(net, endOfRequest);
        }

        /// <summary>Copies until the end of inStream; progressDelegate gets the bytes copied so far.</summary>
        public static void CopyStream(Stream inStream, Stream outStream, Action<long> progressDelegate, Func<bool> cancellingDelegate)
        {
            var buffer = new byte[1 << 16];
            long total = 0;
            int n;
            while ((n = inStream.Read(buffer, 0, buffer.Length)) > 0)
            {
                // A cancel throws OperationCanceledException here, where the SDK throws its own
                // HTTP.CancelledException. Code that catches only the SDK's exception will not see
                // a cancel from this stub.
                if (cancellingDelegate != null && cancellingDelegate()) throw new OperationCanceledException("The transfer was cancelled");
                outStream.Write(buffer, 0, n);
                total += n;
                progressDelegate?.Invoke(total);
            }
            outStream.Flush();
        }

        /// <summary>
        /// A pool whose folder this process sees is served in this process (through a pipe), so that the
        /// call reaches the pool of this process's root whichever process listens on the port; other
        /// addresses are reached over TCP.
        /// </summary>
        static Stream Connect(Uri uri, string method, long? length, out Action endOfRequest)
        {
            Stream net;
            if (Pools.Folder(uri.Host, uri.Port) != null)
            {
                HttpServer.Ensure(uri.Host, uri.Port);
                var pipe = new Wire.Pipe();
                var server = pipe.Other;
                new Thread(() => HttpServer.Serve(server, uri.Host, uri.Port)) { IsBackground = true }.Start();
                net = pipe;
                endOfRequest = pipe.EndWrite;
            }
            else
            {
                var socket = new TcpClient(uri.Host, uri.Port).Client;
                net = new NetworkStream(socket, true);
                endOfRequest = () => socket.Shutdown(SocketShutdown.Send);
            }
            string head = method + " " + uri.PathAndQuery + " HTTP/1.1\r\nHost: " + uri.Host + ":" + uri.Port + "\r\nConnection: close\r\n"
                + (length.HasValue ? "Content-Length: " + length + "\r\n" : "") + "\r\n";
            var bytes = Encoding.ASCII.GetBytes(head);
            net.Write(bytes, 0, bytes.Length);
            return net;
        }
    }

    public static class HTTP_actions
    {
        /// <summary>Uploads a patch file to the host of the session, which makes a Pool_patch of it.</summary>
        public static void put_pool_patch_upload(Action<long> dataCopiedDelegate, Func<bool> cancellingDelegate, int timeout_ms,
            string hostname, IWebProxy proxy, string path, string task_id, string session_id)
        {
            int port = Pools.PortOfSession(session_id);
            // The URI is plain http on the port of the pool that holds the session, plus a name
            // parameter that this stub's handler uses as the patch's label. The SDK builds an
            // https URI on the default port with only session_id and task_id.
            var uri = new Uri("http://" + hostname + ":" + port + "/pool_patch_upload?session_id=" + session_id + "&task_id=" + task_id
                + "&name=" + Uri.EscapeDataString(Path.GetFileNameWithoutExtension(path)));
            using (var file = File.OpenRead(path))
            using (var upload = HTTP.PUT(uri, proxy, file.Length, timeout_ms))
                HTTP.CopyStream(file, upload, dataCopiedDelegate, cancellingDelegate);
        }
    }

    internal static class HttpServer
    {
        static readonly Dictionary<string, TcpListener> Listeners = new Dictionary<string, TcpListener>();

        /// <summary>Serves the pool's handlers on host:port unless this or another process already does.</summary>
        public static void Ensure(string host, int port)
        {
            string key = host.ToLowerInvariant() + ":" + port;
            lock (Listeners)
            {
                if (Listeners.ContainsKey(key)) return;
                try
                {
                    IPAddress address = host.ToLowerInvariant() == "localhost" ? IPAddress.Loopback
                        : IPAddress.TryParse(host, out var ip) ? ip
                        : Dns.GetHostAddresses(host).First(a => a.AddressFamily == AddressFamily.InterNetwork);
                    var listener = new TcpListener(address, port);
                    listener.Server.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, true);
                    listener.Start();
                    Listeners[key] = listener;
                    new Thread(() => Accept(listener, host, port)) { IsBackground = true, Name = "XenAPI stub host " + key }.Start();
                }
                catch (SocketException) { }
            }
        }

        static void Accept(TcpListener listener, string host, int port)
        {
            while (true)
            {
                var client = listener.AcceptTcpClient();
                new Thread(() => Serve(client.GetStream(), host, port)) { IsBackground = true }.Start();
            }
        }

        /// <summary>The pool is looked up for each request, so that it follows the pool root this process is given.</summary>
        public static void Serve(Stream net, string host, int port)
        {
            Call call = null;
            using (net)
            {
                try
                {
                    var head = Wire.ReadHead(net);
                    string[] line = head[0].Split(' ');
                    string target = line[1];
                    var query = (target.Split(new[] { '?' }, 2).ElementAtOrDefault(1) ?? "").Split('&').Where(p => p != "")
                        .Select(p => p.Split(new[] { '=' }, 2)).GroupBy(p => Uri.UnescapeDataString(p[0]))
                        .ToDictionary(g => g.Key, g => Uri.UnescapeDataString(g.First().ElementAtOrDefault(1) ?? ""));
                    var body = new Wire.Body(net, Wire.Headers(head), line[0] == "PUT" || line[0] == "POST");
                    string path = target.Split('?')[0];
                    if (!Handlers.TryGetValue(path, out var handler))
                    {
                        Wire.Respond(net, "404 Not Found", path);
                        return;
                    }
                    string folder = Pools.FolderOfSession(host, port, query.TryGetValue("session_id", out var session) ? session : null) ?? Pools.Folder(host, port);
                    call = new Call(folder ?? throw new Failure("HOST_OFFLINE", host), query, net);
                    call.Begin(path);
                    handler(call, body);
                }
                catch (Exception ex)
                {
                    call?.Fail(ex);
                    if (call == null || !call.HeadSent)
                        try { Wire.Respond(net, "500 Internal Error", ex.Message); }
                        catch (Exception) { }
                }
            }
        }

        static readonly Dictionary<string, Action<Call, Stream>> Handlers = new Dictionary<string, Action<Call, Stream>>
        {
            ["/export"] = (call, body) => Export(call),
            ["/import"] = Import,
            ["/export_raw_vdi"] = (call, body) => ExportRawVdi(call),
            ["/import_raw_vdi"] = ImportRawVdi,
            ["/pool_patch_upload"] = PatchUpload,
        };

        /// <summary>One handler call: its session is checked and its task follows it.</summary>
        class Call
        {
            public readonly string Folder;
            public readonly Dictionary<string, string> Query;
            public readonly Stream Net;
            public string Task;
            public bool HeadSent;
            DateTime _lastProgress = DateTime.MinValue;

            public Call(string folder, Dictionary<string, string> query, Stream net)
            {
                Folder = folder;
                Query = query;
                Net = net;
                Task = query.TryGetValue("task_id", out var t) ? t : null;
            }

            /// <summary>Checks the session; without a task_id a task is made for the call.</summary>
            public void Begin(string path) => Task = Run(st =>
            {
                if (Task != null) st.Get<Task>(Task);
                if (!Query.TryGetValue("session_id", out var s) || !st.Sessions.ContainsKey(s)) throw new Failure("SESSION_INVALID", s ?? "");
                return Task ?? st.NewTask("HTTP " + path.TrimStart('/'), "");
            });

            public R Run<R>(Func<PoolState, R> f) => Pools.Run(Folder, true, f);

            public T Find<T>(PoolState st, string key) where T : XenObject<T>
            {
                string id = Query.TryGetValue(key, out var v) ? v : throw new Failure("MISSING_PARAMETER", key);
                return st.Get<T>(id.StartsWith("OpaqueRef:") ? id : (string)st.ByUuid<T>(id));
            }

            public void Head(long? length)
            {
                var head = "HTTP/1.1 200 OK\r\nConnection: close\r\nContent-Type: application/octet-stream\r\n"
                    + (length.HasValue ? "Content-Length: " + length + "\r\n" : "") + "\r\n";
                Net.Write(Encoding.ASCII.GetBytes(head), 0, head.Length);
                HeadSent = true;
            }

            /// <summary>Records the progress now and then; a task cancelled meanwhile stops the transfer.</summary>
            public void Progress(double fraction)
            {
                if ((DateTime.UtcNow - _lastProgress).TotalMilliseconds < 500) return;
                _lastProgress = DateTime.UtcNow;
                Run(st =>
                {
                    var task = st.Get<Task>(Task);
                    if (task.status != task_status_type.pending) throw new OperationCanceledException("The task is " + task.status);
                    task.progress = Math.Min(fraction, 0.99);
                    return 0;
                });
            }

            public void Done(string result) => Run(st =>
            {
                var task = st.Get<Task>(Task);
                if (task.status != task_status_type.pending) return 0;
                task.status = task_status_type.success;
                task.progress = 1;
                task.finished = DateTime.UtcNow;
                task.result = result;
                return 0;
            });

            public void Fail(Exception ex)
            {
                if (Task == null) return;
                try
                {
                    Run(st =>
                    {
                        var task = st.Get<Task>(Task);
                        if (task.status != task_status_type.pending) return 0;
                        task.status = task_status_type.failure;
                        task.finished = DateTime.UtcNow;
                        task.error_info = ex is Failure f ? f.ErrorDescription.ToArray() : new[] { "INTERNAL_ERROR", ex.Message };
                        return 0;
                    });
                }
                catch (Exception) { }
            }
        }

        static void Export(Call call)
        {
            const int chunk = 1 << 20;
            var plan = call.Run(st =>
            {
                var vm = call.Query.ContainsKey("uuid") ? call.Find<VM>(st, "uuid") : call.Find<VM>(st, "ref");
                if (!vm.is_a_snapshot && (vm.power_state == vm_power_state.Running || vm.power_state == vm_power_state.Paused))
                    throw new Failure("VM_BAD_POWER_STATE", vm.opaque_ref, "halted", vm.power_state.ToString().ToLowerInvariant());
                var vbds = vm.VBDs.Select(r => st.Get<VBD>(r)).ToList();
                var vdis = vbds.Where(v => !Helper.IsNullOrEmptyOpaqueRef(v.VDI)).Select(v => st.Get<VDI>(v.VDI)).ToList();
                var vifs = vm.VIFs.Select(r => st.Get<VIF>(r)).ToList();
                var objects = new List<object> { vm }.Concat(vbds).Concat(vdis)
                    .Concat(vdis.Select(v => v.SR.opaque_ref).Distinct().Select(r => st.Get<SR>(r)))
                    .Concat(vifs).Concat(vifs.Select(v => v.network.opaque_ref).Distinct().Select(r => st.Get<Network>(r))).ToList();
                var ids = objects.Select((o, i) => new { o, i }).ToDictionary(x => ((IXenObject)x.o).opaque_ref, x => "Ref:" + x.i);
                return new
                {
                    Xml = Ova.Write(objects, ids, st.Master),
                    Disks = vdis.Select(v => new { Id = ids[v.opaque_ref], Path = st.DiskPath(v), Size = v.virtual_size }).ToList(),
                };
            });
            string compression = call.Query.TryGetValue("use_compression", out var c) ? c : "false";
            // zstd is refused here, whereas current XenServer hosts can compress an export with
            // zstd.
            if (compression == "zstd") throw new Failure("NOT_IMPLEMENTED", "zstd compression");
            call.Head(null);
            // Closed on every path: an unfinished gzip stream left to Mono's finalizer crashes the process.
            using var gzip = compression == "true" || compression == "gzip" ? new GZipStream(call.Net, CompressionLevel.Fastest, true) : null;
            Stream o = (Stream)gzip ?? call.Net;
            Tar.WriteEntry(o, "ova.xml", Encoding.UTF8.GetBytes(plan.Xml), Encoding.UTF8.GetByteCount(plan.Xml));
            long total = plan.Disks.Sum(d => d.Size) + 1, done = 0;
            var buffer = new byte[chunk];
            foreach (var disk in plan.Disks)
                using (var f = File.OpenRead(disk.Path))
                {
                    long count = (disk.Size + chunk - 1) / chunk;
                    for (long i = 0; i < count; i++)
                    {
                        int length = (int)Math.Min(chunk, disk.Size - i * chunk);
                        Io.ReadAt(f, i * chunk, buffer, length);
                        if (i == count - 1 || !Io.IsZero(buffer, length))
                        {
                            string name = disk.Id + "/" + i.ToString("D8");
                            Tar.WriteEntry(o, name, buffer, length);
                            Tar.WriteEntry(o, name + ".checksum", Encoding.ASCII.GetBytes(Io.Sha1(buffer, length)), 40);
                        }
                        done += length;
                        call.Progress(done / (double)total);
                    }
                }
            Tar.WriteEnd(o);
            if (o != call.Net) o.Dispose();
            call.Net.Flush();
            call.Done("");
        }

        static void Import(Call call, Stream body)
        {
            var first = new byte[2];
            Io.ReadFully(body, first, 2);
            using var gzip = first[0] == 0x1F && first[1] == 0x8B ? new GZipStream(new Wire.Prefixed(first, body), CompressionMode.Decompress) : null;
            Stream input = (Stream)gzip ?? new Wire.Prefixed(first, body);
            if (!Tar.Next(input, out string name, out int size) || name != "ova.xml") throw new Failure("IMPORT_ERROR", "The stream is not an XVA: ova.xml does not come first");
            string xml = Encoding.UTF8.GetString(Tar.Data(input, size));
            bool restore = call.Query.TryGetValue("restore", out var r) && r == "true";
            var disks = new Dictionary<string, (string Path, long Size)>();
            string vmRef = call.Run(st =>
            {
                var entries = Ova.Read(xml);
                var sr = call.Query.ContainsKey("sr_id") ? call.Find<SR>(st, "sr_id")
                    : call.Query.ContainsKey("sr_uuid") ? call.Find<SR>(st, "sr_uuid") : st.Get<SR>(st.All<Pool>().First().default_SR);
                var refs = new Dictionary<string, string>();
                foreach (var e in entries.Where(e => e.Class == "VDI"))
                {
                    var vdi = Ova.Fill(new VDI(), e.Fields);
                    vdi.uuid = null;
                    vdi.SR = new XenRef<SR>(sr);
                    vdi.is_a_snapshot = false;
                    refs[e.Id] = st.CreateVdi(vdi);
                    disks[e.Id] = (st.DiskPath(vdi), vdi.virtual_size);
                }
                foreach (var e in entries.Where(e => e.Class == "network"  || e.Class == "Network"))
                {
                    string label = e.Link("name_label");
                    refs[e.Id] = st.All<Network>().FirstOrDefault(n => n.name_label == label)?.opaque_ref ?? st.Add(Ova.Fill(new Network(), e.Fields).With(n => n.uuid = null));
                }
                var vm = Ova.Fill(new VM(), entries.First(e => e.Class == "VM").Fields);
                if (!restore) vm.uuid = null;
                vm.is_a_template |= vm.is_a_snapshot;
                vm.is_a_snapshot = vm.is_control_domain = false;
                vm.power_state = vm_power_state.Halted;
                vm.other_config["import_task"] = call.Task;
                string vmr = st.Add(vm);
                foreach (var e in entries.Where(e => e.Class == "VBD"))
                {
                    var vbd = Ova.Fill(new VBD(), e.Fields).With(v => v.uuid = null);
                    vbd.VM = vmr;
                    vbd.VDI = refs.TryGetValue(e.Link("VDI") ?? "", out var d) ? d : null;
                    vbd.currently_attached = false;
                    st.Add(vbd);
                }
                foreach (var e in entries.Where(e => e.Class == "VIF" && refs.ContainsKey(e.Link("network") ?? "")))
                {
                    var vif = Ova.Fill(new VIF(), e.Fields).With(v => v.uuid = null);
                    vif.VM = vmr;
                    vif.network = refs[e.Link("network")];
                    vif.currently_attached = false;
                    st.Add(vif);
                }
                return vmr;
            });
            long total = disks.Values.Sum(d => d.Size) + 1, done = 0;
            byte[] last = null;
            while (Tar.Next(input, out name, out size))
            {
                var data = Tar.Data(input, size);
                int slash = name.LastIndexOf('/');
                if (slash < 0 || !disks.TryGetValue(name.Substring(0, slash), out var disk)) continue;
                string leaf = name.Substring(slash + 1);
                if (leaf.EndsWith(".checksum"))
                {
                    if (last == null || Encoding.ASCII.GetString(data).Trim().ToLowerInvariant() != Io.Sha1(last, last.Length))
                        throw new Failure("IMPORT_ERROR", "Checksum mismatch in " + name);
                }
                else if (!leaf.Contains('.'))
                {
                    using (var f = new FileStream(disk.Path, FileMode.Open, FileAccess.Write))
                    {
                        f.Position = long.Parse(leaf) << 20;
                        f.Write(data, 0, (int)Math.Min(data.Length, Math.Max(0, disk.Size - f.Position)));
                    }
                    last = data;
                    done += data.Length;
                    call.Progress(done / (double)total);
                }
            }
            call.Done("<value><array><data><value>" + vmRef + "</value></data></array></value>");
            call.Head(0);
        }

        static void ExportRawVdi(Call call)
        {
            var plan = call.Run(st =>
            {
                var vdi = call.Find<VDI>(st, "vdi");
                return new { Path = st.DiskPath(vdi), Size = vdi.virtual_size, Base = call.Query.ContainsKey("base") ? st.DiskPath(call.Find<VDI>(st, "base")) : null };
            });
            if (call.Query.TryGetValue("format", out var format) && format == "vhd")
            {
                var blocks = Vhd.Blocks(plan.Path, plan.Size, plan.Base);
                call.Head(Vhd.Length(plan.Size, blocks.Count));
                Vhd.Write(call.Net, plan.Path, plan.Size, blocks, call.Progress);
            }
            else
            {
                call.Head(plan.Size);
                using (var f = File.OpenRead(plan.Path))
                    HTTP.CopyStream(f, call.Net, n => call.Progress(n / (double)(plan.Size + 1)), null);
            }
            call.Net.Flush();
            call.Done("");
        }

        static void ImportRawVdi(Call call, Stream body)
        {
            string path = call.Run(st => st.DiskPath(call.Find<VDI>(st, "vdi")));
            using (var disk = new FileStream(path, FileMode.Open, FileAccess.ReadWrite))
            {
                if (call.Query.TryGetValue("format", out var format) && format == "vhd")
                    Vhd.Apply(body, disk, call.Progress);
                else
                {
                    var buffer = new byte[1 << 16];
                    int n;
                    while ((n = body.Read(buffer, 0, buffer.Length)) > 0)
                        if (disk.Position < disk.Length) disk.Write(buffer, 0, (int)Math.Min(n, disk.Length - disk.Position));
                }
            }
            call.Done("");
            call.Head(0);
        }

        static void PatchUpload(Call call, Stream body)
        {
            long size = 0;
            var buffer = new byte[1 << 16];
            int n;
            while ((n = body.Read(buffer, 0, buffer.Length)) > 0) size += n;
            // The patch is named after its file, and is on every host of the pool, not yet applied.
            string patch = call.Run(st =>
            {
                string name = call.Query.TryGetValue("name", out var n) ? n : "Uploaded patch " + DateTime.UtcNow.ToString("s");
                string r = (string)st.Add(new Pool_patch { name_label = name, size = size });
                foreach (var host in st.All<Host>()) st.Add(new Host_patch { name_label = name, host = host.opaque_ref, pool_patch = r });
                return r;
            });
            call.Done("<value>" + patch + "</value>");
            call.Head(0);
        }

        static T With<T>(this T record, Action<T> change)
        {
            change(record);
            return record;
        }
    }

    /// <summary>The bits of HTTP/1.1 that the handlers and the client need.</summary>
    internal static class Wire
    {
        public static List<string> ReadHead(Stream s)
        {
            var lines = new List<string>();
            string line;
            while ((line = ReadLine(s)) != "") lines.Add(line);
            if (lines.Count == 0) throw new IOException("No request");
            return lines;
        }

        public static string ReadLine(Stream s)
        {
            var sb = new StringBuilder();
            int b;
            while ((b = s.ReadByte()) >= 0 && b != '\n') if (b != '\r') sb.Append((char)b);
            if (b < 0 && sb.Length == 0) return "";
            return sb.ToString();
        }

        public static Dictionary<string, string> Headers(List<string> head) =>
            head.Skip(1).Where(h => h.Contains(':')).GroupBy(h => h.Substring(0, h.IndexOf(':')).Trim().ToLowerInvariant())
                .ToDictionary(g => g.Key, g => g.First().Substring(g.First().IndexOf(':') + 1).Trim());

        public static void Respond(Stream s, string status, string message)
        {
            var text = Encoding.UTF8.GetBytes(message ?? "");
            var head = Encoding.ASCII.GetBytes("HTTP/1.1 " + status + "\r\nConnection: close\r\nContent-Type: text/plain\r\nContent-Length: " + text.Length + "\r\n\r\n");
            s.Write(head, 0, head.Length);
            s.Write(text, 0, text.Length);
        }

        /// <summary>A message body: Content-Length bytes, chunks, or (without either) all until the other side closes.</summary>
        public class Body : ReadOnly
        {
            readonly Stream _s;
            readonly bool _chunked;
            long _left;
            bool _end;

            public Body(Stream s, Dictionary<string, string> headers, bool hasBody = true)
            {
                _s = s;
                _chunked = headers.TryGetValue("transfer-encoding", out var te) && te.ToLowerInvariant().Contains("chunked");
                _left = _chunked ? 0 : headers.TryGetValue("content-length", out var cl) ? long.Parse(cl) : hasBody ? -1 : 0;
                _end = !hasBody;
            }

            public override int Read(byte[] buffer, int offset, int count)
            {
                if (_end) return 0;
                if (_chunked && _left == 0)
                {
                    string size = ReadLine(_s);
                    if (size == "") size = ReadLine(_s);
                    _left = Convert.ToInt64(size.Split(';')[0].Trim(), 16);
                    if (_left == 0) { _end = true; return 0; }
                }
                if (_left == 0) return 0;
                int n = _s.Read(buffer, offset, _left > 0 ? (int)Math.Min(count, _left) : count);
                if (n <= 0) { _end = true; return 0; }
                if (_left > 0) _left -= n;
                return n;
            }
        }

        /// <summary>Some bytes already read, then the rest of a stream.</summary>
        public class Prefixed : ReadOnly
        {
            readonly byte[] _prefix;
            readonly Stream _rest;
            int _at;

            public Prefixed(byte[] prefix, Stream rest) { _prefix = prefix; _rest = rest; }

            public override int Read(byte[] buffer, int offset, int count)
            {
                if (_at >= _prefix.Length) return _rest.Read(buffer, offset, count);
                int n = Math.Min(count, _prefix.Length - _at);
                Array.Copy(_prefix, _at, buffer, offset, n);
                _at += n;
                return n;
            }
        }

        /// <summary>A response body that closes its connection when disposed.</summary>
        public class Owned : ReadOnly
        {
            readonly Stream _body, _connection;
            public Owned(Stream body, Stream connection) { _body = body; _connection = connection; }
            public override int Read(byte[] buffer, int offset, int count) => _body.Read(buffer, offset, count);
            protected override void Dispose(bool disposing) { if (disposing) _connection.Dispose(); base.Dispose(disposing); }
        }

        public class Upload : Stream
        {
            readonly Stream _net;
            readonly Action _endOfRequest;
            bool _closed;
            public Upload(Stream net, Action endOfRequest) { _net = net; _endOfRequest = endOfRequest; }

            public override void Write(byte[] buffer, int offset, int count) => _net.Write(buffer, offset, count);

            /// <summary>Ends the body and waits for the host to answer, which it does once it has dealt with the upload.</summary>
            protected override void Dispose(bool disposing)
            {
                if (disposing && !_closed)
                {
                    _closed = true;
                    try
                    {
                        _endOfRequest();
                        new Body(_net, Headers(ReadHead(_net))).CopyTo(Stream.Null);
                    }
                    catch (IOException) { }
                    finally { _net.Dispose(); }
                }
                base.Dispose(disposing);
            }

            public override bool CanRead => false;
            public override bool CanSeek => false;
            public override bool CanWrite => true;
            public override long Length => throw new NotSupportedException();
            public override long Position { get => throw new NotSupportedException(); set => throw new NotSupportedException(); }
            public override void Flush() { }
            public override int Read(byte[] buffer, int offset, int count) => throw new NotSupportedException();
            public override long Seek(long offset, SeekOrigin origin) => throw new NotSupportedException();
            public override void SetLength(long value) => throw new NotSupportedException();
        }

        /// <summary>One end of an in-memory connection: what one end writes, the other reads.</summary>
        public class Pipe : Stream
        {
            readonly BlockingCollection<byte[]> _in, _out;
            byte[] _pending;
            int _at;

            public Pipe() : this(new BlockingCollection<byte[]>(64), new BlockingCollection<byte[]>(64)) { }
            Pipe(BlockingCollection<byte[]> input, BlockingCollection<byte[]> output) { _in = input; _out = output; }

            Pipe _other;
            public Pipe Other => _other ?? (_other = new Pipe(_out, _in) { _other = this });

            /// <summary>The other end reads to the end of what was written (as a socket shut down for sending).</summary>
            public void EndWrite() => _out.CompleteAdding();

            public override int Read(byte[] buffer, int offset, int count)
            {
                if (_pending == null || _at == _pending.Length)
                {
                    if (!_in.TryTake(out _pending, Timeout.Infinite)) return 0;
                    _at = 0;
                }
                int n = Math.Min(count, _pending.Length - _at);
                Array.Copy(_pending, _at, buffer, offset, n);
                _at += n;
                return n;
            }

            public override void Write(byte[] buffer, int offset, int count)
            {
                if (count == 0) return;
                var copy = new byte[count];
                Array.Copy(buffer, offset, copy, 0, count);
                try { _out.Add(copy); }
                catch (InvalidOperationException) { throw new IOException("The connection was closed"); }
            }

            protected override void Dispose(bool disposing)
            {
                if (disposing) { _out.CompleteAdding(); _in.CompleteAdding(); }
                base.Dispose(disposing);
            }

            public override bool CanRead => true;
            public override bool CanSeek => false;
            public override bool CanWrite => true;
            public override long Length => throw new NotSupportedException();
            public override long Position { get => throw new NotSupportedException(); set => throw new NotSupportedException(); }
            public override void Flush() { }
            public override long Seek(long offset, SeekOrigin origin) => throw new NotSupportedException();
            public override void SetLength(long value) => throw new NotSupportedException();
        }

        public abstract class ReadOnly : Stream
        {
            public override bool CanRead => true;
            public override bool CanSeek => false;
            public override bool CanWrite => false;
            public override long Length => throw new NotSupportedException();
            public override long Position { get => throw new NotSupportedException(); set => throw new NotSupportedException(); }
            public override void Flush() { }
            public override long Seek(long offset, SeekOrigin origin) => throw new NotSupportedException();
            public override void SetLength(long value) => throw new NotSupportedException();
            public override void Write(byte[] buffer, int offset, int count) => throw new NotSupportedException();
        }
    }
}
