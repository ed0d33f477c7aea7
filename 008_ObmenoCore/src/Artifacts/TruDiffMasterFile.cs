/*
 * Represents the master file of a true differential set, named "<vm>~<set>.x2m", where the set id
 * is the backup time in yyMMddHHmm. An instance can be built from a date (which is formatted into
 * the set id), from a set id (which is parsed strictly into the date), or from an existing path.
 * The static helpers derive a set id and date from any such name and list a VM's masters in
 * chronological order.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Ionic.Zip;
using System.IO;

namespace Obmeno.Core.Artifacts
{
    public class TruDiffMasterFile : BaseObmenoFile
    {
        internal static string MASTER_SNAP_MASK { get; } = "OBMENO-MASTER~{0}~{1}~{2}";

        internal static string FILE_EXTENSION { get; } = "x2m";
        internal static string FILE_MASK { get; } = "{0}~{1}." + FILE_EXTENSION;

        private readonly string _sSetId;

        internal TruDiffMasterFile(string sPath, string sVMName, DateTime dtBackupDate)
        {
            _sPath = sPath;
            _sVMName = sVMName;
            _dtBackupDate = dtBackupDate;
            // Only minutes are kept in the set id, so seconds in dtBackupDate never appear in
            // FileName.
            _sSetId = dtBackupDate.ToString(NEW_DATE_FORMAT);
        }

        public TruDiffMasterFile(string sPath, string sVMName, string sSetId)
        {
            _sPath = sPath;
            _sVMName = sVMName;
            // ParseExact with a null provider uses the current culture. It throws FormatException
            // when the set id is not exactly ten digits in yyMMddHHmm.
            _dtBackupDate = DateTime.ParseExact(sSetId, NEW_DATE_FORMAT, null);
            _sSetId = sSetId;
        }

        public TruDiffMasterFile(string sFullFileName)
        {
            string[] parts = System.IO.Path.GetFileNameWithoutExtension(sFullFileName).Split("~".ToCharArray());
            _sPath = System.IO.Path.GetDirectoryName(sFullFileName);
            _sVMName = parts[0];
            // For a name without "~", the set id stays null and the date stays at its default, so
            // FileName becomes "<vm>~.x2m".
            if(parts.Length > 1)
            {
                _dtBackupDate = StringToDate(parts[1], NEW_DATE_FORMAT);
                _sSetId = parts[1];
            }
        }

        public string SetId => _sSetId;

        public override string DisplayName => $"{VirtualMachineName} [{_sSetId}]";
        public override string Extension => FILE_EXTENSION;
        public override string FileType => "Master";
        public override string Mask => FILE_MASK;
        public override string FileName => string.Format(FILE_MASK, VirtualMachineName, _sSetId);

        public static string[] GetSiblingsInOrder(string sPath, string sVMName)
        {
            return GetSiblingsInOrder(sPath, SiblingMask(sVMName), new FileNameComparer());
        }

        public static string SiblingMask(string sVMName)
        {
            return string.Format(FILE_MASK, sVMName, "*");
        }

        #region Statics Public
        public static string GetSetId(string sFile)
        {
            string rc = null;

            string file = sFile;
            // The case-sensitive "x2m" check strips the directory and extension, for example
            // "C:\b\web~<set>.x2m" becomes "web~<set>". Other strings are split unchanged.
            if (file.EndsWith(FILE_EXTENSION)) file = System.IO.Path.GetFileNameWithoutExtension(file);

            var parts = file.Split("~".ToCharArray());
            // The last "~" segment is taken, so a string without "~" comes back whole.
            if (parts.Count() > 0) rc = parts.Last();

            return rc;
        }

        public static DateTime SetIdToDate(string sSetId)
        {
            DateTime dtSnapshot;
            dtSnapshot = new DateTime();

            // A null or empty set id yields the default DateTime (equal to MinValue) instead of an
            // exception. A malformed non-empty id still throws.
            if (!string.IsNullOrEmpty(sSetId))
            dtSnapshot = DateTime.ParseExact(sSetId, NEW_DATE_FORMAT, null);

            return dtSnapshot;
        }

        public static DateTime GetBackupDate(string sFile)
        {
            DateTime dtSnapshot;
            string sTokenDate = GetSetId(sFile);
            dtSnapshot = SetIdToDate(sTokenDate);
            return dtSnapshot;
        }
        #endregion

        internal class FileNameComparer : IComparer<string>
        {
            public int Compare(string x, string y)
            {
                // Each comparison re-parses both names. A name whose last segment is not
                // yyMMddHHmm throws, and Array.Sort wraps that in an InvalidOperationException.
                var xDate = GetBackupDate(x);
                var yDate = GetBackupDate(y);
                return xDate.CompareTo(yDate);
            }
        }
    }
}
