/*
 * Carries one progress report for a running job: bytes moved, the total when known (BackupSize is
 * null otherwise), percentage, rate and elapsed time.
 */
using Melvevan.Libraries.VelviTia.Extensions;
using System;

namespace Obmeno.Core.Jobs
{
    public class BasicProgressEventArgs : EventArgs
    {
        public long TransferredSize { get; set; }
        public long? BackupSize { get; set; }
        public double Percentage { get; set; }
        public double Rate { get; set; }

        public TimeSpan JobDuration { get; set; }
    }
}
