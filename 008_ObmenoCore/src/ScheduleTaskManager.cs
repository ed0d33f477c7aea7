/*
 * Translates the application's schedule settings into Windows Task Scheduler tasks and reads those
 * tasks back, using the TaskScheduler managed wrapper. Each job's task is registered in the root
 * folder under the job's unique id. CommitSchedule builds or updates the task through
 * CreateOrUpdate and then stores the scheduler's XML in ScheduleSettings.TaskDefinition.
 * GetOrRestoreAndSyncSettings reads the live task, or re-registers one from that stored XML when
 * none exists, and SyncSettingsFromTask copies its trigger, pause state and built-in account back
 * into the same settings object. Most methods open and dispose their own TaskService, while
 * RestoreTaskFromXML and GetTaskEvents use the shared TaskService.Instance.
 */
using Microsoft.Win32.TaskScheduler;
using System;
using System.Collections.Generic;
using System.IO;
using System.Security.Principal;
using System.ServiceProcess;
using Melvevan.Libraries.VelviTia;
using Melvevan.Libraries.VelviTia.Enums;
using Melvevan.Libraries.VelviTia.Serialization;
using Obmeno.Core.Models;
using Obmeno.Core;
using Obmeno.Core.Jobs;

namespace Obmeno.Core
{
    public class ScheduleTaskManager
    {
        /// <summary>
        /// Prepended to the caller's description when CreateOrUpdate writes
        /// RegistrationInfo.Description.
        /// </summary>
        public const string OBMENO_DESCRIPTION_PREFIX = "Obmeno Job - ";
        /// <summary>
        /// These three account names are matched exactly, both when choosing the logon type in
        /// CreateOrUpdate and when SyncSettingsFromTask decides whether to copy the principal back
        /// into UserName.
        /// </summary>
        public const string SEC_SYSTEM = "SYSTEM";
        public const string SEC_SERVICE = "LOCAL SERVICE";
        public const string SEC_NETWORK_SERVICE = "NETWORK SERVICE";

