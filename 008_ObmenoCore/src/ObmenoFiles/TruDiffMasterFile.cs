/*
 * Describes the master file of a TruDiff set, named by the machine and the set id joined by '~',
 * with the x2m extension. The set id is the backup date written as "yyMMddHHmm", so the id and the
 * date can each be derived from the other and the name alone carries the date. Objects are built
 * from a date, from a set id or from a full path. Sibling lookup lists every master of a machine
 * in a folder, oldest first by the date read from the set id.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace Obmeno.Core.ObmenoFiles
{
    public class TruDiffMasterFile : BaseObmenoFile
    {
        public const string MASTER_SNAP_MASK = "OBMENO-MASTER~{0}~{1}~{2}";
        public const string FILE_EXTENSION = "x2m";
        public const string FILE_MASK = "{0}~{1}.x2m";

        private readonly string _sSetId;

        public TruDiffMasterFile(string sPath, string sVMName, DateTime dtBackupDate)
        {
            _sPath = sPath;
            _sVMName = sVMName;
            _dtBackupDate = dtBackupDate;
            // Minutes are the finest part kept, so two masters started in the same minute share a
            // set id.
            _sSetId = dtBackupDate.ToString(NEW_DATE_FORMAT);
        }

        public TruDiffMasterFile(string sPath, string sVMName, string sSetId)
        {
            _sPath = sPath;
            _sVMName = sVMName;
            // Throws a FormatException when the id does not match the ten-digit format.
            _dtBackupDate = DateTime.ParseExact(sSetId, NEW_DATE_FORMAT, null);
            _sSetId = sSetId;
        }

        public TruDiffMasterFile(string sFullFileName)
        {
            string[] oSplit = System.IO.Path.GetFileNameWithoutExtension(sFullFileName).Split("~".ToCharArray());
            _sPath = System.IO.Path.GetDirectoryName(sFullFileName);
            _sVMName = oSplit[0];
            // A name without '~' leaves the set id null and the date at DateTime.MinValue.
            if (oSplit.Length > 1)
            {
                _dtBackupDate = StringToDate(oSplit[1], NEW_DATE_FORMAT);
                _sSetId = oSplit[1];
            }
        }

        public string SetId
        {
            get
            {
                return _sSetId;
            }
        }

        public override string DisplayName
        {
            get
            {
                return $"{VirtualMachineName} [{SetId}]";
            }
        }

        public override string Extension
        {
            get
            {
                return FILE_EXTENSION;
            }
        }

        public override string FileType
        {
            get
            {
                return "Master";
            }
        }

        public override string Mask =>
            FILE_MASK;

        public override string FileName =>
            string.Format(FILE_MASK, VirtualMachineName, _sSetId);

        public static string[] GetSiblingsInOrder(string sPath, string sVMName)
        {
            return BaseGetSiblingsInOrder(sPath, SiblingMask(sVMName), new FileNameComparer());
        }

        public static string SiblingMask(string sVMName)
        {
            return string.Format(FILE_MASK, sVMName, "*");
        }

        public static string GetSetId(string sFile)
        {
            string sSetId = null;
            string sTemp = sFile;
            // The extension is removed only when present, so both a bare set id and a file name
            // work; the last '~' part is taken as the id.
            if (sTemp.EndsWith(FILE_EXTENSION))
                sTemp = System.IO.Path.GetFileNameWithoutExtension(sTemp);
            string[] oSplit = sTemp.Split("~".ToCharArray());
            if (oSplit.Count() > 0)
                sSetId = oSplit.Last<string>();
            return sSetId;
        }

        public static string GetVirtualMachineName(string sFile)
        {
            string sMachineName = null;
            string[] oSplit = System.IO.Path.GetFileNameWithoutExtension(sFile).Split("~".ToCharArray());
            if (oSplit.Count() > 0)
                sMachineName = oSplit.First<string>();
            return sMachineName;
        }

        public static DateTime SetIdToDate(string sSetId)
        {
            DateTime oValue = default(DateTime);
            // A null or empty id gives default(DateTime); any other text that does not match the
            // format throws instead of falling back.
            if (!string.IsNullOrEmpty(sSetId))
                oValue = DateTime.ParseExact(sSetId, NEW_DATE_FORMAT, null);
            return oValue;
        }

        public static DateTime GetBackupDate(string sFile)
        {
            DateTime dtBackupDate;
            string sSetId = GetSetId(sFile);
            dtBackupDate = SetIdToDate(sSetId);
            return dtBackupDate;
        }

        public class FileNameComparer : IComparer<string>
        {
            public int Compare(string x, string y)
            {
                // A name that does not end in a valid id makes the comparison throw, since
                // SetIdToDate uses ParseExact.
                DateTime dtXDate = GetBackupDate(x);
                DateTime dtYDate = GetBackupDate(y);
                return dtXDate.CompareTo(dtYDate);
            }
        }
    }
}
