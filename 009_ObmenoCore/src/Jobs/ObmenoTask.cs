/*
 * Describes a task run around a job, under a condition on the job's outcome. It is either a
 * generic process, with arguments, a working folder and a wait flag, or another Obmeno job named
 * by JobName. DisplayName and DisplayArguments choose what to show based on TaskType. Serialize
 * always writes indented JSON. Deserialize reads that JSON or an older star-separated form.
 */
using Newtonsoft.Json;
namespace Obmeno.Core.Jobs
{
    public class ObmenoTask
    {
        public enum ConditionEnum
        {
            Any,
            Success,
            Failure
        }

        public enum TaskTypeEnum
        {
            Generic,
            ObmenoJob,
            /// <summary>
            /// Process shares Generic's value, so the two names compare equal.
            /// </summary>
            Process = Generic
        }

        public string Process { get; set; }

        public string Arguments { get; set; }

        public ObmenoTask.ConditionEnum Condition { get; set; } = ObmenoTask.ConditionEnum.Any;

        public string JobName { get; set; }

        public string WorkingFolder { get; set; }

        public bool WaitForCompletion { get; set; }

        public ObmenoTask.TaskTypeEnum TaskType { get; set; }

        public string DisplayName
        {
            get
            {
                ObmenoTask.TaskTypeEnum taskTypeEnum = this.TaskType;
                if (taskTypeEnum == ObmenoTask.TaskTypeEnum.ObmenoJob)
                    return "Obmeno Job";
                // Shows only the file name part of the process path; a null Process gives null.
                return System.IO.Path.GetFileName(this.Process);
            }
        }

        public string DisplayArguments
        {
            get
            {
                ObmenoTask.TaskTypeEnum taskTypeEnum = this.TaskType;
                if (taskTypeEnum == ObmenoTask.TaskTypeEnum.ObmenoJob)
                    return this.JobName ?? this.Arguments;
                return this.Arguments;
            }
        }

        public static ObmenoTask Deserialize(string defString)
        {
            // A leading brace selects JSON; anything else is read as the star-separated form.
            if (defString.StartsWith("{"))
                return (ObmenoTask)Newtonsoft.Json.JsonConvert.DeserializeObject<ObmenoTask>(defString);
            // The star form needs at least four fields. For example, "a*b*c*True" gives Process a,
            // Arguments b, WorkingFolder c and WaitForCompletion true, since the flag is
            // lower-cased before comparing.
            string[] strArray = defString.Split('*');
            return new ObmenoTask()
            {
                TaskType = ObmenoTask.TaskTypeEnum.Generic,
                Process = strArray[0],
                Arguments = strArray[1],
                WorkingFolder = strArray[2],
                WaitForCompletion = strArray[3].ToLower() == "true"
            };
        }

        public string Serialize()
        {
            // A task read from the star form is written back as JSON.
            return Newtonsoft.Json.JsonConvert.SerializeObject((object)this, Newtonsoft.Json.Formatting.Indented);
        }
    }
}