        /// <summary>
        /// Overwrites settings fields from a live task, or marks the schedule disabled when the
        /// task is null. Only the first trigger is read, so the task must have at least one
        /// trigger. GetOrRestoreAndSyncSettings catches any exception from here, but
        /// SetScheduleState does not.
        /// </summary>
        private static void SyncSettingsFromTask(ScheduleSettings oSettings, Microsoft.Win32.TaskScheduler.Task oTask)
        {
            if (oTask != null)
            {
                oSettings.ScheduleEnabled = true;
                oSettings.TaskDefinition = oTask.Xml;
                // Paused is the inverse of Enabled, matching CreateOrUpdate's write of Enabled =
                // !Paused, so a pause state survives a round trip.
                oSettings.Paused = !oTask.Enabled;
                Trigger t = oTask.Definition.Triggers[0];
                oSettings.StartingFrom = t.StartBoundary;

                // When no repetition is set, only UseRepetition changes; the previous
                // RepeatInterval and RepeatDuration stay in the settings.
                if (t.Repetition.IsSet())
                {
                    oSettings.UseRepetition = true;
                    oSettings.RepeatInterval = t.Repetition.Interval;
                    oSettings.RepeatDuration = t.Repetition.Duration;
                }
                else
                {
                    oSettings.UseRepetition = false;
                }

                //New Settings
                if (IsNewTS() == true)
                {
                    // The limit is copied only when it lies between 1 and 30 days inclusive. For
                    // example, 2 days gives ExecutionLimit 2.0, while 12 hours (0.5) or a zero
                    // limit leaves the stored value unchanged. CreateOrUpdate writes no trigger
                    // limit for monthly triggers, so for those this reads whatever limit the
                    // trigger carries.
                    if(t.ExecutionTimeLimit.TotalDays >= 1 && t.ExecutionTimeLimit.TotalDays <= 30)
                    {
                        oSettings.ExecutionLimit = t.ExecutionTimeLimit.TotalDays;
                    }
                }

                // The trigger is cast to its concrete type according to TriggerType. Any other
                // trigger type leaves Period and the recurrence fields untouched, and the monthly
                // case does not touch ReccuranceInterval.
                switch (t.TriggerType)
                {
                    case TaskTriggerType.Daily:
                        {
                            oSettings.Period = ScheduleSettings.PeriodEnum.Daily;
                            DailyTrigger dt = (DailyTrigger)oTask.Definition.Triggers[0];
                            oSettings.ReccuranceInterval = dt.DaysInterval;
                            break;
                        }
                    case TaskTriggerType.Weekly:
                        {
                            oSettings.Period = ScheduleSettings.PeriodEnum.Weekly;
                            WeeklyTrigger wt = (WeeklyTrigger)oTask.Definition.Triggers[0];
                            oSettings.ReccuranceInterval = wt.WeeksInterval;
                            oSettings.DaysOfWeek = ConvertDaysOfWeek(wt.DaysOfWeek);
                            break;
                        }
                    case TaskTriggerType.Monthly:
                        {
                            oSettings.Period = ScheduleSettings.PeriodEnum.Monthly;
                            MonthlyTrigger mt = (MonthlyTrigger)oTask.Definition.Triggers[0];
                            oSettings.DaysOfMonth = mt.DaysOfMonth;
                            oSettings.MonthsOfYear = ConvertMonthsOfYear(mt.MonthsOfYear);
                            break;
                        }
                }

                // A null user id is treated as empty. Only the three built-in service accounts are
                // copied back, so for any other account UserName keeps its existing value and the
                // stored password is never read back.
                switch ( oTask.Definition.Principal.UserId ?? "")
                {
                    case (SEC_SYSTEM):
                    case (SEC_SERVICE):
                    case (SEC_NETWORK_SERVICE):
                        oSettings.UserName = oTask.Definition.Principal.UserId;
                        break;
                        
                }
            }
            else
            {
                // Clearing the XML means a later GetOrRestoreAndSyncSettings has nothing to
                // restore from for this job.
                oSettings.ScheduleEnabled = false;
                oSettings.TaskDefinition = "";
            }
        }

        /// <summary>
        /// Copies each of the twelve month flags one at a time, so the result does not depend on
        /// the two enums sharing bit values. For example, January|March in gives January|March out,
        /// a zero input returns zero, and any unnamed bits are dropped.
        /// </summary>
        public static MonthsOfYearEnum ConvertMonthsOfYear(MonthsOfTheYear eIn)
        {
            MonthsOfYearEnum eRet = (MonthsOfYearEnum)0;
            if (eIn.HasFlag(MonthsOfTheYear.January))
                eRet = eRet | MonthsOfYearEnum.January;
            if (eIn.HasFlag(MonthsOfTheYear.February))
                eRet = eRet | MonthsOfYearEnum.February;
            if (eIn.HasFlag(MonthsOfTheYear.March))
                eRet = eRet | MonthsOfYearEnum.March;
            if (eIn.HasFlag(MonthsOfTheYear.April))
                eRet = eRet | MonthsOfYearEnum.April;
            if (eIn.HasFlag(MonthsOfTheYear.May))
                eRet = eRet | MonthsOfYearEnum.May;
            if (eIn.HasFlag(MonthsOfTheYear.June))
                eRet = eRet | MonthsOfYearEnum.June;
            if (eIn.HasFlag(MonthsOfTheYear.July))
                eRet = eRet | MonthsOfYearEnum.July;
            if (eIn.HasFlag(MonthsOfTheYear.August))
                eRet = eRet | MonthsOfYearEnum.August;
            if (eIn.HasFlag(MonthsOfTheYear.September))
                eRet = eRet | MonthsOfYearEnum.September;
            if (eIn.HasFlag(MonthsOfTheYear.October))
                eRet = eRet | MonthsOfYearEnum.October;
            if (eIn.HasFlag(MonthsOfTheYear.November))
                eRet = eRet | MonthsOfYearEnum.November;
            if (eIn.HasFlag(MonthsOfTheYear.December))
                eRet = eRet | MonthsOfYearEnum.December;
            return eRet;
        }

