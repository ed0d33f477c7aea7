namespace Obmeno.Core.Jobs
{
    public class TransferOptions
    {
        public int MaxConncurrentActions { get; set; } = 1;
        public bool CURLDebugging { get; set; } = false;
    }
}
