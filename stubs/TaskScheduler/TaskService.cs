// Stand-in for the TaskScheduler package (Microsoft.Win32.TaskScheduler) and the Windows Task
// Scheduler behind it, a host these machines lack. Written from the caller, the core's
// ScheduleTaskManager: tasks are registered, found, enabled or disabled, run and deleted by name in
// the root folder; each task is kept as its task XML in a file <folder>/<name>.xml, with its event
// history in <folder>/<name>.events, so that every program on the machine sees the same tasks. The
// folder is the environment variable TASKSCHEDULER_STUB_FOLDER, else the appSetting
// TaskSchedulerStubFolder, else <local application data>/TaskSchedulerStub. The next run time is
// worked out from the triggers (TaskDefinition.cs). Nothing fires a task at its time (no service
// runs here); Task.Run starts its actions at once.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Configuration;
using System.Diagnostics;
using System.Globalization;
using System.IO;
using System.Linq;

namespace Microsoft.Win32.TaskScheduler
{
    public enum StandardTaskEventId { TaskStarted = 100, TaskRegistered = 106, TaskTriggeredByUser = 110, TaskUpdated = 140, TaskDeleted = 141, TaskDisabled = 142, ActionStarted = 200 }

    public sealed class TaskService : IDisposable
    {
        public static TaskService Instance { get; } = new TaskService();

        public TaskFolder RootFolder => new TaskFolder();

        /// <summary>The scheduler's version 1.4 (run levels and execution limits are supported).</summary>
        public Version HighestSupportedVersion => new Version(1, 4);

        public TaskDefinition NewTask() => new TaskDefinition();

        /// <summary>The task of that name, or null.</summary>
        public Task FindTask(string name, bool searchAllFolders = true) => Store.Load(name);

        public TaskEventLog GetEventLog(string taskPath) => new TaskEventLog(Store.ReadEvents(taskPath));

        public void Dispose() { }
    }

    public class TaskFolder
    {
        internal TaskFolder() { }

        public string Path => "\\";

        /// <summary>
        /// Registers the definition under the name, for the account given (its password is not kept).
        /// </summary>
        public Task RegisterTaskDefinition(string path, TaskDefinition definition, TaskCreation createType, string userId, string password = null, TaskLogonType logonType = TaskLogonType.S4U)
        {
            bool exists = Store.Load(path) != null;
            if (exists && createType == TaskCreation.Create) throw new InvalidOperationException($"The task {path} already exists.");
            if (!exists && createType == TaskCreation.Update) throw new FileNotFoundException($"The task {path} does not exist.");
            if (definition.Actions.Count == 0) throw new ArgumentException("A task needs at least one action.");
            if (userId != null)
            {
                definition.Principal.UserId = userId;
                definition.Principal.LogonType = logonType;
            }
            Store.Save(path, definition);
            Store.Log(path, exists ? StandardTaskEventId.TaskUpdated : StandardTaskEventId.TaskRegistered, $"User \"{Environment.UserName}\" {(exists ? "updated" : "registered")} Task Scheduler task \"{Store.Name(path)}\"");
            return Store.Load(path);
        }

        /// <summary>Registers a task from its task XML; without a user id, the XML's principal stays.</summary>
        public Task RegisterTask(string path, string xmlText, TaskCreation createType = TaskCreation.CreateOrUpdate, string userId = null, string password = null, TaskLogonType logonType = TaskLogonType.S4U)
        {
            var definition = new TaskDefinition { XmlText = xmlText };
            return RegisterTaskDefinition(path, definition, createType, userId, password, logonType);
        }

        public void DeleteTask(string name, bool exceptionOnNotExists = true)
        {
            if (Store.Load(name) == null)
            {
                if (exceptionOnNotExists) throw new FileNotFoundException($"The task {name} does not exist.");
                return;
            }
            Store.Log(name, StandardTaskEventId.TaskDeleted, $"User \"{Environment.UserName}\" deleted Task Scheduler task \"{Store.Name(name)}\"");
            File.Delete(Store.FileOf(name, ".xml"));
        }
    }

    public class Task
    {
        internal Task(string name, TaskDefinition definition)
        {
            Name = name;
            Definition = definition;
        }

        public string Name { get; }
        public string Path => "\\" + Name;
        public TaskDefinition Definition { get; }
        public string Xml => Definition.XmlText;

        /// <summary>Setting it registers the change at once.</summary>
        public bool Enabled
        {
            get => Definition.Settings.Enabled;
            set
            {
                if (value == Definition.Settings.Enabled) return;
                Definition.Settings.Enabled = value;
                Store.Save(Name, Definition);
                Store.Log(Name, value ? StandardTaskEventId.TaskUpdated : StandardTaskEventId.TaskDisabled, $"User \"{Environment.UserName}\" {(value ? "enabled" : "disabled")} Task Scheduler task \"{Name}\"");
            }
        }