        /// <summary>
        /// The reverse mapping, used when CreateOrUpdate builds a monthly trigger from the
        /// settings.
        /// </summary>
        public static MonthsOfTheYear ConvertMonthsOfYear(MonthsOfYearEnum eIn)
        {
            MonthsOfTheYear eRet = (MonthsOfTheYear)0;
            if (eIn.HasFlag(MonthsOfYearEnum.January))
                eRet = eRet | MonthsOfTheYear.January;
            if (eIn.HasFlag(MonthsOfYearEnum.February))
                eRet = eRet | MonthsOfTheYear.February;
            if (eIn.HasFlag(MonthsOfYearEnum.March))
                eRet = eRet | MonthsOfTheYear.March;
            if (eIn.HasFlag(MonthsOfYearEnum.April))
                eRet = eRet | MonthsOfTheYear.April;
            if (eIn.HasFlag(MonthsOfYearEnum.May))
                eRet = eRet | MonthsOfTheYear.May;
            if (eIn.HasFlag(MonthsOfYearEnum.June))
                eRet = eRet | MonthsOfTheYear.June;
            if (eIn.HasFlag(MonthsOfYearEnum.July))
                eRet = eRet | MonthsOfTheYear.July;
            if (eIn.HasFlag(MonthsOfYearEnum.August))
                eRet = eRet | MonthsOfTheYear.August;
            if (eIn.HasFlag(MonthsOfYearEnum.September))
                eRet = eRet | MonthsOfTheYear.September;
            if (eIn.HasFlag(MonthsOfYearEnum.October))
                eRet = eRet | MonthsOfTheYear.October;
            if (eIn.HasFlag(MonthsOfYearEnum.November))
                eRet = eRet | MonthsOfTheYear.November;
            if (eIn.HasFlag(MonthsOfYearEnum.December))
                eRet = eRet | MonthsOfTheYear.December;
            return eRet;
        }

        /// <summary>
        /// Maps the library's day flags to the application's day flags bit by bit. For example,
        /// Monday|Friday gives Monday|Friday, and zero gives zero.
        /// </summary>
        public static DaysOfWeekEnum ConvertDaysOfWeek(DaysOfTheWeek eIn)
        {
            DaysOfWeekEnum eRet = (DaysOfWeekEnum)0;
            if (eIn.HasFlag(DaysOfTheWeek.Sunday))
                eRet = eRet | DaysOfWeekEnum.Sunday;
            if (eIn.HasFlag(DaysOfTheWeek.Monday))
                eRet = eRet | DaysOfWeekEnum.Monday;
            if (eIn.HasFlag(DaysOfTheWeek.Tuesday))
                eRet = eRet | DaysOfWeekEnum.Tuesday;
            if (eIn.HasFlag(DaysOfTheWeek.Wednesday))
                eRet = eRet | DaysOfWeekEnum.Wednesday;
            if (eIn.HasFlag(DaysOfTheWeek.Thursday))
                eRet = eRet | DaysOfWeekEnum.Thursday;
            if (eIn.HasFlag(DaysOfTheWeek.Friday))
                eRet = eRet | DaysOfWeekEnum.Friday;
            if (eIn.HasFlag(DaysOfTheWeek.Saturday))
                eRet = eRet | DaysOfWeekEnum.Saturday;
            return eRet;
        }

