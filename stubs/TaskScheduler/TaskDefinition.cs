// Stand-in for the task definition of the TaskScheduler package (Microsoft.Win32.TaskScheduler),
// written from its caller, the core's ScheduleTaskManager: the registration information, principal,
// settings, the Exec actions and the daily, weekly and monthly triggers with their repetition. A
// definition reads and writes the Task Scheduler's task XML (schema 1.2), which is what the store
// (TaskService.cs) keeps and what Task.Xml returns; each trigger works out its next run time.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Xml;
using System.Xml.Linq;

namespace Microsoft.Win32.TaskScheduler
{
    /// <summary>
    /// Only the daily, weekly and monthly kinds exist in this stub; the package's enum also names
    /// time, boot, logon, idle, event, registration and session-state triggers, each with its own
    /// class.
    /// </summary>
    public enum TaskTriggerType { Daily = 2, Weekly = 3, Monthly = 4 }

    [Flags]
    public enum DaysOfTheWeek : short { Sunday = 1, Monday = 2, Tuesday = 4, Wednesday = 8, Thursday = 16, Friday = 32, Saturday = 64, AllDays = 127 }

    [Flags]
    public enum MonthsOfTheYear : short
    {
        January = 1, February = 2, March = 4, April = 8, May = 16, June = 32, July = 64, August = 128,
        September = 256, October = 512, November = 1024, December = 2048, AllMonths = 4095
    }

    /// <summary>
    /// These are three of the Task Scheduler's creation flags; the package also has ValidateOnly,
    /// Disable, DontAddPrincipalAce and IgnoreRegistrationTriggers.
    /// </summary>
    public enum TaskCreation { Create = 2, Update = 4, CreateOrUpdate = 6 }

    public enum TaskLogonType { None, Password, S4U, InteractiveToken, Group, ServiceAccount, InteractiveTokenOrPassword }

    public enum TaskRunLevel { LUA, Highest }

    /// <summary>
    /// Keeps only Author and Description; the package's class also carries the date, URI, version,
    /// source, documentation and security descriptor.
    /// </summary>
    public class TaskRegistrationInfo
    {
        public string Author { get; set; }
        public string Description { get; set; }
    }

    public class TaskPrincipal
    {
        public string UserId { get; set; }
        public TaskLogonType LogonType { get; set; } = TaskLogonType.InteractiveToken;
        public TaskRunLevel RunLevel { get; set; }
    }

    public class TaskSettings
    {
        public bool Enabled { get; set; } = true;
        /// <summary>Zero means no limit.</summary>
        public TimeSpan ExecutionTimeLimit { get; set; } = TimeSpan.FromDays(3);
    }

    public class RepetitionPattern
    {
        public TimeSpan Interval { get; set; }
        /// <summary>Zero with an interval means the repetition goes on indefinitely.</summary>
        public TimeSpan Duration { get; set; }
        public bool IsSet() => Interval != TimeSpan.Zero || Duration != TimeSpan.Zero;
    }

    /// <summary>
    /// Exec is the only kind of action in this stub, where the package also has COM handler, e-mail
    /// and show-message actions.
    /// </summary>
    public abstract class Action
    {
        internal abstract XElement ToXml();
    }

    /// <summary>Starts a program with arguments in a working folder.</summary>
    public class ExecAction : Action
    {
        public ExecAction(string path, string arguments = null, string workingDirectory = null)
        {
            Path = path;
            Arguments = arguments;
            WorkingDirectory = workingDirectory;
        }

        public string Path { get; set; }
        public string Arguments { get; set; }
        public string WorkingDirectory { get; set; }

        internal override XElement ToXml() => new XElement(TaskDefinition.Ns + "Exec", TaskDefinition.Opt("Command", Path),
            TaskDefinition.Opt("Arguments", Arguments), TaskDefinition.Opt("WorkingDirectory", WorkingDirectory));

        public override string ToString() => (Path + " " + Arguments).Trim();
    }

