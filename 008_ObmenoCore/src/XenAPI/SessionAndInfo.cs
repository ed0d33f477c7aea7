/*
 * Extends the XenAPI Session, passing each constructor straight to the base class, and adds one
 * settable HostInfo property so a XenServer test result can travel with the session.
 */
using Obmeno.Core.Models;


namespace XenAPI
{
    public class SessionAndInfo : Session
    {
        public SessionAndInfo(string url) : base(url)
        {
        }

        public SessionAndInfo(int timeout, string url) : base(timeout, url)
        {
        }

        public SessionAndInfo(string host, int port) : base(host, port)
        {
        }

        public SessionAndInfo(string url, string opaqueRef) : base(url, opaqueRef)
        {
        }

        public SessionAndInfo(Session session, int timeout) : base(session, timeout)
        {
        }

        public SessionAndInfo(int timeout, string host, int port) : base(timeout, host, port)
        {
        }

        /// <summary>
        /// None of the constructors set this property, so it stays null until a caller assigns it.
        /// </summary>
        public XenServerTestResult HostInfo { get; set; }
    }

}
