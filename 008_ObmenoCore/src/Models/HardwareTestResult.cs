/*
 * Carries a hardware test's message, status flag, job count, operating system and bitness.
 */
using System;

namespace Obmeno.Core.Models
{
    public class HardwareTestResult
    {
        public string Message { get; set; }
        public bool Status { get; set; }
        public int Jobs { get; set; }

        public string OperatingSystem { get; set; }

        public string Bitness { get; set; }

    }
}
