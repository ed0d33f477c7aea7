/*
 * Holds a scheduled task's id, paused flag, trigger text and next run time.
 */
using System;

namespace Obmeno.Core.Models
{
    public class BasicTaskInfo
    {
        public DateTime NextRunTime { get; set; }

        public String Id { get; set; }
        public bool Paused { get; set; }

        public String TriggerSting { get; set; }

    }
}
