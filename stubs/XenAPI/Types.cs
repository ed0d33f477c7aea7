// Stand-in for the XenServer .NET SDK (namespace XenAPI) and the XenServer pool behind it, which these
// machines lack. Written from the callers in this repository, not from the SDK's source. The pool is
// simulated in a folder (Pool.cs); the host's HTTP handlers are served by Http.cs.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;

namespace XenAPI
{
    public interface IXenObject
    {
        string opaque_ref { get; }
    }

    /// <summary>Base of every record: its reference on the pool and its uuid.</summary>
    public abstract class XenObject<T> : IXenObject where T : XenObject<T>
    {
        [Newtonsoft.Json.JsonIgnore]
        public string opaque_ref { get; set; }
        public string uuid { get; set; }
    }

    public class XenRef<T> where T : XenObject<T>
    {
        public XenRef(string opaqueRef) { opaque_ref = opaqueRef; }
        public XenRef(T record) : this(record.opaque_ref) { }

        public string opaque_ref { get; }

        public static implicit operator string(XenRef<T> r) => r?.opaque_ref;
        public static implicit operator XenRef<T>(string r) => r == null ? null : new XenRef<T>(r);

        public override string ToString() => opaque_ref;
        public override bool Equals(object obj) => obj is XenRef<T> other && other.opaque_ref == opaque_ref;
        public override int GetHashCode() => opaque_ref?.GetHashCode() ?? 0;
    }

    /// <summary>An error the pool reports: ErrorDescription[0] is the code, the rest its parameters.</summary>
    public class Failure : Exception
    {
        public Failure(params string[] errorDescription)
            : base(errorDescription[0] + (errorDescription.Length > 1 ? ": " + string.Join(", ", errorDescription.Skip(1)) : ""))
        {
            ErrorDescription = errorDescription.ToList();
        }

        public List<string> ErrorDescription { get; }
    }

    public static class Helper
    {
        public const string NullOpaqueRef = "OpaqueRef:NULL";
        public static bool IsNullOrEmptyOpaqueRef(string opaqueRef) => string.IsNullOrEmpty(opaqueRef) || opaqueRef == NullOpaqueRef;
    }

    public enum vm_power_state { Halted, Paused, Running, Suspended, unknown }
    public enum task_status_type { pending, success, failure, cancelling, cancelled, unknown }
    public enum vbd_type { CD, Disk, Floppy, unknown }
    public enum vbd_mode { RO, RW, unknown }

    /// <summary>
    /// A connection to a pool master at host:port. Which simulated pool it reaches is worked out from the
    /// host name and port (Pools.Folder); opening one also makes sure that the host's HTTP handlers are served.
    /// </summary>
    public class Session
    {
        public Session(string url)
        {
            Url = url.TrimEnd('/');
            var uri = new Uri(Url);
            Host = uri.Host;
            Port = uri.Port;
            Folder = Pools.Folder(Host, Port);
            if (Folder != null) HttpServer.Ensure(Host, Port);
        }

        public Session(int timeout, string url) : this(url) { }
        public Session(string host, int port) : this("http://" + host + ":" + port) { }
        public Session(int timeout, string host, int port) : this(host, port) { }
        public Session(string url, string opaqueRef) : this(url) { opaque_ref = opaqueRef; }
        public Session(Session session, int timeout) : this(session.Url, session.opaque_ref) { }

        public string Url { get; }
        public string opaque_ref { get; private set; }
        /// <summary>The session's reference, as the session_id of the host's HTTP handlers wants it.</summary>
        public string uuid => opaque_ref;

        internal string Host { get; }
        internal int Port { get; }
        internal string Folder { get; }

        public void login_with_password(string username, string password)
        {
            if (Folder == null)
                throw new WebException("Unable to connect to the remote server " + Host + ":" + Port, WebExceptionStatus.ConnectFailure);
            opaque_ref = Pools.Run(Folder, true, st =>
            {
                if (username != st.User || password != st.Password)
                    throw new Failure("SESSION_AUTHENTICATION_FAILED", username, "Authentication failure");
                string r = "OpaqueRef:" + Guid.NewGuid();
                st.Sessions[r] = username;
                return r;
            });
        }

        public void logout()
        {
            if (Folder == null || opaque_ref == null) return;
            string r = opaque_ref;
            Pools.Run(Folder, true, st => st.Sessions.Remove(r));
            opaque_ref = null;
        }

        /// <summary>Runs one API call on the pool's state, checking the session first.</summary>
        internal R Call<R>(bool write, Func<PoolState, R> f)
        {
            if (Folder == null)
                throw new WebException("Unable to connect to the remote server " + Host + ":" + Port, WebExceptionStatus.ConnectFailure);
            string r = opaque_ref;
            return Pools.Run(Folder, write, st =>
            {
                if (r == null || !st.Sessions.ContainsKey(r)) throw new Failure("SESSION_INVALID", r ?? "");
                return f(st);
            });
        }

        internal R Get<R>(Func<PoolState, R> f) => Call(false, f);
        internal R Set<R>(Func<PoolState, R> f) => Call(true, f);
        internal void Set(Action<PoolState> f) => Call<object>(true, st => { f(st); return null; });

        /// <summary>An async_* call: the work is done at once and a completed task carries its outcome.</summary>
        internal XenRef<Task> Async(string label, Func<PoolState, string> f)
        {
            string result = null;
            Failure failure = null;
            try { result = Set(f); }
            catch (Failure ex) { failure = ex; }
            return Set(st =>
            {
                var t = st.NewTask("Async." + label, "");
                var task = st.Get<Task>(t);
                task.progress = 1;
                task.finished = DateTime.UtcNow;
                task.status = failure == null ? task_status_type.success : task_status_type.failure;
                task.result = failure == null ? "<value>" + result + "</value>" : "";
                task.error_info = failure?.ErrorDescription.ToArray() ?? new string[0];
                return t;
            });
        }
    }
}
