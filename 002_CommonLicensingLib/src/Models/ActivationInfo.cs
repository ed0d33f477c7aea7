/*
 * Carries one activation or deactivation record from FindActivationInfo, joining the event's date
 * and user key with the license's owner, serial number and product code.
 */
using System;

namespace CommonLicensing.Lib.Models
{
    public class ActivationInfo
    {
        public int ActivationId { get; set; }

        public string UserKey { get; set; }

        public DateTime ActivationDate { get; set; }

        public bool IsDeactivation { get; set; }

        public int LicenseId { get; set; }

        public string FullName { get; set; }

        public string Company { get; set; }

        public string Email { get; set; }

        public string SerialNumber { get; set; }

        public string ProductCode { get; set; }
    }
}
