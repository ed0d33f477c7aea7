/*
 * Adds a creation time and a separately set Age string to BaseItem.
 */
using System;

namespace Obmeno
{
    public class SnapshotItem : BaseItem
    {
        public DateTime Created { get; set; }
        public string Age { get; set; }
    }
}
