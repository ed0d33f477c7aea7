/*
 * Reports whether a job is locked, treating a lock as expired 24 hours after LockedOn;
 * JobStateString builds its display text on top of IsLocked.
 */
using System;

namespace Obmeno.Core.Jobs
{
    public class JobState
    {
        public DateTime? LockedOn { get; set; }

        public string JobStateString
        {
            get
            {
                string stateMsg = "";
                // Goes through IsLocked, so reading the text can also clear an expired LockedOn,
                // after which it shows Normal.
                if (this.IsLocked) stateMsg += $"Locked on {LockedOn}";
                if (stateMsg == "") stateMsg = "Normal";
                return stateMsg;
            }
        }

        /// <summary>
        /// Reading this property has a side effect: once the lock is 24 hours old or older it
        /// clears LockedOn, so a lock set 25 hours ago reads false and later reads see no lock
        /// date. A LockedOn in the future gives a negative span and counts as locked.
        /// </summary>
        public bool IsLocked
        {
            get
            {
                bool isLocked = false;
                if (LockedOn.HasValue)
                {
                    var timeSpan = DateTime.Now.Subtract(LockedOn.Value);
                    if (timeSpan.TotalHours < 24)  //HARDCODED 24hr job lock expiry
                    {
                        isLocked = true;
                    }
                    else
                    {
                        LockedOn = null;
                    }
                }
                return isLocked;
            }
        }
    }
}