        /// <summary>
        /// The reverse day mapping, used for the weekly trigger in CreateOrUpdate.
        /// </summary>
        static DaysOfTheWeek ConvertDaysOfWeek(DaysOfWeekEnum eIn)
        {
            DaysOfTheWeek eRet = (DaysOfTheWeek)0;
            if (eIn.HasFlag(DaysOfWeekEnum.Sunday))
                eRet = eRet | DaysOfTheWeek.Sunday;
            if (eIn.HasFlag(DaysOfWeekEnum.Monday))
                eRet = eRet | DaysOfTheWeek.Monday;
            if (eIn.HasFlag(DaysOfWeekEnum.Tuesday))
                eRet = eRet | DaysOfTheWeek.Tuesday;
            if (eIn.HasFlag(DaysOfWeekEnum.Wednesday))
                eRet = eRet | DaysOfTheWeek.Wednesday;
            if (eIn.HasFlag(DaysOfWeekEnum.Thursday))
                eRet = eRet | DaysOfTheWeek.Thursday;
            if (eIn.HasFlag(DaysOfWeekEnum.Friday))
                eRet = eRet | DaysOfTheWeek.Friday;
            if (eIn.HasFlag(DaysOfWeekEnum.Saturday))
                eRet = eRet | DaysOfTheWeek.Saturday;
            return eRet;
        }

        /// <summary>
        /// Restores a task by its Id from the task def XML.
        /// </summary>
        /// <remarks>
        /// - This will erase all configuration in Windows Task Scheduler made for the sJobUniqueId.
        /// - Does not flag settings as having task
        /// </remarks>
        static Microsoft.Win32.TaskScheduler.Task RestoreTaskFromXML(string sJobUniqueId, string sXML)
        {
            // Returns null without contacting the scheduler when the XML is null or empty.
            Microsoft.Win32.TaskScheduler.Task oRet = null;
            if (string.IsNullOrEmpty(sXML) == false)
            {
                try
                {
                    // Registration uses CreateOrUpdate with no user or password passed, so any
                    // task already under this id is replaced by the XML's definition.
                    oRet = TaskService.Instance.RootFolder.RegisterTask(sJobUniqueId, sXML, TaskCreation.CreateOrUpdate, null, null);
                }
                catch (Exception)
                {
                    //it will continue to be null
                }
            }
            return oRet;
        }

        /// <summary>
        /// If we have a task, returns it and syncs settings.
        /// If we dont have the task, makes one from the task def XML.
        /// </summary>
        public static bool GetOrRestoreAndSyncSettings(string sJobUniqueId, ScheduleSettings oSettings)
        {
            // Returns false for null settings, when neither the live task nor the stored XML
            // yields a task, or on any exception.
            bool bRet = false;

            // Any exception, including one raised by SyncSettingsFromTask after a successful
            // restore, turns the result into false. In that case the restored task may already be
            // registered.
            try
            {
                if (oSettings != null)
                {
                    {
                        // The live task takes priority, and the stored XML is consulted only when
                        // none is found, so stale XML never overwrites an existing task.
                        Microsoft.Win32.TaskScheduler.Task oTask = GetTask(sJobUniqueId);
                        if (oTask == null)
                            oTask = RestoreTaskFromXML(sJobUniqueId, oSettings.TaskDefinition);
                        if (oTask != null)
                        {
                            SyncSettingsFromTask(oSettings, oTask);
                            bRet = true;
                        }
                    }
                }
            }
            catch (Exception)
            {
                bRet = false;
            }
            return bRet;
        }

        /// <summary>
        /// Returns false when no task has that id.
        /// </summary>
        public static bool RemoveSchedule(string sUniqueId)
        {
            bool bRetVal = false;

            {
                using (TaskService ts = new TaskService())
                {
                    // The search also looks through subfolders; the delete call then addresses the
                    // found task by name in the root folder.
                    Microsoft.Win32.TaskScheduler.Task oTask = ts.FindTask(sUniqueId, true);
                    if (oTask != null)
                    {
                        ts.RootFolder.DeleteTask(oTask.Name, true);
                        bRetVal = true;
                    }
                }
            }
            return bRetVal;
        }

