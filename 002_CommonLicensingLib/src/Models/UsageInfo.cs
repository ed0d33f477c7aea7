/*
 * One usage record from FindUsageInfo: when, and with which version, a user key used a license,
 * with an optional count and the license's owner, serial number and product code.
 */
using System;

namespace CommonLicensing.Lib.Models
{
    public class UsageInfo
    {
        public int UsageId { get; set; }

        public string UserKey { get; set; }

        public DateTime UsageDate { get; set; }

        public string Version { get; set; }

        public int? UsageCount { get; set; }

        public int LicenseId { get; set; }

        public string FullName { get; set; }

        public string Company { get; set; }

        public string Email { get; set; }

        public string SerialNumber { get; set; }

        public string ProductCode { get; set; }
    }
}
