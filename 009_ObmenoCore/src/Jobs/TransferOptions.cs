namespace Obmeno.Core.Jobs
{
    public class TransferOptions
    {
        public int MaxConncurrentActions { get; set; } = 1;
        public bool CURLDebugging { get; set; } = false;
        /// <summary>The transfer limit the wizards set (bytes per second), Nothing for none.</summary>
        public long? MaximumBytesPerSecond { get; set; }
    }
}