    public class ActionCollection : IEnumerable<Action>
    {
        private readonly List<Action> _actions = new List<Action>();
        public int Count => _actions.Count;
        public TAction Add<TAction>(TAction action) where TAction : Action { _actions.Add(action); return action; }
        public void Clear() => _actions.Clear();
        public IEnumerator<Action> GetEnumerator() => _actions.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    /// <summary>
    /// A calendar trigger: it fires on the days its kind picks, at the time of day of StartBoundary and
    /// never before it, then again every Repetition.Interval while Repetition.Duration lasts.
    /// </summary>
    public abstract class Trigger
    {
        /// <summary>
        /// Triggers here have no EndBoundary, unlike the package's Trigger, so none expires on a
        /// date.
        /// </summary>
        public abstract TaskTriggerType TriggerType { get; }
        public bool Enabled { get; set; } = true;
        public DateTime StartBoundary { get; set; } = DateTime.Now;
        public TimeSpan ExecutionTimeLimit { get; set; }
        public RepetitionPattern Repetition { get; } = new RepetitionPattern();

        /// <summary>Whether an occurrence falls on this day (on or after the start day).</summary>
        internal abstract bool OccursOn(DateTime day);

        /// <summary>The longest gap between two days that have an occurrence.</summary>
        internal abstract int MaxGapDays { get; }

        internal abstract XElement ScheduleXml();

        /// <summary>
        /// The first run at or after now, or DateTime.MinValue when there is none: occurrences that
        /// started before now count through their repetitions.
        /// </summary>
        internal DateTime NextRun(DateTime now)
        {
            if (!Enabled) return DateTime.MinValue;
            TimeSpan interval = Repetition.Interval, duration = Repetition.Duration;
            bool forever = interval > TimeSpan.Zero && duration == TimeSpan.Zero;
            DateTime first = StartBoundary.Date;
            DateTime day = forever ? first : now.Date.AddDays(-Math.Ceiling(duration.TotalDays) - 1);
            if (day < first) day = first;
            DateTime last = now.Date.AddDays(Math.Max(5 * 366, MaxGapDays + 1));
            DateTime best = DateTime.MinValue;
            for (; day <= last; day = day.AddDays(1))
            {
                DateTime start = day + StartBoundary.TimeOfDay;
                if (best != DateTime.MinValue && start > best) break;
                if (start < StartBoundary || !OccursOn(day)) continue;
                DateTime run = start;
                if (start < now)
                {
                    if (interval <= TimeSpan.Zero) continue;
                    long n = (now - start).Ticks / interval.Ticks + ((now - start).Ticks % interval.Ticks == 0 ? 0 : 1);
                    run = start + TimeSpan.FromTicks(n * interval.Ticks);
                    if (!forever && run - start >= duration) continue;
                }
                if (best == DateTime.MinValue || run < best) best = run;
            }
            return best;
        }

        internal XElement ToXml()
        {
            XNamespace ns = TaskDefinition.Ns;
            return new XElement(ns + "CalendarTrigger",
                Repetition.IsSet() ? new XElement(ns + "Repetition", new XElement(ns + "Interval", XmlConvert.ToString(Repetition.Interval)),
                    Repetition.Duration == TimeSpan.Zero ? null : new XElement(ns + "Duration", XmlConvert.ToString(Repetition.Duration))) : null,
                new XElement(ns + "StartBoundary", StartBoundary.ToString("yyyy-MM-dd'T'HH:mm:ss", CultureInfo.InvariantCulture)),
                ExecutionTimeLimit == TimeSpan.Zero ? null : new XElement(ns + "ExecutionTimeLimit", XmlConvert.ToString(ExecutionTimeLimit)),
                new XElement(ns + "Enabled", Enabled),
                ScheduleXml());
        }

