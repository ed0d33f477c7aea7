using System;

namespace Melvevan.Libraries.VelviTia.Enums
{
    /// <summary>Days of the week a schedule runs on (combinable).</summary>
    [Flags]
    public enum DaysOfWeekEnum
    {
        Sunday = 1,
        Monday = 2,
        Tuesday = 4,
        Wednesday = 8,
        Thursday = 16,
        Friday = 32,
        Saturday = 64
    }

    /// <summary>Months of the year a schedule runs in (combinable); All is every month.</summary>
    [Flags]
    public enum MonthsOfYearEnum
    {
        None = 0,
        January = 1,
        February = 2,
        March = 4,
        April = 8,
        May = 16,
        June = 32,
        July = 64,
        August = 128,
        September = 256,
        October = 512,
        November = 1024,
        December = 2048,
        All = 4095
    }
}
