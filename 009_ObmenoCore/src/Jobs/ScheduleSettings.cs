/*
 * Describes when a job runs: a start time, optional repetition, a daily, weekly or monthly period
 * with the days and months to use, and the account it runs under.
 */
using Melvevan.Libraries.VelviTia.Enums;
using System;

namespace Obmeno.Core.Jobs
{
    public class ScheduleSettings
    {
        public string TaskDefinition { get; set; }
        public bool ScheduleEnabled { get; set; }
        public bool Paused { get; set; }

        public DateTime StartingFrom { get; set; }

        public bool UseRepetition { get; set; }
        public TimeSpan RepeatInterval { get; set; }

        public TimeSpan RepeatDuration { get; set; }

        public double ExecutionLimit { get; set; }
        public short ReccuranceInterval { get; set; }

        public DaysOfWeekEnum DaysOfWeek { get; set; }

        public MonthsOfYearEnum MonthsOfYear { get; set; }

        /// <summary>
        /// Null until set; no empty array is created.
        /// </summary>
        public int[] DaysOfMonth { get; set; }

        /// <summary>
        /// Set when the object is created, to the account the process is running as.
        /// </summary>
        public string UserName { get; set; } = Environment.UserName;

        public string Password { get; set; }

        /// <summary>
        /// Daily unless set, because Daily is the enum's 0 value.
        /// </summary>
        public PeriodEnum Period { get; set; }       

        public enum PeriodEnum
        { 
            Daily,
            Weekly,
            Monthly
        }
    }
}
