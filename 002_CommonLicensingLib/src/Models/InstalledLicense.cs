/*
 * Describes the license found on this machine, as built by LicensingManager.GetLicenseInformation;
 * IsValid says whether it may be used, and StatusMessage says why or why not.
 */
using System;

namespace CommonLicensing.Lib.Models
{
    public class InstalledLicense
    {
        public string FullName { get; set; }

        public string Company { get; set; }

        public string Email { get; set; }

        public string SerialNumber { get; set; }

        public string ProductCode { get; set; }

        public string ProductDisplayName { get; set; }

        public string ProductOptions { get; set; }

        public string MachineAuthorizationCode { get; set; }

        public DateTime? ExpiryDate { get; set; }

        /// <summary>
        /// True when the moment iDays from now is past the expiry; with expiry in 10 days, iDays 14
        /// gives true. No expiry gives false.
        /// </summary>
        public bool ExpiresInDays(int iDays)
        {
            if (ExpiryDate.HasValue)
            {
                return DateTime.Now.AddDays(iDays) > ExpiryDate.Value;
            }
            return false;
        }

        public int? DaysToExpiry
        {
            get
            {
                if (ExpiryDate.HasValue)
                {
                    // Convert.ToInt32 rounds to the nearest day, with halves going to the even
                    // number, so 2.5 days gives 2 and 3.5 gives 4.
                    return Convert.ToInt32(ExpiryDate.Value.Subtract(DateTime.Now).TotalDays);
                }
                return null;
            }
        }

        public bool IsValid { get; set; }

        public string StatusMessage { get; set; }
    }
}