        /// <summary>
        /// Packages the next run time, name, pause state and trigger text of the job's task for
        /// display.
        /// </summary>
        public static BasicTaskInfo? GetBasicTaskInfo(string sJobUniqueId)
        {
            BasicTaskInfo? oRet = null;
            {
                using (TaskService ts = new TaskService())
                {
                    // Uses the same recursive lookup as GetTask.
                    Microsoft.Win32.TaskScheduler.Task oTask = ts.FindTask(sJobUniqueId, true);
                    if (oTask != null)
                    {
                        // Null is returned when no task is found (not scheduled).
                        oRet = new BasicTaskInfo() { NextRunTime = oTask.NextRunTime, Id = oTask.Name, Paused = !oTask.Enabled, TriggerSting = oTask.Definition.Triggers.ToString() };
                    }
                }
            }
            return oRet;
        }

        /// <summary>
        /// A flat record for one scheduler event, filled in by GetTaskEvents from each TaskEvent.
        /// </summary>
        public class BasicTaskEvents
        {
            public string? Level { get; set; }
            public string? Message { get; set; }
            public DateTime? EventDate { get; set; }
            public string? StandardEventIdMessage { get; set; }
        }

        /// <summary>
        /// Returns the first task found with this name in any folder, or null when there is none.
        /// </summary>
        static Microsoft.Win32.TaskScheduler.Task ? GetTask(string sJobUniqueId)
        {
            Microsoft.Win32.TaskScheduler.Task ? oRet = null;
            using (TaskService ts = new TaskService())
            {
                oRet = ts.FindTask(sJobUniqueId, true);
            }
            return oRet;
        }

        /// <summary>
        /// Runs the task immediately, regardless of its triggers. If no task exists this does
        /// nothing, and the returned RunningTask is not used.
        /// </summary>
        public static void StartTask(string sJobUniqueId)
        {
            using (TaskService ts = new TaskService())
            {
                Microsoft.Win32.TaskScheduler.Task? oTask = ts.FindTask(sJobUniqueId, true);
                if (oTask != null)
                {
                    RunningTask rt = oTask.Run();
                }
            }
        }

        public static bool CommitSchedule(string sJobUniqueId, ScheduleSettings oSettings, string sDescription)
        {
            // The scheduled action always points at Obmeno.JobRunner.exe in this application's
            // base directory.
            string path = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Obmeno.JobRunner.exe");
            bool bRet;
            {
                // The stored XML is cleared first, so if the schedule is disabled, or if
                // CreateOrUpdate throws, the settings do not keep a stale definition.
                oSettings.TaskDefinition = "";

                using (TaskService ts = new TaskService())
                {
                    Microsoft.Win32.TaskScheduler.Task? oTask = ts.FindTask(sJobUniqueId, true);
                    if (oSettings.ScheduleEnabled == true)
                    {
                        bRet = CreateOrUpdate(sJobUniqueId, oSettings, ts, oTask, path, sJobUniqueId, sDescription);
                        // The task is looked up again after registration so the saved XML is the
                        // definition exactly as the scheduler stored it.
                        oTask = ts.FindTask(sJobUniqueId, true);
                        if (oTask != null)
                        {
                            oSettings.TaskDefinition = oTask.Xml;
                        }
                    }
                    else
                    {
                        // Turning the schedule off deletes any existing task, and the method
                        // reports success even when there was nothing to delete.
                        if (oTask != null)
                            ts.RootFolder.DeleteTask(oTask.Name, true);
                        bRet = true;
                    }
                }
            }

            return bRet;
        }

        /// <summary>
        /// Returns an empty list when the job has no task; otherwise one entry per event in the
        /// task's event log.
        /// </summary>
        public static List<BasicTaskEvents> GetTaskEvents(string sJobUniqueId)
        {
            List<BasicTaskEvents> oRet = new List<BasicTaskEvents>();
            {
                Microsoft.Win32.TaskScheduler.Task? oTask = GetTask(sJobUniqueId);
                if (oTask != null)
                {
                    TaskEventLog log = TaskService.Instance.GetEventLog(oTask.Path);
                    // Enumerating in reverse puts the newest events first.
                    log.EnumerateInReverse = true;
                    foreach (TaskEvent te in log)
                        oRet.Add(new BasicTaskEvents() { Message = te.ToString(), Level = te.Level, EventDate = te.TimeCreated, StandardEventIdMessage = te.StandardEventId.ToString() });
                }
            }
            return oRet;
        }

