/*
 * Adds a creation time, an Age string and a Status string to BaseItem.
 */
using System;

namespace Obmeno
{
    class TaskItem : BaseItem
    {
        public DateTime Created { get; set; }
        public string Age { get; set; }
        public string Status { get; set; }
    }
}
