/*
 * Defines the error for processing failures that cannot be recovered. It also maps known error
 * texts to advice strings kept in resources, by case-insensitive substring search.
 */
using System;
using Obmeno.Core.Properties;

namespace Obmeno.Core.Exceptions
{
  internal class NonRecoverableProcessingError : ApplicationException
  {
    public NonRecoverableProcessingError(string message) : base(message) { }
    public NonRecoverableProcessingError(string message, Exception innerException) : base(message, innerException) { }

        public string GetErrorAdvice()
        {
            return GetErrorAdvice(this.Message);
        }

        public static string GetErrorAdvice(string  message)
        {
            // Lowercasing lets the lowercase phrases below match regardless of case. A null
            // message throws here.
            message = message.ToLower();
            var advice = "No Advice can be found for this error. Let us know and we can add some.";

            // This check is a separate if and not part of the else chain, so a later match
            // overrides it. For example, a message that contains both "mount error(13)" and
            // "tapdisk experienced an error" gets the TapDisk advice.
            if (message.Contains("mount error(13)"))
                advice = Resources.Error_Mount13;

            if (message.Contains("tapdisk experienced an error"))
                advice = Resources.Error_TapDisk;
            else
            if (message.Contains("the specified storage repository has insufficient space"))
                advice = Resources.Error_SRFull;
            else
            if (message.Contains("the vss plug-in is not installed on this virtual machine"))
                advice = Resources.Error_NoVSS;
            else
            if (message.Contains("sr_backend_failure_1200"))
                advice = Resources.Error_SR1200;

            // Matched and unmatched messages alike return the advice with the "ADVICE : " prefix.
            return $"ADVICE : {advice}";
        }
    }
}
