/*
 * Treats two history items as equal when their DisplayName values match ignoring case, acting as
 * an IEqualityComparer for RunHistoryItem.
 */
using System;
using System.Collections.Generic;

namespace Obmeno.Core.Jobs
{
    public class RunHistoryItemComparer : IEqualityComparer<RunHistoryItem>
    {
        public bool Equals(RunHistoryItem x, RunHistoryItem y)
        {
            if (Object.ReferenceEquals(x, y)) return true;
            if (Object.ReferenceEquals(x, null) || Object.ReferenceEquals(y, null))return false;
            // Two null names compare equal, and a null name never equals a non-null one.
            return x.DisplayName?.ToLower() == y.DisplayName?.ToLower();

        }

        public int GetHashCode(RunHistoryItem runHist)
        {
            if (runHist == null) return 0;

            // Hashes the lower-cased name, so items that Equals treats as equal, such as Daily and
            // DAILY, get the same hash.
            int hashDisplayName = runHist.DisplayName == null ? 0 : runHist.DisplayName.ToLower().GetHashCode();

            return hashDisplayName;

        }
    }
}