        internal static Trigger FromXml(XElement e)
        {
            XNamespace ns = TaskDefinition.Ns;
            Trigger t;
            // Time, boot, logon and other trigger elements reach the NotSupportedException below,
            // where the package loads each into its own trigger class.
            if (e.Element(ns + "ScheduleByDay") is XElement byDay)
                t = new DailyTrigger((short)(int)byDay.Element(ns + "DaysInterval"));
            else if (e.Element(ns + "ScheduleByWeek") is XElement byWeek)
                t = new WeeklyTrigger(Flags<DaysOfTheWeek>(byWeek.Element(ns + "DaysOfWeek")), (short)(int)byWeek.Element(ns + "WeeksInterval"));
            else if (e.Element(ns + "ScheduleByMonth") is XElement byMonth)
                t = new MonthlyTrigger { DaysOfMonth = byMonth.Element(ns + "DaysOfMonth").Elements(ns + "Day").Select(d => (int)d).ToArray(), MonthsOfYear = Flags<MonthsOfTheYear>(byMonth.Element(ns + "Months")) };
            else
                throw new NotSupportedException("Only daily, weekly and monthly calendar triggers are supported: " + e.Name.LocalName);
            t.StartBoundary = DateTime.Parse((string)e.Element(ns + "StartBoundary"), CultureInfo.InvariantCulture);
            t.Enabled = (bool?)e.Element(ns + "Enabled") ?? true;
            if (e.Element(ns + "ExecutionTimeLimit") is XElement limit) t.ExecutionTimeLimit = XmlConvert.ToTimeSpan(limit.Value);
            if (e.Element(ns + "Repetition") is XElement rep)
            {
                t.Repetition.Interval = XmlConvert.ToTimeSpan((string)rep.Element(ns + "Interval"));
                if (rep.Element(ns + "Duration") is XElement d) t.Repetition.Duration = XmlConvert.ToTimeSpan(d.Value);
            }
            return t;
        }

        /// <summary>An element per flag that is set (Monday, June, ...).</summary>
        internal static XElement FlagsXml<T>(string name, T value) where T : Enum =>
            new XElement(TaskDefinition.Ns + name, Enum.GetValues(typeof(T)).Cast<T>().Where(f => IsSingle(f) && value.HasFlag(f)).Select(f => new XElement(TaskDefinition.Ns + f.ToString())));

        private static bool IsSingle<T>(T flag) where T : Enum { long v = Convert.ToInt64(flag); return v != 0 && (v & (v - 1)) == 0; }

        private static T Flags<T>(XElement e) where T : Enum =>
            (T)Enum.ToObject(typeof(T), e?.Elements().Sum(f => Convert.ToInt64(Enum.Parse(typeof(T), f.Name.LocalName))) ?? 0);

        protected string Time => StartBoundary.ToString("HH:mm", CultureInfo.InvariantCulture);

        protected string RepetitionText => Repetition.IsSet()
            ? $"; after triggered, repeat every {Repetition.Interval} " + (Repetition.Duration == TimeSpan.Zero ? "indefinitely" : $"for a duration of {Repetition.Duration}") : "";
    }

    public class DailyTrigger : Trigger
    {
        public DailyTrigger(short daysInterval = 1) { DaysInterval = daysInterval; }
        public short DaysInterval { get; set; }
        public override TaskTriggerType TriggerType => TaskTriggerType.Daily;
        internal override int MaxGapDays => Math.Max((short)1, DaysInterval);
        internal override bool OccursOn(DateTime day) => (day - StartBoundary.Date).Days % MaxGapDays == 0;
        internal override XElement ScheduleXml() => new XElement(TaskDefinition.Ns + "ScheduleByDay", new XElement(TaskDefinition.Ns + "DaysInterval", DaysInterval));
        public override string ToString() => $"At {Time} " + (DaysInterval <= 1 ? "every day" : $"every {DaysInterval} days") + RepetitionText;
    }

    public class WeeklyTrigger : Trigger
    {
        public WeeklyTrigger(DaysOfTheWeek daysOfWeek = DaysOfTheWeek.Sunday, short weeksInterval = 1)
        {
            DaysOfWeek = daysOfWeek;
            WeeksInterval = weeksInterval;
        }

