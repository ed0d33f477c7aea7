/*
 * License record exchanged with the licensing API, combining owner and product details, activation
 * counts, expiry and usage data. It adds derived values for remaining activations, days to expiry
 * and trial status.
 */
using System;

namespace CommonLicensing.Lib.Models
{
    public class LicenseInfo
    {
        public int LicenseId { get; set; }

        public string FullName { get; set; }

        public string Company { get; set; }

        public string Email { get; set; }

        public string SerialNumber { get; set; }

        public DateTime? Created { get; set; }

        public DateTime? ActivationDate { get; set; }

        public string ProductCode { get; set; }

        public string ProductDisplayName { get; set; }

        public string ProductOptions { get; set; }

        public string UserKey { get; set; }
        
        public string MachineAuthorizationCode { get; set; }

        public int? IssuedCount { get; set; }

        public int? GraceCount { get; set; }

        public int? UsedCount { get; set; }

        /// <summary>
        /// Null counts are taken as zero: issued 5, grace 1 and used 4 gives 2, and the result is
        /// negative when used exceeds the other two.
        /// </summary>
        public int AvailableCount => IssuedCount.GetValueOrDefault() + GraceCount.GetValueOrDefault() - UsedCount.GetValueOrDefault();

        public DateTime? ExpiryDate { get; set; }

        public bool Blocked { get; set; }

        public DateTime? LastUsed { get; set; }

        public string LastVersion { get; set; }

        public string PaymentTransactionId { get; set; }

        public int? NumberOfDays { get; set; }

        /// <summary>
        /// True once now plus iDays is past the expiry; false when there is no expiry.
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
                    // Rounded to the nearest whole day, so a past expiry gives zero or a negative
                    // count.
                    return Convert.ToInt32(ExpiryDate.Value.Subtract(DateTime.Now).TotalDays);
                }
                return null;
            }
        }
        
        public bool IsValid { get; set; }

        /// <summary>
        /// Trial licenses are recognized by the "[Trial]" marker inside FullName.
        /// </summary>
        public bool IsTrial => FullName.Contains("[Trial]");
        
        public string StatusMessage { get; set; }

        public bool RenewalSent { get; set; }
    }
}
