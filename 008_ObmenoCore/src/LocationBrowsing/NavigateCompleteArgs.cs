/*
 * Immutable event payload for a finished navigation: the listed entries, the path reached and
 * whether moving up is allowed.
 */
using System;
using System.Collections.Generic;

namespace Obmeno.Core.LocationBrowsing
{
    public class NavigateCompleteArgs : EventArgs
    {
        public NavigateCompleteArgs(IEnumerable<BasicFileInfo> contents, string currentPath, bool canNavigateToParent)
        {
            // The sequence is kept as passed, not materialized.
            this.Contents = contents;
            this.CurrentPath = currentPath;
            this.CanNavigateToParent = canNavigateToParent;
        }

        public IEnumerable<BasicFileInfo> Contents { get; }
        public string CurrentPath { get; }
        public bool CanNavigateToParent { get; }
    }
}