        public DaysOfTheWeek DaysOfWeek { get; set; }
        public short WeeksInterval { get; set; }
        public override TaskTriggerType TriggerType => TaskTriggerType.Weekly;
        internal override int MaxGapDays => 7 * Math.Max((short)1, WeeksInterval);

        /// <summary>Weeks run from Sunday and are counted from the week of StartBoundary.</summary>
        internal override bool OccursOn(DateTime day)
        {
            DateTime firstWeek = StartBoundary.Date.AddDays(-(int)StartBoundary.DayOfWeek);
            return DaysOfWeek.HasFlag((DaysOfTheWeek)(1 << (int)day.DayOfWeek)) && (day - firstWeek).Days / 7 % Math.Max((short)1, WeeksInterval) == 0;
        }

        internal override XElement ScheduleXml() => new XElement(TaskDefinition.Ns + "ScheduleByWeek",
            new XElement(TaskDefinition.Ns + "WeeksInterval", WeeksInterval), FlagsXml("DaysOfWeek", DaysOfWeek));

        public override string ToString() => $"At {Time} every {DaysOfWeek} of " + (WeeksInterval <= 1 ? "every week" : $"every {WeeksInterval} weeks") + RepetitionText;
    }

    /// <summary>
    /// The package's MonthlyTrigger also has RunOnLastDayOfMonth, which this stub lacks, so a
    /// last-day-of-month schedule is neither written nor read.
    /// </summary>
    public class MonthlyTrigger : Trigger
    {
        public MonthlyTrigger(int dayOfMonth = 1, MonthsOfTheYear monthsOfYear = MonthsOfTheYear.AllMonths)
        {
            DaysOfMonth = new[] { dayOfMonth };
            MonthsOfYear = monthsOfYear;
        }

        public int[] DaysOfMonth { get; set; }
        public MonthsOfTheYear MonthsOfYear { get; set; }
        public override TaskTriggerType TriggerType => TaskTriggerType.Monthly;
        internal override int MaxGapDays => 366;

        /// <summary>A day that a month lacks (the 31st of April) has no occurrence in that month.</summary>
        internal override bool OccursOn(DateTime day) =>
            MonthsOfYear.HasFlag((MonthsOfTheYear)(1 << (day.Month - 1))) && (DaysOfMonth ?? new int[0]).Contains(day.Day);

        internal override XElement ScheduleXml() => new XElement(TaskDefinition.Ns + "ScheduleByMonth",
            new XElement(TaskDefinition.Ns + "DaysOfMonth", (DaysOfMonth ?? new int[0]).Select(d => new XElement(TaskDefinition.Ns + "Day", d))),
            FlagsXml("Months", MonthsOfYear));

        public override string ToString() => $"At {Time} on day {string.Join(", ", DaysOfMonth ?? new int[0])} of {MonthsOfYear}" + RepetitionText;
    }

    public class TriggerCollection : IEnumerable<Trigger>
    {
        private readonly List<Trigger> _triggers = new List<Trigger>();
        public int Count => _triggers.Count;
        public Trigger this[int index] => _triggers[index];
        public TTrigger Add<TTrigger>(TTrigger trigger) where TTrigger : Trigger { _triggers.Add(trigger); return trigger; }

        public Trigger AddNew(TaskTriggerType taskTriggerType)
        {
            switch (taskTriggerType)
            {
                case TaskTriggerType.Daily: return Add(new DailyTrigger());
                case TaskTriggerType.Weekly: return Add(new WeeklyTrigger());
                case TaskTriggerType.Monthly: return Add(new MonthlyTrigger());
                // Only a value cast from a number outside the three names gets here; the package
                // creates a trigger for each kind its enum lists.
                default: throw new NotSupportedException(taskTriggerType.ToString());
            }
        }

        public void Clear() => _triggers.Clear();
        public IEnumerator<Trigger> GetEnumerator() => _triggers.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
        public override string ToString() => string.Join("; ", _triggers);
    }

