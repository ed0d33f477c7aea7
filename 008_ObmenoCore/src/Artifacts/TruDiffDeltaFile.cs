/*
 * Represents one delta file of a true differential set, named "<vm>~<set>~<delta>.x2d". The
 * internal constructor builds a not-yet-written delta dated today. The public constructor parses
 * an existing path and reads its backup date from the zip archive comment. The static helpers list
 * all deltas of one set in ascending delta-number order.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Ionic.Zip;
using System.IO;

namespace Obmeno.Core.Artifacts
{
    public class TruDiffDeltaFile : BaseObmenoFile
    {
        internal static string FILE_EXTENSION { get; } = "x2d";
        internal static string FILE_MASK { get; } = "{0}~{1}~{2}." + FILE_EXTENSION;

        private readonly string _sSetId;
        private readonly int _iDeltaNo;

        internal TruDiffDeltaFile(string sPath, string sVMName, string sSetId, int iDeltaNo)
        {
            _sPath = sPath;
            _sVMName = sVMName;
            // The time part is dropped, so the date is today at midnight.
            _dtBackupDate = DateTime.Now.Date;
            _sSetId = sSetId;
            _iDeltaNo = iDeltaNo;
        }

        public TruDiffDeltaFile(string sFullFileName)
        {
            string[] parts = System.IO.Path.GetFileNameWithoutExtension(sFullFileName).Split("~".ToCharArray());
            _sPath = System.IO.Path.GetDirectoryName(sFullFileName);
            _sVMName = parts[0];
            // The date comes from the archive comment, which is expected in yyMMddHHmm. Parsing
            // the name alone cannot provide it.
            _dtBackupDate = GetBackupDate(sFullFileName);
            _sSetId = parts[1];
            _iDeltaNo = Convert.ToInt32(parts[2]);
        }

        public override string DisplayName => $"{VirtualMachineName} [{_sSetId}]";
        public override string Extension => FILE_EXTENSION;
        public override string FileType => "Diff";
        public override string Mask => FILE_MASK;
        /// <summary>
        /// The delta number is padded to three digits, for example delta 5 of VM "web" gives
        /// "web~&lt;set&gt;~005.x2d".
        /// </summary>
        public override string FileName => string.Format(FILE_MASK, VirtualMachineName, _sSetId, _iDeltaNo.ToString("000"));

        public static string[] GetSiblingsInOrder(string sPath, string sVMName, string sSetId)
        {
            return GetSiblingsInOrder(sPath, SiblingMask(sVMName, sSetId), new FileNameComparer());
        }

        public static string SiblingMask(string sVMName, string sSetId)
        {
            // A "*" in place of the delta number gives "web~<set>~*.x2d", which Directory.GetFiles
            // treats as a wildcard for every delta of the set.
            return string.Format(FILE_MASK, sVMName, sSetId, "*");
        }

        #region Statics Public
        public static int GetDeltaNo(string sFile)
        {
            int iDelta = -1;

            var parts = System.IO.Path.GetFileNameWithoutExtension(sFile).Split("~".ToCharArray());
            // The delta number is the third "~" segment of the extension-less name, for example
            // "web~<set>~012" gives 12.
            if (parts.Count() > 0) iDelta = Convert.ToInt32(parts[2]);

            return iDelta;
        }

        public static DateTime GetBackupDate(string sFile)
        {
            var backupdate = DateTime.MinValue;
            using (var zip = new ZipFile(sFile))
                backupdate = StringToDate(zip.Comment, NEW_DATE_FORMAT);

            return backupdate;
        }
        #endregion

        internal class FileNameComparer : IComparer<string>
        {
            public int Compare(string x, string y)
            {
                // Sorting is by the parsed integer, so "~010" sorts after "~009" even if the digit
                // widths differ.
                var xNo = GetDeltaNo(x);
                var yNo = GetDeltaNo(y);
                return xNo.CompareTo(yNo);
            }
        }
    }
}