        /// <summary>The earliest next run of the enabled triggers; DateTime.MinValue for a disabled task or none.</summary>
        public DateTime NextRunTime
        {
            get
            {
                if (!Enabled) return DateTime.MinValue;
                DateTime now = DateTime.Now;
                var runs = Definition.Triggers.Select(t => t.NextRun(now)).Where(d => d != DateTime.MinValue).ToList();
                return runs.Count == 0 ? DateTime.MinValue : runs.Min();
            }
        }

        /// <summary>Starts the task's programs now (as a user's Run in the Task Scheduler does).</summary>
        public RunningTask Run(params string[] parameters)
        {
            Store.Log(Name, StandardTaskEventId.TaskTriggeredByUser, $"Task Scheduler launched \"{Name}\" task as requested by user \"{Environment.UserName}\"");
            var processes = new List<Process>();
            foreach (ExecAction action in Definition.Actions.OfType<ExecAction>())
            {
                var info = new ProcessStartInfo(action.Path, action.Arguments ?? "") { UseShellExecute = false };
                if (!string.IsNullOrEmpty(action.WorkingDirectory)) info.WorkingDirectory = action.WorkingDirectory;
                processes.Add(Process.Start(info));
                Store.Log(Name, StandardTaskEventId.ActionStarted, $"Task Scheduler launched action \"{action}\" in instance of task \"{Name}\"");
            }
            return new RunningTask(Name, Definition, processes);
        }
    }

    /// <summary>A task whose actions were started by Run.</summary>
    public class RunningTask : Task
    {
        internal RunningTask(string name, TaskDefinition definition, List<Process> processes) : base(name, definition) { Processes = processes; }
        internal List<Process> Processes { get; }
    }

    public class TaskEvent
    {
        internal TaskEvent(DateTime time, StandardTaskEventId id, string message)
        {
            TimeCreated = time;
            StandardEventId = id;
            Message = message;
        }

        public DateTime? TimeCreated { get; }
        public StandardTaskEventId StandardEventId { get; }
        public string Level => "Information";
        private string Message { get; }
        public override string ToString() => Message;
    }

    /// <summary>A task's events, oldest first, or newest first with EnumerateInReverse.</summary>
    public class TaskEventLog : IEnumerable<TaskEvent>
    {
        private readonly List<TaskEvent> _events;
        internal TaskEventLog(List<TaskEvent> events) { _events = events; }
        public bool EnumerateInReverse { get; set; }
        public IEnumerator<TaskEvent> GetEnumerator() => (EnumerateInReverse ? Enumerable.Reverse(_events) : _events).GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    /// <summary>The task files.</summary>
    internal static class Store
    {
        internal static string Folder
        {
            get
            {
                string folder = Environment.GetEnvironmentVariable("TASKSCHEDULER_STUB_FOLDER");
                if (string.IsNullOrEmpty(folder)) folder = ConfigurationManager.AppSettings["TaskSchedulerStubFolder"];
                if (string.IsNullOrEmpty(folder)) folder = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "TaskSchedulerStub");
                Directory.CreateDirectory(folder);
                return folder;
            }
        }

        /// <summary>A task's name from its name or path (every task is in the root folder).</summary>
        internal static string Name(string path) => path.TrimStart('\\');

        internal static string FileOf(string path, string extension) => System.IO.Path.Combine(Folder, Uri.EscapeDataString(Name(path)) + extension);

        internal static Task Load(string path)
        {
            string file = FileOf(path, ".xml");
            if (!File.Exists(file)) return null;
            return new Task(Name(path), new TaskDefinition { XmlText = File.ReadAllText(file) });
        }

        /// <summary>Written whole to a temporary file first, so that a reader never sees half a task.</summary>
        internal static void Save(string path, TaskDefinition definition)
        {
            string file = FileOf(path, ".xml"), tmp = file + "." + Guid.NewGuid().ToString("N") + ".tmp";
            File.WriteAllText(tmp, definition.XmlText);
            if (File.Exists(file)) File.Replace(tmp, file, null);
            else File.Move(tmp, file);
        }

        internal static void Log(string path, StandardTaskEventId id, string message) =>
            File.AppendAllText(FileOf(path, ".events"), $"{DateTime.Now.ToString("o", CultureInfo.InvariantCulture)}\t{(int)id}\t{message.Replace('\t', ' ').Replace('\n', ' ')}\n");

        internal static List<TaskEvent> ReadEvents(string path)
        {
            string file = FileOf(path, ".events");
            if (!File.Exists(file)) return new List<TaskEvent>();
            return File.ReadAllLines(file).Select(l => l.Split('\t')).Where(p => p.Length == 3)
                .Select(p => new TaskEvent(DateTime.Parse(p[0], CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind), (StandardTaskEventId)int.Parse(p[1]), p[2])).ToList();
        }
    }
}