    public class TaskDefinition
    {
        internal static readonly XNamespace Ns = "http://schemas.microsoft.com/windows/2004/02/mit/task";

        public TaskRegistrationInfo RegistrationInfo { get; } = new TaskRegistrationInfo();
        public TaskPrincipal Principal { get; } = new TaskPrincipal();
        public TaskSettings Settings { get; } = new TaskSettings();
        public TriggerCollection Triggers { get; } = new TriggerCollection();
        public ActionCollection Actions { get; } = new ActionCollection();

        internal static XElement Opt(string name, string value) => value == null ? null : new XElement(Ns + name, value);

        /// <summary>The definition as the Task Scheduler's task XML.</summary>
        public string XmlText
        {
            get
            {
                // Settings are written and read with Enabled and ExecutionTimeLimit only; the Task
                // Scheduler's XML and the package's TaskSettings carry many more, such as battery,
                // idle, restart and multiple-instance rules, which are lost here.
                var task = new XElement(Ns + "Task", new XAttribute("version", "1.2"),
                    new XElement(Ns + "RegistrationInfo", Opt("Author", RegistrationInfo.Author), Opt("Description", RegistrationInfo.Description)),
                    new XElement(Ns + "Triggers", Triggers.Select(t => t.ToXml())),
                    new XElement(Ns + "Principals", new XElement(Ns + "Principal", new XAttribute("id", "Author"), Opt("UserId", Principal.UserId),
                        new XElement(Ns + "LogonType", Principal.LogonType),
                        new XElement(Ns + "RunLevel", Principal.RunLevel == TaskRunLevel.Highest ? "HighestAvailable" : "LeastPrivilege"))),
                    new XElement(Ns + "Settings", new XElement(Ns + "Enabled", Settings.Enabled),
                        new XElement(Ns + "ExecutionTimeLimit", XmlConvert.ToString(Settings.ExecutionTimeLimit))),
                    new XElement(Ns + "Actions", new XAttribute("Context", "Author"), Actions.Select(a => a.ToXml())));
                return "<?xml version=\"1.0\" encoding=\"UTF-16\"?>" + Environment.NewLine + task;
            }
            set
            {
                XElement task = XDocument.Parse(value).Root;
                XElement info = task.Element(Ns + "RegistrationInfo"), principal = task.Element(Ns + "Principals")?.Element(Ns + "Principal"), settings = task.Element(Ns + "Settings");
                RegistrationInfo.Author = (string)info?.Element(Ns + "Author");
                RegistrationInfo.Description = (string)info?.Element(Ns + "Description");
                Principal.UserId = (string)principal?.Element(Ns + "UserId");
                if (principal?.Element(Ns + "LogonType") is XElement logon) Principal.LogonType = (TaskLogonType)Enum.Parse(typeof(TaskLogonType), logon.Value);
                Principal.RunLevel = (string)principal?.Element(Ns + "RunLevel") == "HighestAvailable" ? TaskRunLevel.Highest : TaskRunLevel.LUA;
                Settings.Enabled = (bool?)settings?.Element(Ns + "Enabled") ?? true;
                if (settings?.Element(Ns + "ExecutionTimeLimit") is XElement limit) Settings.ExecutionTimeLimit = XmlConvert.ToTimeSpan(limit.Value);
                Triggers.Clear();
                foreach (XElement t in task.Element(Ns + "Triggers")?.Elements() ?? Enumerable.Empty<XElement>()) Triggers.Add(Trigger.FromXml(t));
                Actions.Clear();
                // ComHandler, SendEmail and ShowMessage elements are skipped, so those actions
                // vanish on a round trip; the package reads them into their own action classes.
                foreach (XElement a in task.Element(Ns + "Actions")?.Elements(Ns + "Exec") ?? Enumerable.Empty<XElement>())
                    Actions.Add(new ExecAction((string)a.Element(Ns + "Command"), (string)a.Element(Ns + "Arguments"), (string)a.Element(Ns + "WorkingDirectory")));
            }
        }
    }
}