        /// <summary>
        /// Nothing happens, and the settings are not touched, when the task is missing.
        /// </summary>
        public static void SetScheduleState(string sJobUniqueId, ScheduleSettings oSettings, bool paused)
        {
            {
                Microsoft.Win32.TaskScheduler.Task? oTask = GetTask(sJobUniqueId);
                if (oTask != null)
                {
                    oTask.Enabled = !paused;
                    // Resyncing after the change refreshes Paused and TaskDefinition to match the
                    // new enabled state.
                    SyncSettingsFromTask(oSettings, oTask);
                }
            }
        }

        /// <summary>
        /// Older OS's dont support different parts of TaskScheduler API
        /// </summary>
        public static bool IsNewTS(TaskService ts)
        {
            {
                // The comparison is strict. A reported version of 1.3 or later counts as new,
                // while 1.2 or lower does not. New versions gate RunLevel and the execution time
                // limits in CreateOrUpdate, and the limit read in SyncSettingsFromTask.
                return ts.HighestSupportedVersion > new Version(1, 2);
            }
        }

        /// <summary>
        /// Older OS's dont support different parts of TaskScheduler API
        /// </summary>
        public static bool IsNewTS()
        {
            {
                // Each call opens and disposes its own TaskService; CreateOrUpdate uses the other
                // overload so it can reuse the service it was given.
                using (TaskService ts = new TaskService())
                {
                    return IsNewTS(ts);
                }
            }
        }

