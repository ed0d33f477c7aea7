using System;

namespace Obmeno.Core.Models
{
    /// <summary>
    /// The outcome of probing a XenServer/XCP host: whether the API (and SSH) login worked, whether
    /// the host is the pool master, and what the host is.
    /// </summary>
    public class XenServerTestResult
    {
        public enum ResultStatus
        {
            Failure,
            Success,
            NotMaster
        }

        public ResultStatus Status { get; set; } = ResultStatus.Failure;
        public string Message { get; set; }
        public string PoolMaster { get; set; }
        public string Edition { get; set; }
        public string ProductVersion { get; set; }
        public DateTime BuildDate { get; set; }
        public bool SupportsZSTDCompression { get; set; }
    }
}
