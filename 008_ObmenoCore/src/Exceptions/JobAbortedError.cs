using System;

namespace Obmeno.Core.Exceptions
{
    /// <summary>
    /// The JobAbortedError is a Wrapper for all ABORTED Obmeno JOBS
    /// </summary>
    internal class JobAbortedError : ApplicationException
    {
        /// <summary>
        /// The message stamps the local date and time at the moment the exception is built.
        /// </summary>
        public JobAbortedError() : base("The Job was Aborted @ " + System.DateTime.Now.ToShortDateString() + " " + System.DateTime.Now.ToShortTimeString()) { }
    }
}