        /// <summary>
        /// Builds the task definition from the settings and registers it under sUniqueId. When a
        /// task already exists, its definition is reused with its actions and triggers cleared, so
        /// old entries do not accumulate while its other settings are kept. It returns true
        /// whenever it completes; failures surface as exceptions.
        /// </summary>
        private static bool CreateOrUpdate(string sJobUniqueId,
                                                  ScheduleSettings oSettings,
                                                  TaskService ts,
                                                  Microsoft.Win32.TaskScheduler.Task oTask,
                                                  string sExePath,
                                                  string sUniqueId,
                                                  string sDescription)
        {
            TaskDefinition td;
            bool bRetVal;
            string? sPass = null;

            if (oTask == null)
            {
                td = ts.NewTask();
            }
            else
            {
                td = oTask.Definition;
                td.Actions.Clear();
                td.Triggers.Clear();
            }

            // The three built-in accounts run as service accounts without a password. Every other
            // name runs as that user, with interactive token or password logon.
            switch (oSettings.UserName ?? "")
            {
                case (SEC_SYSTEM):
                    td.Principal.LogonType = TaskLogonType.ServiceAccount;
                    td.Principal.UserId = SEC_SYSTEM;
                    sPass = null;
                    break;
                case (SEC_SERVICE):
                    td.Principal.LogonType = TaskLogonType.ServiceAccount;
                    td.Principal.UserId = SEC_SERVICE;
                    sPass = null;
                    break;
                case (SEC_NETWORK_SERVICE):
                    td.Principal.LogonType = TaskLogonType.ServiceAccount;
                    td.Principal.UserId = SEC_NETWORK_SERVICE;
                    sPass = null;
                    break;
                default:
                    td.Principal.LogonType = TaskLogonType.InteractiveTokenOrPassword;
                    // The name is trimmed before use, and a null UserName is treated as empty here
                    // just as in the switch.
                    td.Principal.UserId = (oSettings.UserName ?? "").Trim();
                    // A null UserName is treated as empty here, the same as in the switch above.
                    sPass = oSettings.Password.BinaryDeserializeObject<string>();
                    break;
            }

            // Author and description are rewritten on every commit, so an edited description
            // replaces the old one.
            td.RegistrationInfo.Author = General.ProductName;
            td.RegistrationInfo.Description = OBMENO_DESCRIPTION_PREFIX + sDescription;

            // On newer schedulers the task runs with the highest privileges. ExecutionLimit is
            // read as days, so a value of 3 gives a 3-day limit on the task.
            if (IsNewTS(ts) == true)
            {
                td.Principal.RunLevel = TaskRunLevel.Highest;
                td.Settings.ExecutionTimeLimit = TimeSpan.FromDays(oSettings.ExecutionLimit);
            }

            // The runner is started with "-u" followed by the id (for example "-u abc") and runs
            // in the executable's own folder.
            td.Actions.Add(new ExecAction(sExePath, "-u " + sUniqueId, Path.GetDirectoryName(sExePath)));

            // Monthly triggers get no trigger-level execution limit. A Period value other than
            // these three adds no trigger at all.
            switch (oSettings.Period)
            {
                case (ScheduleSettings.PeriodEnum.Daily):
                    DailyTrigger dt = (DailyTrigger)td.Triggers.AddNew(TaskTriggerType.Daily);
                    dt.Enabled = true;
                    dt.StartBoundary = oSettings.StartingFrom;
                    dt.DaysInterval = oSettings.ReccuranceInterval;
                    if (IsNewTS(ts) == true)
                        dt.ExecutionTimeLimit = TimeSpan.FromDays(oSettings.ExecutionLimit);
                    SetRepetition(oSettings, dt);
                    break;
                case (ScheduleSettings.PeriodEnum.Weekly):
                    WeeklyTrigger wt = (WeeklyTrigger)td.Triggers.AddNew(TaskTriggerType.Weekly);
                    wt.Enabled = true;
                    wt.StartBoundary = oSettings.StartingFrom;
                    wt.DaysOfWeek = ConvertDaysOfWeek(oSettings.DaysOfWeek);
                    wt.WeeksInterval = oSettings.ReccuranceInterval;
                    if (IsNewTS(ts) == true)
                        wt.ExecutionTimeLimit = TimeSpan.FromDays(oSettings.ExecutionLimit);
                    SetRepetition(oSettings, wt);
                    break;
                case (ScheduleSettings.PeriodEnum.Monthly):
                    MonthlyTrigger mt = (MonthlyTrigger)td.Triggers.AddNew(TaskTriggerType.Monthly);
                    mt.StartBoundary = oSettings.StartingFrom;
                    mt.DaysOfMonth = oSettings.DaysOfMonth;
                    mt.MonthsOfYear = ConvertMonthsOfYear(oSettings.MonthsOfYear);
                    mt.Enabled = true;
                    SetRepetition(oSettings, mt);
                    break;
            }

            oTask = ts.RootFolder.RegisterTaskDefinition(sUniqueId, td, TaskCreation.CreateOrUpdate, td.Principal.UserId.Replace(@"\\", @"\"), sPass, td.Principal.LogonType);
            // The enabled state is set only after registration, from the inverse of Paused.
            oTask.Enabled = !oSettings.Paused;

            bRetVal = true;

            return bRetVal;
        }

        /// <summary>
        /// Applies or clears repetition on a trigger that has just been created. When UseRepetition
        /// is off, a zero interval and zero duration leave the trigger with no repetition.
        /// </summary>
        private static void SetRepetition(ScheduleSettings oSettings, Trigger oTrigger)
        {
            if (oSettings.UseRepetition == true)
            {
                oTrigger.Repetition.Interval = oSettings.RepeatInterval;
                oTrigger.Repetition.Duration = oSettings.RepeatDuration;
            }
            else
            {
                oTrigger.Repetition.Interval = new TimeSpan();
                oTrigger.Repetition.Duration = new TimeSpan();
            }
        }


    }
}
