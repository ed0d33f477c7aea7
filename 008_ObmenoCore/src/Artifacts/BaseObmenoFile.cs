/*
 * Provides the shared base for backup artifact files. Each derived constructor fills the path,
 * machine-name and backup-date fields, and each derived type supplies its own name, mask and
 * extension. The base turns these into a full path and a ".processing" path. It also provides a
 * sorted directory listing and paired helpers that format and parse dates.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using Ionic.Zip;

namespace Obmeno.Core.Artifacts
{
    public abstract class BaseObmenoFile:IObmenoArtifactProperties
    {
        protected string _sVMName;
        protected DateTime _dtBackupDate;
        protected string _sPath;

        internal static string NEW_DATE_FORMAT { get; } = "yyMMddHHmm";
        internal static string FILENAME_SPLITTER { get; } = "#";

        internal string FullFileName => System.IO.Path.Combine(this.Path, FileName);
        /// <summary>
        /// This gives the full path with ".processing" appended, for example
        /// "web~&lt;set&gt;.x2m.processing".
        /// </summary>
        internal string ProcessingFile => this.FullFileName + ".processing";

        public abstract string DisplayName { get; }
        public abstract string Extension { get; }
        public abstract string Mask { get; }
        public abstract string FileName { get; }

        /// <summary>
        /// The long date and time patterns come from the current culture, so this text is for
        /// display and is not parsed back.
        /// </summary>
        public string BackupDateString => _dtBackupDate.ToLongDateString() + " " + _dtBackupDate.ToLongTimeString();

        public abstract string FileType { get; }
        
        internal string Path => _sPath;
        internal string VirtualMachineName => _sVMName;

        protected static string[] GetSiblingsInOrder(string sPath, string sMask, IComparer<string>oComparer)
        {
            // If the directory is missing, the method returns an empty array instead of throwing,
            // so callers simply get no siblings.
            string[] rc = new string[0];
            if (Directory.Exists(sPath))
            {
                rc = Directory.GetFiles(sPath, sMask);
                Array.Sort(rc, oComparer);
            }

            return rc;
        }

        protected static DateTime StringToDate(string sDateString, string sFormat)
        {
            DateTime rc;
            // The invariant culture is tried first, then the current culture (null provider),
            // which matters for month-name formats such as "MMM". If both attempts fail,
            // TryParseExact leaves rc at DateTime.MinValue.
            if (!DateTime.TryParseExact(sDateString, sFormat, CultureInfo.InvariantCulture, DateTimeStyles.AssumeLocal, out rc))
                DateTime.TryParseExact(sDateString, sFormat, null, DateTimeStyles.AssumeLocal, out rc);
            return rc;
        }

        protected static string DateToString(DateTime dtDate, string sFormat)
        {
            // Dates are always written with the invariant culture, so the first TryParseExact
            // attempt in StringToDate can read names produced here.
            return dtDate.ToString(sFormat, CultureInfo.InvariantCulture);
        }
    }
}
